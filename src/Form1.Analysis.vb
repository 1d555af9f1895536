' Works out which Commodore machine a program, disk image or tape image is made for, and builds
' the VICE command line that starts it. Form1_Load reads the settings and the command line and
' calls openfile, which loads the bytes into prg. Images go through readimage and choose, which
' extract one entry into prg. Every path then ends in analyse, which tests picture formats, text,
' Basic start addresses and chip stores, and sets start. The helpers share the fields prg, hbp
' (the index of the load address's high byte), sa, baslen, searchtext and explanation. Timer1 then
' waits for the emulator or the text window to close before the program ends.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the share of text bytes in prg as a percentage, and also leaves it in procent, pl
    ''' and pu. For example, 80 text bytes and 20 others give 80 / 100 * 100 = 80. analyse treats
    ''' more than 90 as text.
    ''' </summary>
    Public Function petascii() As Single
        Dim ascii, a As Integer
        Dim b As Byte
        a = 0
        b = 0

        Dim c, d As Integer

        ' Only the first 60001 bytes are counted, so very long files do not slow the scan.
        d = prg.Length - 1
        If d > 60000 Then d = 60000
        pl = 0
        pu = 0
        ' The scan starts at hbp-1, so the two load address bytes are classified too.
        For c = hbp - 1 To d
            b = prg(c)
            ' Bytes 32 to 93 count as text. Those above 64 are also counted in pl, which analyse
            ' weighs against pu to set tedit.
            If b > 31 And b < 94 Then
                ascii = ascii + 1
                If b > 64 Then pl = pl + 1

            ElseIf b > 96 And b < 126 Then
                ascii = ascii + 1
                pu = pu + 1
            ElseIf b > 192 And b < 222 Then
                pu = pu + 1
                ascii = ascii + 1
            ElseIf b = 10 Or b = 13 Or b = 9 Then
                ascii = ascii + 1
            ElseIf b = 229 Or b = 228 Or b = 246 Then
                ascii = ascii + 1
            Else
                a = a + 1
            End If
        Next
        procent = ascii / (ascii + a) * 100
        petascii = procent
    End Function
    ''' <summary>
    ''' Returns True when the first character of b is not a letter a-z after lowercasing. score uses
    ''' it to test word boundaries.
    ''' </summary>
    Public Function intebokstav(ByVal b As String) As Boolean
        b = b.ToLower
        If (Asc(b) >= 97) And (Asc(b) <= 122) Then
            intebokstav = False
        Else
            intebokstav = True
        End If
    End Function
    ''' <summary>
    ''' Counts absolute stores (the 6502 opcodes STY, STA and STX, $8C-$8E) to high byte reg with a
    ''' low byte from limitstart to limit. For example, reg 144 with limit 15 counts stores to
    ''' $9000-$900F.
    ''' </summary>
    Public Function regscore(ByVal reg As Byte, ByVal start As Integer, ByVal limit As Byte, ByVal limitstart As Byte) As Integer
        regscore = score2(140, reg, start, limit, limitstart) + score2(141, reg, start, limit, limitstart) + score2(142, reg, start, limit, limitstart)
    End Function
    ''' <summary>
    ''' Scans prg from start for opcode a followed by a little-endian address: low byte at d+1
    ''' within limitstart..limit, high byte at d+2 equal to b. For example, 8D 20 D0 matches a=141,
    ''' b=208 whenever limit is at least 32.
    ''' </summary>
    Public Function score2(ByVal a As Byte, ByVal b As Byte, ByVal start As Integer, ByVal limit As Byte, ByVal limitstart As Byte) As Integer
        Dim result As Integer
        result = 0
        Static d As Integer
        ' The loop stops at Length-4, so d+2 stays inside the array.
        For d = start To (prg.Length - 4)
            If (prg(d) = a) Then
                If ((prg(d + 2) = b) And (prg(d + 1) <= limit) And (prg(d + 1) >= limitstart)) Then
                    result = result + 1
                End If
            End If
        Next
        score2 = result
    End Function
    ''' <summary>
    ''' Looks for Basic text that names the Vic-20 VIC registers 36864-36879 ($9000-$900F) or
    ''' "=7680". On the way it sets baslen, which analyse uses to start the machine code scan after
    ''' the Basic part.
    ''' </summary>
    Public Function basicvic() As Boolean
        Dim c As Integer
        baslen = 0
        For c = hbp + 1 To prg.Length - 6
            If prg(c) = 0 Then
                ' Three zero bytes in a row end the Basic program. baslen becomes the byte count
                ' from hbp+1 up to the last of the three zeros.
                If prg(c + 1) = 0 And prg(c + 2) = 0 Then
                    baslen = c + 2 - (hbp + 1)
                    GoTo nad
                End If
            ElseIf prg(c) = 51 And (prg(c - 1) < 48 Or prg(c - 1) > 57) Then ' access to the screen
                If prg(c + 1) = 54 Then
                    If prg(c + 2) = 56 Then
                        If prg(c + 3) = 54 Then
                            ' "3686" followed by 4-9 covers 36864-36869. The branch for "3687"
                            ' below covers 36870-36879.
                            If prg(c + 4) >= 52 And prg(c + 4) <= 57 Then
                                If prg(c + 5) < 48 Or prg(c + 5) > 57 Then
                                    explanation = "Basic access of the Vic chip found."
                                    basicvic = True
                                    Exit Function
                                End If
                            End If
                        ElseIf prg(c + 3) = 55 Then
                            If prg(c + 4) >= 48 And prg(c + 4) <= 57 And (prg(c + 5) < 48 Or prg(c + 5) > 57) Then
                                explanation = "Basic access of the Vic chip found."
                                basicvic = True
                                Exit Function
                            End If
                        End If
                    End If
                End If
            ElseIf prg(c) = 55 And prg(c + 1) = 54 And prg(c + 2) = 56 And prg(c + 3) = 48 And prg(c - 1) = 178 Then
                If prg(c + 4) < 48 Or prg(c + 4) > 57 Then
                    explanation = "Basic access of screen found =7680"
                    basicvic = True
                    Exit Function
                End If
            End If
        Next
        ' No end marker was found, so the whole rest of the file counts as Basic.
        baslen = prg.Length - (hbp + 1)
