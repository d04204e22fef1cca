<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form1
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
        Me.lblInput = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.optInputMPO = New System.Windows.Forms.RadioButton()
        Me.optInputCardboard = New System.Windows.Forms.RadioButton()
        Me.picInputRight = New System.Windows.Forms.PictureBox()
        Me.picInputLeft = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.picOutputRight = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.optOutputCube = New System.Windows.Forms.RadioButton()
        Me.optOutputCylinder = New System.Windows.Forms.RadioButton()
        Me.optOutputRect = New System.Windows.Forms.RadioButton()
        Me.cmdConvert = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.optStereoNone = New System.Windows.Forms.RadioButton()
        Me.optOutputStereoTB = New System.Windows.Forms.RadioButton()
        Me.optOutputStereoSBS = New System.Windows.Forms.RadioButton()
        Me.optOutputStereoLR = New System.Windows.Forms.RadioButton()
        Me.picOutputLeft = New System.Windows.Forms.PictureBox()
        Me.Panel1.SuspendLayout()
        CType(Me.picInputRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picInputLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picOutputRight, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.picOutputLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblInput
        '
        Me.lblInput.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.lblInput.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblInput.Location = New System.Drawing.Point(0, 0)
        Me.lblInput.Name = "lblInput"
        Me.lblInput.Size = New System.Drawing.Size(249, 33)
        Me.lblInput.TabIndex = 0
        Me.lblInput.Text = "INPUT"
        Me.lblInput.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.Controls.Add(Me.optInputMPO)
        Me.Panel1.Controls.Add(Me.optInputCardboard)
        Me.Panel1.Controls.Add(Me.lblInput)
        Me.Panel1.Location = New System.Drawing.Point(27, 54)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(249, 476)
        Me.Panel1.TabIndex = 5
        '
        'optInputMPO
        '
        Me.optInputMPO.AutoSize = True
        Me.optInputMPO.Location = New System.Drawing.Point(12, 93)
        Me.optInputMPO.Name = "optInputMPO"
        Me.optInputMPO.Size = New System.Drawing.Size(151, 21)
        Me.optInputMPO.TabIndex = 4
        Me.optInputMPO.TabStop = True
        Me.optInputMPO.Text = "MPO stereo picture"
        Me.optInputMPO.UseVisualStyleBackColor = True
        '
        'optInputCardboard
        '
        Me.optInputCardboard.AutoSize = True
        Me.optInputCardboard.Location = New System.Drawing.Point(12, 55)
        Me.optInputCardboard.Name = "optInputCardboard"
        Me.optInputCardboard.Size = New System.Drawing.Size(169, 21)
        Me.optInputCardboard.TabIndex = 3
        Me.optInputCardboard.TabStop = True
        Me.optInputCardboard.Text = "Google Cardboard VR"
        Me.optInputCardboard.UseVisualStyleBackColor = True
        '
        'picInputRight
        '
        Me.picInputRight.Location = New System.Drawing.Point(805, 32)
        Me.picInputRight.Name = "picInputRight"
        Me.picInputRight.Size = New System.Drawing.Size(517, 305)
        Me.picInputRight.TabIndex = 4
        Me.picInputRight.TabStop = False
        '
        'picInputLeft
        '
        Me.picInputLeft.Location = New System.Drawing.Point(282, 32)
        Me.picInputLeft.Name = "picInputLeft"
        Me.picInputLeft.Size = New System.Drawing.Size(517, 305)
        Me.picInputLeft.TabIndex = 3
        Me.picInputLeft.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 16.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(249, 33)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "OUTPUT"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picOutputRight
        '
        Me.picOutputRight.Location = New System.Drawing.Point(1167, 386)
        Me.picOutputRight.Name = "picOutputRight"
        Me.picOutputRight.Size = New System.Drawing.Size(517, 305)
        Me.picOutputRight.TabIndex = 8
        Me.picOutputRight.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.Controls.Add(Me.GroupBox2)
        Me.Panel2.Controls.Add(Me.cmdConvert)
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Location = New System.Drawing.Point(389, 386)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(249, 459)
        Me.Panel2.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.optOutputCube)
        Me.GroupBox2.Controls.Add(Me.optOutputCylinder)
        Me.GroupBox2.Controls.Add(Me.optOutputRect)
        Me.GroupBox2.Location = New System.Drawing.Point(12, 44)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(222, 161)
        Me.GroupBox2.TabIndex = 4
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Type"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.ForeColor = System.Drawing.Color.Green
        Me.Label2.Location = New System.Drawing.Point(42, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(115, 17)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "Gear VR, Oculus"
        '
        'optOutputCube
        '
        Me.optOutputCube.AutoSize = True
        Me.optOutputCube.Location = New System.Drawing.Point(16, 101)
        Me.optOutputCube.Name = "optOutputCube"
        Me.optOutputCube.Size = New System.Drawing.Size(89, 21)
        Me.optOutputCube.TabIndex = 5
        Me.optOutputCube.Text = "Cubemap"
        Me.optOutputCube.UseVisualStyleBackColor = True
        '
        'optOutputCylinder
        '
        Me.optOutputCylinder.AutoSize = True
        Me.optOutputCylinder.Location = New System.Drawing.Point(16, 27)
        Me.optOutputCylinder.Name = "optOutputCylinder"
        Me.optOutputCylinder.Size = New System.Drawing.Size(102, 21)
        Me.optOutputCylinder.TabIndex = 3
        Me.optOutputCylinder.Text = "Unchanged"
        Me.optOutputCylinder.UseVisualStyleBackColor = True
        '
        'optOutputRect
        '
        Me.optOutputRect.Checked = True
        Me.optOutputRect.Location = New System.Drawing.Point(16, 54)
        Me.optOutputRect.Name = "optOutputRect"
        Me.optOutputRect.Size = New System.Drawing.Size(200, 41)
        Me.optOutputRect.TabIndex = 4
        Me.optOutputRect.TabStop = True
        Me.optOutputRect.Text = "360x180 degrees rectangular"
        Me.optOutputRect.UseVisualStyleBackColor = True
        '
        'cmdConvert
        '
        Me.cmdConvert.Location = New System.Drawing.Point(12, 416)
        Me.cmdConvert.Name = "cmdConvert"
        Me.cmdConvert.Size = New System.Drawing.Size(215, 34)
        Me.cmdConvert.TabIndex = 2
        Me.cmdConvert.Text = "Create"
        Me.cmdConvert.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.optStereoNone)
        Me.GroupBox1.Controls.Add(Me.optOutputStereoTB)
        Me.GroupBox1.Controls.Add(Me.optOutputStereoSBS)
        Me.GroupBox1.Controls.Add(Me.optOutputStereoLR)
        Me.GroupBox1.Location = New System.Drawing.Point(12, 222)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(222, 177)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Stereo option"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.ForeColor = System.Drawing.Color.Green
        Me.Label3.Location = New System.Drawing.Point(54, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(122, 17)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "file_l.jpg, file_r.jpg"
        '
        'optStereoNone
        '
        Me.optStereoNone.AutoSize = True
        Me.optStereoNone.Location = New System.Drawing.Point(20, 141)
        Me.optStereoNone.Name = "optStereoNone"
        Me.optStereoNone.Size = New System.Drawing.Size(63, 21)
        Me.optStereoNone.TabIndex = 7
        Me.optStereoNone.Text = "None"
        Me.optStereoNone.UseVisualStyleBackColor = True
        '
        'optOutputStereoTB
        '
        Me.optOutputStereoTB.AutoSize = True
        Me.optOutputStereoTB.Location = New System.Drawing.Point(20, 107)
        Me.optOutputStereoTB.Name = "optOutputStereoTB"
        Me.optOutputStereoTB.Size = New System.Drawing.Size(102, 21)
        Me.optOutputStereoTB.TabIndex = 6
        Me.optOutputStereoTB.Text = "Top-bottom"
        Me.optOutputStereoTB.UseVisualStyleBackColor = True
        '
        'optOutputStereoSBS
        '
        Me.optOutputStereoSBS.AutoSize = True
        Me.optOutputStereoSBS.Location = New System.Drawing.Point(20, 76)
        Me.optOutputStereoSBS.Name = "optOutputStereoSBS"
        Me.optOutputStereoSBS.Size = New System.Drawing.Size(106, 21)
        Me.optOutputStereoSBS.TabIndex = 5
        Me.optOutputStereoSBS.Text = "Side by side"
        Me.optOutputStereoSBS.UseVisualStyleBackColor = True
        '
        'optOutputStereoLR
        '
        Me.optOutputStereoLR.AutoSize = True
        Me.optOutputStereoLR.Checked = True
        Me.optOutputStereoLR.Location = New System.Drawing.Point(20, 34)
        Me.optOutputStereoLR.Name = "optOutputStereoLR"
        Me.optOutputStereoLR.Size = New System.Drawing.Size(116, 21)
        Me.optOutputStereoLR.TabIndex = 4
        Me.optOutputStereoLR.TabStop = True
        Me.optOutputStereoLR.Text = "Seperate files"
        Me.optOutputStereoLR.UseVisualStyleBackColor = True
        '
        'picOutputLeft
        '
        Me.picOutputLeft.Location = New System.Drawing.Point(644, 386)
        Me.picOutputLeft.Name = "picOutputLeft"
        Me.picOutputLeft.Size = New System.Drawing.Size(517, 305)
        Me.picOutputLeft.TabIndex = 6
        Me.picOutputLeft.TabStop = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1642, 946)
        Me.Controls.Add(Me.picOutputRight)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.picOutputLeft)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.picInputRight)
        Me.Controls.Add(Me.picInputLeft)
        Me.Name = "Form1"
        Me.Text = "Form1"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.picInputRight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picInputLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picOutputRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.picOutputLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblInput As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents optInputMPO As RadioButton
    Friend WithEvents optInputCardboard As RadioButton
    Friend WithEvents picInputRight As PictureBox
    Friend WithEvents picInputLeft As PictureBox
    Friend WithEvents Label1 As Label
    Friend WithEvents picOutputRight As PictureBox
    Friend WithEvents Panel2 As Panel
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents optOutputCube As RadioButton
    Friend WithEvents optOutputCylinder As RadioButton
    Friend WithEvents optOutputRect As RadioButton
    Friend WithEvents cmdConvert As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label3 As Label
    Friend WithEvents optStereoNone As RadioButton
    Friend WithEvents optOutputStereoTB As RadioButton
    Friend WithEvents optOutputStereoSBS As RadioButton
    Friend WithEvents optOutputStereoLR As RadioButton
    Friend WithEvents picOutputLeft As PictureBox
End Class
