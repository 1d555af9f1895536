''' <summary>
''' Ext.Tool: what Dialog4's choice hands the user's tool.
''' </summary>
Public Class ToolTests
    ReadOnly output As String = Path.Combine(Work, "tool.out")
    ReadOnly program As Byte() = Basic(2049, Tok(153, "1"))

    ''' <summary>
    ''' Opens an image with a tool that writes its argument to tool.out set, clicks Ext.Tool and
    ''' picks choice in Dialog4; gives what the tool got, or Nothing.
    ''' </summary>
    Function Tool(choice As Integer) As String
        Dim script As String = Path.Combine(Work, "tool.sh")
        ' The script writes all of its arguments into tool.out, which is how the test sees what
        ' the program passed to the tool.
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$@"" > " & output & vbLf)
        Process.Start("chmod", "+x " & script).WaitForExit()
        ' The ExtTool settings file names the tool that Ext.Tool launches.
        IO.File.WriteAllText(Path.Combine(Settings, "ExtTool"), script)
        ' Any output left from an earlier call is removed so that only this run's result is read.
        IO.File.Delete(output)
        ' The image is 174848 bytes, the size of a 35-track D64.
        Dim image(174847) As Byte
        ' Tracks 1 to 17 hold 21 sectors each, so 17 * 21 + 1 sectors come before track 18 sector
        ' 1, the first directory sector. That is byte 91648.
        Dim dir As Integer = (17 * 21 + 1) * 256
        image(dir + 1) = 255
        ' The entry is a closed PRG ($82) starting at track 1 sector 0, named "A" and padded with
        ' shifted space (160).
        image(dir + 2) = &H82 : image(dir + 3) = 1 : image(dir + 5) = 65 : image(dir + 6) = 160
        ' A zero link track marks sector 0 as the last one, and byte 1 gives the index of its last
        ' used byte, because the program starts at offset 2.
        image(1) = program.Length + 1
        Array.Copy(program, 0, image, 2, program.Length)
        Dim got As String = Nothing
        Try
            Run({Save("tool.d64", image)},
                Sub(f)
                    Assert.Equal(script, f.etool.Text)
                    Dim dialog As Dialog4 = My.MyProject.Forms.Dialog4
                    ' The button array is indexed so that choice 0 cancels and choices 1 to 3 pick
                    ' Button1 to Button3.
                    Dim buttons As Button() = {dialog.Cancel_Button, dialog.Button1, dialog.Button2, dialog.Button3}
                    WhenShown(dialog, Sub() buttons(choice).PerformClick())
                    f.etool.PerformClick()
                    ' The tool runs separately, so the test polls for its output for up to 30 ×
                    ' 100 ms.
                    For i = 1 To 30
                        If IO.File.Exists(output) Then Exit For
                        Threading.Thread.Sleep(100)
                    Next
                    If IO.File.Exists(output) Then got = IO.File.ReadAllText(output).Trim()
                    ' For choice 1, the path the tool received must hold exactly the program's
                    ' bytes.
                    If got IsNot Nothing AndAlso choice = 1 Then Assert.Equal(program, IO.File.ReadAllBytes(got))
                End Sub)
        Finally
            IO.File.Delete(Path.Combine(Settings, "ExtTool"))
        End Try
        Return got
    End Function

    <Fact>
    Sub ChoiceOneHandsTheToolATemporaryPrgOfTheProgram()
        Assert.EndsWith(".prg", Tool(1))
    End Sub

    <Fact>
    Sub ChoiceThreeHandsTheImageAndTheInternalName()
        ' Choice 3 passes the image path joined to the file's internal name "A" by a colon.
        Assert.Equal(Path.Combine(Work, "tool.d64") & ":A", Tool(3))
    End Sub

    <Fact>
    Sub CancelRunsNothing()
        Assert.Null(Tool(0))
    End Sub
End Class
