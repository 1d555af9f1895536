Public Class Dialog4
    ''' <summary>
    ''' Every showing starts at 0, so a dialog closed without a choice cancels. The image and its
    ''' internal name only make sense when there is an internal name.
    ''' </summary>
    Private Sub Dialog4_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        extres = 0
        Button3.Enabled = Not internal = ""
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        extres = 1
        Me.Close()
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        extres = 2
        Me.Close()
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        extres = 3
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        extres = 0
        Me.Close()
    End Sub
End Class
