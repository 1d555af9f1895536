' Guesses a target machine for a tap from a summed value, and builds a temporary .prg so a picture
' in prg can be shown with x64.exe. checkfreq either sets the launch command in start directly or
' highlights suggested buttons on Dialog5 and shows it modally. gettempfile chooses a buffer size
' and a set of fixed byte blocks for each pictureformat, places each block at its load address
' through inject, then writes the buffer under a fresh name derived from ofile. displaypicture
' calls gettempfile and points start at the result. The methods share the fields start, file,
' tempfile, prg and hbp, and inject needs the buffer's first two bytes set before it is called.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Private f As Boolean

    ''' <summary>
    ''' The range tests run top to bottom and the first match wins. Only the Plus/4 branch and the
    ''' 579001 to 589999 branch set start without asking; every other branch clears start and shows
    ''' Dialog5 modally. VB's Or evaluates every operand, so prg(1) is read on each call and prg
    ''' must hold at least two bytes.
    ''' </summary>
    Sub checkfreq(ByVal sum As Integer)
        ' Example: sum 650000 falls in 630001 to 674999 and picks Plus/4, even though it also
        ' exceeds 615000, because this test comes before the C128 range.
        If prg(1) = 49 Or (sum < 350000 And sum >= 290000) Or (sum > 630000 And sum < 675000) Then 'first: don't rely only on frequency
            start = "xplus4.exe " + file
            print("For Plus/4")

            ' Only a button is selected here; the dialog is not opened, so start keeps the value
            ' set above.
            Dialog5.Button6.Select()

        ElseIf (sum < 290000 Or sum >= 675000) Then
            print("Could not identify.")
            ' start is emptied before the dialog so that an empty value afterwards means nothing
            ' assigned it while the modal dialog was open.
            start = ""
            sw.Stop()
            Dialog5.Label1.Text = "Start Tap with..."
            Dialog5.ShowDialog()
            sw.Start()
            ' End terminates the whole application at once, not just this method, so leaving the
            ' dialog without a choice quits.
            If start = "" Then End
        ElseIf sum > 615000 And sum <= 630000 Then
            print("Most likely C128 (Tap frequency)")
            Dialog5.shade()
            Dialog5.Button7.BackColor = Color.Azure
            ' Button7 is highlighted and given focus before the dialog opens, so it is the
            ' preselected choice.
            Dialog5.Button7.Select()
            start = ""
            sw.Stop()
            Dialog5.Label1.Text = "Start Tap with..."
            Dialog5.ShowDialog()
            sw.Start()
            If start = "" Then End
        ElseIf sum > 579000 And sum < 590000 Then
            Dialog5.shade()
            Dialog5.Button1.BackColor = Color.Azure
            Dialog5.Button2.BackColor = Color.Azure
            Dialog5.Button3.BackColor = Color.Azure
            Dialog5.Button5.BackColor = Color.Azure
            Dialog5.Button5.Select()
            start = "x64.exe " + file
            print("Most likely C64 (Tap frequency)")
        Else
            Dialog5.shade()
            Dialog5.Button1.BackColor = Color.Azure
            Dialog5.Button2.BackColor = Color.Azure
            Dialog5.Button3.BackColor = Color.Azure
            ' And binds tighter than Or, so this reads (560000 < sum < 590000) Or sum < 510000.
            ' Example: sum 400000 gives the C64-or-Vic-20 message with Button5 highlighted and
            ' focused; sums 530000 and 600000 give Vic-20 only and leave Button5 untouched.
            If sum < 590000 And sum > 560000 Or sum < 510000 Then
                Dialog5.Button5.BackColor = Color.Azure
                Dialog5.Button5.Select()

                print("Most likely C64 or Vic-20 (Tap frequency)")
            Else
                ' In this case only Buttons 1 to 3 carry the highlight.
                print("Most likely Vic-20 (Tap frequency)")
            End If
            start = ""
            sw.Stop()
            Dialog5.Label1.Text = "Start Tap with..."
            Dialog5.ShowDialog()
            sw.Start()
            If start = "" Then End
        End If
    End Sub

    ''' <summary>
    ''' Copies the payload of fil into mem so each byte lands at the position that matches its load
    ''' address relative to mem's. Both arrays begin with a two-byte little-endian address, and
    ''' mem's is read from mem(0) and mem(1), so callers set those first. A byte at address A goes
    ''' to mem(A - memAddr + 2). Example: mem header 1,8 gives 2049; fil header 0,16 gives 4096, so
    ''' fil(2) lands in mem(2049). mem is changed in place. An address below memAddr, or a payload
    ''' running past mem's end, throws IndexOutOfRangeException.
    ''' </summary>
    Public Sub inject(ByRef mem() As Byte, ByRef fil() As Byte, p00 As Boolean)
        Dim st As Integer = 1
        Dim memAddr As Integer
        Dim filAddr As Integer
        ' With p00 set, the load address sits at hbp-1 and hbp, so any bytes before it are
        ' skipped.
        If p00 = True Then st = hbp
        memAddr = mem(0) + mem(1) * 256
        ' With st = 1 this reads fil(0) and fil(1), the same layout as mem.
        filAddr = fil(st - 1) + fil(st) * 256
        ' The loop starts just after the address bytes. With st = 1 the target index simplifies to
        ' i + filAddr - memAddr.
        For i = st + 1 To fil.Length - 1
            mem(i + filAddr - memAddr - st + 1) = fil(i)
        Next
    End Sub

    ''' <summary>
    ''' Builds the bytes for the chosen format, writes them to a new .prg, and returns True only if
    ''' a write completed. Afterwards tempfile holds the written path; on failure it still holds the
    ''' last name tried.
    ''' </summary>
    Function gettempfile(ByVal picture As pictureformat) As Boolean
        Dim i As Integer
        ' A name left over from an earlier call makes ending() run before a new name is built.
        If Not tempfile = "" Then
            ending()
        End If
        ' The upper bound prg.Length - hbp gives prg.Length - hbp + 1 elements: exactly the bytes
        ' from prg(hbp-1) to the end that the Else branch copies. The format branches replace it
        ' using ReDim, which without Preserve makes a new zero-filled array, so any gap between
        ' injected blocks stays zero.
        Dim data(prg.Length - hbp) As Byte
        Dim dop2(), dop3() As Byte
        Dim stub As Byte()
        Dim wigmoreCode(), wigmoreBasic(), koalaCode(), koalaBasic() As Byte

        ' rom only gets a fixed 8194-byte buffer here and then takes the Else copy below. A
        ' shorter picture is zero-padded; a longer one throws IndexOutOfRangeException.
        If picture = pictureformat.rom Then
            ReDim data(8193)
        End If
        ' Three blocks are injected in order: the picture from prg, then dop3, then stub. Where
        ' their ranges overlap, the block injected later wins.
        If picture = pictureformat.doodles Then
            ReDim data(30950)
            ReDim dop2(97)
            dop2(0) = 32
            dop2(1) = 128
            dop2(2) = 173
            dop2(3) = 17
            dop2(4) = 208
            dop2(5) = 9
            dop2(6) = 32
            dop2(7) = 141
            dop2(8) = 17
            dop2(9) = 208
            dop2(10) = 173
            dop2(11) = 24
            dop2(12) = 208
            dop2(13) = 9
            dop2(14) = 8
            dop2(15) = 141
            dop2(16) = 24
            dop2(17) = 208
            dop2(18) = 162
            dop2(19) = 0
            dop2(20) = 189
            dop2(21) = 0
            dop2(22) = 96
            dop2(23) = 157
            dop2(24) = 0
            dop2(25) = 32
            dop2(26) = 232
            dop2(27) = 208
            dop2(28) = 247
            dop2(29) = 238
            dop2(30) = 52
            dop2(31) = 128
            dop2(32) = 238
            dop2(33) = 55
            dop2(34) = 128
            dop2(35) = 173
            dop2(36) = 52
            dop2(37) = 128
            dop2(38) = 201
            dop2(39) = 128
            dop2(40) = 208
            dop2(41) = 234
            dop2(42) = 169
            dop2(43) = 96
            dop2(44) = 141
            dop2(45) = 52
            dop2(46) = 128
            dop2(47) = 169
            dop2(48) = 32
            dop2(49) = 141
            dop2(50) = 55
            dop2(51) = 128
            dop2(52) = 162
            dop2(53) = 0
            dop2(54) = 189
            dop2(55) = 0
            dop2(56) = 92
            dop2(57) = 157
            dop2(58) = 0
            dop2(59) = 4
            dop2(60) = 232
            dop2(61) = 224
            dop2(62) = 232
            dop2(63) = 240
            dop2(64) = 13
            dop2(65) = 224
            dop2(66) = 0
            dop2(67) = 208
            dop2(68) = 241
            dop2(69) = 238
            dop2(70) = 86
            dop2(71) = 128
            dop2(72) = 238
            dop2(73) = 89
            dop2(74) = 128
            dop2(75) = 76
            dop2(76) = 84
            dop2(77) = 128
            dop2(78) = 173
            dop2(79) = 86
            dop2(80) = 128
            dop2(81) = 201
            dop2(82) = 95
            dop2(83) = 208
            dop2(84) = 225
            dop2(85) = 169
            dop2(86) = 92
            dop2(87) = 141
            dop2(88) = 86
            dop2(89) = 128
            dop2(90) = 169
            dop2(91) = 4
            dop2(92) = 141
            dop2(93) = 89
            dop2(94) = 128
            dop2(95) = 96
            dop2(96) = 0
            dop2(97) = 0
            ' dop3 keeps a reference to the first array. ReDim then binds dop2 to a new array, so
            ' dop3's contents are unaffected by the assignments that follow.
            dop3 = dop2
            ReDim dop2(21)
            dop2(0) = 1
            dop2(1) = 8
            dop2(2) = 12
            dop2(3) = 8
            dop2(4) = 1
            dop2(5) = 0
            dop2(6) = 158
            dop2(7) = 51
            dop2(8) = 50
            dop2(9) = 56
            dop2(10) = 48
            dop2(11) = 48
            dop2(12) = 0
            dop2(13) = 19
            dop2(14) = 8
            dop2(15) = 2
            dop2(16) = 0
            dop2(17) = 137
            dop2(18) = 50
            dop2(19) = 0
            dop2(20) = 0
            dop2(21) = 0
            stub = dop2
            ' The buffer header 1,8 gives load address 1 + 8*256 = 2049. dop3's header 32,128
            ' gives 32800, so its payload starts at index 32800 - 2049 + 2 = 30753 and ends at
            ' 30848, inside the 30951-byte buffer.
            data(0) = 1
            data(1) = 8
            inject(data, prg, True)
            inject(data, dop3, False)
            ' The stub's header matches the buffer's, so its bytes land at data(2) through
            ' data(21), last of all.
            inject(data, stub, False)
        ElseIf picture = pictureformat.mfli Then
            ' The buffer is 319 bytes longer than prg.
            ReDim data(prg.Length + 318)
            ReDim dop2(14)
            dop2(0) = 1
            dop2(1) = 18
            dop2(2) = 12
            dop2(3) = 18
            dop2(4) = 1
            dop2(5) = 0
            dop2(6) = 158
            dop2(7) = 50
            dop2(8) = 52
            dop2(9) = 49
            dop2(10) = 55
            dop2(11) = 49
            dop2(12) = 0
            dop2(13) = 0
            dop2(14) = 0
            stub = dop2
            ' The header 1,18 gives 1 + 18*256 = 4609. The stub carries the same header, so after
            ' the picture is placed it is written over data(2) through data(14).
            data(0) = 1
            data(1) = 18
            inject(data, prg, True)
            inject(data, stub, False)
        ElseIf picture = pictureformat.wigmore Then
            ReDim data(24850)
            ReDim dop2(76)
            dop2(0) = 128
            dop2(1) = 104
            dop2(2) = 173
            dop2(3) = 0
            dop2(4) = 221
            dop2(5) = 41
            dop2(6) = 252
            dop2(7) = 9
            dop2(8) = 2
            dop2(9) = 141
            dop2(10) = 0
            dop2(11) = 221
            dop2(12) = 169
            dop2(13) = 59
            dop2(14) = 141
            dop2(15) = 17
            dop2(16) = 208
            dop2(17) = 169
            dop2(18) = 24
            dop2(19) = 141
            dop2(20) = 22
            dop2(21) = 208
            dop2(22) = 169
            dop2(23) = 128
            dop2(24) = 141
            dop2(25) = 24
            dop2(26) = 208
            dop2(27) = 162
            dop2(28) = 0
            dop2(29) = 189
            dop2(30) = 0
            dop2(31) = 100
            dop2(32) = 157
            dop2(33) = 0
            dop2(34) = 216
            dop2(35) = 232
            dop2(36) = 208
            dop2(37) = 247
            dop2(38) = 238
            dop2(39) = 157
            dop2(40) = 104
            dop2(41) = 238
            dop2(42) = 160
            dop2(43) = 104
            dop2(44) = 173
            dop2(45) = 160
            dop2(46) = 104
            dop2(47) = 201
            dop2(48) = 220
            dop2(49) = 208
            dop2(50) = 234
            dop2(51) = 169
            dop2(52) = 100
            dop2(53) = 141
            dop2(54) = 157
            dop2(55) = 104
            dop2(56) = 169
            dop2(57) = 216
            dop2(58) = 141
            dop2(59) = 160
            dop2(60) = 104
            dop2(61) = 173
            dop2(62) = 254
            dop2(63) = 103
            dop2(64) = 141
            dop2(65) = 32
            dop2(66) = 208
            dop2(67) = 173
            dop2(68) = 255
            dop2(69) = 103
            dop2(70) = 141
            dop2(71) = 33
            dop2(72) = 208
            dop2(73) = 96
            dop2(74) = 0
            dop2(75) = 0
            dop2(76) = 192
            wigmoreCode = dop2
            ReDim dop2(21)
            dop2(0) = 1
            dop2(1) = 8
            dop2(2) = 12
            dop2(3) = 8
            dop2(4) = 1
            dop2(5) = 0
            dop2(6) = 158
            dop2(7) = 50
            dop2(8) = 54
            dop2(9) = 55
            dop2(10) = 53
            dop2(11) = 50
            dop2(12) = 0
            dop2(13) = 19
            dop2(14) = 8
            dop2(15) = 2
            dop2(16) = 0
            dop2(17) = 137
            dop2(18) = 50
            dop2(19) = 0
            dop2(20) = 0
            dop2(21) = 0
            wigmoreBasic = dop2
            ' wigmoreCode's header 128,104 gives 26752, so its payload fills indices 24705 to
            ' 24779 of the 24851-byte buffer. wigmoreBasic, injected last, takes data(2) to
            ' data(21).
            data(0) = 1
            data(1) = 8
            inject(data, prg, True)
            inject(data, wigmoreCode, False)
            inject(data, wigmoreBasic, False)
        ElseIf picture = pictureformat.koala Then
            ReDim data(32650)
            ReDim dop2(98)
            dop2(0) = 0
            dop2(1) = 16
            dop2(2) = 76
            dop2(3) = 7
            dop2(4) = 16
            dop2(5) = 0
            dop2(6) = 0
            dop2(7) = 0
            dop2(8) = 0
            dop2(9) = 173
            dop2(10) = 22
            dop2(11) = 208
            dop2(12) = 9
            dop2(13) = 16
            dop2(14) = 141
            dop2(15) = 22
            dop2(16) = 208
            dop2(17) = 162
            dop2(18) = 0
            dop2(19) = 189
            dop2(20) = 64
            dop2(21) = 127
            dop2(22) = 157
            dop2(23) = 0
            dop2(24) = 92
            dop2(25) = 189
            dop2(26) = 40
            dop2(27) = 131
            dop2(28) = 157
            dop2(29) = 0
            dop2(30) = 216
            dop2(31) = 189
            dop2(32) = 64
            dop2(33) = 128
            dop2(34) = 157
            dop2(35) = 0
            dop2(36) = 93
            dop2(37) = 189
            dop2(38) = 40
            dop2(39) = 132
            dop2(40) = 157
            dop2(41) = 0
            dop2(42) = 217
            dop2(43) = 189
            dop2(44) = 64
            dop2(45) = 129
            dop2(46) = 157
            dop2(47) = 0
            dop2(48) = 94
            dop2(49) = 189
            dop2(50) = 40
            dop2(51) = 133
            dop2(52) = 157
            dop2(53) = 0
            dop2(54) = 218
            dop2(55) = 189
            dop2(56) = 40
            dop2(57) = 130
            dop2(58) = 157
            dop2(59) = 232
            dop2(60) = 94
            dop2(61) = 189
            dop2(62) = 16
            dop2(63) = 134
            dop2(64) = 157
            dop2(65) = 232
            dop2(66) = 218
            dop2(67) = 202
            dop2(68) = 208
            dop2(69) = 205
            dop2(70) = 173
            dop2(71) = 16
            dop2(72) = 135
            dop2(73) = 141
            dop2(74) = 33
            dop2(75) = 208
            dop2(76) = 74
            dop2(77) = 74
            dop2(78) = 74
            dop2(79) = 74
            dop2(80) = 141
            dop2(81) = 32
            dop2(82) = 208
            dop2(83) = 169
            dop2(84) = 150
            dop2(85) = 141
            dop2(86) = 0
            dop2(87) = 221
            dop2(88) = 169
            dop2(89) = 59
            dop2(90) = 141
            dop2(91) = 17
            dop2(92) = 208
            dop2(93) = 169
            dop2(94) = 125
            dop2(95) = 141
            dop2(96) = 24
            dop2(97) = 208
            dop2(98) = 96
            koalaCode = dop2
            ReDim dop2(20)
            dop2(0) = 1
            dop2(1) = 8
            dop2(2) = 11
            dop2(3) = 8
            dop2(4) = 1
            dop2(5) = 0
            dop2(6) = 158
            dop2(7) = 52
            dop2(8) = 48
            dop2(9) = 57
            dop2(10) = 54
            dop2(11) = 0
            dop2(12) = 18
            dop2(13) = 8
            dop2(14) = 2
            dop2(15) = 0
            dop2(16) = 137
            dop2(17) = 50
            dop2(18) = 0
            dop2(19) = 0
            dop2(20) = 0
            koalaBasic = dop2
            ' koalaCode's header 0,16 gives 4096, placing its payload at data(2049) to data(2145).
            ' koalaBasic then fills data(2) to data(20).
            data(0) = 1
            data(1) = 8
            inject(data, prg, True)
            inject(data, koalaCode, False)
            inject(data, koalaBasic, False)
        ElseIf picture = pictureformat.fli Then
            ' The size is derived from prg.Length and sa rather than fixed.
            ReDim data(prg.Length - 2000 + sa)
            ReDim dop2(512)
            dop2(0) = 1
            dop2(1) = 8
            dop2(2) = 11
            dop2(3) = 8
            dop2(4) = 64
            dop2(5) = 0
            dop2(6) = 158
            dop2(7) = 50
            dop2(8) = 48
            dop2(9) = 54
            dop2(10) = 49
            dop2(11) = 0
            dop2(12) = 0
            dop2(13) = 0
            dop2(14) = 120
            dop2(15) = 169
            dop2(16) = 127
            dop2(17) = 120
            dop2(18) = 169
            dop2(19) = 127
            dop2(20) = 141
            dop2(21) = 13
            dop2(22) = 220
            dop2(23) = 169
            dop2(24) = 9
            dop2(25) = 141
            dop2(26) = 21
            dop2(27) = 3
            dop2(28) = 169
            dop2(29) = 176
            dop2(30) = 141
            dop2(31) = 20
            dop2(32) = 3
            dop2(33) = 169
            dop2(34) = 0
            dop2(35) = 141
            dop2(36) = 17
            dop2(37) = 208
            dop2(38) = 141
            dop2(39) = 32
            dop2(40) = 208
            dop2(41) = 32
            dop2(42) = 80
            dop2(43) = 8
            dop2(44) = 169
            dop2(45) = 59
            dop2(46) = 141
            dop2(47) = 17
            dop2(48) = 208
            dop2(49) = 88
            dop2(50) = 169
            dop2(51) = 0
            dop2(52) = 208
            dop2(53) = 252
            dop2(54) = 120
            dop2(55) = 32
            dop2(56) = 163
            dop2(57) = 253
            dop2(58) = 32
            dop2(59) = 21
            dop2(60) = 253
            dop2(61) = 32
            dop2(62) = 160
            dop2(63) = 229
            dop2(64) = 32
            dop2(65) = 144
            dop2(66) = 9
            dop2(67) = 88
            dop2(68) = 96
            dop2(69) = 0
            dop2(70) = 0
            dop2(71) = 0
            dop2(72) = 0
            dop2(73) = 0
            dop2(74) = 0
            dop2(75) = 0
            dop2(76) = 0
            dop2(77) = 0
            dop2(78) = 0
            dop2(79) = 0
            dop2(80) = 0
            dop2(81) = 162
            dop2(82) = 0
            dop2(83) = 189
            dop2(84) = 0
            dop2(85) = 60
            dop2(86) = 157
            dop2(87) = 0
            dop2(88) = 216
            dop2(89) = 189
            dop2(90) = 0
            dop2(91) = 61
            dop2(92) = 157
            dop2(93) = 0
            dop2(94) = 217
            dop2(95) = 189
            dop2(96) = 0
            dop2(97) = 62
            dop2(98) = 157
            dop2(99) = 0
            dop2(100) = 218
            dop2(101) = 189
            dop2(102) = 0
            dop2(103) = 63
            dop2(104) = 157
            dop2(105) = 0
            dop2(106) = 219
            dop2(107) = 202
            dop2(108) = 208
            dop2(109) = 229
            dop2(110) = 162
            dop2(111) = 1
            dop2(112) = 142
            dop2(113) = 21
            dop2(114) = 208
            dop2(115) = 142
            dop2(116) = 0
            dop2(117) = 208
            dop2(118) = 142
            dop2(119) = 26
            dop2(120) = 208
            dop2(121) = 142
            dop2(122) = 50
            dop2(123) = 8
            dop2(124) = 202
            dop2(125) = 142
            dop2(126) = 23
            dop2(127) = 208
            dop2(128) = 173
            dop2(129) = 13
            dop2(130) = 220
            dop2(131) = 169
            dop2(132) = 46
            dop2(133) = 141
            dop2(134) = 18
            dop2(135) = 208
            dop2(136) = 169
            dop2(137) = 56
            dop2(138) = 44
            dop2(139) = 17
            dop2(140) = 208
            dop2(141) = 169
            dop2(142) = 27
            dop2(143) = 141
            dop2(144) = 1
            dop2(145) = 208
            dop2(146) = 169
            dop2(147) = 2
            dop2(148) = 141
            dop2(149) = 0
            dop2(150) = 221
            dop2(151) = 169
            dop2(152) = 216
            dop2(153) = 141
            dop2(154) = 22
            dop2(155) = 208
            dop2(156) = 169
            dop2(157) = 0
            dop2(158) = 133
            dop2(159) = 251
            dop2(160) = 169
            dop2(161) = 10
            dop2(162) = 133
            dop2(163) = 252
            dop2(164) = 162
            dop2(165) = 0
            dop2(166) = 160
            dop2(167) = 0
            dop2(168) = 185
            dop2(169) = 0
            dop2(170) = 9
            dop2(171) = 145
            dop2(172) = 251
            dop2(173) = 200
            dop2(174) = 192
            dop2(175) = 144
            dop2(176) = 208
            dop2(177) = 246
            dop2(178) = 138
            dop2(179) = 10
            dop2(180) = 10
            dop2(181) = 10
            dop2(182) = 24
            dop2(183) = 105
            dop2(184) = 1
            dop2(185) = 160
            dop2(186) = 11
            dop2(187) = 145
            dop2(188) = 251
            dop2(189) = 105
            dop2(190) = 1
            dop2(191) = 160
            dop2(192) = 29
            dop2(193) = 145
            dop2(194) = 251
            dop2(195) = 105
            dop2(196) = 1
            dop2(197) = 160
            dop2(198) = 47
            dop2(199) = 145
            dop2(200) = 251
            dop2(201) = 105
            dop2(202) = 1
            dop2(203) = 160
            dop2(204) = 65
            dop2(205) = 145
            dop2(206) = 251
            dop2(207) = 105
            dop2(208) = 1
            dop2(209) = 160
            dop2(210) = 83
            dop2(211) = 145
            dop2(212) = 251
            dop2(213) = 105
            dop2(214) = 1
            dop2(215) = 160
            dop2(216) = 101
            dop2(217) = 145
            dop2(218) = 251
            dop2(219) = 105
            dop2(220) = 1
            dop2(221) = 160
            dop2(222) = 119
            dop2(223) = 145
            dop2(224) = 251
            dop2(225) = 105
            dop2(226) = 1
            dop2(227) = 160
            dop2(228) = 137
            dop2(229) = 145
            dop2(230) = 251
            dop2(231) = 165
            dop2(232) = 251
            dop2(233) = 24
            dop2(234) = 105
            dop2(235) = 144
            dop2(236) = 133
            dop2(237) = 251
            dop2(238) = 144
            dop2(239) = 2
            dop2(240) = 230
            dop2(241) = 252
            dop2(242) = 232
            dop2(243) = 224
            dop2(244) = 25
            dop2(245) = 208
            dop2(246) = 175
            dop2(247) = 160
            dop2(248) = 0
            dop2(249) = 169
            dop2(250) = 96
            dop2(251) = 145
            dop2(252) = 251
            dop2(253) = 140
            dop2(254) = 255
            dop2(255) = 127
            dop2(256) = 96
            dop2(257) = 169
            dop2(258) = 56
            dop2(259) = 141
            dop2(260) = 17
            dop2(261) = 208
            dop2(262) = 169
            dop2(263) = 56
            dop2(264) = 141
            dop2(265) = 24
            dop2(266) = 208
            dop2(267) = 173
            dop2(268) = 1
            dop2(269) = 59
            dop2(270) = 141
            dop2(271) = 33
            dop2(272) = 208
            dop2(273) = 36
            dop2(274) = 234
            dop2(275) = 169
            dop2(276) = 57
            dop2(277) = 141
            dop2(278) = 17
            dop2(279) = 208
            dop2(280) = 169
            dop2(281) = 72
            dop2(282) = 141
            dop2(283) = 24
            dop2(284) = 208
            dop2(285) = 173
            dop2(286) = 2
            dop2(287) = 59
            dop2(288) = 141
            dop2(289) = 33
            dop2(290) = 208
            dop2(291) = 36
            dop2(292) = 234
            dop2(293) = 169
            dop2(294) = 58
            dop2(295) = 141
            dop2(296) = 17
            dop2(297) = 208
            dop2(298) = 169
            dop2(299) = 88
            dop2(300) = 141
            dop2(301) = 24
            dop2(302) = 208
            dop2(303) = 173
            dop2(304) = 3
            dop2(305) = 59
            dop2(306) = 141
            dop2(307) = 33
            dop2(308) = 208
            dop2(309) = 36
            dop2(310) = 234
            dop2(311) = 169
            dop2(312) = 59
            dop2(313) = 141
            dop2(314) = 17
            dop2(315) = 208
            dop2(316) = 169
            dop2(317) = 104
            dop2(318) = 141
            dop2(319) = 24
            dop2(320) = 208
            dop2(321) = 173
            dop2(322) = 4
            dop2(323) = 59
            dop2(324) = 141
            dop2(325) = 33
            dop2(326) = 208
            dop2(327) = 36
            dop2(328) = 234
            dop2(329) = 169
            dop2(330) = 60
            dop2(331) = 141
            dop2(332) = 17
            dop2(333) = 208
            dop2(334) = 169
            dop2(335) = 120
            dop2(336) = 141
            dop2(337) = 24
            dop2(338) = 208
            dop2(339) = 173
            dop2(340) = 5
            dop2(341) = 59
            dop2(342) = 141
            dop2(343) = 33
            dop2(344) = 208
            dop2(345) = 36
            dop2(346) = 234
            dop2(347) = 169
            dop2(348) = 61
            dop2(349) = 141
            dop2(350) = 17
            dop2(351) = 208
            dop2(352) = 169
            dop2(353) = 8
            dop2(354) = 141
            dop2(355) = 24
            dop2(356) = 208
            dop2(357) = 173
            dop2(358) = 6
            dop2(359) = 59
            dop2(360) = 141
            dop2(361) = 33
            dop2(362) = 208
            dop2(363) = 36
            dop2(364) = 234
            dop2(365) = 169
            dop2(366) = 62
            dop2(367) = 141
            dop2(368) = 17
            dop2(369) = 208
            dop2(370) = 169
            dop2(371) = 24
            dop2(372) = 141
            dop2(373) = 24
            dop2(374) = 208
            dop2(375) = 173
            dop2(376) = 7
            dop2(377) = 59
            dop2(378) = 141
            dop2(379) = 33
            dop2(380) = 208
            dop2(381) = 36
            dop2(382) = 234
            dop2(383) = 169
            dop2(384) = 63
            dop2(385) = 141
            dop2(386) = 17
            dop2(387) = 208
            dop2(388) = 169
            dop2(389) = 40
            dop2(390) = 141
            dop2(391) = 24
            dop2(392) = 208
            dop2(393) = 173
            dop2(394) = 8
            dop2(395) = 59
            dop2(396) = 141
            dop2(397) = 33
            dop2(398) = 208
            dop2(399) = 36
            dop2(400) = 234
            dop2(401) = 169
            dop2(402) = 1
            dop2(403) = 162
            dop2(404) = 0
            dop2(405) = 157
            dop2(406) = 0
            dop2(407) = 216
            dop2(408) = 157
            dop2(409) = 0
            dop2(410) = 217
            dop2(411) = 157
            dop2(412) = 0
            dop2(413) = 218
            dop2(414) = 157
            dop2(415) = 0
            dop2(416) = 219
            dop2(417) = 202
            dop2(418) = 208
            dop2(419) = 241
            dop2(420) = 96
            dop2(421) = 0
            dop2(422) = 0
            dop2(423) = 0
            dop2(424) = 0
            dop2(425) = 0
            dop2(426) = 0
            dop2(427) = 0
            dop2(428) = 0
            dop2(429) = 0
            dop2(430) = 0
            dop2(431) = 0
            dop2(432) = 0
            dop2(433) = 234
            dop2(434) = 234
            dop2(435) = 234
            dop2(436) = 234
            dop2(437) = 238
            dop2(438) = 255
            dop2(439) = 3
            dop2(440) = 206
            dop2(441) = 255
            dop2(442) = 3
            dop2(443) = 162
            dop2(444) = 8
            dop2(445) = 202
            dop2(446) = 16
            dop2(447) = 253
            dop2(448) = 234
            dop2(449) = 238
            dop2(450) = 255
            dop2(451) = 3
            dop2(452) = 206
            dop2(453) = 255
            dop2(454) = 3
            dop2(455) = 162
            dop2(456) = 45
            dop2(457) = 202
            dop2(458) = 208
            dop2(459) = 253
            dop2(460) = 142
            dop2(461) = 21
            dop2(462) = 208
            dop2(463) = 169
            dop2(464) = 63
            dop2(465) = 141
            dop2(466) = 17
            dop2(467) = 208
            dop2(468) = 169
            dop2(469) = 2
            dop2(470) = 141
            dop2(471) = 0
            dop2(472) = 221
            dop2(473) = 32
            dop2(474) = 0
            dop2(475) = 10
            dop2(476) = 234
            dop2(477) = 234
            dop2(478) = 169
            dop2(479) = 1
            dop2(480) = 141
            dop2(481) = 21
            dop2(482) = 208
            dop2(483) = 141
            dop2(484) = 25
            dop2(485) = 208
            dop2(486) = 169
            dop2(487) = 63
            dop2(488) = 141
            dop2(489) = 17
            dop2(490) = 208
            dop2(491) = 76
            dop2(492) = 240
            dop2(493) = 9
            dop2(494) = 0
            dop2(495) = 0
            dop2(496) = 0
            dop2(497) = 173
            dop2(498) = 1
            dop2(499) = 220
            dop2(500) = 41
            dop2(501) = 16
            dop2(502) = 208
            dop2(503) = 5
            dop2(504) = 169
            dop2(505) = 0
            dop2(506) = 141
            dop2(507) = 50
            dop2(508) = 8
            dop2(509) = 76
            dop2(510) = 129
            dop2(511) = 234
            dop2(512) = 0
            stub = dop2
            ' The 513-byte stub shares the buffer's 1,8 header, so after the picture is placed it
            ' is written over data(2) to data(512).
            data(0) = 1
            data(1) = 8
            inject(data, prg, True)
            inject(data, stub, False)
        Else
            ' Formats without a branch of their own copy prg from the address bytes at hbp-1
            ' onward, so data(0) and data(1) carry prg's own load address. Example: hbp = 3 copies
            ' prg(2) to data(0).
            For i = hbp - 1 To prg.Length - 1
                data(i - hbp + 1) = prg(i)
            Next
        End If
        ' The new name comes from ofile, with the first character after the last backslash
        ' replaced by z. For example, C:\pics\game becomes C:\pics\zame.
        tempfile = ofile

        i = InStrRev(tempfile, "\")
        ' The Mid statement overwrites in place with the one character of "z". With no backslash,
        ' InStrRev returns 0 and the very first character is replaced; a trailing backslash leaves
        ' the name as it is.
        If i < tempfile.Length Then Mid(tempfile, i + 1) = "z"

        ' This runs after the copy, so minipaint output gets header 1,18 (4609) in place of prg's
        ' own.
        If picture = pictureformat.minipaint Then
            data(1) = 18
            data(0) = 1
        End If

        ' The result stays False unless one of the WriteAllBytes calls below completes.
        gettempfile = False
        ' Randomize seeds Rnd from the system timer, so separate runs draw different suffixes.
        Randomize()

        ' Appends one letter per pass until name.prg does not exist. At least one letter is always
        ' added, and each collision lengthens the name. 65 + Rnd()*20 lies from 65 to just under
        ' 85; converting it to the Integer code rounds, which gives the letters A through U.
        Do
            tempfile = tempfile & Chr(65 + Rnd() * 20)
        Loop While My.Computer.FileSystem.FileExists(tempfile & ".prg") = True
        tempfile = tempfile & ".prg"

        Try
            ' False overwrites rather than appends, though the loop has already picked a name that
            ' did not exist.
            My.Computer.FileSystem.WriteAllBytes(tempfile, data, False)
            gettempfile = True
        Catch
            ' A second attempt is made only when realsystem is True. It uses settings as the whole
            ' prefix in place of the ofile-derived name, with the same suffix scheme. A failure
            ' there is swallowed and the function returns False.
            If realsystem = True Then
                tempfile = settings
                Do
                    tempfile = tempfile & Chr(65 + Rnd() * 20)
                Loop While My.Computer.FileSystem.FileExists(tempfile & ".prg") = True
                tempfile = tempfile & ".prg"
                Try
                    My.Computer.FileSystem.WriteAllBytes(tempfile, data, False)
                    gettempfile = True
                Catch
                End Try
            End If
        End Try
    End Function

    ''' <summary>
    ''' Each call writes a new temporary file through gettempfile, and the outcome is reported with
    ''' print.
    ''' </summary>
    Sub displaypicture(ByVal picture As pictureformat)
        If gettempfile(picture) = True Then
            ' Quotes around the path keep a name containing spaces as a single command-line
            ' argument.
            file = Chr(34) & tempfile & Chr(34)
            print("Stored a temporary file to be able to display the picture. It will be deleted when this window closes.")
        Else
            print("Could not create temporary file to display the picture.")
        End If
        ' start is set whether or not the write succeeded; on failure, file keeps whatever value
        ' it held before this call.
        start = "x64.exe " + file
    End Sub

    ''' <summary>
    ''' Keeps the name up to three characters past its last dot, so "game.prg1" gives "game.prg".
    ''' With no dot, InStrRev returns 0 and only the first three characters remain.
    ''' </summary>
    Function stripname(ByVal name As String) As String
        ' Strings.Left returns the whole string when the count exceeds its length, so a name with
        ' fewer than three characters after its last dot comes back unchanged.
        Return Strings.Left(name, InStrRev(name, ".") + 3)
    End Function

End Class