nad:    basicvic = False
    End Function
    ''' <summary>
    ''' Returns True, with a reason in explanation, when the Basic text names TED registers
    ''' 65280-65311, assigns "=3072", or runs longer than fits in an unexpanded Vic.
    ''' </summary>
    Public Function basicted() As Boolean
        Dim k, d, a, b, c As Integer
        basicted = False
        For k = hbp + 1 To prg.Length - 6
            If prg(k) = 0 Then
                If prg(k + 1) = 0 And prg(k + 2) = 0 Then
                    ' A Basic part ending more than 3581 bytes past hbp is taken as too large for
                    ' the Vic-20, which points to the Plus/4.
                    If k - hbp > 3581 Then
                        explanation = "Basic part too long for Vic memory"
                        basicted = True
                        Exit Function
                    End If
                    GoTo nad
                End If
            ElseIf prg(k) = 54 Then
                If prg(k + 1) = 53 And (prg(k - 1) < 48 Or prg(k - 1) > 57) And (prg(k + 5) < 48 Or prg(k + 5) > 57) Then
                    a = prg(k + 2) - 48
                    b = prg(k + 3) - 48
                    c = prg(k + 4) - 48
                    ' The three digits after "65" give d. For example, "65301" gives 100*3 + 10*0
                    ' + 1 = 301, which lies within 280-311.
                    d = 100 * a + 10 * b + c
                    If d >= 280 And d <= 311 Then
                        ' The digit check comes after the range test because a non-digit byte
                        ' minus 48 can still produce a d within range.
                        If a > -1 And a < 10 And b > -1 And b < 10 And c > -1 And c < 10 Then
                            explanation = "Basic access of the TED chip =" + Str(65000 + d)
                            basicted = True
                            Exit Function
                        End If
                    End If
                End If
            ElseIf prg(k) = 51 And prg(k + 1) = 48 And prg(k + 2) = 55 And prg(k + 3) = 50 And prg(k - 1) = 178 Then
                If prg(k + 4) < 48 Or prg(k + 4) > 57 Then
                    explanation = "Basic access of the Plus/4 screen =3072"
                    basicted = True
                    Exit Function
                End If
            End If
        Next
