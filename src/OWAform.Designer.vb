<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class OWAform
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
        Me.components = New System.ComponentModel.Container()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BeginBut = New System.Windows.Forms.Button()
        Me.topten = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumGenNum = New System.Windows.Forms.NumericUpDown()
        Me.Result1 = New System.Windows.Forms.Label()
        Me.Result2 = New System.Windows.Forms.Label()
        Me.TimeToGo = New System.Windows.Forms.Label()
        Me.DoneBar = New System.Windows.Forms.ProgressBar()
        Me.ConfigBut = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.Cancel_Button = New System.Windows.Forms.Button()
        Me.OK_Button = New System.Windows.Forms.Button()
        Me.Details = New System.Windows.Forms.TextBox()
        Me.heading = New System.Windows.Forms.Label()
        Me.FToTB1 = New NumTB()
        Me.FFromTB1 = New NumTB()
        Me.FToTB2 = New NumTB()
        Me.FFromTB2 = New NumTB()
        Me.FToTB3 = New NumTB()
        Me.FFromTB3 = New NumTB()
        Me.R2CB = New System.Windows.Forms.CheckBox()
        Me.R3CB = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.DipBackWork = New System.ComponentModel.BackgroundWorker()
        Me.AbortBut = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.VarDiagBut = New System.Windows.Forms.Button()
        CType(Me.NumGenNum, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(151, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(104, 13)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Frequency To (MHz)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 59)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(114, 13)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Frequency From (MHz)"
        '
        'BeginBut
        '
        Me.BeginBut.Location = New System.Drawing.Point(259, 324)
        Me.BeginBut.Name = "BeginBut"
        Me.BeginBut.Size = New System.Drawing.Size(82, 23)
        Me.BeginBut.TabIndex = 9
        Me.BeginBut.Text = "Begin"
        Me.BeginBut.UseVisualStyleBackColor = True
        '
        'topten
        '
        Me.topten.Enabled = False
        Me.topten.Location = New System.Drawing.Point(134, 29)
        Me.topten.Name = "topten"
        Me.topten.Size = New System.Drawing.Size(104, 23)
        Me.topten.TabIndex = 10
        Me.topten.Text = "Save top 10 Yagis"
        Me.topten.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 9)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(116, 13)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Number of Generations"
        '
        'NumGenNum
        '
        Me.NumGenNum.Location = New System.Drawing.Point(15, 29)
        Me.NumGenNum.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumGenNum.Name = "NumGenNum"
        Me.NumGenNum.Size = New System.Drawing.Size(100, 20)
        Me.NumGenNum.TabIndex = 12
        Me.NumGenNum.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Result1
        '
        Me.Result1.AutoSize = True
        Me.Result1.Location = New System.Drawing.Point(13, 136)
        Me.Result1.Name = "Result1"
        Me.Result1.Size = New System.Drawing.Size(67, 13)
        Me.Result1.TabIndex = 14
        Me.Result1.Text = "Initial Fitness"
        '
        'Result2
        '
        Me.Result2.AutoSize = True
        Me.Result2.Location = New System.Drawing.Point(12, 149)
        Me.Result2.Name = "Result2"
        Me.Result2.Size = New System.Drawing.Size(64, 13)
        Me.Result2.TabIndex = 15
        Me.Result2.Text = "Best Fitness"
        '
        'TimeToGo
        '
        Me.TimeToGo.AutoSize = True
        Me.TimeToGo.Location = New System.Drawing.Point(13, 162)
        Me.TimeToGo.Name = "TimeToGo"
        Me.TimeToGo.Size = New System.Drawing.Size(109, 13)
        Me.TimeToGo.TabIndex = 16
        Me.TimeToGo.Text = "Estimated finishing at "
        '
        'DoneBar
        '
        Me.DoneBar.ForeColor = System.Drawing.Color.LawnGreen
        Me.DoneBar.Location = New System.Drawing.Point(15, 277)
        Me.DoneBar.Name = "DoneBar"
        Me.DoneBar.Size = New System.Drawing.Size(329, 23)
        Me.DoneBar.TabIndex = 17
        '
        'ConfigBut
        '
        Me.ConfigBut.Location = New System.Drawing.Point(134, 4)
        Me.ConfigBut.Name = "ConfigBut"
        Me.ConfigBut.Size = New System.Drawing.Size(104, 23)
        Me.ConfigBut.TabIndex = 18
        Me.ConfigBut.Text = "Config G Opts.."
        Me.ConfigBut.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TableLayoutPanel1)
        Me.GroupBox1.Location = New System.Drawing.Point(15, 306)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(160, 50)
        Me.GroupBox1.TabIndex = 22
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Exit Optimization"
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.Cancel_Button, 1, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.OK_Button, 0, 0)
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(6, 15)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 1
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(146, 29)
        Me.TableLayoutPanel1.TabIndex = 1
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
        'OK_Button
        '
        Me.OK_Button.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.OK_Button.Location = New System.Drawing.Point(3, 3)
        Me.OK_Button.Name = "OK_Button"
        Me.OK_Button.Size = New System.Drawing.Size(67, 23)
        Me.OK_Button.TabIndex = 0
        Me.OK_Button.Text = "Accept"
        '
        'Details
        '
        Me.Details.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Details.Location = New System.Drawing.Point(15, 193)
        Me.Details.Multiline = True
        Me.Details.Name = "Details"
        Me.Details.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Details.Size = New System.Drawing.Size(326, 78)
        Me.Details.TabIndex = 23
        Me.Details.WordWrap = False
        '
        'heading
        '
        Me.heading.AutoSize = True
        Me.heading.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.heading.Location = New System.Drawing.Point(12, 176)
        Me.heading.Name = "heading"
        Me.heading.Size = New System.Drawing.Size(0, 14)
        Me.heading.TabIndex = 24
        '
        'FToTB1
        '
        Me.FToTB1.AllowNegative = False
        Me.FToTB1.Location = New System.Drawing.Point(153, 76)
        Me.FToTB1.Margin = New System.Windows.Forms.Padding(0)
        Me.FToTB1.Name = "FToTB1"
        Me.FToTB1.Size = New System.Drawing.Size(113, 20)
        Me.FToTB1.TabIndex = 21
        Me.FToTB1.Value = 0!
        '
        'FFromTB1
        '
        Me.FFromTB1.AllowNegative = False
        Me.FFromTB1.Location = New System.Drawing.Point(15, 76)
        Me.FFromTB1.Margin = New System.Windows.Forms.Padding(0)
        Me.FFromTB1.Name = "FFromTB1"
        Me.FFromTB1.Size = New System.Drawing.Size(121, 20)
        Me.FFromTB1.TabIndex = 20
        Me.FFromTB1.Value = 0!
        '
        'FToTB2
        '
        Me.FToTB2.AllowNegative = False
        Me.FToTB2.Location = New System.Drawing.Point(153, 96)
        Me.FToTB2.Margin = New System.Windows.Forms.Padding(0)
        Me.FToTB2.Name = "FToTB2"
        Me.FToTB2.Size = New System.Drawing.Size(113, 20)
        Me.FToTB2.TabIndex = 28
        Me.FToTB2.Value = 0!
        '
        'FFromTB2
        '
        Me.FFromTB2.AllowNegative = False
        Me.FFromTB2.Location = New System.Drawing.Point(15, 96)
        Me.FFromTB2.Margin = New System.Windows.Forms.Padding(0)
        Me.FFromTB2.Name = "FFromTB2"
        Me.FFromTB2.Size = New System.Drawing.Size(121, 20)
        Me.FFromTB2.TabIndex = 27
        Me.FFromTB2.Value = 0!
        '
        'FToTB3
        '
        Me.FToTB3.AllowNegative = False
        Me.FToTB3.Location = New System.Drawing.Point(153, 116)
        Me.FToTB3.Margin = New System.Windows.Forms.Padding(0)
        Me.FToTB3.Name = "FToTB3"
        Me.FToTB3.Size = New System.Drawing.Size(113, 20)
        Me.FToTB3.TabIndex = 30
        Me.FToTB3.Value = 0!
        '
        'FFromTB3
        '
        Me.FFromTB3.AllowNegative = False
        Me.FFromTB3.Location = New System.Drawing.Point(15, 116)
        Me.FFromTB3.Margin = New System.Windows.Forms.Padding(0)
        Me.FFromTB3.Name = "FFromTB3"
        Me.FFromTB3.Size = New System.Drawing.Size(121, 20)
        Me.FFromTB3.TabIndex = 29
        Me.FFromTB3.Value = 0!
        '
        'R2CB
        '
        Me.R2CB.AutoSize = True
        Me.R2CB.Location = New System.Drawing.Point(283, 99)
        Me.R2CB.Name = "R2CB"
        Me.R2CB.Size = New System.Drawing.Size(64, 17)
        Me.R2CB.TabIndex = 32
        Me.R2CB.Text = "Range2"
        Me.R2CB.UseVisualStyleBackColor = True
        '
        'R3CB
        '
        Me.R3CB.AutoSize = True
        Me.R3CB.Location = New System.Drawing.Point(283, 119)
        Me.R3CB.Name = "R3CB"
        Me.R3CB.Size = New System.Drawing.Size(64, 17)
        Me.R3CB.TabIndex = 33
        Me.R3CB.Text = "Range3"
        Me.R3CB.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(280, 83)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(76, 13)
        Me.Label4.TabIndex = 34
        Me.Label4.Text = "Default Range"
        '
        'DipBackWork
        '
        Me.DipBackWork.WorkerReportsProgress = True
        Me.DipBackWork.WorkerSupportsCancellation = True
        '
        'AbortBut
        '
        Me.AbortBut.Location = New System.Drawing.Point(181, 324)
        Me.AbortBut.Name = "AbortBut"
        Me.AbortBut.Size = New System.Drawing.Size(75, 23)
        Me.AbortBut.TabIndex = 35
        Me.AbortBut.Text = "AbortRun"
        Me.AbortBut.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'VarDiagBut
        '
        Me.VarDiagBut.Location = New System.Drawing.Point(244, 4)
        Me.VarDiagBut.Name = "VarDiagBut"
        Me.VarDiagBut.Size = New System.Drawing.Size(97, 23)
        Me.VarDiagBut.TabIndex = 36
        Me.VarDiagBut.Text = "SelectEvolvers.."
        Me.VarDiagBut.UseVisualStyleBackColor = True
        '
        'OWAform
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(359, 370)
        Me.Controls.Add(Me.VarDiagBut)
        Me.Controls.Add(Me.AbortBut)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.R3CB)
        Me.Controls.Add(Me.R2CB)
        Me.Controls.Add(Me.FToTB3)
        Me.Controls.Add(Me.FFromTB3)
        Me.Controls.Add(Me.FToTB2)
        Me.Controls.Add(Me.FFromTB2)
        Me.Controls.Add(Me.heading)
        Me.Controls.Add(Me.Details)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.FToTB1)
        Me.Controls.Add(Me.FFromTB1)
        Me.Controls.Add(Me.ConfigBut)
        Me.Controls.Add(Me.DoneBar)
        Me.Controls.Add(Me.TimeToGo)
        Me.Controls.Add(Me.Result2)
        Me.Controls.Add(Me.Result1)
        Me.Controls.Add(Me.NumGenNum)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.topten)
        Me.Controls.Add(Me.BeginBut)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "OWAform"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "OWAform"
        CType(Me.NumGenNum, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents BeginBut As System.Windows.Forms.Button
    Friend WithEvents topten As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NumGenNum As System.Windows.Forms.NumericUpDown
    Friend WithEvents Result1 As System.Windows.Forms.Label
    Friend WithEvents Result2 As System.Windows.Forms.Label
    Friend WithEvents TimeToGo As System.Windows.Forms.Label
    Friend WithEvents DoneBar As System.Windows.Forms.ProgressBar
    Friend WithEvents ConfigBut As System.Windows.Forms.Button
    Friend WithEvents FFromTB1 As YagiCAD.NumTB
    Friend WithEvents FToTB1 As YagiCAD.NumTB
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents Cancel_Button As System.Windows.Forms.Button
    Friend WithEvents OK_Button As System.Windows.Forms.Button
    Friend WithEvents Details As System.Windows.Forms.TextBox
    Friend WithEvents heading As System.Windows.Forms.Label
    Friend WithEvents FToTB2 As YagiCAD.NumTB
    Friend WithEvents FFromTB2 As YagiCAD.NumTB
    Friend WithEvents FToTB3 As YagiCAD.NumTB
    Friend WithEvents FFromTB3 As YagiCAD.NumTB
    Friend WithEvents R2CB As System.Windows.Forms.CheckBox
    Friend WithEvents R3CB As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents DipBackWork As System.ComponentModel.BackgroundWorker
    Friend WithEvents AbortBut As System.Windows.Forms.Button
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
    Friend WithEvents VarDiagBut As System.Windows.Forms.Button
End Class
