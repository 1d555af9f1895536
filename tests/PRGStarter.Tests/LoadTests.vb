''' <summary>
''' Form1.Load on plain files: the machine, the emulator and the text window.
''' </summary>
Public Class LoadTests
    <Fact>
    Sub TextWindowShowsTheLoadedTextThenSwitchesCaseAndKeepsWords()
        ' The text is loaded with its case swapped, Button1 swaps it back, and Button4 leaves only
        ' HELLO WORLD, without the digits, the comma and the two-letter run.
        Run({Save("words.seq", Ascii("HELLO WORLD, 12 ab"))},
            Sub(f)
                Dim w As Form2 = My.MyProject.Forms.Form2
                Assert.True(w.Visible)
                Assert.Equal("hello world, 12 AB", w.RichTextBox1.Text)
                w.Button1.PerformClick()
                Assert.Equal("HELLO WORLD, 12 ab", w.RichTextBox1.Text)
                w.Button4.PerformClick()
                Assert.Equal("HELLO WORLD" & vbLf, w.RichTextBox1.Text)
                w.Close()
            End Sub)
    End Sub

    <Fact>
    Sub TextLoadedInSlicesDropsShortRunsCutBetweenSlices()
        ' Each block is 300 bytes of "AB" runs and one "HELLO", 306 bytes, repeated 1600 times;
        ' the expected text keeps only the 1600 HELLOs.
        Dim one As String = String.Concat(Enumerable.Repeat("AB" & vbNullChar, 100)) & "HELLO" & vbNullChar
        Run({Save("long.seq", Ascii(String.Concat(Enumerable.Repeat(one, 1600))))},
            Sub(f)
                Dim w As Form2 = My.MyProject.Forms.Form2
                ' Each load ends its slices at other bytes, so Restore loads it again.
                For k = 1 To 8
                    ' Button1 is disabled until loading ends, so the loop waits for the last
                    ' slice.
                    Do Until w.Button1.Enabled
                        Application.DoEvents()
                    Loop
                    Assert.Equal(String.Concat(Enumerable.Repeat("hello" & vbLf, 1600)), w.RichTextBox1.Text)
                    w.Button7.PerformClick()
                Next
                w.Close()
            End Sub)
    End Sub

    <Fact>
    Sub C64BasicStartsX64WithTheQuotedFile()
        Run({Save("game.prg", Basic(2049, Tok(153, """HI""")))},
            Sub(f)
                Assert.Equal("x64.exe ""game.prg""", start)
                Assert.Contains("Load address: 2049 ($801)", Window(f))
                Assert.True(f.Label2.Visible)
                Assert.True(f.Button7.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub VicPokeAt1001StartsUnexpandedVicAndSaysWhy()
        ' 4097 is $1001, the load address in the test names.
        Run({Save("vic.prg", Basic(4097, Tok(151, "36879,8")))},
            Sub(f)
                Assert.Equal("xvic.exe -memory none ""vic.prg""", start)
                Assert.Contains("Basic access of the Vic chip found.", Window(f))
            End Sub)
    End Sub

    <Fact>
    Sub TedPokeAt1001StartsPlus4()
        Run({Save("ted.prg", Basic(4097, Tok(151, "65305,0")))},
            Sub(f)
                Assert.Equal("xplus4.exe ""ted.prg""", start)
                Assert.Contains("TED chip = 65305", Window(f))
            End Sub)
    End Sub

    <Fact>
    Sub Basic35TokenAt1001StartsPlus4()
        Run({Save("color.prg", Basic(4097, Tok(231, "1,2")))},
            Sub(f) Assert.Equal("xplus4.exe ""color.prg""", start))
    End Sub

    <Fact>
    Sub At0401PetUnlessThreeKWord()
        ' 1025 is $401; the second run has the same bytes and differs only by the 3k in its name.
        Run({Save("pet.prg", Basic(1025, Tok(153, """HI""")))},
            Sub(f) Assert.Equal("xpet.exe ""pet.prg""", start))
        Run({Save("game 3k.prg", Basic(1025, Tok(153, """HI""")))},
            Sub(f) Assert.Equal("xvic.exe -memory 0 ""game 3k.prg""", start))
    End Sub

    ''' <summary>
    ''' 0,32 is the load address $2000, followed by the bytes spelled out below and three padding
    ''' zeros.
    ''' </summary>
    <Fact>
    Sub MachineCodeGoesToTheMachineWhoseChipsItStores()
        ' LDA #0 : STA $900F : STA $9005 : RTS at $2000
        Run({Save("mc.prg", {0, 32, 169, 0, 141, 15, 144, 141, 5, 144, 96, 0, 0, 0})},
            Sub(f) Assert.Equal("xvic.exe -memory all ""mc.prg""", start))
        ' Loads at $C000 with LDA #0 and RTS, storing nowhere, so x64 is chosen.
        Run({Save("none.prg", {0, 192, 169, 0, 96, 0, 0, 0})},
            Sub(f) Assert.Equal("x64.exe ""none.prg""", start))
    End Sub

    <Fact>
    Sub P00FileIsReadPastItsHeader()
        ' The header is 26 bytes: an 8-byte signature, then the name padded with zeros, and the
        ' program starts right after it.
        Dim head As Byte() = Ascii("C64File" & Chr(0) & "MY GAME").Concat(New Byte(10) {}).ToArray()
        Run({Save("mygame.p00", head.Concat(Basic(2049, Tok(153, "1"))).ToArray())},
            Sub(f)
                Assert.Equal(27, hbp)
                Assert.Equal(2049, sa)
                Assert.Contains("C64 name: MY GAME", Window(f))
                Assert.Equal("x64.exe ""mygame.p00""", start)
            End Sub)
    End Sub

    <Fact>
    Sub PlainTextOpensTheTextWindowAndStartsNothing()
        Run({Save("readme.txt", Ascii("This is a text file." & vbCrLf & "It has two lines."))},
            Sub(f)
                Assert.Equal(2, tedit)
                Assert.Equal("", start)
                Assert.True(My.MyProject.Forms.Form2.Visible)
                My.MyProject.Forms.Form2.Close()
            End Sub)
    End Sub

    <Fact>
    Sub UnreadableOrShortFileIsSaidAndStartsNothing()
        ' Nothing is saved under this name, so reading fails.
        Run({"missing.prg"},
            Sub(f)
                Assert.Contains("Could not read missing.prg", Window(f))
                Assert.Equal("", start)
            End Sub)
        ' One byte cannot hold the two-byte load address.
        Run({Save("short.prg", {1})},
            Sub(f)
                Assert.Contains("too short", Window(f))
                Assert.Equal("", start)
                Assert.False(f.Button7.Enabled)
            End Sub)
    End Sub
End Class
