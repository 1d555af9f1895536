''' <summary>
''' Pictures recognised in Load and shown through displaypicture's temporary .prg.
''' </summary>
Public Class PictureTests
    <Fact>
    Sub KoalaIsShownOnX64ThroughATemporaryPrgDeletedOnClose()
        ' The 10003 bytes are a two-byte load address of $6000 followed by 10001 picture bytes,
        ' with marked bytes at data offsets 0 and 10000 so that the test can find where the
        ' picture lands.
        Dim pic(10002) As Byte
        pic(1) = &H60
        pic(2) = 7
        pic(10002) = 9
        Dim temp As String = ""
        Run({Save("pic.koa", pic)},
            Sub(f)
                temp = tempfile
                Assert.Contains("Stored a temporary file to be able to display the picture", Window(f))
                Assert.Equal("x64.exe """ & temp & """", start)
                Dim b As Byte() = IO.File.ReadAllBytes(temp)
                ' 1 SYS4096 at $0801, the routine (JMP) at $1000, the picture from $6000.
                Assert.Equal(New Byte() {1, 8, 11, 8, 1, 0, 158, 52, 48, 57, 54}, b.Take(11).ToArray())
                ' The temporary file loads at $0801 after its two address bytes, so address A sits
                ' at file offset A - 2049 + 2. For $1000 that is 2049, and the byte 76 there is
                ' the JMP opcode.
                Assert.Equal(76, b(&H1000 - 2049 + 2))
                Assert.Equal(7, b(&H6000 - 2049 + 2))
                Assert.Equal(9, b(&H6000 - 2049 + 2 + 10000))
            End Sub)
        ' Closing the form deletes the temporary file, so the path it used no longer exists after
        ' Run.
        Assert.False(IO.File.Exists(temp))
    End Sub

    <Fact>
    Sub MinipaintGoesToTheExpandedVicAt1201()
        ' The load address $1100 (0, 17) is expected back as $1201 (1, 18), while the three data
        ' bytes stay unchanged.
        Run({Save("minipaint.pic", {0, 17, 1, 2, 3})},
            Sub(f)
                Assert.Equal("xvic.exe -memory all """ & tempfile & """", start)
                Assert.Equal(New Byte() {1, 18, 1, 2, 3}, IO.File.ReadAllBytes(tempfile))
            End Sub)
    End Sub
End Class
