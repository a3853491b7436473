<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.lblHelp = New System.Windows.Forms.Label()
        Me.nudSelectScreen = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.rtbText = New System.Windows.Forms.RichTextBox()
        Me.btnShowProfileVCGT = New System.Windows.Forms.Button()
        Me.btnShowDisplayVCGT = New System.Windows.Forms.Button()
        Me.btnSetDisplayVCGT = New System.Windows.Forms.Button()
        Me.btnSetDisplayG1 = New System.Windows.Forms.Button()
        CType(Me.nudSelectScreen, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'lblHelp
        '
        Me.lblHelp.BackColor = System.Drawing.SystemColors.Info
        Me.lblHelp.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblHelp.Location = New System.Drawing.Point(0, 0)
        Me.lblHelp.Name = "lblHelp"
        Me.lblHelp.Size = New System.Drawing.Size(477, 82)
        Me.lblHelp.TabIndex = 0
        Me.lblHelp.Text = "Label1"
        Me.lblHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'nudSelectScreen
        '
        Me.nudSelectScreen.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.nudSelectScreen.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.nudSelectScreen.Location = New System.Drawing.Point(89, 10)
        Me.nudSelectScreen.Name = "nudSelectScreen"
        Me.nudSelectScreen.Size = New System.Drawing.Size(58, 27)
        Me.nudSelectScreen.TabIndex = 1
        Me.nudSelectScreen.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Label1
        '
        Me.Label1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.Window
        Me.Label1.Location = New System.Drawing.Point(18, 12)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(65, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Display"
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.BackColor = System.Drawing.SystemColors.Highlight
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.nudSelectScreen)
        Me.Panel1.Location = New System.Drawing.Point(150, 94)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(168, 49)
        Me.Panel1.TabIndex = 3
        '
        'rtbText
        '
        Me.rtbText.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.rtbText.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.rtbText.Location = New System.Drawing.Point(3, 149)
        Me.rtbText.Name = "rtbText"
        Me.rtbText.Size = New System.Drawing.Size(474, 174)
        Me.rtbText.TabIndex = 4
        Me.rtbText.Text = ""
        '
        'btnShowProfileVCGT
        '
        Me.btnShowProfileVCGT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShowProfileVCGT.Location = New System.Drawing.Point(12, 398)
        Me.btnShowProfileVCGT.Name = "btnShowProfileVCGT"
        Me.btnShowProfileVCGT.Size = New System.Drawing.Size(150, 40)
        Me.btnShowProfileVCGT.TabIndex = 5
        Me.btnShowProfileVCGT.Text = "Show Profile VCGT"
        Me.btnShowProfileVCGT.UseVisualStyleBackColor = True
        '
        'btnShowDisplayVCGT
        '
        Me.btnShowDisplayVCGT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.btnShowDisplayVCGT.Location = New System.Drawing.Point(12, 340)
        Me.btnShowDisplayVCGT.Name = "btnShowDisplayVCGT"
        Me.btnShowDisplayVCGT.Size = New System.Drawing.Size(150, 40)
        Me.btnShowDisplayVCGT.TabIndex = 6
        Me.btnShowDisplayVCGT.Text = "Show Display VCGT"
        Me.btnShowDisplayVCGT.UseVisualStyleBackColor = True
        '
        'btnSetDisplayVCGT
        '
        Me.btnSetDisplayVCGT.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetDisplayVCGT.BackColor = System.Drawing.Color.PeachPuff
        Me.btnSetDisplayVCGT.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetDisplayVCGT.ForeColor = System.Drawing.Color.White
        Me.btnSetDisplayVCGT.Location = New System.Drawing.Point(280, 333)
        Me.btnSetDisplayVCGT.Name = "btnSetDisplayVCGT"
        Me.btnSetDisplayVCGT.Size = New System.Drawing.Size(185, 52)
        Me.btnSetDisplayVCGT.TabIndex = 7
        Me.btnSetDisplayVCGT.Text = "Set Display Gamma"
        Me.btnSetDisplayVCGT.UseVisualStyleBackColor = False
        '
        'btnSetDisplayG1
        '
        Me.btnSetDisplayG1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSetDisplayG1.BackColor = System.Drawing.Color.DarkOrange
        Me.btnSetDisplayG1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnSetDisplayG1.ForeColor = System.Drawing.Color.White
        Me.btnSetDisplayG1.Location = New System.Drawing.Point(280, 398)
        Me.btnSetDisplayG1.Name = "btnSetDisplayG1"
        Me.btnSetDisplayG1.Size = New System.Drawing.Size(185, 40)
        Me.btnSetDisplayG1.TabIndex = 8
        Me.btnSetDisplayG1.Text = "Set Display G=1"
        Me.btnSetDisplayG1.UseVisualStyleBackColor = False
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(477, 450)
        Me.Controls.Add(Me.btnSetDisplayG1)
        Me.Controls.Add(Me.btnSetDisplayVCGT)
        Me.Controls.Add(Me.btnShowDisplayVCGT)
        Me.Controls.Add(Me.btnShowProfileVCGT)
        Me.Controls.Add(Me.rtbText)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.lblHelp)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form1"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Check Display Gamma"
        CType(Me.nudSelectScreen, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblHelp As Label
    Friend WithEvents nudSelectScreen As NumericUpDown
    Friend WithEvents Label1 As Label
    Friend WithEvents Panel1 As Panel
    Friend WithEvents rtbText As RichTextBox
    Friend WithEvents btnShowProfileVCGT As Button
    Friend WithEvents btnShowDisplayVCGT As Button
    Friend WithEvents btnSetDisplayVCGT As Button
    Friend WithEvents btnSetDisplayG1 As Button
End Class
