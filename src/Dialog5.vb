''' <summary>
''' Lets the user choose which emulator executable, and for xvic which memory setting, should open
''' the current file, then stores the resulting command line in the shared `start` variable and
''' closes the dialog. Every button handler builds that command from its executable and flags, the
''' optional flag from baspos, and the `file` value. On load, a ".tap" type with three command-line
''' arguments skips the choice entirely.
''' </summary>
Public Class Dialog5
    Public Function baspos() As String
        ' The flag keeps its trailing space so the file name stays separate. When checked, Button5
        ' yields "x64.exe -basicload " followed by the file.
        If CheckBox1.Checked = True Then baspos = "-basicload " Else baspos = ""
    End Function
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        start = "xpet.exe " & baspos() & file
        Me.Close()
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The three xvic buttons differ only in the value passed to -memory: none, 0 or all.
        start = "xvic.exe -memory none " & baspos() & file
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        start = "xvic.exe -memory 0 " & baspos() & file
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        start = "xvic.exe -memory all " & baspos() & file
        Me.Close()
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        start = "x64.exe " & baspos() & file
        Me.Close()
    End Sub

    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        start = "xplus4.exe " & baspos() & file
        Me.Close()
    End Sub

    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        start = "x128.exe " & baspos() & file
        Me.Close()
    End Sub
    Public Sub shade()
        ' Gives all seven launch buttons the same background colour.
        Button6.BackColor = Color.LightSteelBlue
        Button7.BackColor = Color.LightSteelBlue
        Button1.BackColor = Color.LightSteelBlue
        Button2.BackColor = Color.LightSteelBlue
        Button3.BackColor = Color.LightSteelBlue
        Button4.BackColor = Color.LightSteelBlue
        Button5.BackColor = Color.LightSteelBlue
    End Sub

    Private Sub Dialog5_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Here `start` is set to a single space rather than a command.
        If My.Application.CommandLineArgs.Count = 3 And type = ".tap" Then
            start = " "
            Me.Close()
        End If
    End Sub
End Class
