Public Class Dialog1
    ''' <summary>
    ''' The directory index (in filetable) of each line of the list.
    ''' </summary>
    Private order As New List(Of Integer)

    ''' <summary>
    ''' Name, type and blocks of the image's file n.
    ''' </summary>
    Function entry(ByVal n As Integer) As String
        Dim p As Integer = filetable(n)
        Dim name As String = Form1.entryname(n).PadRight(17)
        If type = ".t64" Then
            Dim length As Integer = d64(p + 4) + d64(p + 5) * 256 - d64(p + 2) - d64(p + 3) * 256
            Return name & "PRG" & Str(Int((length + 253) / 254))
        End If
        Dim kind As String = Mid("DELSEQPRGUSRREL???", (d64(p + 2) And 7) * 3 + 1, 3)
        Return name & kind & Str(d64(p + 30) + d64(p + 31) * 256)
    End Function

    ''' <summary>
    ''' Lists the files in directory order, or by name, with lastclicked selected.
    ''' </summary>
    Sub fill()
        order.Clear()
        For n = 1 To filetable(0)
            order.Add(n)
        Next
        If CheckBox1.Checked Then order.Sort(Function(a, b) String.Compare(entry(a), entry(b)))
        ListBox1.Items.Clear()
        For Each n In order
            ListBox1.Items.Add(entry(n))
        Next
        ListBox1.SelectedIndex = Math.Max(0, order.IndexOf(Val(lastclicked)))
    End Sub

    Private Sub Dialog1_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        If Not Visible Then Exit Sub
        CheckBox1.Checked = (sorted = " sorted")
        fill()
    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox1.CheckedChanged
        If ListBox1.SelectedIndex >= 0 Then lastclicked = CStr(order(ListBox1.SelectedIndex))
        fill()
    End Sub

    ''' <summary>
    ''' Loads the chosen file into Form1 and starts it.
    ''' </summary>
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click, ListBox1.DoubleClick
        If ListBox1.SelectedIndex < 0 Then Exit Sub
        If CheckBox1.Checked Then sorted = " sorted" Else sorted = ""
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
        Form1.print("")
        Form1.choose(order(ListBox1.SelectedIndex))
        If Not start = "" Then Form1.shell2(start)
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub
End Class
