<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Dialog2
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
    Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Dialog2))
    Me.CheckBox_prg = New System.Windows.Forms.CheckBox()
    Me.CheckBox_p00 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_p01 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_p02 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_p03 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_d64 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_d71 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_d81 = New System.Windows.Forms.CheckBox()
    Me.GroupBox1 = New System.Windows.Forms.GroupBox()
    Me.CheckBox_tap = New System.Windows.Forms.CheckBox()
    Me.CheckBox_s00 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_s01 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_s02 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_s03 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_seq = New System.Windows.Forms.CheckBox()
    Me.CheckBox_crt = New System.Windows.Forms.CheckBox()
    Me.CheckBox_d41 = New System.Windows.Forms.CheckBox()
    Me.CheckBox_t64 = New System.Windows.Forms.CheckBox()
    Me.Button1 = New System.Windows.Forms.Button()
    Me.Button2 = New System.Windows.Forms.Button()
    Me.GroupBox1.SuspendLayout
    Me.SuspendLayout
    '
    'CheckBox_prg
    '
    Me.CheckBox_prg.AutoSize = true
    Me.CheckBox_prg.Checked = true
    Me.CheckBox_prg.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_prg.Location = New System.Drawing.Point(20, 33)
    Me.CheckBox_prg.Name = "CheckBox_prg"
    Me.CheckBox_prg.Size = New System.Drawing.Size(41, 17)
    Me.CheckBox_prg.TabIndex = 2
    Me.CheckBox_prg.Text = "prg"
    Me.CheckBox_prg.UseVisualStyleBackColor = true
    '
    'CheckBox_p00
    '
    Me.CheckBox_p00.AutoSize = true
    Me.CheckBox_p00.Checked = true
    Me.CheckBox_p00.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_p00.Location = New System.Drawing.Point(20, 56)
    Me.CheckBox_p00.Name = "CheckBox_p00"
    Me.CheckBox_p00.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_p00.TabIndex = 4
    Me.CheckBox_p00.Text = "p00"
    Me.CheckBox_p00.UseVisualStyleBackColor = true
    '
    'CheckBox_p01
    '
    Me.CheckBox_p01.AutoSize = true
    Me.CheckBox_p01.Checked = true
    Me.CheckBox_p01.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_p01.Location = New System.Drawing.Point(20, 79)
    Me.CheckBox_p01.Name = "CheckBox_p01"
    Me.CheckBox_p01.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_p01.TabIndex = 5
    Me.CheckBox_p01.Text = "p01"
    Me.CheckBox_p01.UseVisualStyleBackColor = true
    '
    'CheckBox_p02
    '
    Me.CheckBox_p02.AutoSize = true
    Me.CheckBox_p02.Checked = true
    Me.CheckBox_p02.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_p02.Location = New System.Drawing.Point(20, 102)
    Me.CheckBox_p02.Name = "CheckBox_p02"
    Me.CheckBox_p02.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_p02.TabIndex = 6
    Me.CheckBox_p02.Text = "p02"
    Me.CheckBox_p02.UseVisualStyleBackColor = true
    '
    'CheckBox_p03
    '
    Me.CheckBox_p03.AutoSize = true
    Me.CheckBox_p03.Checked = true
    Me.CheckBox_p03.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_p03.Location = New System.Drawing.Point(20, 125)
    Me.CheckBox_p03.Name = "CheckBox_p03"
    Me.CheckBox_p03.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_p03.TabIndex = 7
    Me.CheckBox_p03.Text = "p03"
    Me.CheckBox_p03.UseVisualStyleBackColor = true
    '
    'CheckBox_d64
    '
    Me.CheckBox_d64.AutoSize = true
    Me.CheckBox_d64.Checked = true
    Me.CheckBox_d64.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_d64.Location = New System.Drawing.Point(80, 33)
    Me.CheckBox_d64.Name = "CheckBox_d64"
    Me.CheckBox_d64.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_d64.TabIndex = 8
    Me.CheckBox_d64.Text = "d64"
    Me.CheckBox_d64.UseVisualStyleBackColor = true
    '
    'CheckBox_d71
    '
    Me.CheckBox_d71.AutoSize = true
    Me.CheckBox_d71.Checked = true
    Me.CheckBox_d71.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_d71.Location = New System.Drawing.Point(80, 79)
    Me.CheckBox_d71.Name = "CheckBox_d71"
    Me.CheckBox_d71.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_d71.TabIndex = 9
    Me.CheckBox_d71.Text = "d71"
    Me.CheckBox_d71.UseVisualStyleBackColor = true
    '
    'CheckBox_d81
    '
    Me.CheckBox_d81.AutoSize = true
    Me.CheckBox_d81.Checked = true
    Me.CheckBox_d81.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_d81.Location = New System.Drawing.Point(80, 102)
    Me.CheckBox_d81.Name = "CheckBox_d81"
    Me.CheckBox_d81.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_d81.TabIndex = 10
    Me.CheckBox_d81.Text = "d81"
    Me.CheckBox_d81.UseVisualStyleBackColor = true
    '
    'GroupBox1
    '
    Me.GroupBox1.Controls.Add(Me.CheckBox_tap)
    Me.GroupBox1.Controls.Add(Me.CheckBox_s00)
    Me.GroupBox1.Controls.Add(Me.CheckBox_s01)
    Me.GroupBox1.Controls.Add(Me.CheckBox_s02)
    Me.GroupBox1.Controls.Add(Me.CheckBox_s03)
    Me.GroupBox1.Controls.Add(Me.CheckBox_seq)
    Me.GroupBox1.Controls.Add(Me.CheckBox_crt)
    Me.GroupBox1.Controls.Add(Me.CheckBox_d41)
    Me.GroupBox1.Controls.Add(Me.CheckBox_t64)
    Me.GroupBox1.Controls.Add(Me.CheckBox_p00)
    Me.GroupBox1.Controls.Add(Me.CheckBox_d81)
    Me.GroupBox1.Controls.Add(Me.CheckBox_prg)
    Me.GroupBox1.Controls.Add(Me.CheckBox_d71)
    Me.GroupBox1.Controls.Add(Me.CheckBox_p01)
    Me.GroupBox1.Controls.Add(Me.CheckBox_d64)
    Me.GroupBox1.Controls.Add(Me.CheckBox_p02)
    Me.GroupBox1.Controls.Add(Me.CheckBox_p03)
    Me.GroupBox1.Location = New System.Drawing.Point(10, 7)
    Me.GroupBox1.Name = "GroupBox1"
    Me.GroupBox1.Size = New System.Drawing.Size(200, 180)
    Me.GroupBox1.TabIndex = 11
    Me.GroupBox1.TabStop = false
    Me.GroupBox1.Text = "Select file types to associate"
    '
    'CheckBox_tap
    '
    Me.CheckBox_tap.AutoSize = true
    Me.CheckBox_tap.Checked = true
    Me.CheckBox_tap.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_tap.ForeColor = System.Drawing.SystemColors.ControlText
    Me.CheckBox_tap.Location = New System.Drawing.Point(80, 148)
    Me.CheckBox_tap.Name = "CheckBox_tap"
    Me.CheckBox_tap.Size = New System.Drawing.Size(41, 17)
    Me.CheckBox_tap.TabIndex = 19
    Me.CheckBox_tap.Text = "tap"
    Me.CheckBox_tap.UseVisualStyleBackColor = true
    '
    'CheckBox_s00
    '
    Me.CheckBox_s00.AutoSize = true
    Me.CheckBox_s00.Checked = true
    Me.CheckBox_s00.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_s00.Location = New System.Drawing.Point(139, 56)
    Me.CheckBox_s00.Name = "CheckBox_s00"
    Me.CheckBox_s00.Size = New System.Drawing.Size(43, 17)
    Me.CheckBox_s00.TabIndex = 15
    Me.CheckBox_s00.Text = "s00"
    Me.CheckBox_s00.UseVisualStyleBackColor = true
    '
    'CheckBox_s01
    '
    Me.CheckBox_s01.AutoSize = true
    Me.CheckBox_s01.Checked = true
    Me.CheckBox_s01.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_s01.Location = New System.Drawing.Point(139, 79)
    Me.CheckBox_s01.Name = "CheckBox_s01"
    Me.CheckBox_s01.Size = New System.Drawing.Size(43, 17)
    Me.CheckBox_s01.TabIndex = 16
    Me.CheckBox_s01.Text = "s01"
    Me.CheckBox_s01.UseVisualStyleBackColor = true
    '
    'CheckBox_s02
    '
    Me.CheckBox_s02.AutoSize = true
    Me.CheckBox_s02.Checked = true
    Me.CheckBox_s02.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_s02.Location = New System.Drawing.Point(139, 102)
    Me.CheckBox_s02.Name = "CheckBox_s02"
    Me.CheckBox_s02.Size = New System.Drawing.Size(43, 17)
    Me.CheckBox_s02.TabIndex = 17
    Me.CheckBox_s02.Text = "s02"
    Me.CheckBox_s02.UseVisualStyleBackColor = true
    '
    'CheckBox_s03
    '
    Me.CheckBox_s03.AutoSize = true
    Me.CheckBox_s03.Checked = true
    Me.CheckBox_s03.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_s03.Location = New System.Drawing.Point(139, 125)
    Me.CheckBox_s03.Name = "CheckBox_s03"
    Me.CheckBox_s03.Size = New System.Drawing.Size(43, 17)
    Me.CheckBox_s03.TabIndex = 18
    Me.CheckBox_s03.Text = "s03"
    Me.CheckBox_s03.UseVisualStyleBackColor = true
    '
    'CheckBox_seq
    '
    Me.CheckBox_seq.AutoSize = true
    Me.CheckBox_seq.Checked = true
    Me.CheckBox_seq.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_seq.Location = New System.Drawing.Point(139, 33)
    Me.CheckBox_seq.Name = "CheckBox_seq"
    Me.CheckBox_seq.Size = New System.Drawing.Size(43, 17)
    Me.CheckBox_seq.TabIndex = 14
    Me.CheckBox_seq.Text = "seq"
    Me.CheckBox_seq.UseVisualStyleBackColor = true
    '
    'CheckBox_crt
    '
    Me.CheckBox_crt.AutoSize = true
    Me.CheckBox_crt.Checked = true
    Me.CheckBox_crt.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_crt.Location = New System.Drawing.Point(20, 148)
    Me.CheckBox_crt.Name = "CheckBox_crt"
    Me.CheckBox_crt.Size = New System.Drawing.Size(38, 17)
    Me.CheckBox_crt.TabIndex = 13
    Me.CheckBox_crt.Text = "crt"
    Me.CheckBox_crt.UseVisualStyleBackColor = true
    '
    'CheckBox_d41
    '
    Me.CheckBox_d41.AutoSize = true
    Me.CheckBox_d41.Checked = true
    Me.CheckBox_d41.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_d41.Location = New System.Drawing.Point(80, 56)
    Me.CheckBox_d41.Name = "CheckBox_d41"
    Me.CheckBox_d41.Size = New System.Drawing.Size(44, 17)
    Me.CheckBox_d41.TabIndex = 12
    Me.CheckBox_d41.Text = "d41"
    Me.CheckBox_d41.UseVisualStyleBackColor = true
    '
    'CheckBox_t64
    '
    Me.CheckBox_t64.AutoSize = true
    Me.CheckBox_t64.Checked = true
    Me.CheckBox_t64.CheckState = System.Windows.Forms.CheckState.Checked
    Me.CheckBox_t64.Location = New System.Drawing.Point(80, 125)
    Me.CheckBox_t64.Name = "CheckBox_t64"
    Me.CheckBox_t64.Size = New System.Drawing.Size(41, 17)
    Me.CheckBox_t64.TabIndex = 11
    Me.CheckBox_t64.Text = "t64"
    Me.CheckBox_t64.UseVisualStyleBackColor = true
    '
    'Button1
    '
    Me.Button1.Location = New System.Drawing.Point(100, 193)
    Me.Button1.Name = "Button1"
    Me.Button1.Size = New System.Drawing.Size(52, 23)
    Me.Button1.TabIndex = 12
    Me.Button1.Text = "Ok"
    Me.Button1.UseVisualStyleBackColor = true
    '
    'Button2
    '
    Me.Button2.Location = New System.Drawing.Point(158, 193)
    Me.Button2.Name = "Button2"
    Me.Button2.Size = New System.Drawing.Size(52, 23)
    Me.Button2.TabIndex = 13
    Me.Button2.Text = "Skip"
    Me.Button2.UseVisualStyleBackColor = true
    '
    'Dialog2
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.BackColor = System.Drawing.Color.LightSteelBlue
    Me.CausesValidation = false
    Me.ClientSize = New System.Drawing.Size(220, 221)
    Me.Controls.Add(Me.Button2)
    Me.Controls.Add(Me.Button1)
    Me.Controls.Add(Me.GroupBox1)
    Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
    Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
    Me.MaximizeBox = false
    Me.MinimizeBox = false
    Me.Name = "Dialog2"
    Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
    Me.Text = "PRG Starter - File types"
    Me.TopMost = true
    Me.GroupBox1.ResumeLayout(false)
    Me.GroupBox1.PerformLayout
    Me.ResumeLayout(false)

End Sub
    Friend WithEvents CheckBox_prg As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_p00 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_p01 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_p02 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_p03 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_d64 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_d71 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_d81 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents CheckBox_t64 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_d41 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_crt As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_seq As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_s00 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_s01 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_s02 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_s03 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBox_tap As System.Windows.Forms.CheckBox
End Class
