''' <summary>
''' Disk and tape images: the directory, the chosen file and Dialog1.
''' </summary>
Public Class ImageTests
    ''' <summary>
    ''' A 35-track D64 whose directory at track 18 sector 1 holds FILE1, FILE2... as PRG files,
    ''' each in one sector of track 1.
    ''' </summary>
    Function D64(ParamArray files As Byte()()) As Byte()
        ' The array is 683 sectors of 256 bytes; track 18 begins after 17 tracks of 21 sectors, so
        ' the directory at sector 1 is sector index 358, as dir computes. Each file takes sector i
        ' of track 1, so a file can be at most 254 bytes and at most 8 fit in the one directory
        ' sector written here.
        Dim d(174847) As Byte
        Dim dir As Integer = (17 * 21 + 1) * 256
        ' A 0 track byte with 255 ends the directory chain at this one sector.
        d(dir + 1) = 255
        For i = 0 To files.Length - 1
            Dim e As Integer = dir + 32 * i
            ' &H82 marks a closed PRG, and bytes 3 and 4 point at track 1, sector i.
            d(e + 2) = &H82
            d(e + 3) = 1
            d(e + 4) = i
            Dim name As Byte() = Ascii(("FILE" & (i + 1)).PadRight(16, Chr(160)))
            ' Chr(160) is not ASCII, so the encoder turns it into 63 ('?'); this puts the 160
            ' padding back.
            name = name.Select(Function(c) If(c = 63, CByte(160), c)).ToArray()
            Array.Copy(name, 0, d, e + 5, 16)
            d(e + 30) = 1
            ' The data sector's track byte stays 0, so byte 1 is the last used offset: first is 11
            ' bytes, stored at offsets 2 to 12, so this byte is 12.
            d(i * 256 + 1) = files(i).Length + 1
            Array.Copy(files(i), 0, d, i * 256 + 2, files(i).Length)
        Next
        Return d
    End Function

    ''' <summary>
    ''' Each is 11 bytes: a 2-byte load address, a 4-byte line header, 2 bytes of line, a 0, and a
    ''' 0,0 end.
    ''' </summary>
    ReadOnly first As Byte() = Basic(2049, Tok(153, "1"))
    ReadOnly second As Byte() = Basic(2049, Tok(153, "2"))

    <Fact>
    Sub D64OpensOnItsFirstProgramAndChangeStartsTheSecond()
        Run({Save("two.d64", D64(first, second))},
            Sub(f)
                Assert.Equal(first, prg)
                Assert.Equal("FILE1", internal)
                Assert.Equal("x64.exe ""two.d64""", start)
                Assert.Equal("-drive8type 1541 ""two.d64""", Launched())
                Assert.True(f.Button2.Enabled)
                Dim d As Dialog1 = My.MyProject.Forms.Dialog1
                WhenShown(d, Sub()
                                 Assert.Equal({"FILE1            PRG 1", "FILE2            PRG 1"}, d.ListBox1.Items.Cast(Of String)())
                                 d.ListBox1.SelectedIndex = 1
                                 d.OK_Button.PerformClick()
                             End Sub)
                ' The click opens Dialog1 modally; the WhenShown handler above picks the second
                ' entry and presses OK, so the click returns with FILE2 loaded.
                f.Button2.PerformClick()
                Assert.Equal(second, prg)
                Assert.Equal("2", lastclicked)
                Assert.Equal("x64.exe ""two.d64:FILE2""", start)
            End Sub)
    End Sub

    <Fact>
    Sub RestartShowsTheListAtTheLastFileBeforeStarting()
        ' The before action runs ahead of Form1's creation, so the handler is already attached
        ' when Load shows Dialog1 with the list at the second entry.
        Run({Save("two.d64", D64(first, second)), "restart", "2", "sorted"},
            Sub(f)
                Assert.Equal(second, prg)
                Assert.Equal(" sorted", sorted)
                Assert.Equal("-drive8type 1541 ""two.d64:FILE2""", Launched())
            End Sub,
            Sub()
                Dim d As Dialog1 = My.MyProject.Forms.Dialog1
                WhenShown(d, Sub()
                                 Assert.True(d.CheckBox1.Checked)
                                 Assert.Equal(1, d.ListBox1.SelectedIndex)
                                 d.OK_Button.PerformClick()
                             End Sub)
            End Sub)
    End Sub

    <Fact>
    Sub T64EntryIsExtractedWithItsLoadAddress()
        Dim t(127) As Byte
        Ascii("C64S tape image file").CopyTo(t, 0)
        ' The header holds 1 entry and 1 used entry; entry 1 at offset 64 is a normal file of type
        ' &H82 loading at $0801.
        t(34) = 1
        t(36) = 1
        t(64) = 1
        t(65) = &H82
        t(66) = 1 : t(67) = 8
        ' The end address is 2049 plus the 9 program bytes, giving $080A; no carry into the high
        ' byte at this length.
        t(68) = 1 + first.Length - 2 : t(69) = 8
        t(72) = 96
        Ascii("GAME            ").CopyTo(t, 80)
        ' The body goes in without its 2-byte load address, so prg equalling first shows the
        ' reader rebuilt it from bytes 66 and 67.
        Array.Copy(first, 2, t, 96, first.Length - 2)
        Run({Save("tape.t64", t)},
            Sub(f)
                Assert.Equal(first, prg)
                Assert.Equal("GAME", internal)
                Assert.Equal("x64.exe ""tape.t64""", start)
            End Sub)
    End Sub

    <Fact>
    Sub DamagedChainIsReportedAndStartsNothing()
        Dim d As Byte() = D64(first)
        ' Points the first entry at track 50 of a 35-track image.
        d((17 * 21 + 1) * 256 + 3) = 50
        Run({Save("bad.d64", d)},
            Sub(f)
                Assert.Contains("the image is damaged", Window(f))
                Assert.Equal("", start)
            End Sub)
    End Sub
End Class
