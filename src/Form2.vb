''' <summary>
''' Shows a filtered text view of the byte buffer Module1.prg in RichTextBox1 and offers tools to
''' reshape that text. Loading is done by ladda in timed slices driven by Timer1. The shared flag
''' first tells ladda whether to start a fresh pass, and all seven buttons stay disabled until the
''' pass ends. The buttons then filter the text into word lists, swap or lower its case, join its
''' lines, save it to a .txt file, or reload it from prg.
''' </summary>
Public Class Form2
    ''' <summary>
    ''' True means the next ladda call resets its position and run. ladda clears it after the first
    ''' slice.
    ''' </summary>
    Shared first As Boolean

    Private Sub Form2_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Buttons stay off while ladda appends text, and ladda turns them back on when it reaches
        ' the end.
        enablebuttons(False)
        first = True
        ladda()
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        alpha(False)
    End Sub

    ''' <summary>
    ''' Rebuilds the text as one kept run per line. A run is letters, with . ? ! or ' allowed right
    ''' after a letter, and with spaces allowed too when locase is False. For example, "Hello, xyz"
    ''' gives "Hello" and "xyz" on two lines.
    ''' </summary>
    Sub alpha(ByVal locase As Boolean)
        Dim s As String = RichTextBox1.Text
        Dim result As String = ""
        Dim ny As String = ""
        Dim z As String
        Dim teck As String = ""
        Dim a As Integer = 0
        ' This local hides the shared field. Here it means the previous character was a letter.
        Dim first As Boolean = False
        Dim found As Boolean
        For i = 1 To s.Length
            teck = Mid(s, i, 1)
            z = teck.ToLower()
            a = Asc(z)
            ' After lowering, codes 97–122 are a to z, so both cases pass this test.
            If (a > 96 And a < 123) Then
                ny = ny + teck
                first = True
            ElseIf z = "å" Or z = "ä" Or z = "ö" Then
                ny = ny + teck
                first = True
            ElseIf (z = "." Or z = "?" Or z = "!" Or z = "'") And first Then
                ny = ny + teck
                first = False
            ElseIf z = " " And Not locase And first Then
                ny = ny + teck
                first = False
            Else
                first = False
                ' Runs shorter than 3 characters are dropped.
                If (ny.Length < 3) Then
                    ny = ""
                Else
                    found = False
                    ' A run is rejected when any character appears three times in a row, so "aaab"
                    ' is dropped.
                    For j = 0 To ny.Length - 3
                        If (ny.Chars(j) = ny.Chars(j + 1) And ny.Chars(j) = ny.Chars(j + 2)) Then
                            found = True
                            Exit For
                        End If
                    Next
                    ' In lowercase mode, any run containing an uppercase letter is dropped.
                    If locase AndAlso ny <> ny.ToLower() Then found = True
                    If found = False Then result = result + ny + vbLf
                    ny = ""
                End If
            End If
        Next

        ' The last run is never ended by an Else branch, so it gets the same tests here, with the
        ' length test in the If below.
        found = False
        For j = 0 To ny.Length - 3
            If (ny.Chars(j) = ny.Chars(j + 1) And ny.Chars(j) = ny.Chars(j + 2)) Then
                found = True
                Exit For
            End If
        Next
        If locase AndAlso ny <> ny.ToLower() Then found = True

        If found = False AndAlso ny.Length >= 3 Then
            RichTextBox1.Text = result + ny
        Else
            RichTextBox1.Text = result
        End If
        RichTextBox1.Select(0, 0)
        RichTextBox1.ScrollToCaret()
        RichTextBox1.Focus()

    End Sub

    ''' <summary>
    ''' Puts lowercase letters (a–z, å ä ö) in upper case and every other character in lower case.
    ''' The result is built in 1000-character chunks so each concatenation stays short.
    ''' </summary>
    Sub switch()
        Dim o As String = RichTextBox1.Text
        Dim u As String = ""
        Dim up As String = ""
        Dim teck As String = ""
        For i = 1 To o.Length
            teck = Mid(o, i, 1)
            If (Asc(teck) > 96 And Asc(teck) < 123) Or teck = "ö" Or teck = "å" Or teck = "ä" Then
                u = u + teck.ToUpper
            Else
                u = u + teck.ToLower
            End If
            If u.Length > 1000 Then
                up = up + u
                u = ""
            End If
        Next
        RichTextBox1.Text = up + u
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        RichTextBox1.Text = RichTextBox1.Text.ToLower()
        RichTextBox1.Focus()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        switch()
        RichTextBox1.Focus()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        Dim fil As String
        SaveFileDialog1.Filter = "Text (*.txt)|*.txt|All files (*.*)|*.*"
        SaveFileDialog1.FileName = ""
        If SaveFileDialog1.ShowDialog = DialogResult.OK Then
            fil = SaveFileDialog1.FileName
            ' Adds ".txt" unless the name already ends with it, whatever the filter chosen.
            If Not (Strings.Right(fil.ToLower(), 4) = ".txt") Then
                fil += ".txt"
            End If
            Try
                ' Passing False overwrites an existing file instead of appending to it.
                My.Computer.FileSystem.WriteAllText(fil, RichTextBox1.Text, False)
            Catch ex As Exception
                MsgBox("Could not save:" + vbLf + fil)
            End Try
        End If
        RichTextBox1.Focus()
    End Sub

    ''' <summary>
    ''' Converts bytes from prg into text in slices of about 70 ms, then lets Timer1 call again
    ''' after 15 ms so the form stays responsive. start, h, the unfinished run z and the last byte
    ''' b2 are Static, so each call carries on where the previous one stopped.
    ''' </summary>
    Sub ladda()
        Static start As Integer
        Static z As String
        Static b2 As Integer
        Dim nextstep As String
        Dim i As Integer
        Timer1.Stop()
        If first Then
            ' hbp is used as a 1-based position, so 1 maps to prg index 0.
            start = Module1.hbp - 1
            z = ""
            ' -1 means no previous byte, so a leading 10 still gives a line break.
            b2 = -1
        End If
        ' h is set only on the first call for this form, so a reload through Button7 reuses the
        ' same end. The end is capped at 500000 bytes.
        Static h As Integer = -1
        If h = -1 Then
            h = Module1.prg.Length
            If h > 500000 Then h = 500000
        End If
        Dim s As String = ""
        nextstep = ""
        Dim sw As New Stopwatch
        sw.Start()
        Do
            i = Module1.prg(start)
            nextstep = Chr(i)
            ' Bytes 65–90 become lowercase letters, bytes 97–122 uppercase, and bytes 193–218
            ' uppercase after subtracting 128.
            If i > 64 And i < 91 Then
                z = z + Chr(i + 32)
            ElseIf i > 31 And i < 65 Then
                z = z + Chr(i)
            ElseIf i > 192 And i < 219 Then
                z = z + Chr(i - 128)
            ElseIf i > 96 And i < 123 Then
                z = z + Chr(i - 32)
            ElseIf i = 13 Then
                z = z + vbLf
            ElseIf i = 10 Then
                ' A 13 followed by a 10 gives a single line break.
                If b2 <> 13 Then z = z + vbLf
            ElseIf i = 91 Then
                z = z + "ä"
            ElseIf i = 92 Then
                z = z + "ö"
            ElseIf i = 93 Then
                z = z + "å"
            ElseIf i = 219 Then
                z = z + "Ä"
            ElseIf i = 220 Then
                z = z + "Ö"
            ElseIf i = 221 Then
                z = z + "Å"
            ElseIf nextstep = "å" Or nextstep = "ä" Or nextstep = "ö" Then
                z = z + nextstep.ToUpper()
            ElseIf nextstep = "Å" Or nextstep = "Ä" Or nextstep = "Ö" Then
                z = z + nextstep.ToLower()
            ElseIf i = 29 Then
                z = z + " "
            Else
                ' Any other byte ends the run. Runs under 4 characters are dropped, so bytes 72 73
                ' 0 give nothing, while 72 69 76 76 79 0 add "hello" and a line feed.
                If z.Length < 4 Then
                    z = ""
                Else
                    s = s + z
                    If i <> 10 And i <> 13 Then s = s + vbLf
                    z = ""
                End If
            End If
            start = start + 1
            b2 = i
            ' The run still in z at the end is kept whatever its length.
            If start = h Then
                Timer1.Stop()
                s = s + z
                RichTextBox1.Text = RichTextBox1.Text + s
                ' When tedit is 2, the case of the whole text is swapped once loading ends.
                If Module1.tedit = 2 Then switch()
                enablebuttons(True)
                RichTextBox1.Select(0, 0)
                RichTextBox1.ScrollToCaret()
                RichTextBox1.Focus()
                Return ' klart
            End If
        Loop Until sw.ElapsedMilliseconds > 70

        ' The unfinished run stays in z for the next slice.
        RichTextBox1.Text = RichTextBox1.Text + s
        ' The view is scrolled to the top only after the first slice, so later slices do not move
        ' it.
        If first Then ' bara första gången
            first = False
            RichTextBox1.Select(0, 0)
            RichTextBox1.ScrollToCaret()
            RichTextBox1.Focus()
        End If
        ' Timer1 was stopped on entry to prevent a re-entrant tick, and it is restarted only when
        ' more bytes remain.
        Timer1.Start()
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ladda()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim ny As String
        Dim i As Integer
        ny = RichTextBox1.Text
        ' Each line feed is overwritten in place with a space, and the search resumes from that
        ' position.
        i = InStr(ny, vbLf)
        Do While i <> 0 ' hela texten i en sträng
            Mid(ny, i) = " "
            i = InStr(i, ny, vbLf)
        Loop

        i = InStr(ny, "  ")
        Do While Not i = 0
            ' Keeps the text through the first space of the pair and drops the second. The search
            ' restarts at i, so "a   b" becomes "a  b" and then "a b".
            ny = Strings.Left(ny, i) + Strings.Right(ny, ny.Length - i - 1)
            i = InStr(i, ny, "  ")
        Loop

        RichTextBox1.Text = ny
        RichTextBox1.Select(0, 0)
        RichTextBox1.ScrollToCaret()
        RichTextBox1.Focus()
    End Sub

    Sub enablebuttons(ByVal opt As Boolean)
        Button1.Enabled = opt
        Button2.Enabled = opt
        Button3.Enabled = opt
        Button4.Enabled = opt
        Button5.Enabled = opt
        Button6.Enabled = opt
        Button7.Enabled = opt
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        alpha(True)
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        enablebuttons(False)
        RichTextBox1.Text = ""
        ' Setting first makes ladda start again from hbp and clear its pending run.
        first = True
        ladda()
    End Sub
End Class
