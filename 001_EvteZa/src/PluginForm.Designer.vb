<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PluginForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PluginForm))
        Me.Vpc = New System.Windows.Forms.NumericUpDown()
        Me.Vzfeed = New System.Windows.Forms.NumericUpDown()
        Me.Vpd = New System.Windows.Forms.NumericUpDown()
        Me.Vpsx = New System.Windows.Forms.NumericUpDown()
        Me.Ll = New System.Windows.Forms.Label()
        Me.Lpsx = New System.Windows.Forms.Label()
        Me.Lpc = New System.Windows.Forms.Label()
        Me.Lpd = New System.Windows.Forms.Label()
        Me.Lzfeed = New System.Windows.Forms.Label()
        Me.Lyl = New System.Windows.Forms.Label()
        Me.Lxl = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.BtnToUCCNC = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Ltp = New System.Windows.Forms.Label()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.TextBox3 = New System.Windows.Forms.TextBox()
        Me.Lszh = New System.Windows.Forms.Label()
        Me.Lsl = New System.Windows.Forms.Label()
        Me.Vsl = New System.Windows.Forms.NumericUpDown()
        Me.Vpsy = New System.Windows.Forms.NumericUpDown()
        Me.Lpsy = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Vtzh = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.warning = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Vyp = New System.Windows.Forms.TextBox()
        Me.Vxp = New System.Windows.Forms.TextBox()
        Me.RadioManual = New System.Windows.Forms.RadioButton()
        Me.RadioAuto = New System.Windows.Forms.RadioButton()
        Me.Checkmap = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        CType(Me.Vpc, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vzfeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vpd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vpsx, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vsl, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Vpsy, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Vpc
        '
        Me.Vpc.Enabled = False
        Me.Vpc.Location = New System.Drawing.Point(212, 602)
        Me.Vpc.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.Vpc.Minimum = New Decimal(New Integer() {2, 0, 0, 0})
        Me.Vpc.Name = "Vpc"
        Me.Vpc.Size = New System.Drawing.Size(52, 20)
        Me.Vpc.TabIndex = 110
        Me.Vpc.Value = New Decimal(New Integer() {2, 0, 0, 0})
        '
        'Vzfeed
        '
        Me.Vzfeed.Enabled = False
        Me.Vzfeed.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Vzfeed.Location = New System.Drawing.Point(481, 577)
        Me.Vzfeed.Maximum = New Decimal(New Integer() {500, 0, 0, 0})
        Me.Vzfeed.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.Vzfeed.Name = "Vzfeed"
        Me.Vzfeed.Size = New System.Drawing.Size(52, 20)
        Me.Vzfeed.TabIndex = 160
        Me.Vzfeed.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Vpd
        '
        Me.Vpd.Enabled = False
        Me.Vpd.Location = New System.Drawing.Point(212, 628)
        Me.Vpd.Maximum = New Decimal(New Integer() {1, 0, 0, -2147483648})
        Me.Vpd.Minimum = New Decimal(New Integer() {200, 0, 0, -2147483648})
        Me.Vpd.Name = "Vpd"
        Me.Vpd.Size = New System.Drawing.Size(52, 20)
        Me.Vpd.TabIndex = 120
        Me.Vpd.ThousandsSeparator = True
        Me.Vpd.Value = New Decimal(New Integer() {8, 0, 0, -2147483648})
        '
        'Vpsx
        '
        Me.Vpsx.Enabled = False
        Me.Vpsx.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Vpsx.Location = New System.Drawing.Point(363, 576)
        Me.Vpsx.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Vpsx.Name = "Vpsx"
        Me.Vpsx.Size = New System.Drawing.Size(52, 20)
        Me.Vpsx.TabIndex = 130
        Me.Vpsx.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Ll
        '
        Me.Ll.AutoSize = True
        Me.Ll.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Ll.Location = New System.Drawing.Point(9, 581)
        Me.Ll.Name = "Ll"
        Me.Ll.Size = New System.Drawing.Size(41, 13)
        Me.Ll.TabIndex = 58
        Me.Ll.Text = "Lines ="
        '
        'Lpsx
        '
        Me.Lpsx.AutoSize = True
        Me.Lpsx.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lpsx.Location = New System.Drawing.Point(274, 580)
        Me.Lpsx.Name = "Lpsx"
        Me.Lpsx.Size = New System.Drawing.Size(87, 13)
        Me.Lpsx.TabIndex = 56
        Me.Lpsx.Text = "Probe Spacing X"
        '
        'Lpc
        '
        Me.Lpc.AutoSize = True
        Me.Lpc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lpc.Location = New System.Drawing.Point(120, 604)
        Me.Lpc.Name = "Lpc"
        Me.Lpc.Size = New System.Drawing.Size(86, 13)
        Me.Lpc.TabIndex = 55
        Me.Lpc.Text = "Probe Clearence"
        '
        'Lpd
        '
        Me.Lpd.AutoSize = True
        Me.Lpd.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lpd.Location = New System.Drawing.Point(139, 629)
        Me.Lpd.Name = "Lpd"
        Me.Lpd.Size = New System.Drawing.Size(67, 13)
        Me.Lpd.TabIndex = 54
        Me.Lpd.Text = "Probe Depth"
        '
        'Lzfeed
        '
        Me.Lzfeed.AutoSize = True
        Me.Lzfeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lzfeed.Location = New System.Drawing.Point(434, 579)
        Me.Lzfeed.Name = "Lzfeed"
        Me.Lzfeed.Size = New System.Drawing.Size(41, 13)
        Me.Lzfeed.TabIndex = 53
        Me.Lzfeed.Text = "Z Feed"
        '
        'Lyl
        '
        Me.Lyl.AutoSize = True
        Me.Lyl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lyl.Location = New System.Drawing.Point(9, 630)
        Me.Lyl.Name = "Lyl"
        Me.Lyl.Size = New System.Drawing.Size(59, 13)
        Me.Lyl.TabIndex = 52
        Me.Lyl.Text = "Y Length ="
        '
        'Lxl
        '
        Me.Lxl.AutoSize = True
        Me.Lxl.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lxl.Location = New System.Drawing.Point(9, 604)
        Me.Lxl.Name = "Lxl"
        Me.Lxl.Size = New System.Drawing.Size(59, 13)
        Me.Lxl.TabIndex = 51
        Me.Lxl.Text = "X Length ="
        '
        'TextBox1
        '
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBox1.Location = New System.Drawing.Point(524, 22)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox1.ShortcutsEnabled = False
        Me.TextBox1.Size = New System.Drawing.Size(135, 531)
        Me.TextBox1.TabIndex = 49
        Me.TextBox1.Visible = False
        Me.TextBox1.WordWrap = False
        '
        'BtnToUCCNC
        '
        Me.BtnToUCCNC.Enabled = False
        Me.BtnToUCCNC.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnToUCCNC.Location = New System.Drawing.Point(575, 578)
        Me.BtnToUCCNC.Name = "BtnToUCCNC"
        Me.BtnToUCCNC.Size = New System.Drawing.Size(144, 65)
        Me.BtnToUCCNC.TabIndex = 99
        Me.BtnToUCCNC.Text = "Create GCode and send to UCCNC"
        Me.BtnToUCCNC.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.Black
        Me.PictureBox1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(806, 556)
        Me.PictureBox1.TabIndex = 47
        Me.PictureBox1.TabStop = False
        '
        'Ltp
        '
        Me.Ltp.AutoSize = True
        Me.Ltp.Location = New System.Drawing.Point(434, 630)
        Me.Ltp.Name = "Ltp"
        Me.Ltp.Size = New System.Drawing.Size(71, 13)
        Me.Ltp.TabIndex = 72
        Me.Ltp.Text = "Total points ="
        '
        'TextBox2
        '
        Me.TextBox2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBox2.Location = New System.Drawing.Point(665, 22)
        Me.TextBox2.Multiline = True
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox2.ShortcutsEnabled = False
        Me.TextBox2.Size = New System.Drawing.Size(135, 531)
        Me.TextBox2.TabIndex = 73
        Me.TextBox2.Visible = False
        Me.TextBox2.WordWrap = False
        '
        'TextBox3
        '
        Me.TextBox3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.TextBox3.Location = New System.Drawing.Point(383, 22)
        Me.TextBox3.Multiline = True
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TextBox3.ShortcutsEnabled = False
        Me.TextBox3.Size = New System.Drawing.Size(135, 531)
        Me.TextBox3.TabIndex = 75
        Me.TextBox3.Visible = False
        Me.TextBox3.WordWrap = False
        '
        'Lszh
        '
        Me.Lszh.AutoSize = True
        Me.Lszh.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lszh.Location = New System.Drawing.Point(133, 579)
        Me.Lszh.Name = "Lszh"
        Me.Lszh.Size = New System.Drawing.Size(72, 13)
        Me.Lszh.TabIndex = 57
        Me.Lszh.Text = "Tool Z Heigth"
        '
        'Lsl
        '
        Me.Lsl.AutoSize = True
        Me.Lsl.Location = New System.Drawing.Point(275, 628)
        Me.Lsl.Name = "Lsl"
        Me.Lsl.Size = New System.Drawing.Size(81, 13)
        Me.Lsl.TabIndex = 78
        Me.Lsl.Text = "Segment length"
        '
        'Vsl
        '
        Me.Vsl.Enabled = False
        Me.Vsl.Location = New System.Drawing.Point(363, 626)
        Me.Vsl.Maximum = New Decimal(New Integer() {25, 0, 0, 0})
        Me.Vsl.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Vsl.Name = "Vsl"
        Me.Vsl.Size = New System.Drawing.Size(52, 20)
        Me.Vsl.TabIndex = 150
        Me.Vsl.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'Vpsy
        '
        Me.Vpsy.Enabled = False
        Me.Vpsy.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.Vpsy.Location = New System.Drawing.Point(363, 600)
        Me.Vpsy.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.Vpsy.Name = "Vpsy"
        Me.Vpsy.Size = New System.Drawing.Size(52, 20)
        Me.Vpsy.TabIndex = 140
        Me.Vpsy.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Lpsy
        '
        Me.Lpsy.AutoSize = True
        Me.Lpsy.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lpsy.Location = New System.Drawing.Point(274, 604)
        Me.Lpsy.Name = "Lpsy"
        Me.Lpsy.Size = New System.Drawing.Size(87, 13)
        Me.Lpsy.TabIndex = 80
        Me.Lpsy.Text = "Probe Spacing Y"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Maroon
        Me.Label2.Location = New System.Drawing.Point(385, 656)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(334, 13)
        Me.Label2.TabIndex = 181
        Me.Label2.Text = "Please feel free to contact me at anytime for bug's and suggestions at"
        '
        'Vtzh
        '
        Me.Vtzh.Enabled = False
        Me.Vtzh.Location = New System.Drawing.Point(212, 576)
        Me.Vtzh.Name = "Vtzh"
        Me.Vtzh.Size = New System.Drawing.Size(52, 20)
        Me.Vtzh.TabIndex = 100
        Me.Vtzh.Text = "0"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.ForeColor = System.Drawing.Color.Green
        Me.Label6.Location = New System.Drawing.Point(5, 656)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(240, 13)
        Me.Label6.TabIndex = 185
        Me.Label6.Text = "Tool Z Height will be supported in future releases."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Olive
        Me.Label3.Location = New System.Drawing.Point(716, 656)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(103, 13)
        Me.Label3.TabIndex = 186
        Me.Label3.Text = "support@maker.example"
        '
        'warning
        '
        Me.warning.AutoSize = True
        Me.warning.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.warning.ForeColor = System.Drawing.Color.Olive
        Me.warning.Location = New System.Drawing.Point(216, 255)
        Me.warning.Name = "warning"
        Me.warning.Size = New System.Drawing.Size(422, 25)
        Me.warning.TabIndex = 187
        Me.warning.Text = "First load file in UCCNC or Drop it here"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(796, 636)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(21, 13)
        Me.Label5.TabIndex = 190
        Me.Label5.Text = "YP"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(796, 613)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(21, 13)
        Me.Label4.TabIndex = 189
        Me.Label4.Text = "XP"
        '
        'Vyp
        '
        Me.Vyp.Enabled = False
        Me.Vyp.Location = New System.Drawing.Point(734, 633)
        Me.Vyp.Name = "Vyp"
        Me.Vyp.Size = New System.Drawing.Size(56, 20)
        Me.Vyp.TabIndex = 200
        Me.Vyp.Text = "0"
        '
        'Vxp
        '
        Me.Vxp.Enabled = False
        Me.Vxp.Location = New System.Drawing.Point(734, 609)
        Me.Vxp.Name = "Vxp"
        Me.Vxp.Size = New System.Drawing.Size(56, 20)
        Me.Vxp.TabIndex = 190
        Me.Vxp.Text = "0"
        '
        'RadioManual
        '
        Me.RadioManual.AutoSize = True
        Me.RadioManual.Checked = True
        Me.RadioManual.Enabled = False
        Me.RadioManual.Location = New System.Drawing.Point(735, 574)
        Me.RadioManual.Name = "RadioManual"
        Me.RadioManual.Size = New System.Drawing.Size(85, 17)
        Me.RadioManual.TabIndex = 170
        Me.RadioManual.TabStop = True
        Me.RadioManual.Text = "Manual Zero"
        Me.RadioManual.UseVisualStyleBackColor = True
        '
        'RadioAuto
        '
        Me.RadioAuto.AutoSize = True
        Me.RadioAuto.Enabled = False
        Me.RadioAuto.Location = New System.Drawing.Point(735, 590)
        Me.RadioAuto.Name = "RadioAuto"
        Me.RadioAuto.Size = New System.Drawing.Size(72, 17)
        Me.RadioAuto.TabIndex = 180
        Me.RadioAuto.Text = "Auto Zero"
        Me.RadioAuto.UseVisualStyleBackColor = True
        '
        'Checkmap
        '
        Me.Checkmap.AutoSize = True
        Me.Checkmap.Enabled = False
        Me.Checkmap.Location = New System.Drawing.Point(437, 605)
        Me.Checkmap.Name = "Checkmap"
        Me.Checkmap.Size = New System.Drawing.Size(15, 14)
        Me.Checkmap.TabIndex = 201
        Me.Checkmap.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(457, 606)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(94, 13)
        Me.Label1.TabIndex = 202
        Me.Label1.Text = "Create Digitize File"
        '
        'PluginForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(829, 673)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Checkmap)
        Me.Controls.Add(Me.RadioAuto)
        Me.Controls.Add(Me.RadioManual)
        Me.Controls.Add(Me.Vyp)
        Me.Controls.Add(Me.Vxp)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.warning)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Vtzh)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Vpsy)
        Me.Controls.Add(Me.Lpsy)
        Me.Controls.Add(Me.Vsl)
        Me.Controls.Add(Me.Lsl)
        Me.Controls.Add(Me.TextBox3)
        Me.Controls.Add(Me.TextBox2)
        Me.Controls.Add(Me.Ltp)
        Me.Controls.Add(Me.Vpc)
        Me.Controls.Add(Me.Vzfeed)
        Me.Controls.Add(Me.Vpd)
        Me.Controls.Add(Me.Vpsx)
        Me.Controls.Add(Me.Ll)
        Me.Controls.Add(Me.Lszh)
        Me.Controls.Add(Me.Lpsx)
        Me.Controls.Add(Me.Lpc)
        Me.Controls.Add(Me.Lpd)
        Me.Controls.Add(Me.Lzfeed)
        Me.Controls.Add(Me.Lyl)
        Me.Controls.Add(Me.Lxl)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.BtnToUCCNC)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "PluginForm"
        Me.Text = "EvteZa -"
        CType(Me.Vpc, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vzfeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vpd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vpsx, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vsl, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Vpsy, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Vpc As System.Windows.Forms.NumericUpDown
    Friend WithEvents Vzfeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents Vpd As System.Windows.Forms.NumericUpDown
    Friend WithEvents Vpsx As System.Windows.Forms.NumericUpDown
    Friend WithEvents Ll As System.Windows.Forms.Label
    Friend WithEvents Lpsx As System.Windows.Forms.Label
    Friend WithEvents Lpc As System.Windows.Forms.Label
    Friend WithEvents Lpd As System.Windows.Forms.Label
    Friend WithEvents Lzfeed As System.Windows.Forms.Label
    Friend WithEvents Lyl As System.Windows.Forms.Label
    Friend WithEvents Lxl As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents BtnToUCCNC As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Ltp As System.Windows.Forms.Label
    Friend WithEvents TextBox2 As System.Windows.Forms.TextBox
    Friend WithEvents TextBox3 As System.Windows.Forms.TextBox
    Friend WithEvents Lszh As System.Windows.Forms.Label
    Friend WithEvents Lsl As System.Windows.Forms.Label
    Friend WithEvents Vsl As System.Windows.Forms.NumericUpDown
    Friend WithEvents Vpsy As System.Windows.Forms.NumericUpDown
    Friend WithEvents Lpsy As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Vtzh As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents warning As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Vyp As System.Windows.Forms.TextBox
    Friend WithEvents Vxp As System.Windows.Forms.TextBox
    Friend WithEvents RadioManual As System.Windows.Forms.RadioButton
    Friend WithEvents RadioAuto As System.Windows.Forms.RadioButton
    Friend WithEvents Checkmap As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
