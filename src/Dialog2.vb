Public Class Dialog2

    Sub register(ByVal ext As String)
        Try ' Versuchen alte Zuordnung zu lösen.
            Dim Key As Microsoft.Win32.RegistryKey
            Key = My.Computer.Registry.ClassesRoot.OpenSubKey("." & ext, False)
            ' Reads the ProgID named by the extension key before that key is deleted below, since
            ' its name would be lost afterwards. A missing key or value throws and is ignored, and
            ' the key is closed all the same.
            Try
                My.Computer.Registry.ClassesRoot.DeleteSubKeyTree(Key.GetValue(""))
            Finally
                Key.Close
            End Try
        Catch ex As Exception
        End Try
        Try
            My.Computer.Registry.ClassesRoot.DeleteSubKeyTree("." & ext)
        Catch ex As Exception
        End Try
        Try
            ' For ext "d64" this maps .d64 to d64_auto_file, under which the open command below is
            ' written.
            Dim Key As Microsoft.Win32.RegistryKey = My.Computer.Registry.ClassesRoot.CreateSubKey("." & ext)
            Key.SetValue("", ext & "_auto_file", Microsoft.Win32.RegistryValueKind.String)
            Key.Close
            ' %l becomes the opened file's full path. The quotes keep a path with spaces, the
            ' program's own and the file's, as one argument.
            Key = My.Computer.Registry.ClassesRoot.CreateSubKey(ext & "_auto_file\shell\open\command")
            Key.SetValue("", """" & Application.ExecutablePath & """ ""%l"" ", Microsoft.Win32.RegistryValueKind.String)
            Key.Close
        Catch ex As Exception
            MsgBox("Could not associate ." & ext & " to PRG Starter. Please do it manually.")
        End Try

        'Unassociate when type .prg:  HKEY_CLASSES_ROOT\prg_auto_file\shell\open\command

    End Sub
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close   ' skip
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' A failed extension only shows a message, and the remaining ones are still registered.
        If CheckBox_prg.Checked = True Then register("prg")
        If CheckBox_p00.Checked = True Then register("p00")
        If CheckBox_p01.Checked = True Then register("p01")
        If CheckBox_p02.Checked = True Then register("p02")
        If CheckBox_p03.Checked = True Then register("p03")
        If CheckBox_d64.Checked = True Then register("d64")
        If CheckBox_d71.Checked = True Then register("d71")
        If CheckBox_d81.Checked = True Then register("d81")
        If CheckBox_t64.Checked = True Then register("t64")
        If CheckBox_d41.Checked = True Then register("d41")
        If CheckBox_crt.Checked = True Then register("crt")
        If CheckBox_seq.Checked = True Then register("seq")
        If CheckBox_s00.Checked = True Then register("s00")
        If CheckBox_s01.Checked = True Then register("s01")
        If CheckBox_s02.Checked = True Then register("s02")
        If CheckBox_s03.Checked = True Then register("s03")
        If CheckBox_tap.Checked = True Then register("tap")
        Me.Close   ' ok
    End Sub

    Private Sub Dialog2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub Dialog2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Me.BringToFront
    End Sub
End Class
