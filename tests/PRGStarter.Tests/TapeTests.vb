''' <summary>
''' Raw tapes: the ROM loader's blocks decoded from the pulses.
''' </summary>
Public Class TapeTests
    ''' <summary>
    ''' These are the short, medium and long pulse lengths as raw tape bytes. A short and medium
    ''' pair encodes 0, and a medium and short pair encodes 1.
    ''' </summary>
    Const S As Byte = &H30, M As Byte = &H42, L As Byte = &H56

    ''' <summary>
    ''' A byte marker, eight bits from the lowest and the odd parity bit; bit spoil (0-8) gets two
    ''' pulses that fit no band.
    ''' </summary>
    Sub TapeByte(t As List(Of Byte), b As Integer, Optional spoil As Integer = -1)
        ' A long pulse followed by a medium one marks the start of each byte.
        t.AddRange({L, M})
        Dim parity As Integer = 1
        For i = 0 To 8
            Dim bit As Integer = If(i = 8, parity, (b >> i) And 1)
            ' Parity starts at 1 and is updated before the spoil check, so a spoilt bit still
            ' counts toward the ninth bit. For b = 3, parity goes 1, 0, 1, so the ninth bit is 1
            ' and the byte holds three ones.
            parity = parity Xor bit
            If i = spoil Then
                t.AddRange({200, 200})
            ElseIf bit = 1 Then
                t.AddRange({M, S})
            Else
                t.AddRange({S, M})
            End If
        Next
    End Sub

    Sub Block(t As List(Of Byte), leader As Integer, data As Byte(), countdown As Integer, Optional spoilAt As Integer = -1)
        t.AddRange(Enumerable.Repeat(S, leader))
        ' The nine countdown bytes run from countdown + 9 down to countdown + 1. The value 128
        ' gives $89 to $81 for a first copy, and 0 gives $09 to $01 for its repeat.
        For c = 9 To 1 Step -1
            TapeByte(t, countdown + c)
        Next
        Dim check As Integer = 0
        For i = 0 To data.Length - 1
            ' Only bit 3 of the data byte at index spoilAt is spoilt.
            TapeByte(t, data(i), If(i = spoilAt, 3, -1))
            ' The check byte is the XOR of all the data bytes, and it follows them directly.
            check = check Xor data(i)
        Next
        TapeByte(t, check)
        ' A long pulse followed by a short one ends the block.
        t.AddRange({L, S})
    End Sub

    ''' <summary>
    ''' A C64 tape holding the programs (load address and data) as PROG1, PROG2...: for each a
    ''' leader, the header, its repeat and the data.
    ''' </summary>
    Function Tap(spoilAt As Integer, ParamArray programs As Byte()()) As Byte()
        Dim t As New List(Of Byte)(Ascii("C64-TAPE-RAW"))
        ' Eight zero bytes complete the 20-byte raw tape header after the 12-character signature.
        t.AddRange(New Byte(7) {})
        For n = 1 To programs.Length
            Dim p As Byte() = programs(n - 1)
            ' The end address is the load address plus the data length, one past the last byte.
            Dim ea As Integer = p(0) + p(1) * 256 + p.Length - 2
            ' The header is 192 bytes padded with spaces. Byte 0 is the file type, bytes 1 to 4
            ' hold the start and end addresses low byte first, and the name starts at byte 5.
            Dim head As Byte() = Enumerable.Repeat(CByte(32), 192).ToArray()
            head(0) = 1 : head(1) = p(0) : head(2) = p(1) : head(3) = ea And 255 : head(4) = ea >> 8
            Ascii("PROG" & n).CopyTo(head, 5)
            Block(t, 10000, head, 128)
            Block(t, 80, head, 0)
            ' Spoiling is applied only to the data block, never to the header or its repeat.
            Block(t, 2000, p.Skip(2).ToArray(), 128, spoilAt)
        Next
        ' Trailing short pulses follow the last block.
        t.AddRange(Enumerable.Repeat(S, 100))
        Return t.ToArray()
    End Function

    ReadOnly first As Byte() = Basic(2049, Tok(153, "1"))
    ReadOnly second As Byte() = Basic(4097, Tok(153, "2"))

    <Fact>
    Sub FirstProgramIsDecodedAndChangeReadsTheSecondWithoutStartingAgain()
        Dim name As String = Save("two.tap", Tap(-1, first, second))
        Dim pos As Integer
        Run({name},
            Sub(f)
                Assert.Equal(first, prg)
                Assert.Contains("Most likely C64 or Vic-20 (Tap frequency)", Window(f))
                Assert.Contains("Tape file: PROG1, from $801 to $" & Hex(2049 + first.Length - 2), Window(f))
                Assert.Equal("x64.exe ""two.tap""", start)
                Assert.True(f.Button2.Enabled)
                ' The tape position reached after the first program is saved so that the second
                ' run can resume from it.
                pos = Shared_("tappos")
            End Sub,
            Sub() WhenShown(My.MyProject.Forms.Dialog5, Sub() My.MyProject.Forms.Dialog5.Button5.PerformClick()))
        Run({name, "tappos", CStr(pos)},
            Sub(f)
                Assert.Equal(second, prg)
                Assert.Contains("(Not starting VICE with tap again)", Window(f))
                Assert.False(f.Button2.Enabled)
            End Sub)
    End Sub

    <Fact>
    Sub SpoiltBitIsRebuiltFromParityAndCounted()
        Run({Save("spoilt.tap", Tap(2, first))},
            Sub(f)
                Assert.Equal(first, prg)
                ' Tap(2, first) spoils one data byte, so exactly one repair is expected.
                Assert.Equal(1, Shared_("bytefel"))
                Assert.Contains("bytes repaired: 1", Window(f))
            End Sub,
            Sub() WhenShown(My.MyProject.Forms.Dialog5, Sub() My.MyProject.Forms.Dialog5.Button5.PerformClick()))
    End Sub
End Class
