<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AutoOpt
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
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.SideGroup = New System.Windows.Forms.GroupBox()
        Me.PlaneGroup = New System.Windows.Forms.GroupBox()
        Me.ElemGroup = New System.Windows.Forms.GroupBox()
        Me.ELenOpt = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.EPlaneOpt = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.LSideOpt = New System.Windows.Forms.RadioButton()
        Me.ElemList = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SideGroup.SuspendLayout()
        Me.PlaneGroup.SuspendLayout()
        Me.ElemGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(114, 208)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Go"
        '
        'Cancel_Button
        '
        Me.Cancel_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.Cancel_Button.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Cancel_Button.Location = New System.Drawing.Point(76, 3)
        Me.Cancel_Button.Name = "Cancel_Button"
        Me.Cancel_Button.Size = New System.Drawing.Size(67, 23)
        Me.Cancel_Button.TabIndex = 1
        Me.Cancel_Button.Text = "Cancel"
        '
        'SideGroup
        '
        Me.SideGroup.Controls.Add(Me.RadioButton5)
        Me.SideGroup.Controls.Add(Me.LSideOpt)
        Me.SideGroup.Location = New System.Drawing.Point(13, 2)
        Me.SideGroup.Name = "SideGroup"
        Me.SideGroup.Size = New System.Drawing.Size(249, 53)
        Me.SideGroup.TabIndex = 1
        Me.SideGroup.TabStop = False
        Me.SideGroup.Text = "Optimise (Minimise)"
        '
        'PlaneGroup
        '
        Me.PlaneGroup.Controls.Add(Me.RadioButton3)
        Me.PlaneGroup.Controls.Add(Me.EPlaneOpt)
        Me.PlaneGroup.Location = New System.Drawing.Point(13, 61)
        Me.PlaneGroup.Name = "PlaneGroup"
        Me.PlaneGroup.Size = New System.Drawing.Size(249, 53)
        Me.PlaneGroup.TabIndex = 2
        Me.PlaneGroup.TabStop = False
        Me.PlaneGroup.Text = "Pattern Plane"
        '
        'ElemGroup
        '
        Me.ElemGroup.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.ElemGroup.Controls.Add(Me.Label1)
        Me.ElemGroup.Controls.Add(Me.ElemList)
        Me.ElemGroup.Controls.Add(Me.RadioButton2)
        Me.ElemGroup.Controls.Add(Me.ELenOpt)
        Me.ElemGroup.Location = New System.Drawing.Point(13, 120)
        Me.ElemGroup.Name = "ElemGroup"
        Me.ElemGroup.Size = New System.Drawing.Size(247, 79)
        Me.ElemGroup.TabIndex = 3
        Me.ElemGroup.TabStop = False
        Me.ElemGroup.Text = "Vary Element"
        '
        'ELenOpt
        '
        Me.ELenOpt.AutoSize = True
        Me.ELenOpt.Checked = True
        Me.ELenOpt.Location = New System.Drawing.Point(16, 19)
        Me.ELenOpt.Name = "ELenOpt"
        Me.ELenOpt.Size = New System.Drawing.Size(58, 17)
        Me.ELenOpt.TabIndex = 0
        Me.ELenOpt.TabStop = True
        Me.ELenOpt.Text = "Length"
        Me.ELenOpt.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(130, 19)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(64, 17)
        Me.RadioButton2.TabIndex = 1
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "Spacing"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(133, 19)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(63, 17)
        Me.RadioButton3.TabIndex = 3
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "H Plane"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'EPlaneOpt
        '
        Me.EPlaneOpt.AutoSize = True
        Me.EPlaneOpt.Checked = True
        Me.EPlaneOpt.Location = New System.Drawing.Point(18, 19)
        Me.EPlaneOpt.Name = "EPlaneOpt"
        Me.EPlaneOpt.Size = New System.Drawing.Size(62, 17)
        Me.EPlaneOpt.TabIndex = 2
        Me.EPlaneOpt.TabStop = True
        Me.EPlaneOpt.Text = "E Plane"
        Me.EPlaneOpt.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(131, 18)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(109, 17)
        Me.RadioButton5.TabIndex = 3
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "Average Sidelobe"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'LSideOpt
        '
        Me.LSideOpt.AutoSize = True
        Me.LSideOpt.Checked = True
        Me.LSideOpt.Location = New System.Drawing.Point(16, 18)
        Me.LSideOpt.Name = "LSideOpt"
        Me.LSideOpt.Size = New System.Drawing.Size(104, 17)
        Me.LSideOpt.TabIndex = 2
        Me.LSideOpt.TabStop = True
        Me.LSideOpt.Text = "Largest Sidelobe"
        Me.LSideOpt.UseVisualStyleBackColor = True
        '
        'ElemList
        '
        Me.ElemList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ElemList.FormattingEnabled = True
        Me.ElemList.Location = New System.Drawing.Point(69, 42)
        Me.ElemList.Name = "ElemList"
        Me.ElemList.Size = New System.Drawing.Size(78, 21)
        Me.ElemList.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(18, 45)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(45, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Element"
        '
        'AutoOpt
        '
        Me.AcceptButton = Me.OK_Button
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.Cancel_Button
        Me.ClientSize = New System.Drawing.Size(272, 249)
        Me.Controls.Add(Me.ElemGroup)
        Me.Controls.Add(Me.PlaneGroup)
        Me.Controls.Add(Me.SideGroup)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AutoOpt"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dialog1"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.SideGroup.ResumeLayout(False)
        Me.SideGroup.PerformLayout()
        Me.PlaneGroup.ResumeLayout(False)
        Me.PlaneGroup.PerformLayout()
        Me.ElemGroup.ResumeLayout(False)
        Me.ElemGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents SideGroup As System.Windows.Forms.GroupBox
    Friend WithEvents PlaneGroup As System.Windows.Forms.GroupBox
    Friend WithEvents ElemGroup As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton
    Friend WithEvents LSideOpt As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents EPlaneOpt As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents ELenOpt As System.Windows.Forms.RadioButton
    Friend WithEvents ElemList As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
