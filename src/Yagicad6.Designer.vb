<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Yagicad6
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Openmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Newmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents savemenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents saveasmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents exportit As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Printmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents dum1 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents Exitmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Filemenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents addelem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents delelem As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents dumo As System.Windows.Forms.ToolStripSeparator
    Public WithEvents copytextmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Editmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents basicmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents patternmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Sweepmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents overallmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents gainmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents fbmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents slmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents owamenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents resmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents automenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Calculatemenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents matchmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents scalemenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents rectangularmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents lshapedmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents foldedeffmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents effectivemenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents boommenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents ViewMenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents convmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents dum4 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents optionmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents Toolboxmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents helpdmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents dum3 As System.Windows.Forms.ToolStripSeparator
    Public WithEvents aboutmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents helpmenu As System.Windows.Forms.ToolStripMenuItem
    Public WithEvents MainMenu1 As System.Windows.Forms.MenuStrip
    Public WithEvents matchbox As System.Windows.Forms.Label
    Public WithEvents boombox As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents commenttext As System.Windows.Forms.TextBox
    Public WithEvents sourcetext As System.Windows.Forms.TextBox
    Public WithEvents titletext As System.Windows.Forms.TextBox
    Public WithEvents effval As System.Windows.Forms.Label
    Public WithEvents NumSLbl As System.Windows.Forms.Label
    Public WithEvents zinbox As System.Windows.Forms.Label
    Public WithEvents fbbox As System.Windows.Forms.Label
    Public WithEvents Gainbox As System.Windows.Forms.Label
    Public WithEvents mhzlab As System.Windows.Forms.Label
    Public WithEvents Freqlab As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lastsavedbox As System.Windows.Forms.Label
    Public WithEvents filebox As System.Windows.Forms.Label
    Public WithEvents sourcelab As System.Windows.Forms.Label
    Public WithEvents titlelab As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Yagicad6))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.MainMenu1 = New System.Windows.Forms.MenuStrip()
        Me.Filemenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Openmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Newmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.savemenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.saveasmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.exportit = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportNec2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Export4Nec2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ASCIIToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FFTablesave = New System.Windows.Forms.ToolStripMenuItem()
        Me.EzNECToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Printmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.dum1 = New System.Windows.Forms.ToolStripSeparator()
        Me.Exitmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Editmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.addelem = New System.Windows.Forms.ToolStripMenuItem()
        Me.addelemafter = New System.Windows.Forms.ToolStripMenuItem()
        Me.delelem = New System.Windows.Forms.ToolStripMenuItem()
        Me.dumo = New System.Windows.Forms.ToolStripSeparator()
        Me.copytextmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Calculatemenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.basicmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.patternmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sweepmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.overallmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.automenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.gainmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.fbmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.slmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.owamenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.resmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Toolboxmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.matchmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.scalemenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.effectivemenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.rectangularmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.lshapedmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.foldedeffmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.boommenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ViewMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.convmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConvergenceToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AverageGainToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AverageGainLosslessToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AntTemp = New System.Windows.Forms.ToolStripMenuItem()
        Me.detailmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.nectiemenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.dum4 = New System.Windows.Forms.ToolStripSeparator()
        Me.optionmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.helpmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.helpdmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.dum3 = New System.Windows.Forms.ToolStripSeparator()
        Me.aboutmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.matchbox = New System.Windows.Forms.Label()
        Me.boombox = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.freqtext = New YagiCAD.NumTB()
        Me.NumWLbl = New System.Windows.Forms.Label()
        Me.commenttext = New System.Windows.Forms.TextBox()
        Me.sourcetext = New System.Windows.Forms.TextBox()
        Me.titletext = New System.Windows.Forms.TextBox()
        Me.effval = New System.Windows.Forms.Label()
        Me.NumSLbl = New System.Windows.Forms.Label()
        Me.zinbox = New System.Windows.Forms.Label()
        Me.fbbox = New System.Windows.Forms.Label()
        Me.Gainbox = New System.Windows.Forms.Label()
        Me.mhzlab = New System.Windows.Forms.Label()
        Me.Freqlab = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lastsavedbox = New System.Windows.Forms.Label()
        Me.filebox = New System.Windows.Forms.Label()
        Me.sourcelab = New System.Windows.Forms.Label()
        Me.titlelab = New System.Windows.Forms.Label()
        Me.DimsLab = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.ElementsView = New System.Windows.Forms.DataGridView()
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.elibmenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MainMenu1.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.ElementsView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'MainMenu1
        '
        Me.MainMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Filemenu, Me.Editmenu, Me.Calculatemenu, Me.Toolboxmenu, Me.helpmenu})
        Me.MainMenu1.Location = New System.Drawing.Point(0, 0)
        Me.MainMenu1.Name = "MainMenu1"
        Me.MainMenu1.Size = New System.Drawing.Size(634, 24)
        Me.MainMenu1.TabIndex = 3
        '
        'Filemenu
        '
        Me.Filemenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Openmenu, Me.Newmenu, Me.savemenu, Me.saveasmenu, Me.exportit, Me.Printmenu, Me.dum1, Me.Exitmenu})
        Me.Filemenu.Name = "Filemenu"
        Me.Filemenu.Size = New System.Drawing.Size(37, 20)
        Me.Filemenu.Text = "&File"
        '
        'Openmenu
        '
        Me.Openmenu.Name = "Openmenu"
        Me.Openmenu.Size = New System.Drawing.Size(114, 22)
        Me.Openmenu.Text = "&Open"
        '
        'Newmenu
        '
        Me.Newmenu.Name = "Newmenu"
        Me.Newmenu.Size = New System.Drawing.Size(114, 22)
        Me.Newmenu.Text = "&New"
        '
        'savemenu
        '
        Me.savemenu.Name = "savemenu"
        Me.savemenu.Size = New System.Drawing.Size(114, 22)
        Me.savemenu.Text = "&Save"
        '
        'saveasmenu
        '
        Me.saveasmenu.Name = "saveasmenu"
        Me.saveasmenu.Size = New System.Drawing.Size(114, 22)
        Me.saveasmenu.Text = "Save &As"
        '
        'exportit
        '
        Me.exportit.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExportNec2, Me.Export4Nec2, Me.ASCIIToolStripMenuItem, Me.FFTablesave, Me.EzNECToolStripMenuItem})
        Me.exportit.Name = "exportit"
        Me.exportit.Size = New System.Drawing.Size(114, 22)
        Me.exportit.Text = "&Export"
        '
        'ExportNec2
        '
        Me.ExportNec2.Name = "ExportNec2"
        Me.ExportNec2.Size = New System.Drawing.Size(161, 22)
        Me.ExportNec2.Text = "N&EC"
        '
        'Export4Nec2
        '
        Me.Export4Nec2.Name = "Export4Nec2"
        Me.Export4Nec2.Size = New System.Drawing.Size(161, 22)
        Me.Export4Nec2.Text = "4&NEC2"
        '
        'ASCIIToolStripMenuItem
        '
        Me.ASCIIToolStripMenuItem.Name = "ASCIIToolStripMenuItem"
        Me.ASCIIToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.ASCIIToolStripMenuItem.Text = "&ASCII"
        '
        'FFTablesave
        '
        Me.FFTablesave.Name = "FFTablesave"
        Me.FFTablesave.Size = New System.Drawing.Size(161, 22)
        Me.FFTablesave.Text = "&FF Table"
        '
        'EzNECToolStripMenuItem
        '
        Me.EzNECToolStripMenuItem.Name = "EzNECToolStripMenuItem"
        Me.EzNECToolStripMenuItem.Size = New System.Drawing.Size(161, 22)
        Me.EzNECToolStripMenuItem.Text = "E&ZNEC (Limited)"
        '
        'Printmenu
        '
        Me.Printmenu.Name = "Printmenu"
        Me.Printmenu.Size = New System.Drawing.Size(114, 22)
        Me.Printmenu.Text = "&Print"
        '
        'dum1
        '
        Me.dum1.Name = "dum1"
        Me.dum1.Size = New System.Drawing.Size(111, 6)
        '
        'Exitmenu
        '
        Me.Exitmenu.Name = "Exitmenu"
        Me.Exitmenu.Size = New System.Drawing.Size(114, 22)
        Me.Exitmenu.Text = "E&xit"
        '
        'Editmenu
        '
        Me.Editmenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.addelem, Me.addelemafter, Me.delelem, Me.dumo, Me.copytextmenu})
        Me.Editmenu.Name = "Editmenu"
        Me.Editmenu.Size = New System.Drawing.Size(39, 20)
        Me.Editmenu.Text = "&Edit"
        '
        'addelem
        '
        Me.addelem.Name = "addelem"
        Me.addelem.Size = New System.Drawing.Size(179, 22)
        Me.addelem.Text = "Add Element &Before"
        '
        'addelemafter
        '
        Me.addelemafter.Name = "addelemafter"
        Me.addelemafter.Size = New System.Drawing.Size(179, 22)
        Me.addelemafter.Text = "Add Element &After"
        '
        'delelem
        '
        Me.delelem.Name = "delelem"
        Me.delelem.Size = New System.Drawing.Size(179, 22)
        Me.delelem.Text = "&Delete Element"
        '
        'dumo
        '
        Me.dumo.Name = "dumo"
        Me.dumo.Size = New System.Drawing.Size(176, 6)
        '
        'copytextmenu
        '
        Me.copytextmenu.Name = "copytextmenu"
        Me.copytextmenu.Size = New System.Drawing.Size(179, 22)
        Me.copytextmenu.Text = "&CopyText"
        '
        'Calculatemenu
        '
        Me.Calculatemenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.basicmenu, Me.patternmenu, Me.Sweepmenu, Me.overallmenu, Me.automenu})
        Me.Calculatemenu.Name = "Calculatemenu"
        Me.Calculatemenu.Size = New System.Drawing.Size(68, 20)
        Me.Calculatemenu.Text = "&Calculate"
        '
        'basicmenu
        '
        Me.basicmenu.Name = "basicmenu"
        Me.basicmenu.Size = New System.Drawing.Size(151, 22)
        Me.basicmenu.Text = "&Basic"
        '
        'patternmenu
        '
        Me.patternmenu.Name = "patternmenu"
        Me.patternmenu.Size = New System.Drawing.Size(151, 22)
        Me.patternmenu.Text = "&Pattern"
        '
        'Sweepmenu
        '
        Me.Sweepmenu.Name = "Sweepmenu"
        Me.Sweepmenu.Size = New System.Drawing.Size(151, 22)
        Me.Sweepmenu.Text = "&Sweep"
        '
        'overallmenu
        '
        Me.overallmenu.Name = "overallmenu"
        Me.overallmenu.Size = New System.Drawing.Size(151, 22)
        Me.overallmenu.Text = "&Overall"
        '
        'automenu
        '
        Me.automenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.gainmenu, Me.fbmenu, Me.slmenu, Me.owamenu, Me.resmenu})
        Me.automenu.Name = "automenu"
        Me.automenu.Size = New System.Drawing.Size(151, 22)
        Me.automenu.Text = "&Auto Optimise"
        '
        'gainmenu
        '
        Me.gainmenu.Name = "gainmenu"
        Me.gainmenu.Size = New System.Drawing.Size(144, 22)
        Me.gainmenu.Text = "&Gain"
        '
        'fbmenu
        '
        Me.fbmenu.Name = "fbmenu"
        Me.fbmenu.Size = New System.Drawing.Size(144, 22)
        Me.fbmenu.Text = "&Front to Back"
        '
        'slmenu
        '
        Me.slmenu.Name = "slmenu"
        Me.slmenu.Size = New System.Drawing.Size(144, 22)
        Me.slmenu.Text = "&Pattern"
        '
        'owamenu
        '
        Me.owamenu.Name = "owamenu"
        Me.owamenu.Size = New System.Drawing.Size(144, 22)
        Me.owamenu.Text = "&OWA Overall"
        '
        'resmenu
        '
        Me.resmenu.Name = "resmenu"
        Me.resmenu.Size = New System.Drawing.Size(144, 22)
        Me.resmenu.Text = "&Resonate"
        '
        'Toolboxmenu
        '
        Me.Toolboxmenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.matchmenu, Me.scalemenu, Me.effectivemenu, Me.boommenu, Me.ViewMenu, Me.convmenu, Me.AntTemp, Me.detailmenu, Me.ToolStripSeparator1, Me.nectiemenu, Me.dum4, Me.optionmenu})
        Me.Toolboxmenu.Name = "Toolboxmenu"
        Me.Toolboxmenu.Size = New System.Drawing.Size(61, 20)
        Me.Toolboxmenu.Text = "&Toolbox"
        '
        'matchmenu
        '
        Me.matchmenu.Name = "matchmenu"
        Me.matchmenu.Size = New System.Drawing.Size(188, 22)
        Me.matchmenu.Text = "&Match"
        '
        'scalemenu
        '
        Me.scalemenu.Name = "scalemenu"
        Me.scalemenu.Size = New System.Drawing.Size(188, 22)
        Me.scalemenu.Text = "&Scale"
        '
        'effectivemenu
        '
        Me.effectivemenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.rectangularmenu, Me.lshapedmenu, Me.foldedeffmenu})
        Me.effectivemenu.Name = "effectivemenu"
        Me.effectivemenu.Size = New System.Drawing.Size(188, 22)
        Me.effectivemenu.Text = "&Effective"
        '
        'rectangularmenu
        '
        Me.rectangularmenu.Name = "rectangularmenu"
        Me.rectangularmenu.Size = New System.Drawing.Size(137, 22)
        Me.rectangularmenu.Text = "&Rectangular"
        '
        'lshapedmenu
        '
        Me.lshapedmenu.Name = "lshapedmenu"
        Me.lshapedmenu.Size = New System.Drawing.Size(137, 22)
        Me.lshapedmenu.Text = "&Lshaped"
        '
        'foldedeffmenu
        '
        Me.foldedeffmenu.Name = "foldedeffmenu"
        Me.foldedeffmenu.Size = New System.Drawing.Size(137, 22)
        Me.foldedeffmenu.Text = "&Folded"
        '
        'boommenu
        '
        Me.boommenu.Name = "boommenu"
        Me.boommenu.Size = New System.Drawing.Size(188, 22)
        Me.boommenu.Text = "&Boom"
        '
        'ViewMenu
        '
        Me.ViewMenu.Name = "ViewMenu"
        Me.ViewMenu.Size = New System.Drawing.Size(188, 22)
        Me.ViewMenu.Text = "&View Yagi"
        '
        'convmenu
        '
        Me.convmenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ConvergenceToolStripMenuItem, Me.AverageGainToolStripMenuItem, Me.AverageGainLosslessToolStripMenuItem})
        Me.convmenu.Name = "convmenu"
        Me.convmenu.Size = New System.Drawing.Size(188, 22)
        Me.convmenu.Text = "Model &Tests"
        '
        'ConvergenceToolStripMenuItem
        '
        Me.ConvergenceToolStripMenuItem.Name = "ConvergenceToolStripMenuItem"
        Me.ConvergenceToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.ConvergenceToolStripMenuItem.Text = "&Convergence"
        '
        'AverageGainToolStripMenuItem
        '
        Me.AverageGainToolStripMenuItem.Name = "AverageGainToolStripMenuItem"
        Me.AverageGainToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.AverageGainToolStripMenuItem.Text = "&Average Gain "
        '
        'AverageGainLosslessToolStripMenuItem
        '
        Me.AverageGainLosslessToolStripMenuItem.Name = "AverageGainLosslessToolStripMenuItem"
        Me.AverageGainLosslessToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.AverageGainLosslessToolStripMenuItem.Text = "Average Gain (&Lossless)"
        '
        'AntTemp
        '
        Me.AntTemp.Name = "AntTemp"
        Me.AntTemp.Size = New System.Drawing.Size(188, 22)
        Me.AntTemp.Text = "&Antenna Temperature"
        '
        'detailmenu
        '
        Me.detailmenu.Name = "detailmenu"
        Me.detailmenu.Size = New System.Drawing.Size(188, 22)
        Me.detailmenu.Text = "&Detail Notes"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(185, 6)
        '
        'nectiemenu
        '
        Me.nectiemenu.Name = "nectiemenu"
        Me.nectiemenu.Size = New System.Drawing.Size(188, 22)
        Me.nectiemenu.Text = "&NEC-TIE"
        '
        'dum4
        '
        Me.dum4.Name = "dum4"
        Me.dum4.Size = New System.Drawing.Size(185, 6)
        '
        'optionmenu
        '
        Me.optionmenu.Name = "optionmenu"
        Me.optionmenu.Size = New System.Drawing.Size(188, 22)
        Me.optionmenu.Text = "&Options"
        '
        'helpmenu
        '
        Me.helpmenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.helpdmenu, Me.elibmenu, Me.dum3, Me.aboutmenu})
        Me.helpmenu.Name = "helpmenu"
        Me.helpmenu.Size = New System.Drawing.Size(44, 20)
        Me.helpmenu.Text = "&Help"
        '
        'helpdmenu
        '
        Me.helpdmenu.Name = "helpdmenu"
        Me.helpdmenu.Size = New System.Drawing.Size(180, 22)
        Me.helpdmenu.Text = "&Help"
        '
        'dum3
        '
        Me.dum3.Name = "dum3"
        Me.dum3.Size = New System.Drawing.Size(177, 6)
        '
        'aboutmenu
        '
        Me.aboutmenu.Name = "aboutmenu"
        Me.aboutmenu.Size = New System.Drawing.Size(180, 22)
        Me.aboutmenu.Text = "&About"
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.matchbox)
        Me.Frame3.Controls.Add(Me.boombox)
        Me.Frame3.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(7, 398)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(615, 49)
        Me.Frame3.TabIndex = 2
        Me.Frame3.TabStop = False
        '
        'matchbox
        '
        Me.matchbox.BackColor = System.Drawing.SystemColors.Control
        Me.matchbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.matchbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.matchbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.matchbox.Location = New System.Drawing.Point(8, 24)
        Me.matchbox.Name = "matchbox"
        Me.matchbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.matchbox.Size = New System.Drawing.Size(569, 17)
        Me.matchbox.TabIndex = 18
        Me.matchbox.Text = "Match:"
        '
        'boombox
        '
        Me.boombox.BackColor = System.Drawing.SystemColors.Control
        Me.boombox.Cursor = System.Windows.Forms.Cursors.Default
        Me.boombox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.boombox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.boombox.Location = New System.Drawing.Point(8, 8)
        Me.boombox.Name = "boombox"
        Me.boombox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.boombox.Size = New System.Drawing.Size(577, 17)
        Me.boombox.TabIndex = 17
        Me.boombox.Text = "Boom Diam:"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.freqtext)
        Me.Frame1.Controls.Add(Me.NumWLbl)
        Me.Frame1.Controls.Add(Me.commenttext)
        Me.Frame1.Controls.Add(Me.sourcetext)
        Me.Frame1.Controls.Add(Me.titletext)
        Me.Frame1.Controls.Add(Me.effval)
        Me.Frame1.Controls.Add(Me.NumSLbl)
        Me.Frame1.Controls.Add(Me.zinbox)
        Me.Frame1.Controls.Add(Me.fbbox)
        Me.Frame1.Controls.Add(Me.Gainbox)
        Me.Frame1.Controls.Add(Me.mhzlab)
        Me.Frame1.Controls.Add(Me.Freqlab)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.lastsavedbox)
        Me.Frame1.Controls.Add(Me.filebox)
        Me.Frame1.Controls.Add(Me.sourcelab)
        Me.Frame1.Controls.Add(Me.titlelab)
        Me.Frame1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 24)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(614, 128)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'freqtext
        '
        Me.freqtext.AllowNegative = False
        Me.freqtext.Location = New System.Drawing.Point(80, 79)
        Me.freqtext.Margin = New System.Windows.Forms.Padding(0)
        Me.freqtext.Name = "freqtext"
        Me.freqtext.Size = New System.Drawing.Size(90, 20)
        Me.freqtext.TabIndex = 23
        Me.freqtext.Value = 0.0!
        '
        'NumWLbl
        '
        Me.NumWLbl.BackColor = System.Drawing.SystemColors.Control
        Me.NumWLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumWLbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumWLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NumWLbl.Location = New System.Drawing.Point(486, 101)
        Me.NumWLbl.Name = "NumWLbl"
        Me.NumWLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumWLbl.Size = New System.Drawing.Size(125, 17)
        Me.NumWLbl.TabIndex = 22
        Me.NumWLbl.Text = "Loads"
        '
        'commenttext
        '
        Me.commenttext.AcceptsReturn = True
        Me.commenttext.BackColor = System.Drawing.SystemColors.Window
        Me.commenttext.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.commenttext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.commenttext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.commenttext.Location = New System.Drawing.Point(80, 56)
        Me.commenttext.MaxLength = 0
        Me.commenttext.Name = "commenttext"
        Me.commenttext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.commenttext.Size = New System.Drawing.Size(531, 20)
        Me.commenttext.TabIndex = 10
        '
        'sourcetext
        '
        Me.sourcetext.AcceptsReturn = True
        Me.sourcetext.BackColor = System.Drawing.SystemColors.Window
        Me.sourcetext.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.sourcetext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sourcetext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.sourcetext.Location = New System.Drawing.Point(343, 8)
        Me.sourcetext.MaxLength = 0
        Me.sourcetext.Name = "sourcetext"
        Me.sourcetext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.sourcetext.Size = New System.Drawing.Size(268, 20)
        Me.sourcetext.TabIndex = 6
        '
        'titletext
        '
        Me.titletext.AcceptsReturn = True
        Me.titletext.BackColor = System.Drawing.SystemColors.Window
        Me.titletext.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.titletext.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.titletext.ForeColor = System.Drawing.SystemColors.WindowText
        Me.titletext.Location = New System.Drawing.Point(40, 8)
        Me.titletext.MaxLength = 0
        Me.titletext.Name = "titletext"
        Me.titletext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.titletext.Size = New System.Drawing.Size(233, 20)
        Me.titletext.TabIndex = 5
        '
        'effval
        '
        Me.effval.BackColor = System.Drawing.SystemColors.Control
        Me.effval.Cursor = System.Windows.Forms.Cursors.Default
        Me.effval.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.effval.ForeColor = System.Drawing.SystemColors.ControlText
        Me.effval.Location = New System.Drawing.Point(326, 101)
        Me.effval.Name = "effval"
        Me.effval.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.effval.Size = New System.Drawing.Size(126, 14)
        Me.effval.TabIndex = 20
        Me.effval.Text = "Eff : "
        '
        'NumSLbl
        '
        Me.NumSLbl.BackColor = System.Drawing.SystemColors.Control
        Me.NumSLbl.Cursor = System.Windows.Forms.Cursors.Default
        Me.NumSLbl.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.NumSLbl.ForeColor = System.Drawing.SystemColors.ControlText
        Me.NumSLbl.Location = New System.Drawing.Point(486, 79)
        Me.NumSLbl.Name = "NumSLbl"
        Me.NumSLbl.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumSLbl.Size = New System.Drawing.Size(125, 17)
        Me.NumSLbl.TabIndex = 19
        Me.NumSLbl.Text = "Segments"
        '
        'zinbox
        '
        Me.zinbox.BackColor = System.Drawing.SystemColors.Control
        Me.zinbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.zinbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.zinbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.zinbox.Location = New System.Drawing.Point(326, 78)
        Me.zinbox.Name = "zinbox"
        Me.zinbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.zinbox.Size = New System.Drawing.Size(154, 16)
        Me.zinbox.TabIndex = 16
        Me.zinbox.Text = "Z in:"
        '
        'fbbox
        '
        Me.fbbox.BackColor = System.Drawing.SystemColors.Control
        Me.fbbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.fbbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.fbbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fbbox.Location = New System.Drawing.Point(173, 98)
        Me.fbbox.Name = "fbbox"
        Me.fbbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fbbox.Size = New System.Drawing.Size(105, 17)
        Me.fbbox.TabIndex = 15
        Me.fbbox.Text = "F/B"
        '
        'Gainbox
        '
        Me.Gainbox.BackColor = System.Drawing.SystemColors.Control
        Me.Gainbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.Gainbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Gainbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Gainbox.Location = New System.Drawing.Point(173, 78)
        Me.Gainbox.Name = "Gainbox"
        Me.Gainbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Gainbox.Size = New System.Drawing.Size(147, 18)
        Me.Gainbox.TabIndex = 14
        Me.Gainbox.Text = "Gain:"
        '
        'mhzlab
        '
        Me.mhzlab.BackColor = System.Drawing.SystemColors.Control
        Me.mhzlab.Cursor = System.Windows.Forms.Cursors.Default
        Me.mhzlab.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.mhzlab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.mhzlab.Location = New System.Drawing.Point(37, 95)
        Me.mhzlab.Name = "mhzlab"
        Me.mhzlab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.mhzlab.Size = New System.Drawing.Size(34, 17)
        Me.mhzlab.TabIndex = 13
        Me.mhzlab.Text = "MHz"
        '
        'Freqlab
        '
        Me.Freqlab.BackColor = System.Drawing.SystemColors.Control
        Me.Freqlab.Cursor = System.Windows.Forms.Cursors.Default
        Me.Freqlab.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Freqlab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Freqlab.Location = New System.Drawing.Point(11, 79)
        Me.Freqlab.Name = "Freqlab"
        Me.Freqlab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Freqlab.Size = New System.Drawing.Size(66, 17)
        Me.Freqlab.TabIndex = 11
        Me.Freqlab.Text = "Frequency:"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 56)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(66, 17)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Comments:"
        '
        'lastsavedbox
        '
        Me.lastsavedbox.BackColor = System.Drawing.SystemColors.Control
        Me.lastsavedbox.Cursor = System.Windows.Forms.Cursors.Default
        Me.lastsavedbox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lastsavedbox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lastsavedbox.Location = New System.Drawing.Point(440, 32)
        Me.lastsavedbox.Name = "lastsavedbox"
        Me.lastsavedbox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lastsavedbox.Size = New System.Drawing.Size(145, 17)
        Me.lastsavedbox.TabIndex = 8
        Me.lastsavedbox.Text = "Last Saved:"
        '
        'filebox
        '
        Me.filebox.BackColor = System.Drawing.SystemColors.Control
        Me.filebox.Cursor = System.Windows.Forms.Cursors.Default
        Me.filebox.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.filebox.ForeColor = System.Drawing.SystemColors.ControlText
        Me.filebox.Location = New System.Drawing.Point(11, 32)
        Me.filebox.Name = "filebox"
        Me.filebox.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.filebox.Size = New System.Drawing.Size(420, 25)
        Me.filebox.TabIndex = 7
        Me.filebox.Text = "File:"
        '
        'sourcelab
        '
        Me.sourcelab.BackColor = System.Drawing.SystemColors.Control
        Me.sourcelab.Cursor = System.Windows.Forms.Cursors.Default
        Me.sourcelab.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.sourcelab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.sourcelab.Location = New System.Drawing.Point(291, 8)
        Me.sourcelab.Name = "sourcelab"
        Me.sourcelab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.sourcelab.Size = New System.Drawing.Size(46, 17)
        Me.sourcelab.TabIndex = 4
        Me.sourcelab.Text = "Source:"
        '
        'titlelab
        '
        Me.titlelab.BackColor = System.Drawing.SystemColors.Control
        Me.titlelab.Cursor = System.Windows.Forms.Cursors.Default
        Me.titlelab.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.titlelab.ForeColor = System.Drawing.SystemColors.ControlText
        Me.titlelab.Location = New System.Drawing.Point(8, 8)
        Me.titlelab.Name = "titlelab"
        Me.titlelab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.titlelab.Size = New System.Drawing.Size(33, 17)
        Me.titlelab.TabIndex = 3
        Me.titlelab.Text = "Title: "
        '
        'DimsLab
        '
        Me.DimsLab.AutoSize = True
        Me.DimsLab.Location = New System.Drawing.Point(5, 152)
        Me.DimsLab.Name = "DimsLab"
        Me.DimsLab.Size = New System.Drawing.Size(147, 14)
        Me.DimsLab.TabIndex = 22
        Me.DimsLab.Text = "Dimensions Shown in Metres"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.DefaultExt = "YC6"
        Me.OpenFileDialog1.DereferenceLinks = False
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        Me.OpenFileDialog1.Filter = "YagiCAD6 file (*.YC6)|*.YC6|YagiCAD file (*.YAG)|*.YAG"
        Me.OpenFileDialog1.Title = "Select File To Open"
        '
        'SaveFileDialog1
        '
        Me.SaveFileDialog1.DefaultExt = "*.YC6"
        Me.SaveFileDialog1.Filter = "YagiCAD6 file (*.YC6)|*.YC6"
        Me.SaveFileDialog1.Title = "YagiCAD 6 Save File"
        '
        'ElementsView
        '
        Me.ElementsView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.ElementsView.Location = New System.Drawing.Point(7, 169)
        Me.ElementsView.Name = "ElementsView"
        Me.ElementsView.Size = New System.Drawing.Size(614, 223)
        Me.ElementsView.TabIndex = 4
        '
        'PrintDialog1
        '
        Me.PrintDialog1.UseEXDialog = True
        '
        'elibmenu
        '
        Me.elibmenu.Name = "elibmenu"
        Me.elibmenu.Size = New System.Drawing.Size(180, 22)
        Me.elibmenu.Text = "&Element Library"
        '
        'Yagicad6
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(634, 448)
        Me.Controls.Add(Me.DimsLab)
        Me.Controls.Add(Me.ElementsView)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.MainMenu1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(10, 29)
        Me.MaximizeBox = False
        Me.Name = "Yagicad6"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Yagi Computer Aided Design version 6.0 Copyright 1991-2009 Jane Doe AB0XYZ"
        Me.MainMenu1.ResumeLayout(False)
        Me.MainMenu1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.ElementsView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents SaveFileDialog1 As System.Windows.Forms.SaveFileDialog
    Friend WithEvents ElementsView As System.Windows.Forms.DataGridView
    Friend WithEvents addelemafter As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DimsLab As System.Windows.Forms.Label
    Public WithEvents NumWLbl As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ConvergenceToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageGainToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents freqtext As NumTB
    Friend WithEvents ExportNec2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Export4Nec2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ASCIIToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AntTemp As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FFTablesave As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents detailmenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents nectiemenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AverageGainLosslessToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EzNECToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents elibmenu As System.Windows.Forms.ToolStripMenuItem
#End Region
End Class
