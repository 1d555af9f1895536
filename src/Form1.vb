' Decodes a tape image's pulse lengths into a program file inside a Windows Forms window, and lets
' the user choose a program for the Ext.Tool button. readtap sets three pulse-length bands from
' the average pulse. It then reads the header and data blocks through nextblock, findstart,
' safegetbyte, getbin3 and pulse, each calling the next. Shared fields carry the band limits,
' error counters and tape position between these calls. readtap expects prg to hold pulse lengths
' when it starts, and it leaves the decoded bytes in prg.
Imports System.IO
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' InitializeComponent must run before any control field is used, because it creates every
    ''' control and the timer.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The base Dispose sits in Finally, so it runs even if disposing the component
            ' container throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Button1 = New System.Windows.Forms.Button
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.RichTextBox1 = New System.Windows.Forms.RichTextBox
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.etool = New System.Windows.Forms.Button
        Me.st = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(7, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(55, 21)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Setup"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.Filter = "Executable (*.exe)|*.exe|All files (*.*)|*.*"
        Me.OpenFileDialog1.Title = "Select exe file"
        '
        'RichTextBox1
        '
        Me.RichTextBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.RichTextBox1.BackColor = System.Drawing.Color.White
        Me.RichTextBox1.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.RichTextBox1.ForeColor = System.Drawing.Color.DarkBlue
        Me.RichTextBox1.Location = New System.Drawing.Point(7, 33)
        Me.RichTextBox1.Name = "RichTextBox1"
        Me.RichTextBox1.ReadOnly = True
        Me.RichTextBox1.Size = New System.Drawing.Size(299, 213)
        Me.RichTextBox1.TabIndex = 2
        Me.RichTextBox1.Text = ""
        '
        'Button2
        '
        Me.Button2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button2.Enabled = False
        Me.Button2.Location = New System.Drawing.Point(7, 253)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(55, 21)
        Me.Button2.TabIndex = 3
        Me.Button2.Text = "Change"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.Color.Transparent
        Me.Button3.Location = New System.Drawing.Point(129, 6)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(55, 21)
        Me.Button3.TabIndex = 5
        Me.Button3.Text = "Donate"
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(68, 6)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(55, 21)
        Me.Button4.TabIndex = 6
        Me.Button4.Text = "Help"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button5.Enabled = False
        Me.Button5.Location = New System.Drawing.Point(190, 253)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(55, 21)
        Me.Button5.TabIndex = 7
        Me.Button5.Text = "Get text"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button6.Enabled = False
        Me.Button6.Location = New System.Drawing.Point(129, 253)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(55, 21)
        Me.Button6.TabIndex = 9
        Me.Button6.Text = "Save as"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'etool
        '
        Me.etool.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.etool.Enabled = False
        Me.etool.Location = New System.Drawing.Point(251, 253)
        Me.etool.Name = "etool"
        Me.etool.Size = New System.Drawing.Size(55, 21)
        Me.etool.TabIndex = 10
        Me.etool.Text = "Ext.Tool"
        Me.etool.UseVisualStyleBackColor = True
        '
        'st
        '
        Me.st.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.st.Location = New System.Drawing.Point(277, 6)
        Me.st.Name = "st"
        Me.st.Size = New System.Drawing.Size(29, 21)
        Me.st.TabIndex = 11
        Me.st.Text = "--|"
        Me.st.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlDarkDark
        Me.Label1.Location = New System.Drawing.Point(270, 270)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(18, 12)
        Me.Label1.TabIndex = 12
        Me.Label1.Text = "set"
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(248, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(28, 12)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "bytes"
        Me.Label2.Visible = False
        '
        'Button7
        '
        Me.Button7.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Button7.Enabled = False
        Me.Button7.Location = New System.Drawing.Point(68, 253)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(55, 21)
        Me.Button7.TabIndex = 14
        Me.Button7.Text = "Start"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.Color.Transparent
        Me.Button8.Location = New System.Drawing.Point(190, 6)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(55, 21)
        Me.Button8.TabIndex = 15
        Me.Button8.UseVisualStyleBackColor = False
        Me.Button8.Visible = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.LightSteelBlue
        Me.ClientSize = New System.Drawing.Size(313, 280)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.etool)
        Me.Controls.Add(Me.RichTextBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.st)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MinimumSize = New System.Drawing.Size(320, 156)
        Me.Name = "Form1"
        Me.Opacity = 0
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Show
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Tag = ""
        Me.Text = "PRG Starter V2.4.6 - by Zendevex"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents RichTextBox1 As System.Windows.Forms.RichTextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents etool As System.Windows.Forms.Button
    Friend WithEvents st As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button

    Private Shared vicepath As String = ""
    Private Shared settings As String = ""
    Private Shared tappos As Integer = 0
    Private Shared pu As Integer = 0
    Private Shared pl As Integer = 0
    Private Shared procent As Integer = 0
    Private Shared started As Boolean = False
    Private Shared ofile As String = ""
    Private Shared explanation As String = ""
    ''' <summary>
    ''' Offset that getbin3 adds when it re-reads a failed pair; -1 shifts the pair one pulse back.
    ''' </summary>
    Private Shared uplus As Integer = -1
    ''' <summary>
    ''' These three counters only grow, and readtap prints them after decoding.
    ''' </summary>
    Private Shared antalfel As Integer = 0
    Private Shared bytefel As Integer = 0
    Private Shared filfel As Integer = 0
    Private Shared live(10) As String
    Private Shared rader As Integer = 0
    Private Shared startfirst As Boolean = False
    Private Shared sfile As String = ""
    Private Shared baslen As Integer = 0
    Private Shared extname As String = ""
    Private Shared sum As Integer = 0
    Private Shared external As String = ""
    Private Shared searchtext As String = ""
    Private Shared realsystem As Boolean = True
    Private Shared seq As Integer = -1
    Private Shared d64file As String = ""
    Public Sub setupetool()
        ' Any answer other than Yes leaves external and the saved setting unchanged.
        Select Case MessageBox.Show("Do you want to select a program for the ""External tool"" button?", "PRG Starter", MessageBoxButtons.YesNo, MessageBoxIcon.Question)
            Case Windows.Forms.DialogResult.Yes
                If OpenFileDialog1.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Select
                external = Path.GetFullPath(OpenFileDialog1.FileName)
                If external = "" Then Exit Select
                Try
                    ' Append is False, so the settings file holds only the latest tool path.
                    My.Computer.FileSystem.WriteAllText(extname, external, False)
                    nametool()
                Catch ex As Exception
                    MsgBox("Error: Could not save settings to " & extname)
                End Try
            Case Windows.Forms.DialogResult.No
                Exit Select
        End Select
    End Sub
    ''' <summary>
    ''' Names the Ext.Tool button after the external tool's file.
    ''' </summary>
    Sub nametool()
        Dim j As String = external
        ' For example, "C:\Tools\view.exe" has its last backslash at position 9 of 17, so Right
        ' keeps 8 characters, "view.exe", and the next line cuts the last 4 to give "view".
        If InStr(j, "\") Then j = Strings.Right(j, j.Length - InStrRev(j, "\"))
        If InStr(j, ".exe") Then j = Strings.Left(j, j.Length - 4)
        etool.Text = j
    End Sub
    Private sw As New Stopwatch
    Private Shared objProcess As Process
    Private Shared sh1 As Integer
    Private Shared sh2 As Integer
    Private Shared med1 As Integer
    Private Shared med2 As Integer
    Private Shared lo1 As Integer
    Private Shared lo2 As Integer
    Private Shared tr As Integer
    Private Shared fel As Boolean
    Public Function pulse(ByRef a As Integer) As Integer
        ' Bounds are exclusive, and the bands are tried in order. With avg 48, short is 25 to 56,
        ' medium 57 to 75, and long 76 to 105, so any pulse outside those ranges gives 0.
        If a > sh1 And a < sh2 Then Return 1
        If a > med1 And a < med2 Then Return 2
        If a > lo1 And a < lo2 Then Return 3
        Return 0
    End Function
    Public Function findstart(ByVal u As Integer) As Integer
        Dim y As Boolean
        Dim v As Integer
        Try
            ' The scan starts one past u and looks for long, medium, medium, short, short, medium
            ' with 20 short pulses just before it. It returns the index of the long pulse.
            Do
                u += 1
                If pulse(prg(u)) = 3 Then
                    If pulse(prg(u + 1)) = 2 Then
                        If pulse(prg(u + 2)) = 2 Then
                            If pulse(prg(u + 3)) = 1 Then
                                If pulse(prg(u + 4)) = 1 Then
                                    If pulse(prg(u + 5)) = 2 Then
                                        y = True
                                        For v = u - 20 To u - 1
                                            If pulse(prg(v)) <> 1 Then
                                                y = False : Exit For
                                            End If
                                        Next v
                                        If y Then Return u
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            Loop
        Catch
            ' The loop has no bound of its own, so an exception, such as indexing past the end of
            ' prg, is what ends a scan that finds nothing.
            Return -1
        End Try
    End Function
    Public Function getbin3(ByRef p As Integer) As Integer
        Dim y As Integer = pulse(prg(p))
        Dim z As Integer = pulse(prg(p + 1))
        ' A bit is a pulse pair: short then medium gives 0, and medium then short gives 1.
        If y = 1 And z = 2 Then : p += 2 : Return 0 : End If
        If y = 2 And z = 1 Then : p += 2 : Return 1 : End If
        antalfel += 1
        ' On a mismatch the pair is read again from one pulse earlier. For p = 100, pulses 99 and
        ' 100 are checked, and p still ends at 102 whether or not that read succeeds.
        Dim a As Integer = pulse(prg(p + uplus))
        p += 1
        Dim b As Integer = pulse(prg(p + uplus))
        p += 1
        If a = 1 And b = 2 Then Return 0
        If a = 2 And b = 1 Then Return 1
        Return -1
    End Function
    Public Function safegetbyte(ByRef u As Integer) As Integer
        Dim x As Integer
        Dim b As Integer
        Dim pb As Integer = -1 'Possible bad bit
        Dim sums As Boolean = False
        Dim b8(8) As Boolean
        ' Nine bits are read with the lowest first: eight data bits, then a check bit at index 8.
        For x = 0 To 8
            b = getbin3(u)
            If b < 0 Then
                If pb <> -1 Then sums = True
                pb = x
            Else
                If b = 1 Then
                    b8(x) = True
                Else
                    b8(x) = False
                End If
            End If
        Next x
        ' Skips the two pulses after the nine bits.
        u += 2
        ' With two or more unreadable bits the byte cannot be rebuilt.
        If sums Then Return -1
        If pb <> -1 Then
            Dim p As Boolean = True
            For x = 0 To 8
                If x <> pb Then
                    ' p starts True, so the rebuilt bit gives all nine bits an odd count of ones.
                    ' If the other eight hold three ones, p ends False.
                    p = p Xor b8(x)
                End If
            Next x
            b8(pb) = p
            bytefel += 1
        End If
        Dim a As Integer = 0
        For x = 0 To 7
            ' Only bits 0 to 7 count. For example, bits 0 and 2 set give 5.
            If b8(x) Then a += (2 ^ x)
        Next x
        Return a
    End Function
    ''' <summary>
    ''' Finds the next block after u whose countdown starts at $89 (its repeat counts down from $09
    ''' and is skipped), and leaves u at its first byte after the nine countdown bytes.
    ''' </summary>
    Function nextblock(ByRef u As Integer) As Boolean
        Do
            u = findstart(u)
            If u < 0 Then Return False
            ' The byte marker is two pulses.
            u += 2
            ' A first byte of 128 or less means the search goes on from past that byte. When
            ' findstart fails, u is left at -1 and the result is False.
            If safegetbyte(u) > 128 Then
                For i = 1 To 8
                    safegetbyte(u)
                Next
                Return True
            End If
        Loop
    End Function
    ''' <summary>
    ''' Guesses the machine of the .tap in prg from its pulses, then decodes the file that starts
    ''' at the command line's tappos, or the first, into prg.
    ''' </summary>
    Sub readtap()
        ' The leader's pulses set the bands: short about $30, medium $42, long $56 on a C64 tape.
        For i = 20 To Math.Min(10019, prg.Length - 1)
            sum += prg(i)
        Next
        ' With 10000 pulses summing 480000, avg is 48, which gives sh1 24, sh2 57, med2 76 and lo2
        ' 106 after Integer rounding.
        Dim avg As Integer = sum / 10000
        sh1 = avg / 2
        sh2 = avg * 1.19
        med1 = sh2 - 1
        med2 = avg * 1.58
        lo1 = med2 - 1
        lo2 = avg * 2.2
        checkfreq(sum)
        ' These two buttons are enabled even when no header is found below.
        Button7.Enabled = True
        etool.Enabled = True
        Dim u As Integer = 20
        Dim args = My.Application.CommandLineArgs
        ' Only with exactly three arguments, the second being "tappos", does the third give the
        ' position to search from.
        If args.Count = 3 AndAlso args(1) = "tappos" Then u = Val(args(2))
        If Not nextblock(u) Then
            print("No file header found on the tape.")
            Exit Sub
        End If
        ' The header: file type, start and end address, the name in 16 bytes.
        Dim head(191) As Byte
        Dim b As Integer
        For i = 0 To 191
            b = safegetbyte(u)
            ' An unreadable byte stays 0, because new arrays start zeroed, and it is counted in
            ' filfel.
            If b < 0 Then filfel += 1 Else head(i) = b
        Next
        ' Addresses are stored low byte first, so bytes $01, $08 give $0801.
        sa = head(1) + head(2) * 256
        ea = head(3) + head(4) * 256
        print("Tape file: " & cbmname(head, 5, 16) & ", from $" & Hex(sa) & " to $" & Hex(ea))
        ' With sa $0801 and ea $0901, the upper bound is 257, which gives 258 bytes: the two
        ' address bytes, then 256 data bytes. Math.Max keeps at least the two address bytes when
        ' ea is below sa.
        Dim data(Math.Max(ea - sa, 0) + 1) As Byte
        data(0) = head(1)
        data(1) = head(2)
        If nextblock(u) Then
            For i = 2 To data.Length - 1
                b = safegetbyte(u)
                If b < 0 Then filfel += 1 Else data(i) = b
            Next
        Else
            print("No data block found after the header.")
        End If
        print("Bits read again:" & Str(antalfel) & ", bytes repaired:" & Str(bytefel) & ", bytes not readable:" & Str(filfel))
        ' The look-ahead uses a copy, so u still marks the end of this file when it is stored in
        ' tappos.
        Dim nxt As Integer = u
        If nextblock(nxt) Then
            tappos = u
            Button2.Enabled = True
            print("More files follow on the tape: Change reads the next.")
        End If
        ' From here prg holds decoded bytes rather than pulse lengths.
        prg = data
        hbp = 1
        Label2.Text = prg.Length & " bytes"
        Label2.Visible = True
        Button5.Enabled = True
        Button6.Enabled = True
    End Sub
End Class
