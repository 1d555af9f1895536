''' <summary>
''' Holds state shared across forms, including the byte buffer prg and its start position hbp, which
''' Form2 reads. It also restarts the application. restart first calls ending to delete any
''' temporary file. It then launches the same executable with the first original argument quoted,
''' the word "restart", and lastclicked joined with sorted. Finally it ends this process.
''' </summary>
Module Module1
    Public prg, d64 As Byte()
    Public lb, hb, l, sa, ea As Integer
    Public Const vic As Integer = &H1000
    Public [type] As String
    Public file2 As String = ""
    Public tempfile As String = ""
    Public hbp As Integer = 1
    Public hbp64 As Integer = 1
    Public isd64 As Boolean = False
    Public t64diff As Integer = -1
    Public bfocus As Integer = 3
    Public tedit As Integer = 0
    Public lastclicked As String = ""
    Public sorted As String = ""
    Public extres As Integer = 0
    Public [internal] As String = ""
    Public start As String = ""
    Public [file] As String = ""
    Public filetable(297) As Integer
    Sub restart()
        ending()
        Dim info As New ProcessStartInfo
        info.UseShellExecute = True
        info.WorkingDirectory = Environment.CurrentDirectory
        info.FileName = Application.ExecutablePath
        ' The first command-line argument is wrapped in quotes so a path with spaces stays one
        ' argument.
        info.Arguments = """" + My.Application.CommandLineArgs(0) + """ restart " + lastclicked + sorted
        Try
            Process.Start(info)
        Catch
        End Try
        End
    End Sub
    ''' <summary>
    ''' Does nothing when tempfile is empty or the file is gone. If deletion fails, it asks the user
    ''' to remove the file.
    ''' </summary>
    Sub ending()
        If Not tempfile = "" Then
            If My.Computer.FileSystem.FileExists(tempfile) Then
                Try
                    My.Computer.FileSystem.DeleteFile(tempfile)
                Catch ex As Exception
                    MsgBox("Could not delete the temporary file " + tempfile + ". Please do it manually.")
                End Try
            End If
        End If
    End Sub
End Module
