Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Percentage of bytes from hbp-1 on (capped at offset 60000) that look like text, e.g. 300
    ''' text and 100 other bytes give 75.
    ''' </summary>
    Public Function petascii() As Single
        Dim ascii, a As Integer
        Dim b As Byte
        a = 0
        b = 0

        Dim c, d As Integer

        d = prg.Length - 1
        If d > 60000 Then d = 60000
        pl = 0
        pu = 0
        For c = hbp - 1 To d
            b = prg(c)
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
    Public Function intebokstav(ByVal b As String) As Boolean
        b = b.ToLower
        If (Asc(b) >= 97) And (Asc(b) <= 122) Then
            intebokstav = False
        Else
            intebokstav = True
        End If
    End Function
    Public Function regscore(ByVal reg As Byte, ByVal start As Integer, ByVal limit As Byte, ByVal limitstart As Byte) As Integer
        Dim x As Integer
        ' Opcodes 140, 141 and 142 are 6502 STY, STA and STX absolute, so this counts stores to
        ' page reg, with the low byte in limitstart..limit.
        x = score2(140, reg, start, limit, limitstart) + score2(141, reg, start, limit, limitstart) + score2(142, reg, start, limit, limitstart)
        regscore = x
    End Function
    Public Function score2(ByVal a As Byte, ByVal b As Byte, ByVal start As Integer, ByVal limit As Byte, ByVal limitstart As Byte) As Integer
        Dim result As Integer
        result = 0
        Static d As Integer
        ' Stops at Length-4 so that d+2 stays in range.
        For d = start To (prg.Length - 4)
            If (prg(d) = a) Then
                If ((prg(d + 2) = b) And (prg(d + 1) <= limit) And (prg(d + 1) >= limitstart)) Then
                    result = result + 1
                End If
            End If
        Next
        score2 = result
    End Function
    Public Function basicvic() As Boolean
        Dim c As Integer
        baslen = 0
        For c = hbp + 1 To prg.Length - 6
            If prg(c) = 0 Then
                If prg(c + 1) = 0 And prg(c + 2) = 0 Then
                    ' Three zero bytes are the last line end plus a null link, so the length runs
                    ' up to the link.
                    baslen = c + 2 - (hbp + 1)
                    GoTo nad
                End If
            ElseIf prg(c) = 51 And (prg(c - 1) < 48 Or prg(c - 1) > 57) Then ' access to the screen
                If prg(c + 1) = 54 Then
                    If prg(c + 2) = 56 Then
                        If prg(c + 3) = 54 Then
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
        baslen = prg.Length - (hbp + 1)
nad:    basicvic = False
    End Function
    Public Function basicted() As Boolean
        Dim k, d, a, b, c As Integer
        basicted = False
        For k = hbp + 1 To prg.Length - 6
            If prg(k) = 0 Then
                If prg(k + 1) = 0 And prg(k + 2) = 0 Then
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
                    d = 100 * a + 10 * b + c
                    If d >= 280 And d <= 311 Then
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
    Public Function score(ByVal ord As String) As Integer
        Dim b, c As Integer
        score = 0
        b = 0
        c = 0
        ord = ord.ToLower
        ' Built once and cached: file name, disk image name and up to 4096 program bytes,
        ' lowercased and padded with two spaces so that the neighbours at b-1 and past the word
        ' always exist.
        If file3 = "" Then
            file3 = sfile + " "
            If isd64 Then file3 &= d64file + " "
            Dim d As Integer
            d = prg.Length - 1
            If d > 4096 Then d = 4096
            For c = hbp + 1 To d
                file3 = file3 & Chr(prg(c))
            Next
            file3 = "  " & file3.ToLower & "  "
        End If
        b = InStr(file3, ord)
        Do Until b = 0
            If intebokstav(Mid(file3, b + ord.Length, 1)) Then
                ' "3k" counts only when not preceded by a digit; other words count only when not
                ' preceded by a letter.
                If ord <> "3k" Then
                    If intebokstav(Mid(file3, b - 1, 1)) Then score = score + 1
                ElseIf Asc(Mid(file3, b - 1, 1)) < 48 Or Asc(Mid(file3, b - 1, 1)) > 57 Then
                    score = score + 1
                End If
            End If
            b = InStr(b + 1, file3, ord)
        Loop
    End Function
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
            ' The first two bytes of each line are a little-endian link pointer; a link below the
            ' load address means this is not a BASIC listing, so 3 is returned.
            If prg(pos + 1) * 256 + prg(pos) < sa Then Return 3
            ' Skips the link and the two-byte line number to reach the first token.
            pos = pos + 4
            linestart = pos
            If pos >= last Then Return 3
            quote = False
            active = True
            Do
                tok = prg(pos)
                ' Tokens 143 (REM) and 131 (DATA) stop token checks for the rest of the line,
                ' since text after them is not tokenised.
                If tok = 143 Or tok = 131 Then active = False
                If active Then
                    If tok = 34 Then quote = Not quote
                    If Not quote Then
                        If tok = 158 Then
                            sysfound = True
                            If pet Then
                                If prg(pos + 1) = 49 And prg(pos + 2) = 48 And prg(pos + 3) = 51 And prg(pos + 4) = 55 And (prg(pos + 5) < 48 Or prg(pos + 5) > 57) Then
                                    explanation = "Sys 1037 found. Assuming packed vic program."
                                    Return 1
                                End If
                            End If
                        End If
                        ' Tokens above 203 are beyond BASIC V2; 255 (pi) is still V2 and is
                        ' excluded.
                        If tok > 203 Then
                            If Not pet And tok < 255 Then
                                explanation = "Basic commands above Basic V2 found."
                                Return 1
                            End If
                        End If
                    ElseIf pet Then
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
            ' A line longer than 81 bytes cannot be typed in on this machine.
            If pet AndAlso pos - linestart > 81 Then
                explanation = "Line longer than 81. Length:" & Str(pos - linestart)
                Return 1
            End If
            ' Two zero bytes after the end-of-line zero mark the end of the program. Returns: 0 if
            ' that is the file's last byte, the end offset if a SYS was seen, otherwise 2.
            If prg(pos) = 0 And prg(pos + 1) = 0 Then
                If pos + 1 = prg.Length - 1 Then Return 0
                If sysfound Then Return pos
                Return 2
            End If
        Loop
    End Function
    Public Sub print(ByRef a As String)
        RichTextBox1.AppendText(a & vbLf)
        ' Counts shown lines at 68 characters each, e.g. 150 characters count as 3.
        rader = rader + 1 + Int(a.Length / 68)
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Form2.Visible Then Exit Sub
        If started Then
            ' Waits until the started emulator has exited.
            If Not objProcess.HasExited Then Exit Sub
        ElseIf tedit Then
            If Form2.Visible Then Exit Sub
        Else
            Exit Sub
        End If
        Timer1.Stop()
        If isd64 Then
            ' A disk image with an internal name restarts; otherwise the program ends.
            If internal = "" Then ending() : End
            restart()
        End If
        ending() : End
    End Sub
End Class
