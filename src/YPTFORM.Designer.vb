<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class YPTForm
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
        Me.SkyTempLab = New System.Windows.Forms.Label
        Me.EarthTempLab = New System.Windows.Forms.Label
        Me.ElevAngLab = New System.Windows.Forms.Label
        Me.StepSLab = New System.Windows.Forms.Label
        Me.ResultBox = New System.Windows.Forms.TextBox
        Me.CalcBut = New System.Windows.Forms.Button
        Me.ExitBut = New System.Windows.Forms.Button
        Me.SkyTempVal = New System.Windows.Forms.NumericUpDown
        Me.EarthTempVal = New System.Windows.Forms.NumericUpDown
        Me.ElevAngVal = New System.Windows.Forms.NumericUpDown
        Me.StepSVal = New System.Windows.Forms.NumericUpDown
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        CType(Me.SkyTempVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.EarthTempVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ElevAngVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.StepSVal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SkyTempLab
        '
        Me.SkyTempLab.AutoSize = True
        Me.SkyTempLab.Location = New System.Drawing.Point(21, 17)
        Me.SkyTempLab.Name = "SkyTempLab"
        Me.SkyTempLab.Size = New System.Drawing.Size(58, 13)
        Me.SkyTempLab.TabIndex = 0
        Me.SkyTempLab.Text = "Sky Temp "
        '
        'EarthTempLab
        '
        Me.EarthTempLab.AutoSize = True
        Me.EarthTempLab.Location = New System.Drawing.Point(17, 49)
        Me.EarthTempLab.Name = "EarthTempLab"
        Me.EarthTempLab.Size = New System.Drawing.Size(62, 13)
        Me.EarthTempLab.TabIndex = 1
        Me.EarthTempLab.Text = "Earth Temp"
        '
        'ElevAngLab
        '
        Me.ElevAngLab.AutoSize = True
        Me.ElevAngLab.Location = New System.Drawing.Point(187, 49)
        Me.ElevAngLab.Name = "ElevAngLab"
        Me.ElevAngLab.Size = New System.Drawing.Size(84, 13)
        Me.ElevAngLab.TabIndex = 2
        Me.ElevAngLab.Text = "Elevation Angle "
        '
        'StepSLab
        '
        Me.StepSLab.AutoSize = True
        Me.StepSLab.Location = New System.Drawing.Point(187, 19)
        Me.StepSLab.Name = "StepSLab"
        Me.StepSLab.Size = New System.Drawing.Size(52, 13)
        Me.StepSLab.TabIndex = 3
        Me.StepSLab.Text = "Step Size"
        '
        'ResultBox
        '
        Me.ResultBox.Location = New System.Drawing.Point(21, 73)
        Me.ResultBox.Multiline = True
        Me.ResultBox.Name = "ResultBox"
        Me.ResultBox.Size = New System.Drawing.Size(322, 135)
        Me.ResultBox.TabIndex = 4
        '
        'CalcBut
        '
        Me.CalcBut.Location = New System.Drawing.Point(23, 214)
        Me.CalcBut.Name = "CalcBut"
        Me.CalcBut.Size = New System.Drawing.Size(102, 31)
        Me.CalcBut.TabIndex = 5
        Me.CalcBut.Text = "Calculate"
        Me.CalcBut.UseVisualStyleBackColor = True
        '
        'ExitBut
        '
        Me.ExitBut.Location = New System.Drawing.Point(239, 214)
        Me.ExitBut.Name = "ExitBut"
        Me.ExitBut.Size = New System.Drawing.Size(102, 31)
        Me.ExitBut.TabIndex = 6
        Me.ExitBut.Text = "Exit"
        Me.ExitBut.UseVisualStyleBackColor = True
        '
        'SkyTempVal
        '
        Me.SkyTempVal.Location = New System.Drawing.Point(85, 12)
        Me.SkyTempVal.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.SkyTempVal.Name = "SkyTempVal"
        Me.SkyTempVal.Size = New System.Drawing.Size(52, 20)
        Me.SkyTempVal.TabIndex = 7
        Me.SkyTempVal.Value = New Decimal(New Integer() {200, 0, 0, 0})
        '
        'EarthTempVal
        '
        Me.EarthTempVal.Location = New System.Drawing.Point(85, 47)
        Me.EarthTempVal.Maximum = New Decimal(New Integer() {2000, 0, 0, 0})
        Me.EarthTempVal.Name = "EarthTempVal"
        Me.EarthTempVal.Size = New System.Drawing.Size(52, 20)
        Me.EarthTempVal.TabIndex = 8
        Me.EarthTempVal.Value = New Decimal(New Integer() {1000, 0, 0, 0})
        '
        'ElevAngVal
        '
        Me.ElevAngVal.Location = New System.Drawing.Point(278, 47)
        Me.ElevAngVal.Maximum = New Decimal(New Integer() {90, 0, 0, 0})
        Me.ElevAngVal.Minimum = New Decimal(New Integer() {90, 0, 0, -2147483648})
        Me.ElevAngVal.Name = "ElevAngVal"
        Me.ElevAngVal.Size = New System.Drawing.Size(37, 20)
        Me.ElevAngVal.TabIndex = 9
        Me.ElevAngVal.Value = New Decimal(New Integer() {30, 0, 0, 0})
        '
        'StepSVal
        '
        Me.StepSVal.Location = New System.Drawing.Point(278, 17)
        Me.StepSVal.Maximum = New Decimal(New Integer() {4, 0, 0, 0})
        Me.StepSVal.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.StepSVal.Name = "StepSVal"
        Me.StepSVal.Size = New System.Drawing.Size(29, 20)
        Me.StepSVal.TabIndex = 10
        Me.StepSVal.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(143, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(14, 13)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "K"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(143, 49)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(14, 13)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "K"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(321, 19)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(30, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Deg."
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(321, 49)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(30, 13)
        Me.Label4.TabIndex = 14
        Me.Label4.Text = "Deg."
        '
        'YPTForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(367, 258)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.StepSVal)
        Me.Controls.Add(Me.ElevAngVal)
        Me.Controls.Add(Me.EarthTempVal)
        Me.Controls.Add(Me.SkyTempVal)
        Me.Controls.Add(Me.ExitBut)
        Me.Controls.Add(Me.CalcBut)
        Me.Controls.Add(Me.ResultBox)
        Me.Controls.Add(Me.StepSLab)
        Me.Controls.Add(Me.ElevAngLab)
        Me.Controls.Add(Me.EarthTempLab)
        Me.Controls.Add(Me.SkyTempLab)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "YPTForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Yagi Pattern Temperature"
        CType(Me.SkyTempVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.EarthTempVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ElevAngVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.StepSVal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SkyTempLab As System.Windows.Forms.Label
    Friend WithEvents EarthTempLab As System.Windows.Forms.Label
    Friend WithEvents ElevAngLab As System.Windows.Forms.Label
    Friend WithEvents StepSLab As System.Windows.Forms.Label
    Friend WithEvents ResultBox As System.Windows.Forms.TextBox
    Friend WithEvents CalcBut As System.Windows.Forms.Button
    Friend WithEvents ExitBut As System.Windows.Forms.Button
    Friend WithEvents SkyTempVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents EarthTempVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents ElevAngVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents StepSVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
End Class