nad:
    End Function
    ''' <summary>
    ''' Counts how often ord occurs as a whole word in the file name, the image entry name and the
    ''' first 4 KB of the data.
    ''' </summary>
    Public Function score(ByVal ord As String) As Integer
        Dim b, c As Integer
        score = 0
        b = 0
        c = 0
        ord = ord.ToLower
        ' searchtext is built once per file and then reused. choose clears it when a new entry is
        ' extracted.
        If searchtext = "" Then
            searchtext = sfile + " "
            If isd64 Then searchtext &= d64file + " "
            Dim d As Integer
            d = prg.Length - 1
            If d > 4096 Then d = 4096
            For c = hbp + 1 To d
                searchtext = searchtext & Chr(prg(c))
            Next
            ' The two spaces on each side make sure that the characters before and after a match
            ' always exist for the Mid calls below.
            searchtext = "  " & searchtext.ToLower & "  "
        End If
        b = InStr(searchtext, ord)
        Do Until b = 0
            ' A match counts only when letters do not touch it on either side. "vic" therefore
            ' counts in "vic20" (followed by a digit) but not in "victory".
            If intebokstav(Mid(searchtext, b + ord.Length, 1)) Then
                ' For "3k" the character before must not be a digit, so "13k" is not counted.
                If ord <> "3k" Then
                    If intebokstav(Mid(searchtext, b - 1, 1)) Then score = score + 1
                ElseIf Asc(Mid(searchtext, b - 1, 1)) < 48 Or Asc(Mid(searchtext, b - 1, 1)) > 57 Then
                    score = score + 1
                End If
            End If
            ' The search resumes one character past the last match, so overlapping matches are
            ' found too.
            b = InStr(b + 1, searchtext, ord)
        Loop
    End Function
    ''' <summary>
    ''' Walks the linked Basic lines from hbp+1. It returns 3 when the bytes do not form a Basic
    ''' program, 1 when a machine-specific sign is found (with explanation set), 0 when the program
    ''' ends exactly at the file end, 2 when data follows it, or the end position when data follows
    ''' and a SYS was seen.
    ''' </summary>
    Public Function basiccheck(ByVal pet As Boolean) As Integer
        If prg.Length < 4 Then Return 3
        Dim tok As Byte
        Dim quote As Boolean
        Dim linestart As Integer
        Dim active As Boolean
        Dim last As Integer
        Dim sysfound As Boolean
        Dim pos As Integer = hbp + 1
        sysfound = False
        last = prg.Length - 1
        Do
            ' A line link below the load address cannot belong to a valid chain, so the file is
            ' treated as not Basic.
            If prg(pos + 1) * 256 + prg(pos) < sa Then Return 3
            ' Skips the two-byte link and the two-byte line number to reach the tokens.
            pos = pos + 4
            linestart = pos
            If pos >= last Then Return 3
            quote = False
            active = True
            Do
                tok = prg(pos)
                ' After REM (143) or DATA (131) the rest of the line is free text, so tokens and
                ' quotes there are ignored.
                If tok = 143 Or tok = 131 Then active = False
                If active Then
                    If tok = 34 Then quote = Not quote
                    If Not quote Then
                        ' 158 is the SYS token. SYS 1037 is how a packed Vic program in the PET's
                        ' Basic area starts itself.
                        If tok = 158 Then
                            sysfound = True
                            If pet Then
                                If prg(pos + 1) = 49 And prg(pos + 2) = 48 And prg(pos + 3) = 51 And prg(pos + 4) = 55 And (prg(pos + 5) < 48 Or prg(pos + 5) > 57) Then
                                    explanation = "Sys 1037 found. Assuming packed vic program."
                                    Return 1
                                End If
                            End If
                        End If
                        ' Tokens above 203 lie beyond Basic V2's set. 255 is excluded because it
                        ' is the pi character.
                        If tok > 203 Then
                            If Not pet And tok < 255 Then
                                explanation = "Basic commands above Basic V2 found."
                                Return 1
                            End If
                        End If
                    ElseIf pet Then
                        ' Inside quotes, these colour control codes do not exist on the PET, so
                        ' they point to the Vic-20 with 3K.
                        Select Case tok
                            Case 144, 5, 28, 159, 156, 30, 31, 158
                                explanation = "String color code at program byte pos" & Str(pos)
                                Return 1
                        End Select
                    ElseIf tok = 129 Or tok >= 149 And tok <= 155 Then
                        explanation = "String color code 8-15 at program byte pos" & Str(pos)
                        Return 1
                    End If
                End If
                pos = pos + 1
                If pos >= last Then Return 3
            Loop While tok <> 0
            ' A tokenised line longer than 81 bytes cannot be typed on the PET's screen editor, so
            ' the Vic-20 is assumed.
            If pet AndAlso pos - linestart > 81 Then
                explanation = "Line longer than 81. Length:" & Str(pos - linestart)
                Return 1
            End If
            ' A zero link ends the program. When this link occupies the last two bytes, nothing
            ' follows it.
            If prg(pos) = 0 And prg(pos + 1) = 0 Then
                If pos + 1 = prg.Length - 1 Then Return 0
                ' pos is at least hbp+6 at this point, so it cannot be mistaken for the codes 0-3.
                If sysfound Then Return pos
                Return 2
            End If
        Loop
    End Function
    ''' <summary>
    ''' Adds a line to the output box and keeps rader as a count of shown lines, taking 68
    ''' characters per wrapped line. A 150-character line adds 1 + Int(2.2) = 3.
    ''' </summary>
    Public Sub print(ByRef a As String)
        RichTextBox1.AppendText(a & vbLf)
        rader = rader + 1 + Int(a.Length / 68)
    End Sub

    ''' <summary>
    ''' Polls until the emulator process has exited, or until the text window has closed. It then
    ''' either ends the program or restarts it for the next image entry.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Form2.Visible Then Exit Sub
        If started Then
            If Not objProcess.HasExited Then Exit Sub
        ElseIf tedit Then
            If Form2.Visible Then Exit Sub
        Else
            ' Nothing was started, so the timer keeps ticking and the window stays open.
            Exit Sub
        End If
        Timer1.Stop()
        If isd64 Then
            ' internal holds the extracted entry's name. When it is empty, there is no entry to
            ' return to, so the program ends.
            If internal = "" Then ending() : End
            restart()
        End If
        ending() : End
    End Sub

    ''' <summary>
    ''' Reads the settings, then opens what the command line names. The window shows only at the end
    ''' (Opacity is 0 in the designer); Shown then starts the emulator in start.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Off Windows VICE's programs have no .exe, which shell2 drops when realsystem is False.
        realsystem = (Environment.OSVersion.Platform = PlatformID.Win32NT)
        ' Every setting is kept as a separate file in the per-user folder "PRG Starter", and the
        ' path ends with a separator so that file names can be appended.
        settings = IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "PRG Starter") & IO.Path.DirectorySeparatorChar
        extname = settings & "ExtTool"
        Try
            My.Computer.FileSystem.CreateDirectory(settings)
            If My.Computer.FileSystem.FileExists(settings & "VicePath") Then vicepath = My.Computer.FileSystem.ReadAllText(settings & "VicePath")
            If My.Computer.FileSystem.FileExists(extname) Then external = My.Computer.FileSystem.ReadAllText(extname)
        Catch
        End Try
        ' nametool runs only when an external tool has been saved.
        If Not external = "" Then nametool()
        Dim args = My.Application.CommandLineArgs
        If args.Count = 0 Then
            print("Open a Commodore file (prg, p00, d64, t64, tap, crt, seq...) with PRG Starter, and it starts it in the VICE emulator of the machine it is made for.")
            print("")
            print("Setup associates the file types with PRG Starter and sets the VICE path.")
            bfocus = 4
        ElseIf args(0) = "installeraHereNu" Then
            Dialog2.ShowDialog()
            ' VICE's programs have no .exe off Windows, so all files are shown there.
            If Not realsystem Then OpenFileDialog1.FilterIndex = 2
            OpenFileDialog1.Title = "Select one of VICE's programs, e.g. x64.exe"
            If OpenFileDialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then
                vicepath = IO.Path.GetDirectoryName(OpenFileDialog1.FileName) & IO.Path.DirectorySeparatorChar
                Try
                    My.Computer.FileSystem.WriteAllText(settings & "VicePath", vicepath, False)
                    print("VICE path set to " & vicepath)
                Catch
                    print("Could not save the VICE path to " & settings)
                End Try
            Else
                print("The VICE path was not changed.")
            End If
        ElseIf args(0) = "checkwebnow" Then
            Try
                My.Computer.FileSystem.WriteAllText(settings & "Live", New Net.WebClient().DownloadString(My.Settings.NewsUrl), False)
            Catch
            End Try
            End
        Else
            openfile(args(0))
        End If
        If realsystem And vicepath = "" Then bfocus = 1
        ' The news that checkwebnow saved: a version, a message, the button's text and its link.
        Try
            Dim lines() As String = IO.File.ReadAllLines(settings & "Live")
            ' Reads at most eleven lines into live(0..10). A missing Live file throws and is
            ' skipped by the Catch.
            For i = 0 To Math.Min(10, lines.Length - 1)
                live(i) = lines(i)
            Next
            ' The news shows only when the title does not contain "V", the saved version and a
            ' space, that is, when the news concerns another version than this one.
            If Not live(0) = "" And InStr(Me.Text, "V" & live(0) & " ") = 0 Then
                print("")
                print(live(1))
                Button8.Text = live(2)
                Button8.Visible = True
            End If
        Catch
        End Try
        fit()
        ' Places the window at the top right of the primary screen's working area, 20 pixels in
        ' from each edge.
        Me.Location = New Point(Screen.PrimaryScreen.WorkingArea.Right - Me.Width - 20, Screen.PrimaryScreen.WorkingArea.Top + 20)
        Me.Opacity = 1
        Timer1.Start()
    End Sub

    ''' <summary>
    ''' Reads the file named on the command line into prg and hands it to the part for its kind.
    ''' </summary>
    Sub openfile(ByVal name As String)
        ofile = name
        ' The name is searched with "/" turned into "\", so that either separator works. Without a
        ' separator, InStrRev gives 0 and sfile is the whole path.
        sfile = Mid(ofile, InStrRev(Replace(ofile, "/", "\"), "\") + 1)
        type = ""
        ' type keeps the dot and is lowercased, for example ".d64". It stays empty when the name
        ' has no dot.
        If InStrRev(sfile, ".") > 0 Then type = LCase(Mid(sfile, InStrRev(sfile, ".")))
        ' The path is quoted so that it survives spaces when it is passed on the emulator command
        ' line.
        file = Chr(34) & ofile & Chr(34)
        Try
            prg = My.Computer.FileSystem.ReadAllBytes(ofile)
        Catch
            print("Could not read " & ofile)
            Exit Sub
        End Try
        Select Case type
            Case ".d64", ".d41", ".d71", ".d81", ".t64"
                ' The image stays in d64 while prg is later replaced by the extracted entry.
                d64 = prg
                isd64 = True
                If Not readimage() Then
                    print("The image " & sfile & " is damaged.")
                    Exit Sub
                End If
                print("Image " & sfile & " holds" & Str(filetable(0)) & " files.")
                If filetable(0) = 0 Then Exit Sub
                Dim args = My.Application.CommandLineArgs
                If args.Count > 1 AndAlso args(1) = "restart" Then
                    ' Back from the emulator: the user picks the next file, or Cancel ends.
                    For i = 2 To args.Count - 1
                        If args(i) = "sorted" Then sorted = " sorted" Else lastclicked = args(i)
                    Next
                    ' Cancel in the picker ends the program.
                    If Not Dialog1.ShowDialog() = Windows.Forms.DialogResult.OK Then End
                    ' Dialog1 has started the chosen file, so Shown does not.
                    start = ""
                Else
                    Dim n As Integer = 1
                    ' The loop counts down, so n ends on the lowest-numbered PRG entry, or stays 1
                    ' when there is none. Entries SEQ, PRG, PRG give n = 2, and a t64 always gives
                    ' 1.
                    For i = filetable(0) To 1 Step -1
                        If type = ".t64" OrElse (d64(filetable(i) + 2) And 7) = 2 Then n = i
                    Next
                    choose(n)
                End If
                Exit Sub
            Case ".tap"
                readtap()
                Exit Sub
            Case ".p00", ".p01", ".p02", ".p03", ".s00", ".s01", ".s02", ".s03"
                ' PC64 file: "C64File", the C64 name at offset 8, the data from offset 26.
                hbp = 27
                If prg.Length > 24 Then print("C64 name: " & cbmname(prg, 8, 16))
        End Select
        analyse()
    End Sub

    ''' <summary>
    ''' Works out what prg holds and sets start to the emulator for it, or tedit for text.
    ''' </summary>
    Sub analyse()
        ' analyse needs both load address bytes at hbp-1 and hbp.
        If prg.Length < hbp + 1 Then
            print("The file is too short to hold a load address.")
            Exit Sub
        End If
        sa = prg(hbp - 1) + prg(hbp) * 256
        ' l counts the two load address bytes as well. A Koala picture of 10001 data bytes
        ' therefore has l = 10003.
        l = prg.Length - hbp + 1
        Label2.Text = l & " bytes"
        Label2.Visible = True
        Button5.Enabled = True
        Button6.Enabled = True
        Button7.Enabled = True
        etool.Enabled = True
        If type = ".crt" Then
            If prg.Length >= 64 Then print("Cartridge: " & cbmname(prg, 32, 32))
            start = "x64.exe " & file
            Exit Sub
        End If
        Dim pic As pictureformat = pictureformat.none
        ' Picture formats are recognised only by their exact load address and length.
        If sa = &H6000 And l = 10003 Then pic = pictureformat.koala
        If sa = &H5C00 And l = 9218 Then pic = pictureformat.doodles
        If sa = &H4000 And l = 10242 Then pic = pictureformat.wigmore
        If sa = &H3B00 And l = 17474 Then pic = pictureformat.fli
        ' An 8K cartridge at $8000 holds "CBM80" at $8004.
        If sa = &H8000 And l <= 8194 And l > 11 Then
            ' 195, 194 and 205 are the shifted-PETSCII codes for C, B and M, followed by ASCII
            ' "80". hbp+5 is the fifth byte after $8000, that is, $8004.
            If prg(hbp + 5) = 195 And prg(hbp + 6) = 194 And prg(hbp + 7) = 205 And prg(hbp + 8) = 56 And prg(hbp + 9) = 48 Then pic = pictureformat.rom
        End If
        If pic = pictureformat.none Then
            If score("minipaint") > 0 Then pic = pictureformat.minipaint
            If score("mfli") > 0 Then pic = pictureformat.mfli
        End If
        If Not pic = pictureformat.none Then
            print("Picture format: " & pic.ToString)
            displaypicture(pic)
            ' Only the ROM and the two Vic formats set start here, so the other pictures are only
            ' displayed.
            If pic = pictureformat.rom Then start = "x64.exe -cart8 " & file
            If pic = pictureformat.minipaint Or pic = pictureformat.mfli Then start = "xvic.exe -memory all " & file
            Exit Sub
        End If
        ' Text is assumed for SEQ files, for SEQ image entries (seq is set by choose), or for data
        ' that is not Basic and is over 90% text. Because of OrElse, basiccheck and petascii run
        ' only when the earlier tests fail.
        If type = ".seq" Or type Like ".s0[0-3]" Or Not seq = -1 OrElse (basiccheck(False) = 3 AndAlso petascii() > 90) Then
            ' This is called again so that pl, pu and procent are filled for the cases that
            ' skipped the test above.
            petascii()
            tedit = 1
            If pu > pl Then tedit = 2
            print("Text (" & procent & "% text characters), shown in the text window.")
            Exit Sub
        End If
        print("Load address:" & Str(sa) & " ($" & Hex(sa) & "), length:" & Str(l) & " bytes")
        explanation = ""
        Dim emu As String
        Select Case sa
            Case 2049
                emu = "x64.exe"
                print("Basic start of the C64")
            Case 4097
                print("Basic start of the unexpanded Vic-20 and of the Plus/4")
                If basicted() OrElse basiccheck(False) = 1 Then
                    emu = "xplus4.exe"
                ElseIf basicvic() Then
                    emu = "xvic.exe -memory none"
                Else
                    ' Stores to the VIC chip ($9000-$900F) against the TED ($FF00-$FF3F) in the
                    ' machine code after the Basic part, then words in the name and the text.
                    Dim v As Integer = regscore(144, hbp + 1 + baslen, 15, 0)
                    Dim t As Integer = regscore(255, hbp + 1 + baslen, 63, 0)
                    explanation = "Stores to the Vic chip:" & Str(v) & ", to the TED:" & Str(t)
                    ' When the stores tie, for example at 0 each, words decide. A name containing
                    ' "vic20" scores 2, since "vic" matches inside it as well.
                    If v = t Then
                        v = score("vic20") + score("vic")
                        t = score("plus4") + score("c16")
                        explanation = "Vic-20 words:" & Str(v) & ", Plus/4 words:" & Str(t)
                    End If
                    ' A tie in words goes to the Vic-20.
                    If t > v Then emu = "xplus4.exe" Else emu = "xvic.exe -memory none"
                End If
            Case 1025
                print("Basic start of the PET and of the Vic-20 with 3K")
                ' Any of basiccheck's PET tests returning 1, or the word "3k", selects a Vic-20
                ' with 3K added.
                If basiccheck(True) = 1 OrElse score("3k") > 0 Then emu = "xvic.exe -memory 0" Else emu = "xpet.exe"
            Case 4609
                emu = "xvic.exe -memory all"
                print("Basic start of the Vic-20 with 8K or more")
            Case 7169
                emu = "x128.exe"
                print("Basic start of the C128")
            Case Else
                ' Machine code: stores to the chips of each machine decide, the C64 when none.
                Dim c64 As Integer = regscore(208, hbp + 1, 46, 0) + regscore(212, hbp + 1, 24, 0)
                Dim v As Integer = regscore(144, hbp + 1, 15, 0)
                Dim t As Integer = regscore(255, hbp + 1, 63, 0)
                Dim p As Integer = regscore(232, hbp + 1, 79, 16)
                explanation = "Machine code. Stores to C64 chips:" & Str(c64) & ", Vic:" & Str(v) & ", TED:" & Str(t) & ", PET:" & Str(p)
                Dim best As Integer = c64
                emu = "x64.exe"
                ' Only a strictly higher count replaces the leader, so ties keep the earlier
                ' machine. With c64=3, v=5 and t=5, the Vic wins.
                If v > best Then best = v : emu = "xvic.exe -memory all"
                If t > best Then best = t : emu = "xplus4.exe"
                If p > best Then best = p : emu = "xpet.exe"
        End Select
        If Not explanation = "" Then print(explanation)
        start = emu & " " & file
        ' With Scroll Lock on, start is cleared so that Dialog5 can let the user choose the
        ' emulator.
        If My.Computer.Keyboard.ScrollLock Then
            print("Scroll Lock is on: manual choice.")
            start = ""
            Dialog5.Label1.Text = "Start with..."
            Dialog5.ShowDialog()
        End If
        If Not start = "" Then print("Starting " & start)
    End Sub

    ''' <summary>
    ''' A Commodore name from n bytes of b at p, up to a 0 or $A0 byte, without trailing spaces.
    ''' </summary>
    Public Function cbmname(ByVal b() As Byte, ByVal p As Integer, ByVal n As Integer) As String
        Dim s As String = ""
        ' Math.Min stops the loop at the array's end when fewer than n bytes remain.
        For i = p To Math.Min(p + n, b.Length) - 1
            If b(i) = 0 Or b(i) = 160 Then Exit For
            ' Shifted letters 193-218 become A-Z. For example, 199, 193, 205, 197 gives "GAME".
            If b(i) >= 193 And b(i) <= 218 Then
                s &= Chr(b(i) - 128)
            ElseIf b(i) >= 32 And b(i) <= 126 Then
                s &= Chr(b(i))
            Else
                s &= "_"
            End If
        Next
        Return RTrim(s)
    End Function

    ''' <summary>
    ''' The name of the image's file n.
    ''' </summary>
    Function entryname(ByVal n As Integer) As String
        ' A t64 entry has its name at offset 16, and a disk directory entry has it at offset 5.
        If type = ".t64" Then Return cbmname(d64, filetable(n) + 16, 16)
        Return cbmname(d64, filetable(n) + 5, 16)
    End Function

    ''' <summary>
    ''' Sectors on track t: 21, 19, 18 and 17 by zone on a 1541, again from track 36 on the second
    ''' side of a 1571, and 40 on every track of a 1581.
    ''' </summary>
    Function sectors(ByVal t As Integer) As Integer
        If type = ".d81" Then Return 40
        ' Tracks 36-70 of a 1571 image repeat the zones of tracks 1-35, so track 53 counts as 18
        ' and has 19 sectors.
        If type = ".d71" And t > 35 Then t -= 35
        If t < 18 Then Return 21
        If t < 25 Then Return 19
        If t < 31 Then Return 18
        Return 17
    End Function

    ''' <summary>
    ''' Where track t, sector s starts in d64, or -1 when it is not on the image.
    ''' </summary>
    Function tspos(ByVal t As Integer, ByVal s As Integer) As Integer
        ' For example, track 18 sector 1 gives (17 * 21 + 1) * 256 = 91648.
        If t < 1 Or s < 0 Or s >= sectors(t) Then Return -1
        Dim p As Integer = s
        For i = 1 To t - 1
            p += sectors(i)
        Next
        p *= 256
        If p + 256 > d64.Length Then Return -1
        Return p
    End Function

    ''' <summary>
    ''' Fills filetable(1 To n) with where each directory entry of the image in d64 stands, and
    ''' filetable(0) with n. False when the directory leaves the image or loops.
    ''' </summary>
    Function readimage() As Boolean
        Dim n As Integer = 0
        If type = ".t64" Then
            ' 64-byte header, the number of entries at 34, then 32-byte entries.
            If d64.Length < 64 Then Return False
            ' The entry count is little-endian at 34-35. Only slots whose first byte is not zero
            ' are counted as used.
            For i = 0 To d64(34) + d64(35) * 256 - 1
                Dim p As Integer = 64 + 32 * i
                ' The scan stops at the image's end or after 296 entries.
                If p + 32 > d64.Length Or n = 296 Then Exit For
                If d64(p) <> 0 Then
                    n += 1
                    filetable(n) = p
                End If
            Next
        Else
            ' The directory is chained from track 18 sector 1 (track 40 sector 3 on a 1581), with
            ' eight 32-byte entries a sector. 296 entries fill 37 sectors; more is a loop.
            Dim t As Integer = 18
            Dim s As Integer = 1
            If type = ".d81" Then t = 40 : s = 3
            Dim sects As Integer = 0
            Do Until t = 0
                Dim p As Integer = tspos(t, s)
                sects += 1
                If p < 0 Or sects > 37 Then Return False
                For k = 0 To 7
                    ' A slot with a zero file type byte at offset 2 is empty.
                    If d64(p + 32 * k + 2) <> 0 Then
                        n += 1
                        filetable(n) = p + 32 * k
                    End If
                Next
                ' The first two bytes of each directory sector link to the next one. Track 0 ends
                ' the chain.
                t = d64(p)
                s = d64(p + 1)
            Loop
        End If
        filetable(0) = n
        Return True
    End Function

    ''' <summary>
    ''' Extracts the image's file n into prg and analyses it, as Load does with a plain file.
    ''' </summary>
    Sub choose(ByVal n As Integer)
        Dim p As Integer = filetable(n)
        Dim data As New List(Of Byte)
        ' Clears the state that the previous entry left, so that analyse and score start fresh.
        start = ""
        tedit = 0
        seq = -1
        ' hbp = 1 because the extracted data begins with its two-byte load address.
        hbp = 1
        searchtext = ""
        If type = ".t64" Then
            ' Start and end address at 2 and 4, the data's offset at 8, the name at 16.
            data.Add(d64(p + 2))
            data.Add(d64(p + 3))
            Dim o As Integer = d64(p + 8) + d64(p + 9) * 256 + d64(p + 10) * 65536
            ' The data length is end address minus start address. Start $0801 and end $1000 with
            ' offset 1024 copy bytes 1024 to 3070, cut off at the image's end.
            Dim en As Integer = o + d64(p + 4) + d64(p + 5) * 256 - d64(p + 2) - d64(p + 3) * 256
            For i = o To Math.Min(en, d64.Length) - 1
                data.Add(d64(i))
            Next
        Else
            ' File type at 2 (1 is SEQ), the first track and sector at 3 and 4, the name at 5.
            If (d64(p + 2) And 7) = 1 Then seq = n
            Dim t As Integer = d64(p + 3)
            Dim s As Integer = d64(p + 4)
            Dim sects As Integer = 0
            Do Until t = 0
                Dim q As Integer = tspos(t, s)
                sects += 1
                ' A chain with more sectors than the image holds must loop. prg is then left
                ' unchanged and analyse does not run.
                If q < 0 Or sects > d64.Length / 256 Then
                    print("The chain of " & entryname(n) & " leaves the image or loops: the image is damaged.")
                    Exit Sub
                End If
                ' The last sector holds a 0 and the position of its last byte.
                Dim last As Integer = 255
                If d64(q) = 0 Then last = d64(q + 1)
                ' A full sector gives bytes 2-255. A last sector with 0, 65 gives bytes 2-65,
                ' which is 64 bytes.
                For i = q + 2 To q + last
                    data.Add(d64(i))
                Next
                t = d64(q)
                s = d64(q + 1)
            Loop
        End If
        prg = data.ToArray()
        d64file = entryname(n)
        internal = d64file
        lastclicked = CStr(n)
        file = Chr(34) & ofile & Chr(34)
        ' For entries after the first, the emulator is given "image:name" so that it starts that
        ' entry. Entry 1 is passed as the bare image.
        If n > 1 Then file = Chr(34) & ofile & ":" & internal & Chr(34)
        print("File " & n & " of" & Str(filetable(0)) & ": " & d64file)
        ' The button is enabled only when the image holds more than one entry to choose from.
        Button2.Enabled = filetable(0) > 1
        analyse()
    End Sub
End Class
