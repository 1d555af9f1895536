Imports Microsoft.Win32

''' <summary>
''' Setup's file types and the news saved by the daily web check.
''' </summary>
Public Class SetupTests
    <Fact>
    Sub Dialog2WritesTheAssociationKeys()
        OnThread(
            Sub()
                Dim d As Dialog2 = My.MyProject.Forms.Dialog2
                ' The click is registered before ShowDialog, because ShowDialog blocks until the
                ' dialog closes.
                WhenShown(d, Sub() d.Button1.PerformClick())
                d.ShowDialog()
            End Sub)
        ' The default value of .prg must name the prg_auto_file class, whose open command the next
        ' assertion reads.
        Assert.Equal("prg_auto_file", Registry.ClassesRoot.OpenSubKey(".prg").GetValue(""))
        ' The command quotes both the executable path and %l, and it ends with a trailing space.
        Assert.Equal("""" & Application.ExecutablePath & """ ""%l"" ", Registry.ClassesRoot.OpenSubKey("prg_auto_file\shell\open\command").GetValue(""))
    End Sub

    <Fact>
    Sub NewsOfAnotherVersionShowsTheButtonAndItsLinkButNotOfThisOne()
        ' The Live file holds four lines: a version, a message, a button caption and a link, in
        ' that order.
        Dim news As String = Path.Combine(Settings, "Live")
        Try
            IO.File.WriteAllLines(news, {"9.9.9", "A new version is out.", "News", "http://127.0.0.1:8000/"})
            Run({},
                Sub(f)
                    Assert.True(f.Button8.Visible)
                    Assert.Equal("News", f.Button8.Text)
                    ' The fourth line of the news is kept in the shared "live" entry as the
                    ' button's link.
                    Assert.Equal("http://127.0.0.1:8000/", CType(Shared_("live"), String())(3))
                    Assert.Contains("A new version is out.", Window(f))
                End Sub)
            ' The same news with the version 2.4.6, which the test treats as the running one, must
            ' leave the button hidden.
            IO.File.WriteAllLines(news, {"2.4.6", "This version.", "News", "http://127.0.0.1:8000/"})
            Run({}, Sub(f) Assert.False(f.Button8.Visible))
        Finally
            ' Deleting the news in Finally keeps a failed assertion from leaking it into other
            ' tests.
            IO.File.Delete(news)
        End Try
    End Sub
End Class
