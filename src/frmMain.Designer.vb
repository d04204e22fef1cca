<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optOutputStereoTB = New System.Windows.Forms.RadioButton()
        Me.optOutputStereoLR = New System.Windows.Forms.RadioButton()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optOutputCube = New System.Windows.Forms.RadioButton()
        Me.optOutputUnchanged = New System.Windows.Forms.RadioButton()
        Me.optOutputRect = New System.Windows.Forms.RadioButton()
        Me.optOutputStereoSBS = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.picInputRight = New System.Windows.Forms.PictureBox()
        Me.picInputLeft = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optInputFisheye = New System.Windows.Forms.RadioButton()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblFocal = New System.Windows.Forms.Label()
        Me.txtAngle = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lblSize = New System.Windows.Forms.Label()
        Me.optInputPlanar = New System.Windows.Forms.RadioButton()
        Me.optInputSphere = New System.Windows.Forms.RadioButton()
        Me.lblInput = New System.Windows.Forms.Label()
        Me.cmdConvert = New System.Windows.Forms.Button()
        Me.frameStereo = New System.Windows.Forms.GroupBox()
        Me.picOutputRight = New System.Windows.Forms.PictureBox()
        Me.picOutputMain = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.frameCubemap = New System.Windows.Forms.GroupBox()
        Me.optCubeSingle = New System.Windows.Forms.RadioButton()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cmbCubeSize = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.optCubeSep = New System.Windows.Forms.RadioButton()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuOpen = New System.Windows.Forms.ToolStripMenuItem()
        Me.EditToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuSwap = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRotate90Anti = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuMirrorLeftRight = New System.Windows.Forms.ToolStripMenuItem()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuRegister = New System.Windows.Forms.ToolStripMenuItem()
        Me.mnuHelp = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.lblProgress = New System.Windows.Forms.Label()
        Me.GroupBox2.SuspendLayout()
        CType(Me.picInputRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInputLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.frameStereo.SuspendLayout()
        CType(Me.picOutputRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOutputMain, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.frameCubemap.SuspendLayout()
        Me.MenuStrip1.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Green
        Me.Label3.Location = New System.Drawing.Point(141, 36)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(75, 17)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "_left _right"
        '
        'optOutputStereoTB
        '
        Me.optOutputStereoTB.AutoSize = True
        Me.optOutputStereoTB.Location = New System.Drawing.Point(20, 98)
        Me.optOutputStereoTB.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optOutputStereoTB.Name = "optOutputStereoTB"
        Me.optOutputStereoTB.Size = New System.Drawing.Size(102, 21)
        Me.optOutputStereoTB.TabIndex = 6
        Me.optOutputStereoTB.Text = "Top-bottom"
        Me.optOutputStereoTB.UseVisualStyleBackColor = True
        '
        'optOutputStereoLR
        '
        Me.optOutputStereoLR.AutoSize = True
        Me.optOutputStereoLR.Checked = True
        Me.optOutputStereoLR.Location = New System.Drawing.Point(20, 34)
        Me.optOutputStereoLR.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optOutputStereoLR.Name = "optOutputStereoLR"
        Me.optOutputStereoLR.Size = New System.Drawing.Size(116, 21)
        Me.optOutputStereoLR.TabIndex = 4
        Me.optOutputStereoLR.TabStop = True
        Me.optOutputStereoLR.Text = "Seperate files"
        Me.optOutputStereoLR.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Green
        Me.Label2.Location = New System.Drawing.Point(123, 103)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Gear VR, Oculus"
        '
        'optOutputCube
        '
        Me.optOutputCube.AutoSize = True
        Me.optOutputCube.Location = New System.Drawing.Point(16, 101)
        Me.optOutputCube.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optOutputCube.Name = "optOutputCube"
        Me.optOutputCube.Size = New System.Drawing.Size(89, 21)
        Me.optOutputCube.TabIndex = 5
        Me.optOutputCube.Text = "Cubemap"
        Me.optOutputCube.UseVisualStyleBackColor = True
        '
        'optOutputUnchanged
        '
        Me.optOutputUnchanged.AutoSize = True
        Me.optOutputUnchanged.Location = New System.Drawing.Point(16, 27)
        Me.optOutputUnchanged.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optOutputUnchanged.Name = "optOutputUnchanged"
        Me.optOutputUnchanged.Size = New System.Drawing.Size(102, 21)
        Me.optOutputUnchanged.TabIndex = 3
        Me.optOutputUnchanged.Text = "Unchanged"
        Me.optOutputUnchanged.UseVisualStyleBackColor = True
        '
        'optOutputRect
        '
        Me.optOutputRect.Location = New System.Drawing.Point(16, 54)
        Me.optOutputRect.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optOutputRect.Name = "optOutputRect"
        Me.optOutputRect.Size = New System.Drawing.Size(221, 41)
        Me.optOutputRect.TabIndex = 4
        Me.optOutputRect.Text = "360 x 180º equirectangular"
        Me.optOutputRect.UseVisualStyleBackColor = True
        '
        'optOutputStereoSBS
        '
        Me.optOutputStereoSBS.AutoSize = True
        Me.optOutputStereoSBS.Location = New System.Drawing.Point(20, 68)
        Me.optOutputStereoSBS.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optOutputStereoSBS.Name = "optOutputStereoSBS"
        Me.optOutputStereoSBS.Size = New System.Drawing.Size(106, 21)
        Me.optOutputStereoSBS.TabIndex = 5
        Me.optOutputStereoSBS.Text = "Side by side"
        Me.optOutputStereoSBS.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.optOutputCube)
        Me.GroupBox2.Controls.Add(Me.optOutputUnchanged)
        Me.GroupBox2.Controls.Add(Me.optOutputRect)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 44)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox2.Size = New System.Drawing.Size(269, 161)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Projection"
        '
        'picInputRight
        '
        Me.picInputRight.Location = New System.Drawing.Point(523, 0)
        Me.picInputRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.picInputRight.Name = "picInputRight"
        Me.picInputRight.Size = New System.Drawing.Size(517, 305)
        Me.picInputRight.TabIndex = 10
        Me.picInputRight.TabStop = False
        '
        'picInputLeft
        '
        Me.picInputLeft.Location = New System.Drawing.Point(0, 0)
        Me.picInputLeft.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.picInputLeft.Name = "picInputLeft"
        Me.picInputLeft.Size = New System.Drawing.Size(517, 305)
        Me.picInputLeft.TabIndex = 9
        Me.picInputLeft.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.optInputFisheye)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.lblFocal)
        Me.Panel1.Controls.Add(Me.txtAngle)
        Me.Panel1.Controls.Add(Me.Label5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.lblSize)
        Me.Panel1.Controls.Add(Me.optInputPlanar)
        Me.Panel1.Controls.Add(Me.optInputSphere)
        Me.Panel1.Controls.Add(Me.lblInput)
        Me.Panel1.Location = New System.Drawing.Point(0, 34)
        Me.Panel1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(287, 343)
        Me.Panel1.TabIndex = 11
        '
        'optInputFisheye
        '
        Me.optInputFisheye.AutoSize = True
        Me.optInputFisheye.Location = New System.Drawing.Point(12, 138)
        Me.optInputFisheye.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optInputFisheye.Name = "optInputFisheye"
        Me.optInputFisheye.Size = New System.Drawing.Size(212, 21)
        Me.optInputFisheye.TabIndex = 19
        Me.optInputFisheye.TabStop = True
        Me.optInputFisheye.Text = "Circular fish-eye (180 x 180º)"
        Me.optInputFisheye.UseVisualStyleBackColor = True
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 262)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(89, 17)
        Me.Label6.TabIndex = 18
        Me.Label6.Text = "Focal length:"
        '
        'lblFocal
        '
        Me.lblFocal.AutoSize = True
        Me.lblFocal.Location = New System.Drawing.Point(133, 262)
        Me.lblFocal.Name = "lblFocal"
        Me.lblFocal.Size = New System.Drawing.Size(20, 17)
        Me.lblFocal.TabIndex = 17
        Me.lblFocal.Text = "..."
        '
        'txtAngle
        '
        Me.txtAngle.Location = New System.Drawing.Point(137, 231)
        Me.txtAngle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.txtAngle.Name = "txtAngle"
        Me.txtAngle.Size = New System.Drawing.Size(100, 22)
        Me.txtAngle.TabIndex = 11
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 235)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(115, 17)
        Me.Label5.TabIndex = 16
        Me.Label5.Text = "Horizontal angle:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 288)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(79, 17)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Image size:"
        '
        'lblSize
        '
        Me.lblSize.AutoSize = True
        Me.lblSize.Location = New System.Drawing.Point(133, 288)
        Me.lblSize.Name = "lblSize"
        Me.lblSize.Size = New System.Drawing.Size(20, 17)
        Me.lblSize.TabIndex = 11
        Me.lblSize.Text = "..."
        '
        'optInputPlanar
        '
        Me.optInputPlanar.AutoSize = True
        Me.optInputPlanar.Location = New System.Drawing.Point(12, 97)
        Me.optInputPlanar.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optInputPlanar.Name = "optInputPlanar"
        Me.optInputPlanar.Size = New System.Drawing.Size(187, 21)
        Me.optInputPlanar.TabIndex = 6
        Me.optInputPlanar.TabStop = True
        Me.optInputPlanar.Text = "Planar (up to 180 x 180º)"
        Me.optInputPlanar.UseVisualStyleBackColor = True
        '
        'optInputSphere
        '
        Me.optInputSphere.AutoSize = True
        Me.optInputSphere.Location = New System.Drawing.Point(12, 57)
        Me.optInputSphere.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optInputSphere.Name = "optInputSphere"
        Me.optInputSphere.Size = New System.Drawing.Size(246, 21)
        Me.optInputSphere.TabIndex = 5
        Me.optInputSphere.TabStop = True
        Me.optInputSphere.Text = "Equirectangular (up to 360 x 180º)"
        Me.optInputSphere.UseVisualStyleBackColor = True
        '
        'lblInput
        '
        Me.lblInput.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput.Location = New System.Drawing.Point(0, 0)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(287, 33)
        Me.lblInput.TabIndex = 0
        Me.lblInput.Text = "INPUT"
        Me.lblInput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmdConvert
        '
        Me.cmdConvert.Location = New System.Drawing.Point(12, 527)
        Me.cmdConvert.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(215, 34)
        Me.cmdConvert.TabIndex = 2
        Me.cmdConvert.Text = "Create"
        Me.cmdConvert.UseVisualStyleBackColor = True
        '
        'frameStereo
        '
        Me.frameStereo.Controls.Add(Me.Label3)
        Me.frameStereo.Controls.Add(Me.optOutputStereoTB)
        Me.frameStereo.Controls.Add(Me.optOutputStereoSBS)
        Me.frameStereo.Controls.Add(Me.optOutputStereoLR)
        Me.frameStereo.Location = New System.Drawing.Point(12, 210)
        Me.frameStereo.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.frameStereo.Name = "frameStereo"
        Me.frameStereo.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.frameStereo.Size = New System.Drawing.Size(269, 135)
        Me.frameStereo.TabIndex = 4
        Me.frameStereo.TabStop = False
        Me.frameStereo.Text = "Options"
        '
        'picOutputRight
        '
        Me.picOutputRight.Location = New System.Drawing.Point(523, 0)
        Me.picOutputRight.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.picOutputRight.Name = "picOutputRight"
        Me.picOutputRight.Size = New System.Drawing.Size(248, 305)
        Me.picOutputRight.TabIndex = 14
        Me.picOutputRight.TabStop = False
        '
        'picOutputMain
        '
        Me.picOutputMain.Location = New System.Drawing.Point(0, 0)
        Me.picOutputMain.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.picOutputMain.Name = "picOutputMain"
        Me.picOutputMain.Size = New System.Drawing.Size(517, 305)
        Me.picOutputMain.TabIndex = 12
        Me.picOutputMain.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(287, 33)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "OUTPUT"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.frameCubemap)
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.frameStereo)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.cmdConvert)
        Me.Panel2.Location = New System.Drawing.Point(0, 380)
        Me.Panel2.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(287, 572)
        Me.Panel2.TabIndex = 13
        '
        'frameCubemap
        '
        Me.frameCubemap.Controls.Add(Me.optCubeSingle)
        Me.frameCubemap.Controls.Add(Me.Label9)
        Me.frameCubemap.Controls.Add(Me.cmbCubeSize)
        Me.frameCubemap.Controls.Add(Me.Label7)
        Me.frameCubemap.Controls.Add(Me.Label8)
        Me.frameCubemap.Controls.Add(Me.optCubeSep)
        Me.frameCubemap.Location = New System.Drawing.Point(12, 386)
        Me.frameCubemap.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.frameCubemap.Name = "frameCubemap"
        Me.frameCubemap.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.frameCubemap.Size = New System.Drawing.Size(269, 135)
        Me.frameCubemap.TabIndex = 5
        Me.frameCubemap.TabStop = False
        Me.frameCubemap.Text = "Options"
        '
        'optCubeSingle
        '
        Me.optCubeSingle.AutoSize = True
        Me.optCubeSingle.Checked = True
        Me.optCubeSingle.Location = New System.Drawing.Point(20, 55)
        Me.optCubeSingle.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optCubeSingle.Name = "optCubeSingle"
        Me.optCubeSingle.Size = New System.Drawing.Size(90, 21)
        Me.optCubeSingle.TabIndex = 19
        Me.optCubeSingle.TabStop = True
        Me.optCubeSingle.Text = "Single file"
        Me.optCubeSingle.UseVisualStyleBackColor = True
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.ForeColor = System.Drawing.Color.Green
        Me.Label9.Location = New System.Drawing.Point(179, 90)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(74, 17)
        Me.Label9.TabIndex = 18
        Me.Label9.Text = "pixels/face"
        '
        'cmbCubeSize
        '
        Me.cmbCubeSize.FormattingEnabled = True
        Me.cmbCubeSize.Location = New System.Drawing.Point(111, 87)
        Me.cmbCubeSize.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.cmbCubeSize.Name = "cmbCubeSize"
        Me.cmbCubeSize.Size = New System.Drawing.Size(63, 24)
        Me.cmbCubeSize.TabIndex = 16
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(19, 90)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(86, 17)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "Limit size to:"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.ForeColor = System.Drawing.Color.Green
        Me.Label8.Location = New System.Drawing.Point(141, 28)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(112, 17)
        Me.Label8.TabIndex = 8
        Me.Label8.Text = "_l _f _r _b _u _d"
        '
        'optCubeSep
        '
        Me.optCubeSep.AutoSize = True
        Me.optCubeSep.Location = New System.Drawing.Point(20, 26)
        Me.optCubeSep.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optCubeSep.Name = "optCubeSep"
        Me.optCubeSep.Size = New System.Drawing.Size(116, 21)
        Me.optCubeSep.TabIndex = 4
        Me.optCubeSep.Text = "Seperate files"
        Me.optCubeSep.UseVisualStyleBackColor = True
        '
        'MenuStrip1
        '
        Me.MenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.EditToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStrip1.Size = New System.Drawing.Size(1713, 28)
        Me.MenuStrip1.TabIndex = 15
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuOpen})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(44, 24)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Name = "mnuOpen"
        Me.mnuOpen.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.O), System.Windows.Forms.Keys)
        Me.mnuOpen.Size = New System.Drawing.Size(173, 26)
        Me.mnuOpen.Text = "&Open"
        '
        'EditToolStripMenuItem
        '
        Me.EditToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSwap, Me.mnuRotate90Anti, Me.mnuMirrorLeftRight})
        Me.EditToolStripMenuItem.Name = "EditToolStripMenuItem"
        Me.EditToolStripMenuItem.Size = New System.Drawing.Size(47, 24)
        Me.EditToolStripMenuItem.Text = "&Edit"
        '
        'mnuSwap
        '
        Me.mnuSwap.Name = "mnuSwap"
        Me.mnuSwap.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.W), System.Windows.Forms.Keys)
        Me.mnuSwap.Size = New System.Drawing.Size(266, 26)
        Me.mnuSwap.Text = "Swap left and right"
        '
        'mnuRotate90Anti
        '
        Me.mnuRotate90Anti.Name = "mnuRotate90Anti"
        Me.mnuRotate90Anti.ShortcutKeys = System.Windows.Forms.Keys.F2
        Me.mnuRotate90Anti.Size = New System.Drawing.Size(266, 26)
        Me.mnuRotate90Anti.Text = "Rotate 90 left"
        '
        'mnuMirrorLeftRight
        '
        Me.mnuMirrorLeftRight.Name = "mnuMirrorLeftRight"
        Me.mnuMirrorLeftRight.ShortcutKeys = System.Windows.Forms.Keys.F6
        Me.mnuMirrorLeftRight.Size = New System.Drawing.Size(266, 26)
        Me.mnuMirrorLeftRight.Text = "Mirror"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuRegister, Me.mnuHelp})
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(53, 24)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'mnuRegister
        '
        Me.mnuRegister.Name = "mnuRegister"
        Me.mnuRegister.Size = New System.Drawing.Size(219, 26)
        Me.mnuRegister.Text = "Info and &registration"
        '
        'mnuHelp
        '
        Me.mnuHelp.Name = "mnuHelp"
        Me.mnuHelp.Size = New System.Drawing.Size(219, 26)
        Me.mnuHelp.Text = "&Help"
        '
        'Panel3
        '
        Me.Panel3.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel3.AutoScroll = True
        Me.Panel3.Controls.Add(Me.picInputLeft)
        Me.Panel3.Controls.Add(Me.picInputRight)
        Me.Panel3.Location = New System.Drawing.Point(287, 34)
        Me.Panel3.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(1427, 343)
        Me.Panel3.TabIndex = 16
        '
        'Panel4
        '
        Me.Panel4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel4.AutoScroll = True
        Me.Panel4.Controls.Add(Me.picOutputMain)
        Me.Panel4.Controls.Add(Me.picOutputRight)
        Me.Panel4.Location = New System.Drawing.Point(287, 380)
        Me.Panel4.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(1427, 572)
        Me.Panel4.TabIndex = 17
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(389, 5)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(200, 23)
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 11
        '
        'lblProgress
        '
        Me.lblProgress.AutoSize = True
        Me.lblProgress.Location = New System.Drawing.Point(631, 7)
        Me.lblProgress.Name = "lblProgress"
        Me.lblProgress.Size = New System.Drawing.Size(20, 17)
        Me.lblProgress.TabIndex = 18
        Me.lblProgress.Text = "..."
        '
        'frmMain
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1713, 953)
        Me.Controls.Add(Me.lblProgress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Panel4)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Name = "frmMain"
        Me.Text = "Stereo panorama converter"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.picInputRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInputLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.frameStereo.ResumeLayout(False)
        Me.frameStereo.PerformLayout()
        CType(Me.picOutputRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOutputMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.frameCubemap.ResumeLayout(False)
        Me.frameCubemap.PerformLayout()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OpenFileDialog1 As OpenFileDialog
    Friend WithEvents SaveFileDialog1 As SaveFileDialog
    Friend WithEvents Label3 As Label
    Friend WithEvents optOutputStereoTB As RadioButton
    Friend WithEvents optOutputStereoLR As RadioButton
    Friend WithEvents Label2 As Label
    Friend WithEvents optOutputCube As RadioButton
    Friend WithEvents optOutputUnchanged As RadioButton
    Friend WithEvents optOutputRect As RadioButton
    Friend WithEvents optOutputStereoSBS As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents picInputRight As PictureBox
    Friend WithEvents picInputLeft As PictureBox
    Friend WithEvents Panel1 As Panel
    Friend WithEvents lblInput As Label
    Friend WithEvents cmdConvert As Button
    Friend WithEvents frameStereo As GroupBox
    Friend WithEvents picOutputRight As PictureBox
    Friend WithEvents picOutputMain As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel2 As Panel
    Friend WithEvents MenuStrip1 As MenuStrip
    Friend WithEvents FileToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents Panel3 As Panel
    Friend WithEvents Panel4 As Panel
    Friend WithEvents mnuOpen As ToolStripMenuItem
    Friend WithEvents optInputPlanar As RadioButton
    Friend WithEvents optInputSphere As RadioButton
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents Label4 As Label
    Friend WithEvents lblSize As Label
    Friend WithEvents lblProgress As Label
    Friend WithEvents txtAngle As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents lblFocal As Label
    Friend WithEvents frameCubemap As GroupBox
    Friend WithEvents optCubeSingle As RadioButton
    Friend WithEvents Label9 As Label
    Friend WithEvents cmbCubeSize As ComboBox
    Friend WithEvents Label7 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents optCubeSep As RadioButton
    Friend WithEvents mnuSwap As ToolStripMenuItem
    Friend WithEvents HelpToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents mnuRegister As ToolStripMenuItem
    Friend WithEvents mnuHelp As ToolStripMenuItem
    Friend WithEvents optInputFisheye As RadioButton
    Friend WithEvents mnuRotate90Anti As ToolStripMenuItem
    Friend WithEvents mnuMirrorLeftRight As ToolStripMenuItem
    Friend WithEvents EditToolStripMenuItem As ToolStripMenuItem
End Class
