' Event handlers and helpers for the launcher's main form. They take the loaded file's state from
' shared form fields (type, sfile, prg, hbp, tempfile, internal) and send it to an emulator
' executable in vicepath, to a user-chosen external tool, to a save dialog or to the text output.
' shell2 is the central path: it splits a command such as "x64.exe game.prg", adds options and
' starts the process. Handlers that open modal dialogs first stop the st toggle through unstick,
' then call it again afterwards, so Timer1 is paused while the dialog is open.
Imports System.IO

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Formats passed to gettempfile; this file only ever passes none.
    ''' </summary>
    Enum pictureformat
        none
        minipaint
        koala
        doodles
        wigmore
        rom
        fli
        mfli
    End Enum
    ''' <summary>
    ''' Window height is 120 pixels plus 13 per row counted in rader, so 10 rows give 250. It is
    ''' called after shell2 prints, so new lines stay visible.
    ''' </summary>
    Public Sub fit()
        Me.Height = 120 + rader * 13
    End Sub
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' If st is not "O", Timer1 is running. It is stopped here, and clickedOnce records that it
        ' must be restarted if the user backs out.
        Dim clickedOnce As Boolean = False
        If Not st.Text = "O" Then
            unstick()
            clickedOnce = True
        End If
        Dim response As Integer
        response = MessageBox.Show("This will associate the file types of your choice and set the VICE path." & vbLf & vbLf & "You are running from " & Application.ExecutablePath & vbLf & vbLf & "Is this where you plan to keep the PRG Starter Executable?", "PRG Starter", MessageBoxButtons.YesNo, MessageBoxIcon.None)
        ' The Yes branch is intentionally empty and falls through to the setup launch. A YesNo box
        ' can return nothing else.
        If response = vbYes Then
        ElseIf response = vbNo Then
            MsgBox("Then move the program where you want it and then restart the setup from there.")
            If clickedOnce Then unstick()
            Exit Sub
        End If
        ' ending() runs before the elevated copy starts, because End below leaves no chance to
        ' call it later.
        ending()
        Dim setup As New ProcessStartInfo
        setup.UseShellExecute = True
        setup.WorkingDirectory = Environment.CurrentDirectory
        setup.FileName = Application.ExecutablePath
        ' The "runas" verb with UseShellExecute asks Windows to start the copy elevated. If that
        ' is refused, Process.Start throws and the catch reports the cancel.
        setup.Verb = "runas"
        setup.Arguments = "installeraHereNu"
        Try
            ' On success, End stops this instance at once, so only the elevated copy with the
            ' installer argument keeps running.
            Process.Start(setup)
            End
        Catch
            MsgBox("Setup cancelled.")
        End Try
    End Sub

    Public Sub shell2(ByVal detta As String) 'splits a call to cbm.exe etc like "c64.exe filename"
        Dim first As String = ""
        Dim second As String = ""
        ' With three command-line arguments and a tap file, VICE is not started again. Only a note
        ' is printed.
        If My.Application.CommandLineArgs.Count = 3 And type = ".tap" Then
            print("")
            print("(Not starting VICE with tap again)")
            fit()
            Exit Sub
        Else
            'where does the name of the execute file end and the name of the file loaded begin?
            ' InStr gives the 1-based start of ".exe ", so adding 3 keeps the name up to "exe".
            ' For "x64.exe game.prg" it returns 4, first becomes "x64.exe" and second becomes the
            ' remaining 8 characters, "game.prg".
            first = Strings.Left(detta, InStr(detta.ToLower(), ".exe ") + 3)
            ' The remainder after the separating space is the argument string. If ".exe " is
            ' absent, InStr gives 0, first becomes the first three characters and second the text
            ' after the fourth.
            second = Strings.Right(detta, detta.Length - first.Length - 1)
            If Not realsystem Then
                ' Outside realsystem, the last four characters are cut off, so "x64.exe" becomes
                ' "x64".
                first = Strings.Left(first, first.Length - 4)
            Else
                If first = "xplus4.exe" Then
                    ' vicepath is joined directly to the file name, so it must already end with a
                    ' path separator.
                    If My.Computer.FileSystem.FileExists(vicepath & "Yape.exe") Then
                        first = "Yape.exe"
                        print("")
                        print("Found Yape.exe in VICE folder.")
                    End If
                End If
            End If
            If tempfile = "" Then ' skip stuff if we load from tapfile
                ' Text between the first "{" and the next "}" in sfile is put in front of the
                ' arguments. For "game{-ntsc}.prg", point1 is 6 and point2 is 12, so Mid takes 5
                ' characters, "-ntsc". A missing "}" makes point2 1, and the step is skipped.
                Dim point1 As Integer = InStr(sfile, "{") + 1
                If point1 > 1 Then
                    Dim point2 As Integer = InStr(point1, sfile, "}") + 1
                    If point2 > 1 Then
                        second = Mid(sfile, point1, point2 - point1 - 1) & " " & second
                    End If
                End If
            End If
            If Not first = "Yape.exe" Then
                ' Disk image types choose the matching drive 8 model, placed in front of the other
                ' arguments.
                If type = ".d81" Then
                    second = "-drive8type 1581 " & second
                End If
                If type = ".d71" Then
                    second = "-drive8type 1571 " & second
                End If
                If type = ".d64" Or type = ".d41" Then
                    second = "-drive8type 1541 " & second
                End If
            Else
                If Not internal = "" Then
                    lastclicked = ""
                    sorted = ""
                    ' For Yape, the current entry is written to a temp file, and its quoted full
                    ' path replaces the whole argument string.
                    If gettempfile(pictureformat.none) Then
                        second = Chr(34) & Path.GetFullPath(tempfile) & Chr(34) 'Yape is only able to handle prg files
                        print("Created temporary file for Yape")
                    Else
                        MsgBox("Error: Could not create a temporary file")
                        Exit Sub
                    End If
                End If
            End If
        End If
        fit()
        Try
            ' Only the first launch is kept in objProcess; later launches start untracked
            ' processes.
            If started Then
                Process.Start(vicepath & first, second)
            Else
                objProcess = New Process()
                objProcess.StartInfo.FileName = vicepath & first
                objProcess.StartInfo.Arguments = second
                objProcess.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                objProcess.Start()
                started = True
            End If
        Catch
            MsgBox("Could not execute: " & vicepath & first & " " & second)
        End Try
    End Sub

    Private Sub Form1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        If bfocus = 4 Then
            Button4.Focus()
        ElseIf bfocus = 1 Then
            Button1.Focus()
        Else
            Button3.Focus()
        End If
        If Not start = "" Then
            shell2(start)
        End If
        If tedit Then
            Form2.Show()
        End If
        If My.Application.CommandLineArgs.Count > 0 Then
            If My.Application.CommandLineArgs.Item(0) = "installeraHereNu" Then
                If My.Computer.Keyboard.ScrollLock Then MsgBox("WARNING! Your Scroll-Lock key is turned ON. This is the manual override key in PRG Starter. Please turn it off for normal operation!")
            End If
        End If
        ' This runs at most once per day of the year. Live2 keeps the last day number, and an
        ' unreadable file leaves lastday empty, which triggers the check.
        If realsystem And Not settings = "" Then
            Dim lastday As String = ""
            Try
                lastday = My.Computer.FileSystem.ReadAllText(settings & "Live2")
            Catch
            End Try
            Try
                ' Today's day number is written before the comparison below, so later starts on
                ' the same day match it and skip the check.
                My.Computer.FileSystem.WriteAllText(settings & "Live2", My.Computer.Clock.LocalTime.DayOfYear.ToString, False)
            Catch

            End Try
            If Not lastday = My.Computer.Clock.LocalTime.DayOfYear.ToString Then
                ' The check runs in a separate copy of this program started with "checkwebnow". A
                ' failed start is ignored.
                Dim check As New ProcessStartInfo With {
                        .UseShellExecute = True,
                        .WorkingDirectory = Environment.CurrentDirectory,
                        .FileName = Application.ExecutablePath,
                        .Arguments = "checkwebnow"
                    }
                Try
                    Process.Start(check)
                Catch
                End Try
            End If
        End If
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        If Not tappos = 0 Then
            ' Restarts the program with the original first argument quoted, plus the tape
            ' position. Str gives a leading space for positive numbers, so two spaces follow
            ' "tappos". At least one command-line argument must exist here.
            Dim reload As New ProcessStartInfo With {
                .UseShellExecute = True,
                .WorkingDirectory = Environment.CurrentDirectory,
                .FileName = Application.ExecutablePath,
                .Arguments = Chr(34) & My.Application.CommandLineArgs.Item(0) & Chr(34) & " tappos " & Str(tappos)
             }
            Try
                Process.Start(reload)
            Catch
                Exit Sub
            End Try
            ' ending() runs only after the new copy has started; if the start fails, this instance
            ' stays open.
            ending()
            End
        Else
            Dim clickedOnce As Boolean = False
            If Not st.Text = "O" Then
                unstick()
                clickedOnce = True
            End If
            Dialog1.ShowDialog()
            If clickedOnce Then unstick()
        End If
    End Sub
    Private Sub Form1_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' On a normal close, ending() runs here. The paths that use End call it themselves.
        ending()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Try
            Process.Start("http://www.software-home.example/software/prgstarter/")
        Catch
        End Try
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Try
            Process.Start("http://www.software-home.example/software/prgstarter/thanks.html")
        Catch
        End Try
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Form2.Show()
        Form2.BringToFront()
    End Sub
    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        ' SEQ is offered as the first filter when the file is sequential; otherwise PRG comes
        ' first.
        If type = ".seq" Or Not seq = -1 Then
            Form2.SaveFileDialog1.Filter = "SEQ (*.seq)|*.seq|PRG (*.prg)|*.prg|All files (*.*)|*.*"
        Else
            Form2.SaveFileDialog1.Filter = "PRG (*.prg)|*.prg|SEQ (*.seq)|*.seq|All files (*.*)|*.*"
        End If
        Dim tmp As String
        If isd64 Then
            tmp = d64file
        Else
            tmp = sfile
        End If
        If tmp.Length > 4 Then
            ' A three-letter extension is cut off. For "game.prg" (length 8), character 5 is ".",
            ' leaving "game".
            If Mid(tmp, tmp.Length - 3, 1) = "." Then tmp = Strings.Left(tmp, tmp.Length - 4)
        End If
        Dim lit As Integer
        Dim q As Integer
        For q = 1 To tmp.Length
            lit = Asc(Mid(tmp, q, 1))
            If lit < 32 Or lit > 126 Then
                ' The Mid$ statement overwrites one character, so any byte outside printable ASCII
                ' 32 to 126 becomes "_" and the length is unchanged.
                Mid$(tmp, q) = "_"
            End If
        Next
        Form2.SaveFileDialog1.FileName = tmp
        If Form2.SaveFileDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' The array holds prg.Length - hbp + 1 bytes, matching the copy from index hbp - 1 to
            ' the end. With hbp 1 the whole of prg is saved; with hbp 3 the first two bytes are
            ' skipped.
            Dim prgtmp(prg.Length - hbp) As Byte
            For q = hbp - 1 To prg.Length - 1
                prgtmp(q - hbp + 1) = prg(q)
            Next q
            Try
                My.Computer.FileSystem.WriteAllBytes(Form2.SaveFileDialog1.FileName, prgtmp, False)
            Catch ex As Exception
                MsgBox("Could not save:" & vbLf & Form2.SaveFileDialog1.FileName)
            End Try
        End If
    End Sub
    ''' <summary>
    ''' "O" means Timer1 is stopped, and "--|" means it is running. Each call flips between the two,
    ''' so callers pair their calls to restore the earlier state.
    ''' </summary>
    Public Sub unstick()
        If st.Text = "O" Then
            st.Text = "--|"
            Timer1.Start()
        Else
            Timer1.Stop()
            st.Text = "O"
        End If
    End Sub
    Private Sub st_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles st.Click
        unstick()
    End Sub
    Private Sub etool_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles etool.Click
        If external = "" Then
            setupetool()
            Exit Sub
        End If

        Dim clickedOnce As Boolean = False
        Dim onefile As String = Path.GetFullPath(ofile)
        ' A plain single file is passed as is. Disk images, files with a header offset (hbp > 1)
        ' and extractable tap entries ask Dialog4 how to pass the entry.
        If isd64 Or hbp > 1 Or (type = ".tap" And Button6.Enabled) Then ' otherwise its a single file with correct name and extension
            If Not st.Text = "O" Then
                unstick()
                clickedOnce = True
            End If
            Dialog4.ShowDialog()
            ' extres 1 sends a temp copy, 2 keeps the original path, and 3 appends ":" and the
            ' internal name. Any other value cancels.
            If extres = 1 Then 'tmp file
                If gettempfile(pictureformat.none) Then
                    onefile = Path.GetFullPath(tempfile)
                Else
                    MsgBox("Error: Could not create a temporary file")
                    Exit Sub
                End If
            ElseIf extres = 2 Then
            ElseIf extres = 3 Then
                onefile = onefile & ":" & internal
            Else
                If clickedOnce Then unstick()
                Exit Sub
            End If
        End If
        onefile = Chr(34) & onefile & Chr(34)
        Try
            Dim setup As New ProcessStartInfo
            setup.UseShellExecute = True
            ' The tool starts in its own folder, with the file path quoted so spaces survive.
            setup.WorkingDirectory = Path.GetDirectoryName(external)
            setup.FileName = external
            setup.Arguments = onefile
            Process.Start(setup)
        Catch ex As Exception
            MsgBox("Error: Could not execute: " & external & " " & onefile)
        End Try
        If extres = 1 And clickedOnce Then unstick()
    End Sub
    Private Sub Label1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label1.Click
        setupetool()
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click
        ' The Static flag lasts for the whole run, so the byte list is printed only once.
        Static clicked As Boolean = False
        If clicked Then Exit Sub
        clicked = True
        Dim lit As Integer
        print("")
        print("Byte list:")
        ' Not applies only to the first comparison, so the address note appears when the type is
        ' not .seq and seq is -1.
        If Not type = ".seq" And seq = -1 Then
            print("First two numbers is the address.")
            print("")
        End If
        Dim bytestoshow As Integer = prg.Length - 1
        ' Indexes stop at 102399, which caps the output at 102400 bytes, the 100 KB in the note.
        If bytestoshow > 102399 Then
            bytestoshow = 102399
            print("NOTE: Only displaying first 100kb.")
            print("")
        End If
        lit = 0
        Dim bts As String
        bts = ""
        Dim q As Integer
        For q = hbp - 1 To bytestoshow
            bts = bts & Str(prg(q)) & ","
            lit = lit + 1
            ' Values are collected in chunks of 1024. Each chunk is appended in one call and
            ' followed by " _" and a blank line. Str gives each number a leading space.
            If lit = 1024 Then
                RichTextBox1.AppendText(bts)
                print(" _")
                print("")
                bts = ""
                lit = 0
            End If
        Next

        RichTextBox1.AppendText(bts)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim clickedOnce As Boolean = False
        If Not st.Text = "O" Then
            unstick()
            clickedOnce = True
        End If
        ' start is cleared so that afterwards it is non-empty only if Dialog5 picked a command.
        start = ""
        Dialog5.Label1.Text = "Start with..."
        If type = ".tap" Then
            ' type is blanked while Dialog5 is open, so the dialog does not see a tap, and
            ' restored before shell2 runs its own tap check.
            type = ""
            Dialog5.ShowDialog()
            type = ".tap"
        Else
            Dialog5.ShowDialog()
        End If
        If Not start = "" Then shell2(start)
        ' The timer is restarted only when nothing was launched.
        If (clickedOnce And start = "") Then unstick()
    End Sub

    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Try
            ' Opens the fourth entry of live through the shell; errors are ignored.
            Process.Start(live(3))
        Catch
        End Try
    End Sub

    Private Sub RichTextBox1_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkClickedEventArgs) Handles RichTextBox1.LinkClicked
        ' The clicked link text is opened through the shell.
        Process.Start(e.LinkText)
    End Sub

End Class
