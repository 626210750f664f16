Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.tabPlot = New System.Windows.Forms.TabControl
        Me.tpgOptions = New System.Windows.Forms.TabPage
        Me.fraPlot = New System.Windows.Forms.GroupBox
        Me.cboTrajectoryVariation = New System.Windows.Forms.ComboBox
        Me.lblVariation = New System.Windows.Forms.Label
        Me.cboSymbolVariation = New System.Windows.Forms.ComboBox
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.cboPlotType = New System.Windows.Forms.ComboBox
        Me.txtTitle = New System.Windows.Forms.TextBox
        Me.cboPostVariation = New System.Windows.Forms.ComboBox
        Me.pnlSpider = New System.Windows.Forms.Panel
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.txtSpiderLat = New System.Windows.Forms.TextBox
        Me.txtSpiderLon = New System.Windows.Forms.TextBox
        Me.Label45 = New System.Windows.Forms.Label
        Me.Label46 = New System.Windows.Forms.Label
        Me.Label47 = New System.Windows.Forms.Label
        Me.Label48 = New System.Windows.Forms.Label
        Me.GroupBox4 = New System.Windows.Forms.GroupBox
        Me.Label42 = New System.Windows.Forms.Label
        Me.nudSpiderWidth = New System.Windows.Forms.NumericUpDown
        Me.Label43 = New System.Windows.Forms.Label
        Me.txtSpiderColor = New System.Windows.Forms.TextBox
        Me.btnSpiderColor = New System.Windows.Forms.Button
        Me.Label44 = New System.Windows.Forms.Label
        Me.pnlPost = New System.Windows.Forms.Panel
        Me.fraPost = New System.Windows.Forms.GroupBox
        Me.Label23 = New System.Windows.Forms.Label
        Me.nudPostIconScale = New System.Windows.Forms.NumericUpDown
        Me.cboPostIcon = New System.Windows.Forms.ComboBox
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label28 = New System.Windows.Forms.Label
        Me.pnlSymbol = New System.Windows.Forms.Panel
        Me.GroupBox8 = New System.Windows.Forms.GroupBox
        Me.pnlSymbolColorMax = New System.Windows.Forms.Panel
        Me.txtSymbolColorMax = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.btnSymbolColorMax = New System.Windows.Forms.Button
        Me.txtSymbolColorMin = New System.Windows.Forms.TextBox
        Me.btnSymbolColorMin = New System.Windows.Forms.Button
        Me.lblSymbolColorMin = New System.Windows.Forms.Label
        Me.txtSymbolSizeMin = New System.Windows.Forms.TextBox
        Me.Label34 = New System.Windows.Forms.Label
        Me.Label35 = New System.Windows.Forms.Label
        Me.txtSymbolSizeMax = New System.Windows.Forms.TextBox
        Me.Label24 = New System.Windows.Forms.Label
        Me.cboSymbol = New System.Windows.Forms.ComboBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.Label33 = New System.Windows.Forms.Label
        Me.pnlTrajectory = New System.Windows.Forms.Panel
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label20 = New System.Windows.Forms.Label
        Me.nudTrajectoryWidth = New System.Windows.Forms.NumericUpDown
        Me.Label21 = New System.Windows.Forms.Label
        Me.txtTrajectoryColor = New System.Windows.Forms.TextBox
        Me.btnTrajectoryColor = New System.Windows.Forms.Button
        Me.Label14 = New System.Windows.Forms.Label
        Me.fraImageParameters = New System.Windows.Forms.GroupBox
        Me.Label40 = New System.Windows.Forms.Label
        Me.nudImageOpacity = New System.Windows.Forms.NumericUpDown
        Me.Label41 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.nudImageRotation = New System.Windows.Forms.NumericUpDown
        Me.Label39 = New System.Windows.Forms.Label
        Me.Label36 = New System.Windows.Forms.Label
        Me.txtImageNorth = New System.Windows.Forms.TextBox
        Me.txtImageEast = New System.Windows.Forms.TextBox
        Me.txtImageWest = New System.Windows.Forms.TextBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.lblImageWest = New System.Windows.Forms.Label
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.txtImageSouth = New System.Windows.Forms.TextBox
        Me.Label30 = New System.Windows.Forms.Label
        Me.fraImage = New System.Windows.Forms.GroupBox
        Me.pnlImageFile = New System.Windows.Forms.Panel
        Me.btnImageLoad = New System.Windows.Forms.Button
        Me.txtImageFile = New System.Windows.Forms.TextBox
        Me.optImageTerraServer = New System.Windows.Forms.RadioButton
        Me.optImageFile = New System.Windows.Forms.RadioButton
        Me.pnlImageTerraServer = New System.Windows.Forms.Panel
        Me.cboScale = New System.Windows.Forms.ComboBox
        Me.Label37 = New System.Windows.Forms.Label
        Me.Label38 = New System.Windows.Forms.Label
        Me.cboTheme = New System.Windows.Forms.ComboBox
        Me.btnImageDownload = New System.Windows.Forms.Button
        Me.GroupBox5 = New System.Windows.Forms.GroupBox
        Me.Label11 = New System.Windows.Forms.Label
        Me.nudOpacity = New System.Windows.Forms.NumericUpDown
        Me.Label12 = New System.Windows.Forms.Label
        Me.pnlHeight = New System.Windows.Forms.Panel
        Me.chkExtrude = New System.Windows.Forms.CheckBox
        Me.txtHeight = New System.Windows.Forms.TextBox
        Me.lblHeight = New System.Windows.Forms.Label
        Me.lblHeightUnits = New System.Windows.Forms.Label
        Me.cboAltitudeMode = New System.Windows.Forms.ComboBox
        Me.Label19 = New System.Windows.Forms.Label
        Me.fraColumns = New System.Windows.Forms.GroupBox
        Me.pnlDataLabels = New System.Windows.Forms.Panel
        Me.cboDataLabels = New System.Windows.Forms.ComboBox
        Me.Label49 = New System.Windows.Forms.Label
        Me.grdDataColumns = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.fraTransform = New System.Windows.Forms.GroupBox
        Me.lblEquation = New System.Windows.Forms.Label
        Me.txtEquation = New System.Windows.Forms.TextBox
        Me.chkEquation = New System.Windows.Forms.CheckBox
        Me.txtDataIgnore = New System.Windows.Forms.TextBox
        Me.chkDataIgnore = New System.Windows.Forms.CheckBox
        Me.pnlContour = New System.Windows.Forms.Panel
        Me.fraContour1 = New System.Windows.Forms.GroupBox
        Me.txtContourSearchRadius = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.nudContourGridPointsY = New System.Windows.Forms.NumericUpDown
        Me.Label7 = New System.Windows.Forms.Label
        Me.nudContourGridPointsX = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.cboContourGridMethod = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.fraContour2 = New System.Windows.Forms.GroupBox
        Me.cboContourLevels = New System.Windows.Forms.ComboBox
        Me.cboContourLevelType = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.pnlContourLevelsAuto = New System.Windows.Forms.Panel
        Me.txtContourColorMax = New System.Windows.Forms.TextBox
        Me.txtContourColorMin = New System.Windows.Forms.TextBox
        Me.btnContourColorMax = New System.Windows.Forms.Button
        Me.btnContourColorMin = New System.Windows.Forms.Button
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.pnlContourLevelsUser = New System.Windows.Forms.Panel
        Me.btnLoadLevels = New System.Windows.Forms.Button
        Me.btnSaveLevels = New System.Windows.Forms.Button
        Me.grdContourLevels = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.cboContourStyle = New System.Windows.Forms.ComboBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.fraImagePreview = New System.Windows.Forms.GroupBox
        Me.pnlImage = New System.Windows.Forms.Panel
        Me.picImage = New System.Windows.Forms.PictureBox
        Me.fraExample = New System.Windows.Forms.GroupBox
        Me.rtfExample = New System.Windows.Forms.RichTextBox
        Me.picPreview = New System.Windows.Forms.PictureBox
        Me.tpgData = New System.Windows.Forms.TabPage
        Me.grdData = New C1.Win.C1FlexGrid.C1FlexGrid
        Me.mmMain = New System.Windows.Forms.MainMenu
        Me.miFile = New System.Windows.Forms.MenuItem
        Me.miFileNew = New System.Windows.Forms.MenuItem
        Me.miFileOpen = New System.Windows.Forms.MenuItem
        Me.MenuItem22 = New System.Windows.Forms.MenuItem
        Me.miFileSaveAs = New System.Windows.Forms.MenuItem
        Me.MenuItem23 = New System.Windows.Forms.MenuItem
        Me.miFileExit = New System.Windows.Forms.MenuItem
        Me.miEdit = New System.Windows.Forms.MenuItem
        Me.miEditCut = New System.Windows.Forms.MenuItem
        Me.miEditCopy = New System.Windows.Forms.MenuItem
        Me.miEditPaste = New System.Windows.Forms.MenuItem
        Me.miEditDelete = New System.Windows.Forms.MenuItem
        Me.MenuItem18 = New System.Windows.Forms.MenuItem
        Me.miEditSelectAll = New System.Windows.Forms.MenuItem
        Me.miView = New System.Windows.Forms.MenuItem
        Me.miViewOptions = New System.Windows.Forms.MenuItem
        Me.miViewData = New System.Windows.Forms.MenuItem
        Me.miPlot = New System.Windows.Forms.MenuItem
        Me.miPlotGoogle = New System.Windows.Forms.MenuItem
        Me.miPlotExport = New System.Windows.Forms.MenuItem
        Me.miTools = New System.Windows.Forms.MenuItem
        Me.miToolsTransformData = New System.Windows.Forms.MenuItem
        Me.miToolsEditLabels = New System.Windows.Forms.MenuItem
        Me.miToolsSep1 = New System.Windows.Forms.MenuItem
        Me.miToolsFlyover = New System.Windows.Forms.MenuItem
        Me.miToolsSep2 = New System.Windows.Forms.MenuItem
        Me.MenuItem4 = New System.Windows.Forms.MenuItem
        Me.miHelp = New System.Windows.Forms.MenuItem
        Me.miHelpUsersGuide = New System.Windows.Forms.MenuItem
        Me.MenuItem1 = New System.Windows.Forms.MenuItem
        Me.miHelpAbout = New System.Windows.Forms.MenuItem
        Me.sbMain = New System.Windows.Forms.StatusBar
        Me.sbpStatus = New System.Windows.Forms.StatusBarPanel
        Me.imlPreview = New System.Windows.Forms.ImageList(Me.components)
        Me.tbMain = New System.Windows.Forms.ToolBar
        Me.tbbFileNew = New System.Windows.Forms.ToolBarButton
        Me.tbbFileOpen = New System.Windows.Forms.ToolBarButton
        Me.tbbFileSave = New System.Windows.Forms.ToolBarButton
        Me.tbbSep1 = New System.Windows.Forms.ToolBarButton
        Me.tbbEditCut = New System.Windows.Forms.ToolBarButton
        Me.tbbEditCopy = New System.Windows.Forms.ToolBarButton
        Me.tbbEditPaste = New System.Windows.Forms.ToolBarButton
        Me.tbbEditDelete = New System.Windows.Forms.ToolBarButton
        Me.tbbSep2 = New System.Windows.Forms.ToolBarButton
        Me.tbbToolsTransformData = New System.Windows.Forms.ToolBarButton
        Me.tbbToolsEditLabels = New System.Windows.Forms.ToolBarButton
        Me.tbbSep3 = New System.Windows.Forms.ToolBarButton
        Me.tbbPlotGoogle = New System.Windows.Forms.ToolBarButton
        Me.tbbPlotKML = New System.Windows.Forms.ToolBarButton
        Me.imlToolbar = New System.Windows.Forms.ImageList(Me.components)
        Me.fraLine = New System.Windows.Forms.GroupBox
        Me.tabPlot.SuspendLayout()
        Me.tpgOptions.SuspendLayout()
        Me.fraPlot.SuspendLayout()
        Me.pnlSpider.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.nudSpiderWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlPost.SuspendLayout()
        Me.fraPost.SuspendLayout()
        CType(Me.nudPostIconScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlSymbol.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.pnlSymbolColorMax.SuspendLayout()
        Me.pnlTrajectory.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.nudTrajectoryWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraImageParameters.SuspendLayout()
        CType(Me.nudImageOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudImageRotation, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraImage.SuspendLayout()
        Me.pnlImageFile.SuspendLayout()
        Me.pnlImageTerraServer.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        CType(Me.nudOpacity, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.pnlHeight.SuspendLayout()
        Me.fraColumns.SuspendLayout()
        Me.pnlDataLabels.SuspendLayout()
        CType(Me.grdDataColumns, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraTransform.SuspendLayout()
        Me.pnlContour.SuspendLayout()
        Me.fraContour1.SuspendLayout()
        CType(Me.nudContourGridPointsY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudContourGridPointsX, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraContour2.SuspendLayout()
        Me.pnlContourLevelsAuto.SuspendLayout()
        Me.pnlContourLevelsUser.SuspendLayout()
        CType(Me.grdContourLevels, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraImagePreview.SuspendLayout()
        Me.pnlImage.SuspendLayout()
        Me.fraExample.SuspendLayout()
        Me.tpgData.SuspendLayout()
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.sbpStatus, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tabPlot
        '
        Me.tabPlot.Appearance = System.Windows.Forms.TabAppearance.FlatButtons
        Me.tabPlot.Controls.Add(Me.tpgOptions)
        Me.tabPlot.Controls.Add(Me.tpgData)
        Me.tabPlot.Location = New System.Drawing.Point(0, 32)
        Me.tabPlot.Name = "tabPlot"
        Me.tabPlot.SelectedIndex = 0
        Me.tabPlot.Size = New System.Drawing.Size(920, 629)
        Me.tabPlot.TabIndex = 0
        '
        'tpgOptions
        '
        Me.tpgOptions.Controls.Add(Me.fraPlot)
        Me.tpgOptions.Controls.Add(Me.pnlPost)
        Me.tpgOptions.Controls.Add(Me.pnlSymbol)
        Me.tpgOptions.Controls.Add(Me.pnlTrajectory)
        Me.tpgOptions.Controls.Add(Me.fraImageParameters)
        Me.tpgOptions.Controls.Add(Me.fraImage)
        Me.tpgOptions.Controls.Add(Me.GroupBox5)
        Me.tpgOptions.Controls.Add(Me.fraColumns)
        Me.tpgOptions.Controls.Add(Me.fraTransform)
        Me.tpgOptions.Controls.Add(Me.pnlContour)
        Me.tpgOptions.Controls.Add(Me.fraImagePreview)
        Me.tpgOptions.Controls.Add(Me.fraExample)
        Me.tpgOptions.Controls.Add(Me.pnlSpider)
        Me.tpgOptions.Location = New System.Drawing.Point(4, 25)
        Me.tpgOptions.Name = "tpgOptions"
        Me.tpgOptions.Size = New System.Drawing.Size(912, 600)
        Me.tpgOptions.TabIndex = 1
        Me.tpgOptions.Text = "Options"
        '
        'fraPlot
        '
        Me.fraPlot.Controls.Add(Me.cboTrajectoryVariation)
        Me.fraPlot.Controls.Add(Me.lblVariation)
        Me.fraPlot.Controls.Add(Me.cboSymbolVariation)
        Me.fraPlot.Controls.Add(Me.Label10)
        Me.fraPlot.Controls.Add(Me.Label9)
        Me.fraPlot.Controls.Add(Me.cboPlotType)
        Me.fraPlot.Controls.Add(Me.txtTitle)
        Me.fraPlot.Controls.Add(Me.cboPostVariation)
        Me.fraPlot.Location = New System.Drawing.Point(8, 8)
        Me.fraPlot.Name = "fraPlot"
        Me.fraPlot.Size = New System.Drawing.Size(288, 120)
        Me.fraPlot.TabIndex = 0
        Me.fraPlot.TabStop = False
        Me.fraPlot.Text = "Plot"
        '
        'cboTrajectoryVariation
        '
        Me.cboTrajectoryVariation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTrajectoryVariation.Location = New System.Drawing.Point(112, 56)
        Me.cboTrajectoryVariation.Name = "cboTrajectoryVariation"
        Me.cboTrajectoryVariation.Size = New System.Drawing.Size(160, 21)
        Me.cboTrajectoryVariation.TabIndex = 12
        '
        'lblVariation
        '
        Me.lblVariation.Location = New System.Drawing.Point(16, 59)
        Me.lblVariation.Name = "lblVariation"
        Me.lblVariation.Size = New System.Drawing.Size(88, 24)
        Me.lblVariation.TabIndex = 11
        Me.lblVariation.Text = "Variation"
        '
        'cboSymbolVariation
        '
        Me.cboSymbolVariation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSymbolVariation.Location = New System.Drawing.Point(112, 56)
        Me.cboSymbolVariation.Name = "cboSymbolVariation"
        Me.cboSymbolVariation.Size = New System.Drawing.Size(160, 21)
        Me.cboSymbolVariation.TabIndex = 1
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 91)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 24)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Name"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 27)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 24)
        Me.Label9.TabIndex = 7
        Me.Label9.Text = "Type"
        '
        'cboPlotType
        '
        Me.cboPlotType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPlotType.Location = New System.Drawing.Point(112, 24)
        Me.cboPlotType.Name = "cboPlotType"
        Me.cboPlotType.Size = New System.Drawing.Size(160, 21)
        Me.cboPlotType.TabIndex = 0
        '
        'txtTitle
        '
        Me.txtTitle.AutoSize = False
        Me.txtTitle.Location = New System.Drawing.Point(112, 88)
        Me.txtTitle.Name = "txtTitle"
        Me.txtTitle.Size = New System.Drawing.Size(160, 21)
        Me.txtTitle.TabIndex = 2
        Me.txtTitle.Text = ""
        '
        'cboPostVariation
        '
        Me.cboPostVariation.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPostVariation.Location = New System.Drawing.Point(112, 56)
        Me.cboPostVariation.Name = "cboPostVariation"
        Me.cboPostVariation.Size = New System.Drawing.Size(160, 21)
        Me.cboPostVariation.TabIndex = 13
        '
        'pnlSpider
        '
        Me.pnlSpider.Controls.Add(Me.GroupBox1)
        Me.pnlSpider.Controls.Add(Me.GroupBox4)
        Me.pnlSpider.Location = New System.Drawing.Point(608, 0)
        Me.pnlSpider.Name = "pnlSpider"
        Me.pnlSpider.Size = New System.Drawing.Size(304, 248)
        Me.pnlSpider.TabIndex = 5
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.txtSpiderLat)
        Me.GroupBox1.Controls.Add(Me.txtSpiderLon)
        Me.GroupBox1.Controls.Add(Me.Label45)
        Me.GroupBox1.Controls.Add(Me.Label46)
        Me.GroupBox1.Controls.Add(Me.Label47)
        Me.GroupBox1.Controls.Add(Me.Label48)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(288, 88)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Origin"
        '
        'txtSpiderLat
        '
        Me.txtSpiderLat.AutoSize = False
        Me.txtSpiderLat.Location = New System.Drawing.Point(112, 56)
        Me.txtSpiderLat.Name = "txtSpiderLat"
        Me.txtSpiderLat.Size = New System.Drawing.Size(88, 21)
        Me.txtSpiderLat.TabIndex = 1
        Me.txtSpiderLat.Text = ""
        '
        'txtSpiderLon
        '
        Me.txtSpiderLon.AutoSize = False
        Me.txtSpiderLon.Location = New System.Drawing.Point(112, 24)
        Me.txtSpiderLon.Name = "txtSpiderLon"
        Me.txtSpiderLon.Size = New System.Drawing.Size(88, 21)
        Me.txtSpiderLon.TabIndex = 0
        Me.txtSpiderLon.Text = ""
        '
        'Label45
        '
        Me.Label45.Location = New System.Drawing.Point(208, 27)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(72, 24)
        Me.Label45.TabIndex = 19
        Me.Label45.Text = "degrees"
        '
        'Label46
        '
        Me.Label46.Location = New System.Drawing.Point(16, 27)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(88, 24)
        Me.Label46.TabIndex = 18
        Me.Label46.Text = "Longitude"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(16, 59)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(88, 24)
        Me.Label47.TabIndex = 20
        Me.Label47.Text = "Latitude"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(208, 59)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(72, 24)
        Me.Label48.TabIndex = 21
        Me.Label48.Text = "degrees"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label42)
        Me.GroupBox4.Controls.Add(Me.nudSpiderWidth)
        Me.GroupBox4.Controls.Add(Me.Label43)
        Me.GroupBox4.Controls.Add(Me.txtSpiderColor)
        Me.GroupBox4.Controls.Add(Me.btnSpiderColor)
        Me.GroupBox4.Controls.Add(Me.Label44)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 104)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(288, 88)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Line"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(208, 27)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(72, 24)
        Me.Label42.TabIndex = 15
        Me.Label42.Text = "pixels"
        '
        'nudSpiderWidth
        '
        Me.nudSpiderWidth.Location = New System.Drawing.Point(112, 24)
        Me.nudSpiderWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudSpiderWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudSpiderWidth.Name = "nudSpiderWidth"
        Me.nudSpiderWidth.Size = New System.Drawing.Size(88, 20)
        Me.nudSpiderWidth.TabIndex = 0
        Me.nudSpiderWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(16, 27)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(88, 24)
        Me.Label43.TabIndex = 13
        Me.Label43.Text = "Width"
        '
        'txtSpiderColor
        '
        Me.txtSpiderColor.AutoSize = False
        Me.txtSpiderColor.BackColor = System.Drawing.Color.Orange
        Me.txtSpiderColor.Enabled = False
        Me.txtSpiderColor.Location = New System.Drawing.Point(112, 56)
        Me.txtSpiderColor.Name = "txtSpiderColor"
        Me.txtSpiderColor.Size = New System.Drawing.Size(56, 21)
        Me.txtSpiderColor.TabIndex = 10
        Me.txtSpiderColor.TabStop = False
        Me.txtSpiderColor.Text = ""
        '
        'btnSpiderColor
        '
        Me.btnSpiderColor.Location = New System.Drawing.Point(176, 56)
        Me.btnSpiderColor.Name = "btnSpiderColor"
        Me.btnSpiderColor.Size = New System.Drawing.Size(24, 21)
        Me.btnSpiderColor.TabIndex = 1
        Me.btnSpiderColor.Text = "..."
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(16, 59)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(88, 24)
        Me.Label44.TabIndex = 12
        Me.Label44.Text = "Color"
        '
        'pnlPost
        '
        Me.pnlPost.Controls.Add(Me.fraPost)
        Me.pnlPost.Location = New System.Drawing.Point(608, 0)
        Me.pnlPost.Name = "pnlPost"
        Me.pnlPost.Size = New System.Drawing.Size(304, 104)
        Me.pnlPost.TabIndex = 4
        '
        'fraPost
        '
        Me.fraPost.Controls.Add(Me.Label23)
        Me.fraPost.Controls.Add(Me.nudPostIconScale)
        Me.fraPost.Controls.Add(Me.cboPostIcon)
        Me.fraPost.Controls.Add(Me.Label27)
        Me.fraPost.Controls.Add(Me.Label28)
        Me.fraPost.Location = New System.Drawing.Point(8, 8)
        Me.fraPost.Name = "fraPost"
        Me.fraPost.Size = New System.Drawing.Size(288, 88)
        Me.fraPost.TabIndex = 2
        Me.fraPost.TabStop = False
        Me.fraPost.Text = "Icon"
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(208, 59)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(72, 24)
        Me.Label23.TabIndex = 5
        Me.Label23.Text = "percent"
        '
        'nudPostIconScale
        '
        Me.nudPostIconScale.Location = New System.Drawing.Point(112, 56)
        Me.nudPostIconScale.Name = "nudPostIconScale"
        Me.nudPostIconScale.Size = New System.Drawing.Size(88, 20)
        Me.nudPostIconScale.TabIndex = 1
        Me.nudPostIconScale.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'cboPostIcon
        '
        Me.cboPostIcon.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPostIcon.Location = New System.Drawing.Point(112, 24)
        Me.cboPostIcon.Name = "cboPostIcon"
        Me.cboPostIcon.Size = New System.Drawing.Size(88, 21)
        Me.cboPostIcon.TabIndex = 0
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(16, 27)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(88, 24)
        Me.Label27.TabIndex = 1
        Me.Label27.Text = "Style"
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(16, 59)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(88, 24)
        Me.Label28.TabIndex = 0
        Me.Label28.Text = "Scale"
        '
        'pnlSymbol
        '
        Me.pnlSymbol.Controls.Add(Me.GroupBox8)
        Me.pnlSymbol.Location = New System.Drawing.Point(608, 0)
        Me.pnlSymbol.Name = "pnlSymbol"
        Me.pnlSymbol.Size = New System.Drawing.Size(304, 200)
        Me.pnlSymbol.TabIndex = 5
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.pnlSymbolColorMax)
        Me.GroupBox8.Controls.Add(Me.txtSymbolColorMin)
        Me.GroupBox8.Controls.Add(Me.btnSymbolColorMin)
        Me.GroupBox8.Controls.Add(Me.lblSymbolColorMin)
        Me.GroupBox8.Controls.Add(Me.txtSymbolSizeMin)
        Me.GroupBox8.Controls.Add(Me.Label34)
        Me.GroupBox8.Controls.Add(Me.Label35)
        Me.GroupBox8.Controls.Add(Me.txtSymbolSizeMax)
        Me.GroupBox8.Controls.Add(Me.Label24)
        Me.GroupBox8.Controls.Add(Me.cboSymbol)
        Me.GroupBox8.Controls.Add(Me.Label32)
        Me.GroupBox8.Controls.Add(Me.Label33)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(288, 184)
        Me.GroupBox8.TabIndex = 1
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Symbol"
        '
        'pnlSymbolColorMax
        '
        Me.pnlSymbolColorMax.Controls.Add(Me.txtSymbolColorMax)
        Me.pnlSymbolColorMax.Controls.Add(Me.Label4)
        Me.pnlSymbolColorMax.Controls.Add(Me.btnSymbolColorMax)
        Me.pnlSymbolColorMax.Location = New System.Drawing.Point(8, 144)
        Me.pnlSymbolColorMax.Name = "pnlSymbolColorMax"
        Me.pnlSymbolColorMax.Size = New System.Drawing.Size(272, 32)
        Me.pnlSymbolColorMax.TabIndex = 4
        '
        'txtSymbolColorMax
        '
        Me.txtSymbolColorMax.AutoSize = False
        Me.txtSymbolColorMax.BackColor = System.Drawing.Color.Lime
        Me.txtSymbolColorMax.Enabled = False
        Me.txtSymbolColorMax.Location = New System.Drawing.Point(104, 8)
        Me.txtSymbolColorMax.Name = "txtSymbolColorMax"
        Me.txtSymbolColorMax.Size = New System.Drawing.Size(56, 21)
        Me.txtSymbolColorMax.TabIndex = 14
        Me.txtSymbolColorMax.TabStop = False
        Me.txtSymbolColorMax.Text = ""
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 11)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(88, 24)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Maximum color"
        '
        'btnSymbolColorMax
        '
        Me.btnSymbolColorMax.Location = New System.Drawing.Point(168, 8)
        Me.btnSymbolColorMax.Name = "btnSymbolColorMax"
        Me.btnSymbolColorMax.Size = New System.Drawing.Size(24, 21)
        Me.btnSymbolColorMax.TabIndex = 0
        Me.btnSymbolColorMax.Text = "..."
        '
        'txtSymbolColorMin
        '
        Me.txtSymbolColorMin.AutoSize = False
        Me.txtSymbolColorMin.BackColor = System.Drawing.Color.Blue
        Me.txtSymbolColorMin.Enabled = False
        Me.txtSymbolColorMin.Location = New System.Drawing.Point(112, 120)
        Me.txtSymbolColorMin.Name = "txtSymbolColorMin"
        Me.txtSymbolColorMin.Size = New System.Drawing.Size(56, 21)
        Me.txtSymbolColorMin.TabIndex = 10
        Me.txtSymbolColorMin.TabStop = False
        Me.txtSymbolColorMin.Text = ""
        '
        'btnSymbolColorMin
        '
        Me.btnSymbolColorMin.Location = New System.Drawing.Point(176, 120)
        Me.btnSymbolColorMin.Name = "btnSymbolColorMin"
        Me.btnSymbolColorMin.Size = New System.Drawing.Size(24, 21)
        Me.btnSymbolColorMin.TabIndex = 3
        Me.btnSymbolColorMin.Text = "..."
        '
        'lblSymbolColorMin
        '
        Me.lblSymbolColorMin.Location = New System.Drawing.Point(16, 123)
        Me.lblSymbolColorMin.Name = "lblSymbolColorMin"
        Me.lblSymbolColorMin.Size = New System.Drawing.Size(88, 24)
        Me.lblSymbolColorMin.TabIndex = 12
        Me.lblSymbolColorMin.Text = "Color"
        '
        'txtSymbolSizeMin
        '
        Me.txtSymbolSizeMin.AutoSize = False
        Me.txtSymbolSizeMin.Location = New System.Drawing.Point(112, 56)
        Me.txtSymbolSizeMin.Name = "txtSymbolSizeMin"
        Me.txtSymbolSizeMin.Size = New System.Drawing.Size(88, 21)
        Me.txtSymbolSizeMin.TabIndex = 1
        Me.txtSymbolSizeMin.Text = ""
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(208, 59)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(72, 24)
        Me.Label34.TabIndex = 8
        Me.Label34.Text = "degrees"
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(16, 59)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(88, 24)
        Me.Label35.TabIndex = 7
        Me.Label35.Text = "Minimum size"
        '
        'txtSymbolSizeMax
        '
        Me.txtSymbolSizeMax.AutoSize = False
        Me.txtSymbolSizeMax.Location = New System.Drawing.Point(112, 88)
        Me.txtSymbolSizeMax.Name = "txtSymbolSizeMax"
        Me.txtSymbolSizeMax.Size = New System.Drawing.Size(88, 21)
        Me.txtSymbolSizeMax.TabIndex = 2
        Me.txtSymbolSizeMax.Text = ""
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(208, 91)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(72, 24)
        Me.Label24.TabIndex = 5
        Me.Label24.Text = "degrees"
        '
        'cboSymbol
        '
        Me.cboSymbol.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSymbol.Location = New System.Drawing.Point(112, 24)
        Me.cboSymbol.Name = "cboSymbol"
        Me.cboSymbol.Size = New System.Drawing.Size(88, 21)
        Me.cboSymbol.TabIndex = 0
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(16, 27)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(88, 24)
        Me.Label32.TabIndex = 1
        Me.Label32.Text = "Symbol"
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(16, 91)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(88, 24)
        Me.Label33.TabIndex = 0
        Me.Label33.Text = "Maximum size"
        '
        'pnlTrajectory
        '
        Me.pnlTrajectory.Controls.Add(Me.GroupBox2)
        Me.pnlTrajectory.Location = New System.Drawing.Point(608, 0)
        Me.pnlTrajectory.Name = "pnlTrajectory"
        Me.pnlTrajectory.Size = New System.Drawing.Size(304, 136)
        Me.pnlTrajectory.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label20)
        Me.GroupBox2.Controls.Add(Me.nudTrajectoryWidth)
        Me.GroupBox2.Controls.Add(Me.Label21)
        Me.GroupBox2.Controls.Add(Me.txtTrajectoryColor)
        Me.GroupBox2.Controls.Add(Me.btnTrajectoryColor)
        Me.GroupBox2.Controls.Add(Me.Label14)
        Me.GroupBox2.Location = New System.Drawing.Point(8, 8)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(288, 88)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Line"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(208, 24)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 24)
        Me.Label20.TabIndex = 15
        Me.Label20.Text = "pixels"
        '
        'nudTrajectoryWidth
        '
        Me.nudTrajectoryWidth.Location = New System.Drawing.Point(112, 24)
        Me.nudTrajectoryWidth.Maximum = New Decimal(New Integer() {20, 0, 0, 0})
        Me.nudTrajectoryWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.nudTrajectoryWidth.Name = "nudTrajectoryWidth"
        Me.nudTrajectoryWidth.Size = New System.Drawing.Size(88, 20)
        Me.nudTrajectoryWidth.TabIndex = 0
        Me.nudTrajectoryWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(16, 24)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(88, 24)
        Me.Label21.TabIndex = 13
        Me.Label21.Text = "Width"
        '
        'txtTrajectoryColor
        '
        Me.txtTrajectoryColor.AutoSize = False
        Me.txtTrajectoryColor.BackColor = System.Drawing.Color.Magenta
        Me.txtTrajectoryColor.Enabled = False
        Me.txtTrajectoryColor.Location = New System.Drawing.Point(112, 56)
        Me.txtTrajectoryColor.Name = "txtTrajectoryColor"
        Me.txtTrajectoryColor.Size = New System.Drawing.Size(56, 21)
        Me.txtTrajectoryColor.TabIndex = 10
        Me.txtTrajectoryColor.TabStop = False
        Me.txtTrajectoryColor.Text = ""
        '
        'btnTrajectoryColor
        '
        Me.btnTrajectoryColor.Location = New System.Drawing.Point(176, 56)
        Me.btnTrajectoryColor.Name = "btnTrajectoryColor"
        Me.btnTrajectoryColor.Size = New System.Drawing.Size(24, 21)
        Me.btnTrajectoryColor.TabIndex = 1
        Me.btnTrajectoryColor.Text = "..."
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(16, 56)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(88, 24)
        Me.Label14.TabIndex = 12
        Me.Label14.Text = "Color"
        '
        'fraImageParameters
        '
        Me.fraImageParameters.Controls.Add(Me.Label40)
        Me.fraImageParameters.Controls.Add(Me.nudImageOpacity)
        Me.fraImageParameters.Controls.Add(Me.Label41)
        Me.fraImageParameters.Controls.Add(Me.Label13)
        Me.fraImageParameters.Controls.Add(Me.nudImageRotation)
        Me.fraImageParameters.Controls.Add(Me.Label39)
        Me.fraImageParameters.Controls.Add(Me.Label36)
        Me.fraImageParameters.Controls.Add(Me.txtImageNorth)
        Me.fraImageParameters.Controls.Add(Me.txtImageEast)
        Me.fraImageParameters.Controls.Add(Me.txtImageWest)
        Me.fraImageParameters.Controls.Add(Me.Label22)
        Me.fraImageParameters.Controls.Add(Me.lblImageWest)
        Me.fraImageParameters.Controls.Add(Me.Label29)
        Me.fraImageParameters.Controls.Add(Me.Label31)
        Me.fraImageParameters.Controls.Add(Me.Label25)
        Me.fraImageParameters.Controls.Add(Me.Label26)
        Me.fraImageParameters.Controls.Add(Me.txtImageSouth)
        Me.fraImageParameters.Controls.Add(Me.Label30)
        Me.fraImageParameters.Location = New System.Drawing.Point(8, 336)
        Me.fraImageParameters.Name = "fraImageParameters"
        Me.fraImageParameters.Size = New System.Drawing.Size(288, 232)
        Me.fraImageParameters.TabIndex = 2
        Me.fraImageParameters.TabStop = False
        Me.fraImageParameters.Text = "Image parameters"
        '
        'Label40
        '
        Me.Label40.Location = New System.Drawing.Point(208, 203)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(72, 24)
        Me.Label40.TabIndex = 27
        Me.Label40.Text = "percent"
        '
        'nudImageOpacity
        '
        Me.nudImageOpacity.Location = New System.Drawing.Point(112, 200)
        Me.nudImageOpacity.Name = "nudImageOpacity"
        Me.nudImageOpacity.Size = New System.Drawing.Size(88, 20)
        Me.nudImageOpacity.TabIndex = 5
        Me.nudImageOpacity.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(16, 203)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(88, 24)
        Me.Label41.TabIndex = 26
        Me.Label41.Text = "Opacity"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(208, 171)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 24)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "degrees"
        '
        'nudImageRotation
        '
        Me.nudImageRotation.DecimalPlaces = 1
        Me.nudImageRotation.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudImageRotation.Location = New System.Drawing.Point(112, 168)
        Me.nudImageRotation.Maximum = New Decimal(New Integer() {180, 0, 0, 0})
        Me.nudImageRotation.Minimum = New Decimal(New Integer() {180, 0, 0, -2147483648})
        Me.nudImageRotation.Name = "nudImageRotation"
        Me.nudImageRotation.Size = New System.Drawing.Size(88, 20)
        Me.nudImageRotation.TabIndex = 4
        '
        'Label39
        '
        Me.Label39.Location = New System.Drawing.Point(16, 171)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(88, 24)
        Me.Label39.TabIndex = 23
        Me.Label39.Text = "Rotation"
        '
        'Label36
        '
        Me.Label36.Location = New System.Drawing.Point(208, 131)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(72, 24)
        Me.Label36.TabIndex = 20
        Me.Label36.Text = "degrees"
        '
        'txtImageNorth
        '
        Me.txtImageNorth.AutoSize = False
        Me.txtImageNorth.Location = New System.Drawing.Point(112, 128)
        Me.txtImageNorth.Name = "txtImageNorth"
        Me.txtImageNorth.Size = New System.Drawing.Size(88, 21)
        Me.txtImageNorth.TabIndex = 3
        Me.txtImageNorth.Text = ""
        '
        'txtImageEast
        '
        Me.txtImageEast.AutoSize = False
        Me.txtImageEast.Location = New System.Drawing.Point(112, 56)
        Me.txtImageEast.Name = "txtImageEast"
        Me.txtImageEast.Size = New System.Drawing.Size(88, 21)
        Me.txtImageEast.TabIndex = 1
        Me.txtImageEast.Text = ""
        '
        'txtImageWest
        '
        Me.txtImageWest.AutoSize = False
        Me.txtImageWest.Location = New System.Drawing.Point(112, 24)
        Me.txtImageWest.Name = "txtImageWest"
        Me.txtImageWest.Size = New System.Drawing.Size(88, 21)
        Me.txtImageWest.TabIndex = 0
        Me.txtImageWest.Text = ""
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(208, 27)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(72, 24)
        Me.Label22.TabIndex = 11
        Me.Label22.Text = "degrees"
        '
        'lblImageWest
        '
        Me.lblImageWest.Location = New System.Drawing.Point(16, 27)
        Me.lblImageWest.Name = "lblImageWest"
        Me.lblImageWest.Size = New System.Drawing.Size(88, 24)
        Me.lblImageWest.TabIndex = 10
        Me.lblImageWest.Text = "West longitude"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(16, 99)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(88, 24)
        Me.Label29.TabIndex = 16
        Me.Label29.Text = "South latitude"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(16, 131)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(88, 24)
        Me.Label31.TabIndex = 19
        Me.Label31.Text = "North latitude"
        '
        'Label25
        '
        Me.Label25.Location = New System.Drawing.Point(16, 59)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(88, 24)
        Me.Label25.TabIndex = 13
        Me.Label25.Text = "East longitude"
        '
        'Label26
        '
        Me.Label26.Location = New System.Drawing.Point(208, 59)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(72, 24)
        Me.Label26.TabIndex = 14
        Me.Label26.Text = "degrees"
        '
        'txtImageSouth
        '
        Me.txtImageSouth.AutoSize = False
        Me.txtImageSouth.Location = New System.Drawing.Point(112, 96)
        Me.txtImageSouth.Name = "txtImageSouth"
        Me.txtImageSouth.Size = New System.Drawing.Size(88, 21)
        Me.txtImageSouth.TabIndex = 2
        Me.txtImageSouth.Text = ""
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(208, 99)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(72, 24)
        Me.Label30.TabIndex = 17
        Me.Label30.Text = "degrees"
        '
        'fraImage
        '
        Me.fraImage.Controls.Add(Me.optImageTerraServer)
        Me.fraImage.Controls.Add(Me.optImageFile)
        Me.fraImage.Controls.Add(Me.pnlImageFile)
        Me.fraImage.Controls.Add(Me.pnlImageTerraServer)
        Me.fraImage.Location = New System.Drawing.Point(8, 136)
        Me.fraImage.Name = "fraImage"
        Me.fraImage.Size = New System.Drawing.Size(288, 192)
        Me.fraImage.TabIndex = 1
        Me.fraImage.TabStop = False
        Me.fraImage.Text = "Image"
        '
        'pnlImageFile
        '
        Me.pnlImageFile.Controls.Add(Me.btnImageLoad)
        Me.pnlImageFile.Controls.Add(Me.txtImageFile)
        Me.pnlImageFile.Location = New System.Drawing.Point(8, 80)
        Me.pnlImageFile.Name = "pnlImageFile"
        Me.pnlImageFile.Size = New System.Drawing.Size(272, 40)
        Me.pnlImageFile.TabIndex = 3
        '
        'btnImageLoad
        '
        Me.btnImageLoad.Location = New System.Drawing.Point(240, 8)
        Me.btnImageLoad.Name = "btnImageLoad"
        Me.btnImageLoad.Size = New System.Drawing.Size(24, 21)
        Me.btnImageLoad.TabIndex = 1
        Me.btnImageLoad.Text = "..."
        '
        'txtImageFile
        '
        Me.txtImageFile.AutoSize = False
        Me.txtImageFile.Location = New System.Drawing.Point(8, 8)
        Me.txtImageFile.Name = "txtImageFile"
        Me.txtImageFile.ReadOnly = True
        Me.txtImageFile.Size = New System.Drawing.Size(224, 21)
        Me.txtImageFile.TabIndex = 0
        Me.txtImageFile.Text = ""
        '
        'optImageTerraServer
        '
        Me.optImageTerraServer.Location = New System.Drawing.Point(16, 52)
        Me.optImageTerraServer.Name = "optImageTerraServer"
        Me.optImageTerraServer.Size = New System.Drawing.Size(256, 24)
        Me.optImageTerraServer.TabIndex = 1
        Me.optImageTerraServer.Text = "Download from TerraServer"
        '
        'optImageFile
        '
        Me.optImageFile.Location = New System.Drawing.Point(16, 24)
        Me.optImageFile.Name = "optImageFile"
        Me.optImageFile.Size = New System.Drawing.Size(256, 24)
        Me.optImageFile.TabIndex = 0
        Me.optImageFile.Text = "Load from file"
        '
        'pnlImageTerraServer
        '
        Me.pnlImageTerraServer.Controls.Add(Me.cboScale)
        Me.pnlImageTerraServer.Controls.Add(Me.Label37)
        Me.pnlImageTerraServer.Controls.Add(Me.Label38)
        Me.pnlImageTerraServer.Controls.Add(Me.cboTheme)
        Me.pnlImageTerraServer.Controls.Add(Me.btnImageDownload)
        Me.pnlImageTerraServer.Location = New System.Drawing.Point(8, 80)
        Me.pnlImageTerraServer.Name = "pnlImageTerraServer"
        Me.pnlImageTerraServer.Size = New System.Drawing.Size(272, 104)
        Me.pnlImageTerraServer.TabIndex = 2
        '
        'cboScale
        '
        Me.cboScale.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboScale.Location = New System.Drawing.Point(96, 40)
        Me.cboScale.Name = "cboScale"
        Me.cboScale.Size = New System.Drawing.Size(88, 21)
        Me.cboScale.TabIndex = 1
        '
        'Label37
        '
        Me.Label37.Location = New System.Drawing.Point(8, 43)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(88, 24)
        Me.Label37.TabIndex = 24
        Me.Label37.Text = "Resolution"
        '
        'Label38
        '
        Me.Label38.Location = New System.Drawing.Point(8, 11)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(88, 24)
        Me.Label38.TabIndex = 23
        Me.Label38.Text = "Type"
        '
        'cboTheme
        '
        Me.cboTheme.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboTheme.Location = New System.Drawing.Point(96, 8)
        Me.cboTheme.Name = "cboTheme"
        Me.cboTheme.Size = New System.Drawing.Size(168, 21)
        Me.cboTheme.TabIndex = 0
        '
        'btnImageDownload
        '
        Me.btnImageDownload.Location = New System.Drawing.Point(184, 72)
        Me.btnImageDownload.Name = "btnImageDownload"
        Me.btnImageDownload.Size = New System.Drawing.Size(80, 24)
        Me.btnImageDownload.TabIndex = 2
        Me.btnImageDownload.Text = "Download"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label11)
        Me.GroupBox5.Controls.Add(Me.nudOpacity)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Controls.Add(Me.pnlHeight)
        Me.GroupBox5.Controls.Add(Me.cboAltitudeMode)
        Me.GroupBox5.Controls.Add(Me.Label19)
        Me.GroupBox5.Location = New System.Drawing.Point(312, 336)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(288, 152)
        Me.GroupBox5.TabIndex = 3
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Appearance"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(208, 27)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(72, 24)
        Me.Label11.TabIndex = 21
        Me.Label11.Text = "percent"
        '
        'nudOpacity
        '
        Me.nudOpacity.Location = New System.Drawing.Point(112, 24)
        Me.nudOpacity.Name = "nudOpacity"
        Me.nudOpacity.Size = New System.Drawing.Size(88, 20)
        Me.nudOpacity.TabIndex = 0
        Me.nudOpacity.Value = New Decimal(New Integer() {70, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 27)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 24)
        Me.Label12.TabIndex = 20
        Me.Label12.Text = "Opacity"
        '
        'pnlHeight
        '
        Me.pnlHeight.Controls.Add(Me.chkExtrude)
        Me.pnlHeight.Controls.Add(Me.txtHeight)
        Me.pnlHeight.Controls.Add(Me.lblHeight)
        Me.pnlHeight.Controls.Add(Me.lblHeightUnits)
        Me.pnlHeight.Location = New System.Drawing.Point(8, 80)
        Me.pnlHeight.Name = "pnlHeight"
        Me.pnlHeight.Size = New System.Drawing.Size(272, 64)
        Me.pnlHeight.TabIndex = 0
        '
        'chkExtrude
        '
        Me.chkExtrude.Location = New System.Drawing.Point(8, 38)
        Me.chkExtrude.Name = "chkExtrude"
        Me.chkExtrude.Size = New System.Drawing.Size(184, 24)
        Me.chkExtrude.TabIndex = 2
        Me.chkExtrude.Text = "Extrude to surface"
        '
        'txtHeight
        '
        Me.txtHeight.AutoSize = False
        Me.txtHeight.Location = New System.Drawing.Point(104, 8)
        Me.txtHeight.Name = "txtHeight"
        Me.txtHeight.Size = New System.Drawing.Size(88, 21)
        Me.txtHeight.TabIndex = 1
        Me.txtHeight.Text = "0"
        '
        'lblHeight
        '
        Me.lblHeight.Location = New System.Drawing.Point(8, 11)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(88, 24)
        Me.lblHeight.TabIndex = 6
        Me.lblHeight.Text = "Height AGL"
        '
        'lblHeightUnits
        '
        Me.lblHeightUnits.Location = New System.Drawing.Point(200, 11)
        Me.lblHeightUnits.Name = "lblHeightUnits"
        Me.lblHeightUnits.Size = New System.Drawing.Size(72, 24)
        Me.lblHeightUnits.TabIndex = 8
        Me.lblHeightUnits.Text = "meters"
        '
        'cboAltitudeMode
        '
        Me.cboAltitudeMode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAltitudeMode.Location = New System.Drawing.Point(112, 56)
        Me.cboAltitudeMode.Name = "cboAltitudeMode"
        Me.cboAltitudeMode.Size = New System.Drawing.Size(160, 21)
        Me.cboAltitudeMode.TabIndex = 1
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(16, 59)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(88, 24)
        Me.Label19.TabIndex = 17
        Me.Label19.Text = "Altitude mode"
        '
        'fraColumns
        '
        Me.fraColumns.Controls.Add(Me.pnlDataLabels)
        Me.fraColumns.Controls.Add(Me.grdDataColumns)
        Me.fraColumns.Location = New System.Drawing.Point(312, 8)
        Me.fraColumns.Name = "fraColumns"
        Me.fraColumns.Size = New System.Drawing.Size(288, 184)
        Me.fraColumns.TabIndex = 1
        Me.fraColumns.TabStop = False
        Me.fraColumns.Text = "Data columns"
        '
        'pnlDataLabels
        '
        Me.pnlDataLabels.Controls.Add(Me.cboDataLabels)
        Me.pnlDataLabels.Controls.Add(Me.Label49)
        Me.pnlDataLabels.Location = New System.Drawing.Point(8, 144)
        Me.pnlDataLabels.Name = "pnlDataLabels"
        Me.pnlDataLabels.Size = New System.Drawing.Size(272, 32)
        Me.pnlDataLabels.TabIndex = 1
        '
        'cboDataLabels
        '
        Me.cboDataLabels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboDataLabels.Location = New System.Drawing.Point(104, 8)
        Me.cboDataLabels.Name = "cboDataLabels"
        Me.cboDataLabels.Size = New System.Drawing.Size(160, 21)
        Me.cboDataLabels.TabIndex = 0
        '
        'Label49
        '
        Me.Label49.Location = New System.Drawing.Point(8, 11)
        Me.Label49.Name = "Label49"
        Me.Label49.Size = New System.Drawing.Size(88, 24)
        Me.Label49.TabIndex = 26
        Me.Label49.Text = "Label column"
        '
        'grdDataColumns
        '
        Me.grdDataColumns.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdDataColumns.BackColor = System.Drawing.SystemColors.Window
        Me.grdDataColumns.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.grdDataColumns.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.grdDataColumns.Location = New System.Drawing.Point(16, 24)
        Me.grdDataColumns.Name = "grdDataColumns"
        Me.grdDataColumns.Size = New System.Drawing.Size(256, 112)
        Me.grdDataColumns.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;" & _
                    "}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightT" & _
                    "ext;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDa" & _
                    "rkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeC" & _
                    "olor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:Cont" & _
                    "rolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{B" & _
                    "ackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.grdDataColumns.TabIndex = 0
        '
        'fraTransform
        '
        Me.fraTransform.Controls.Add(Me.lblEquation)
        Me.fraTransform.Controls.Add(Me.txtEquation)
        Me.fraTransform.Controls.Add(Me.chkEquation)
        Me.fraTransform.Controls.Add(Me.txtDataIgnore)
        Me.fraTransform.Controls.Add(Me.chkDataIgnore)
        Me.fraTransform.Location = New System.Drawing.Point(312, 200)
        Me.fraTransform.Name = "fraTransform"
        Me.fraTransform.Size = New System.Drawing.Size(288, 128)
        Me.fraTransform.TabIndex = 2
        Me.fraTransform.TabStop = False
        Me.fraTransform.Text = "Data transformation"
        '
        'lblEquation
        '
        Me.lblEquation.Location = New System.Drawing.Point(32, 88)
        Me.lblEquation.Name = "lblEquation"
        Me.lblEquation.Size = New System.Drawing.Size(248, 32)
        Me.lblEquation.TabIndex = 8
        Me.lblEquation.Text = "Example: Where X=100,  ""X+50+(X*0.1)"" would return 160."
        Me.lblEquation.Visible = False
        '
        'txtEquation
        '
        Me.txtEquation.AutoSize = False
        Me.txtEquation.Location = New System.Drawing.Point(128, 56)
        Me.txtEquation.Name = "txtEquation"
        Me.txtEquation.Size = New System.Drawing.Size(144, 21)
        Me.txtEquation.TabIndex = 3
        Me.txtEquation.Text = "X"
        Me.txtEquation.Visible = False
        '
        'chkEquation
        '
        Me.chkEquation.Location = New System.Drawing.Point(16, 54)
        Me.chkEquation.Name = "chkEquation"
        Me.chkEquation.TabIndex = 2
        Me.chkEquation.Text = "Use equation"
        '
        'txtDataIgnore
        '
        Me.txtDataIgnore.AutoSize = False
        Me.txtDataIgnore.Location = New System.Drawing.Point(184, 24)
        Me.txtDataIgnore.Name = "txtDataIgnore"
        Me.txtDataIgnore.Size = New System.Drawing.Size(88, 21)
        Me.txtDataIgnore.TabIndex = 1
        Me.txtDataIgnore.Text = "0"
        Me.txtDataIgnore.Visible = False
        '
        'chkDataIgnore
        '
        Me.chkDataIgnore.Location = New System.Drawing.Point(16, 22)
        Me.chkDataIgnore.Name = "chkDataIgnore"
        Me.chkDataIgnore.Size = New System.Drawing.Size(160, 24)
        Me.chkDataIgnore.TabIndex = 0
        Me.chkDataIgnore.Text = "Ignore values <="
        '
        'pnlContour
        '
        Me.pnlContour.Controls.Add(Me.fraContour1)
        Me.pnlContour.Controls.Add(Me.fraContour2)
        Me.pnlContour.Location = New System.Drawing.Point(608, 0)
        Me.pnlContour.Name = "pnlContour"
        Me.pnlContour.Size = New System.Drawing.Size(304, 600)
        Me.pnlContour.TabIndex = 6
        '
        'fraContour1
        '
        Me.fraContour1.Controls.Add(Me.txtContourSearchRadius)
        Me.fraContour1.Controls.Add(Me.Label1)
        Me.fraContour1.Controls.Add(Me.Label3)
        Me.fraContour1.Controls.Add(Me.nudContourGridPointsY)
        Me.fraContour1.Controls.Add(Me.Label7)
        Me.fraContour1.Controls.Add(Me.nudContourGridPointsX)
        Me.fraContour1.Controls.Add(Me.Label6)
        Me.fraContour1.Controls.Add(Me.cboContourGridMethod)
        Me.fraContour1.Controls.Add(Me.Label5)
        Me.fraContour1.Location = New System.Drawing.Point(8, 8)
        Me.fraContour1.Name = "fraContour1"
        Me.fraContour1.Size = New System.Drawing.Size(288, 152)
        Me.fraContour1.TabIndex = 3
        Me.fraContour1.TabStop = False
        Me.fraContour1.Text = "Gridding"
        '
        'txtContourSearchRadius
        '
        Me.txtContourSearchRadius.AutoSize = False
        Me.txtContourSearchRadius.Location = New System.Drawing.Point(112, 120)
        Me.txtContourSearchRadius.Name = "txtContourSearchRadius"
        Me.txtContourSearchRadius.Size = New System.Drawing.Size(88, 21)
        Me.txtContourSearchRadius.TabIndex = 3
        Me.txtContourSearchRadius.Text = ""
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(208, 123)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(72, 24)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "degrees"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(16, 123)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(88, 24)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Search radius"
        '
        'nudContourGridPointsY
        '
        Me.nudContourGridPointsY.Location = New System.Drawing.Point(112, 88)
        Me.nudContourGridPointsY.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudContourGridPointsY.Name = "nudContourGridPointsY"
        Me.nudContourGridPointsY.Size = New System.Drawing.Size(88, 20)
        Me.nudContourGridPointsY.TabIndex = 2
        Me.nudContourGridPointsY.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(16, 91)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 24)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "Y points"
        '
        'nudContourGridPointsX
        '
        Me.nudContourGridPointsX.Location = New System.Drawing.Point(112, 56)
        Me.nudContourGridPointsX.Minimum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudContourGridPointsX.Name = "nudContourGridPointsX"
        Me.nudContourGridPointsX.Size = New System.Drawing.Size(88, 20)
        Me.nudContourGridPointsX.TabIndex = 1
        Me.nudContourGridPointsX.Value = New Decimal(New Integer() {40, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 59)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 24)
        Me.Label6.TabIndex = 5
        Me.Label6.Text = "X points"
        '
        'cboContourGridMethod
        '
        Me.cboContourGridMethod.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContourGridMethod.Location = New System.Drawing.Point(112, 24)
        Me.cboContourGridMethod.Name = "cboContourGridMethod"
        Me.cboContourGridMethod.Size = New System.Drawing.Size(160, 21)
        Me.cboContourGridMethod.TabIndex = 0
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 27)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 24)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Method"
        '
        'fraContour2
        '
        Me.fraContour2.Controls.Add(Me.cboContourLevels)
        Me.fraContour2.Controls.Add(Me.cboContourLevelType)
        Me.fraContour2.Controls.Add(Me.Label8)
        Me.fraContour2.Controls.Add(Me.pnlContourLevelsAuto)
        Me.fraContour2.Controls.Add(Me.Label16)
        Me.fraContour2.Controls.Add(Me.pnlContourLevelsUser)
        Me.fraContour2.Controls.Add(Me.cboContourStyle)
        Me.fraContour2.Controls.Add(Me.Label2)
        Me.fraContour2.Location = New System.Drawing.Point(8, 168)
        Me.fraContour2.Name = "fraContour2"
        Me.fraContour2.Size = New System.Drawing.Size(288, 416)
        Me.fraContour2.TabIndex = 4
        Me.fraContour2.TabStop = False
        Me.fraContour2.Text = "Contours"
        '
        'cboContourLevels
        '
        Me.cboContourLevels.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContourLevels.Location = New System.Drawing.Point(112, 88)
        Me.cboContourLevels.Name = "cboContourLevels"
        Me.cboContourLevels.Size = New System.Drawing.Size(88, 21)
        Me.cboContourLevels.TabIndex = 1
        '
        'cboContourLevelType
        '
        Me.cboContourLevelType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContourLevelType.Location = New System.Drawing.Point(112, 24)
        Me.cboContourLevelType.Name = "cboContourLevelType"
        Me.cboContourLevelType.Size = New System.Drawing.Size(160, 21)
        Me.cboContourLevelType.TabIndex = 0
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 27)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 24)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Type"
        '
        'pnlContourLevelsAuto
        '
        Me.pnlContourLevelsAuto.Controls.Add(Me.txtContourColorMax)
        Me.pnlContourLevelsAuto.Controls.Add(Me.txtContourColorMin)
        Me.pnlContourLevelsAuto.Controls.Add(Me.btnContourColorMax)
        Me.pnlContourLevelsAuto.Controls.Add(Me.btnContourColorMin)
        Me.pnlContourLevelsAuto.Controls.Add(Me.Label18)
        Me.pnlContourLevelsAuto.Controls.Add(Me.Label17)
        Me.pnlContourLevelsAuto.Location = New System.Drawing.Point(8, 112)
        Me.pnlContourLevelsAuto.Name = "pnlContourLevelsAuto"
        Me.pnlContourLevelsAuto.Size = New System.Drawing.Size(272, 72)
        Me.pnlContourLevelsAuto.TabIndex = 2
        '
        'txtContourColorMax
        '
        Me.txtContourColorMax.AutoSize = False
        Me.txtContourColorMax.BackColor = System.Drawing.Color.Red
        Me.txtContourColorMax.Enabled = False
        Me.txtContourColorMax.Location = New System.Drawing.Point(104, 40)
        Me.txtContourColorMax.Name = "txtContourColorMax"
        Me.txtContourColorMax.Size = New System.Drawing.Size(56, 21)
        Me.txtContourColorMax.TabIndex = 3
        Me.txtContourColorMax.TabStop = False
        Me.txtContourColorMax.Text = ""
        '
        'txtContourColorMin
        '
        Me.txtContourColorMin.AutoSize = False
        Me.txtContourColorMin.BackColor = System.Drawing.Color.Yellow
        Me.txtContourColorMin.Enabled = False
        Me.txtContourColorMin.Location = New System.Drawing.Point(104, 8)
        Me.txtContourColorMin.Name = "txtContourColorMin"
        Me.txtContourColorMin.Size = New System.Drawing.Size(56, 21)
        Me.txtContourColorMin.TabIndex = 1
        Me.txtContourColorMin.TabStop = False
        Me.txtContourColorMin.Text = ""
        '
        'btnContourColorMax
        '
        Me.btnContourColorMax.Location = New System.Drawing.Point(168, 40)
        Me.btnContourColorMax.Name = "btnContourColorMax"
        Me.btnContourColorMax.Size = New System.Drawing.Size(24, 21)
        Me.btnContourColorMax.TabIndex = 1
        Me.btnContourColorMax.Text = "..."
        '
        'btnContourColorMin
        '
        Me.btnContourColorMin.Location = New System.Drawing.Point(168, 8)
        Me.btnContourColorMin.Name = "btnContourColorMin"
        Me.btnContourColorMin.Size = New System.Drawing.Size(24, 21)
        Me.btnContourColorMin.TabIndex = 0
        Me.btnContourColorMin.Text = "..."
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 43)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(88, 24)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Maximum color"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(8, 11)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(88, 24)
        Me.Label17.TabIndex = 9
        Me.Label17.Text = "Minimum color"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(16, 91)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(88, 24)
        Me.Label16.TabIndex = 7
        Me.Label16.Text = "Levels"
        '
        'pnlContourLevelsUser
        '
        Me.pnlContourLevelsUser.Controls.Add(Me.btnLoadLevels)
        Me.pnlContourLevelsUser.Controls.Add(Me.btnSaveLevels)
        Me.pnlContourLevelsUser.Controls.Add(Me.grdContourLevels)
        Me.pnlContourLevelsUser.Location = New System.Drawing.Point(8, 112)
        Me.pnlContourLevelsUser.Name = "pnlContourLevelsUser"
        Me.pnlContourLevelsUser.Size = New System.Drawing.Size(272, 296)
        Me.pnlContourLevelsUser.TabIndex = 3
        '
        'btnLoadLevels
        '
        Me.btnLoadLevels.Location = New System.Drawing.Point(96, 264)
        Me.btnLoadLevels.Name = "btnLoadLevels"
        Me.btnLoadLevels.Size = New System.Drawing.Size(80, 24)
        Me.btnLoadLevels.TabIndex = 1
        Me.btnLoadLevels.Text = "Load"
        '
        'btnSaveLevels
        '
        Me.btnSaveLevels.Location = New System.Drawing.Point(184, 264)
        Me.btnSaveLevels.Name = "btnSaveLevels"
        Me.btnSaveLevels.Size = New System.Drawing.Size(80, 24)
        Me.btnSaveLevels.TabIndex = 2
        Me.btnSaveLevels.Text = "Save"
        '
        'grdContourLevels
        '
        Me.grdContourLevels.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdContourLevels.BackColor = System.Drawing.SystemColors.Window
        Me.grdContourLevels.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.grdContourLevels.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.grdContourLevels.Location = New System.Drawing.Point(8, 8)
        Me.grdContourLevels.Name = "grdContourLevels"
        Me.grdContourLevels.Size = New System.Drawing.Size(256, 248)
        Me.grdContourLevels.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;" & _
                    "}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightT" & _
                    "ext;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDa" & _
                    "rkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeC" & _
                    "olor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:Cont" & _
                    "rolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{B" & _
                    "ackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.grdContourLevels.TabIndex = 0
        '
        'cboContourStyle
        '
        Me.cboContourStyle.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboContourStyle.Location = New System.Drawing.Point(112, 56)
        Me.cboContourStyle.Name = "cboContourStyle"
        Me.cboContourStyle.Size = New System.Drawing.Size(88, 21)
        Me.cboContourStyle.TabIndex = 0
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 59)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 24)
        Me.Label2.TabIndex = 1
        Me.Label2.Text = "Style"
        '
        'fraImagePreview
        '
        Me.fraImagePreview.Controls.Add(Me.pnlImage)
        Me.fraImagePreview.Location = New System.Drawing.Point(312, 8)
        Me.fraImagePreview.Name = "fraImagePreview"
        Me.fraImagePreview.Size = New System.Drawing.Size(592, 576)
        Me.fraImagePreview.TabIndex = 8
        Me.fraImagePreview.TabStop = False
        Me.fraImagePreview.Text = "Preview"
        '
        'pnlImage
        '
        Me.pnlImage.AutoScroll = True
        Me.pnlImage.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.pnlImage.Controls.Add(Me.picImage)
        Me.pnlImage.Location = New System.Drawing.Point(16, 24)
        Me.pnlImage.Name = "pnlImage"
        Me.pnlImage.Size = New System.Drawing.Size(560, 536)
        Me.pnlImage.TabIndex = 0
        '
        'picImage
        '
        Me.picImage.Location = New System.Drawing.Point(0, 0)
        Me.picImage.Name = "picImage"
        Me.picImage.Size = New System.Drawing.Size(252, 252)
        Me.picImage.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picImage.TabIndex = 25
        Me.picImage.TabStop = False
        '
        'fraExample
        '
        Me.fraExample.Controls.Add(Me.rtfExample)
        Me.fraExample.Controls.Add(Me.picPreview)
        Me.fraExample.Location = New System.Drawing.Point(8, 136)
        Me.fraExample.Name = "fraExample"
        Me.fraExample.Size = New System.Drawing.Size(288, 296)
        Me.fraExample.TabIndex = 9
        Me.fraExample.TabStop = False
        Me.fraExample.Text = "Example"
        Me.fraExample.Visible = False
        '
        'rtfExample
        '
        Me.rtfExample.BackColor = System.Drawing.SystemColors.Control
        Me.rtfExample.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtfExample.Location = New System.Drawing.Point(16, 296)
        Me.rtfExample.Name = "rtfExample"
        Me.rtfExample.ReadOnly = True
        Me.rtfExample.ScrollBars = System.Windows.Forms.RichTextBoxScrollBars.Vertical
        Me.rtfExample.Size = New System.Drawing.Size(256, 144)
        Me.rtfExample.TabIndex = 11
        Me.rtfExample.Text = "Graduated symbol maps are useful for displaying the relative magnitude of values " & _
            "at discrete locations."
        '
        'picPreview
        '
        Me.picPreview.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.picPreview.Location = New System.Drawing.Point(16, 24)
        Me.picPreview.Name = "picPreview"
        Me.picPreview.Size = New System.Drawing.Size(256, 256)
        Me.picPreview.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picPreview.TabIndex = 9
        Me.picPreview.TabStop = False
        '
        'tpgData
        '
        Me.tpgData.Controls.Add(Me.grdData)
        Me.tpgData.Location = New System.Drawing.Point(4, 25)
        Me.tpgData.Name = "tpgData"
        Me.tpgData.Size = New System.Drawing.Size(912, 600)
        Me.tpgData.TabIndex = 0
        Me.tpgData.Text = "Data"
        '
        'grdData
        '
        Me.grdData.AllowDragging = C1.Win.C1FlexGrid.AllowDraggingEnum.None
        Me.grdData.BackColor = System.Drawing.SystemColors.Window
        Me.grdData.ColumnInfo = "10,1,0,0,0,85,Columns:"
        Me.grdData.Dock = System.Windows.Forms.DockStyle.Fill
        Me.grdData.HighLight = C1.Win.C1FlexGrid.HighLightEnum.WithFocus
        Me.grdData.Location = New System.Drawing.Point(0, 0)
        Me.grdData.Name = "grdData"
        Me.grdData.Size = New System.Drawing.Size(912, 600)
        Me.grdData.Styles = New C1.Win.C1FlexGrid.CellStyleCollection("Fixed{BackColor:Control;ForeColor:ControlText;Border:Flat,1,ControlDark,Both;" & _
                    "}" & Global.Microsoft.VisualBasic.ChrW(9) & "Highlight{BackColor:Highlight;ForeColor:HighlightText;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Search{BackColor:Highlight;ForeColor:HighlightT" & _
                    "ext;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Frozen{BackColor:Beige;}" & Global.Microsoft.VisualBasic.ChrW(9) & "EmptyArea{BackColor:AppWorkspace;Border:Flat,1,ControlDa" & _
                    "rkDark,Both;}" & Global.Microsoft.VisualBasic.ChrW(9) & "GrandTotal{BackColor:Black;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal0{BackColor:ControlDarkDark;ForeC" & _
                    "olor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal1{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal2{BackColor:Cont" & _
                    "rolDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal3{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal4{B" & _
                    "ackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "Subtotal5{BackColor:ControlDarkDark;ForeColor:White;}" & Global.Microsoft.VisualBasic.ChrW(9) & "")
        Me.grdData.TabIndex = 0
        '
        'mmMain
        '
        Me.mmMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miFile, Me.miEdit, Me.miView, Me.miPlot, Me.miTools, Me.miHelp})
        '
        'miFile
        '
        Me.miFile.Index = 0
        Me.miFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miFileNew, Me.miFileOpen, Me.MenuItem22, Me.miFileSaveAs, Me.MenuItem23, Me.miFileExit})
        Me.miFile.Text = "&File"
        '
        'miFileNew
        '
        Me.miFileNew.Index = 0
        Me.miFileNew.Text = "&New..."
        '
        'miFileOpen
        '
        Me.miFileOpen.Index = 1
        Me.miFileOpen.Text = "&Open..."
        '
        'MenuItem22
        '
        Me.MenuItem22.Index = 2
        Me.MenuItem22.Text = "-"
        '
        'miFileSaveAs
        '
        Me.miFileSaveAs.Index = 3
        Me.miFileSaveAs.Text = "Save &As..."
        '
        'MenuItem23
        '
        Me.MenuItem23.Index = 4
        Me.MenuItem23.Text = "-"
        '
        'miFileExit
        '
        Me.miFileExit.Index = 5
        Me.miFileExit.Text = "E&xit"
        '
        'miEdit
        '
        Me.miEdit.Index = 1
        Me.miEdit.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miEditCut, Me.miEditCopy, Me.miEditPaste, Me.miEditDelete, Me.MenuItem18, Me.miEditSelectAll})
        Me.miEdit.Text = "&Edit"
        '
        'miEditCut
        '
        Me.miEditCut.Index = 0
        Me.miEditCut.Shortcut = System.Windows.Forms.Shortcut.CtrlX
        Me.miEditCut.Text = "Cu&t"
        '
        'miEditCopy
        '
        Me.miEditCopy.Index = 1
        Me.miEditCopy.Shortcut = System.Windows.Forms.Shortcut.CtrlC
        Me.miEditCopy.Text = "&Copy"
        '
        'miEditPaste
        '
        Me.miEditPaste.Index = 2
        Me.miEditPaste.Shortcut = System.Windows.Forms.Shortcut.CtrlV
        Me.miEditPaste.Text = "&Paste"
        '
        'miEditDelete
        '
        Me.miEditDelete.Index = 3
        Me.miEditDelete.Shortcut = System.Windows.Forms.Shortcut.Del
        Me.miEditDelete.Text = "&Delete"
        '
        'MenuItem18
        '
        Me.MenuItem18.Index = 4
        Me.MenuItem18.Text = "-"
        '
        'miEditSelectAll
        '
        Me.miEditSelectAll.Index = 5
        Me.miEditSelectAll.Shortcut = System.Windows.Forms.Shortcut.CtrlA
        Me.miEditSelectAll.Text = "Select &All"
        '
        'miView
        '
        Me.miView.Index = 2
        Me.miView.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miViewOptions, Me.miViewData})
        Me.miView.Text = "&View"
        '
        'miViewOptions
        '
        Me.miViewOptions.Index = 0
        Me.miViewOptions.Text = "&Options"
        '
        'miViewData
        '
        Me.miViewData.Index = 1
        Me.miViewData.Text = "&Data"
        '
        'miPlot
        '
        Me.miPlot.Index = 3
        Me.miPlot.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miPlotGoogle, Me.miPlotExport})
        Me.miPlot.Text = "&Plot"
        '
        'miPlotGoogle
        '
        Me.miPlotGoogle.Index = 0
        Me.miPlotGoogle.Text = "Plot to &Google Earth"
        '
        'miPlotExport
        '
        Me.miPlotExport.Index = 1
        Me.miPlotExport.Text = "Export to &KML"
        '
        'miTools
        '
        Me.miTools.Index = 4
        Me.miTools.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miToolsTransformData, Me.miToolsEditLabels, Me.miToolsSep1, Me.miToolsFlyover, Me.miToolsSep2, Me.MenuItem4})
        Me.miTools.Text = "&Tools"
        '
        'miToolsTransformData
        '
        Me.miToolsTransformData.Index = 0
        Me.miToolsTransformData.Text = "Transform Data..."
        '
        'miToolsEditLabels
        '
        Me.miToolsEditLabels.Index = 1
        Me.miToolsEditLabels.Text = "Edit Column Labels"
        '
        'miToolsSep1
        '
        Me.miToolsSep1.Index = 2
        Me.miToolsSep1.Text = "-"
        '
        'miToolsFlyover
        '
        Me.miToolsFlyover.Index = 3
        Me.miToolsFlyover.Text = "Flyover..."
        '
        'miToolsSep2
        '
        Me.miToolsSep2.Index = 4
        Me.miToolsSep2.Text = "-"
        Me.miToolsSep2.Visible = False
        '
        'MenuItem4
        '
        Me.MenuItem4.Index = 5
        Me.MenuItem4.Text = "&Options..."
        Me.MenuItem4.Visible = False
        '
        'miHelp
        '
        Me.miHelp.Index = 5
        Me.miHelp.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.miHelpUsersGuide, Me.MenuItem1, Me.miHelpAbout})
        Me.miHelp.Text = "&Help"
        '
        'miHelpUsersGuide
        '
        Me.miHelpUsersGuide.Index = 0
        Me.miHelpUsersGuide.Text = "&User's Guide..."
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.Text = "-"
        '
        'miHelpAbout
        '
        Me.miHelpAbout.Index = 2
        Me.miHelpAbout.Text = "&About ZalbeTra..."
        '
        'sbMain
        '
        Me.sbMain.Location = New System.Drawing.Point(0, 731)
        Me.sbMain.Name = "sbMain"
        Me.sbMain.Panels.AddRange(New System.Windows.Forms.StatusBarPanel() {Me.sbpStatus})
        Me.sbMain.ShowPanels = True
        Me.sbMain.Size = New System.Drawing.Size(976, 22)
        Me.sbMain.TabIndex = 1
        '
        'sbpStatus
        '
        Me.sbpStatus.Width = 10000
        '
        'imlPreview
        '
        Me.imlPreview.ColorDepth = System.Windows.Forms.ColorDepth.Depth24Bit
        Me.imlPreview.ImageSize = New System.Drawing.Size(252, 252)
        Me.imlPreview.TransparentColor = System.Drawing.Color.Transparent
        '
        'tbMain
        '
        Me.tbMain.Appearance = System.Windows.Forms.ToolBarAppearance.Flat
        Me.tbMain.Buttons.AddRange(New System.Windows.Forms.ToolBarButton() {Me.tbbFileNew, Me.tbbFileOpen, Me.tbbFileSave, Me.tbbSep1, Me.tbbEditCut, Me.tbbEditCopy, Me.tbbEditPaste, Me.tbbEditDelete, Me.tbbSep2, Me.tbbToolsTransformData, Me.tbbToolsEditLabels, Me.tbbSep3, Me.tbbPlotGoogle, Me.tbbPlotKML})
        Me.tbMain.DropDownArrows = True
        Me.tbMain.ImageList = Me.imlToolbar
        Me.tbMain.Location = New System.Drawing.Point(0, 0)
        Me.tbMain.Name = "tbMain"
        Me.tbMain.ShowToolTips = True
        Me.tbMain.Size = New System.Drawing.Size(976, 28)
        Me.tbMain.TabIndex = 2
        '
        'tbbFileNew
        '
        Me.tbbFileNew.ImageIndex = 0
        Me.tbbFileNew.ToolTipText = "New"
        '
        'tbbFileOpen
        '
        Me.tbbFileOpen.ImageIndex = 1
        Me.tbbFileOpen.ToolTipText = "Open"
        '
        'tbbFileSave
        '
        Me.tbbFileSave.ImageIndex = 2
        Me.tbbFileSave.ToolTipText = "Save As"
        '
        'tbbSep1
        '
        Me.tbbSep1.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbEditCut
        '
        Me.tbbEditCut.ImageIndex = 3
        Me.tbbEditCut.ToolTipText = "Cut"
        '
        'tbbEditCopy
        '
        Me.tbbEditCopy.ImageIndex = 4
        Me.tbbEditCopy.ToolTipText = "Copy"
        '
        'tbbEditPaste
        '
        Me.tbbEditPaste.ImageIndex = 5
        Me.tbbEditPaste.ToolTipText = "Paste"
        '
        'tbbEditDelete
        '
        Me.tbbEditDelete.ImageIndex = 6
        Me.tbbEditDelete.ToolTipText = "Delete"
        '
        'tbbSep2
        '
        Me.tbbSep2.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbToolsTransformData
        '
        Me.tbbToolsTransformData.ImageIndex = 7
        Me.tbbToolsTransformData.ToolTipText = "Transform Data"
        '
        'tbbToolsEditLabels
        '
        Me.tbbToolsEditLabels.ImageIndex = 8
        Me.tbbToolsEditLabels.ToolTipText = "Edit Column Labels"
        '
        'tbbSep3
        '
        Me.tbbSep3.Style = System.Windows.Forms.ToolBarButtonStyle.Separator
        '
        'tbbPlotGoogle
        '
        Me.tbbPlotGoogle.ImageIndex = 9
        Me.tbbPlotGoogle.ToolTipText = "Plot to Google Earth"
        '
        'tbbPlotKML
        '
        Me.tbbPlotKML.Visible = False
        '
        'imlToolbar
        '
        Me.imlToolbar.ImageSize = New System.Drawing.Size(16, 16)
        Me.imlToolbar.ImageStream = CType(resources.GetObject("imlToolbar.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.imlToolbar.TransparentColor = System.Drawing.Color.Transparent
        '
        'fraLine
        '
        Me.fraLine.Location = New System.Drawing.Point(0, 25)
        Me.fraLine.Name = "fraLine"
        Me.fraLine.Size = New System.Drawing.Size(932, 3)
        Me.fraLine.TabIndex = 3
        Me.fraLine.TabStop = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(976, 753)
        Me.Controls.Add(Me.fraLine)
        Me.Controls.Add(Me.tbMain)
        Me.Controls.Add(Me.sbMain)
        Me.Controls.Add(Me.tabPlot)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.mmMain
        Me.MinimumSize = New System.Drawing.Size(927, 728)
        Me.Name = "frmMain"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "ZalbeTra"
        Me.tabPlot.ResumeLayout(False)
        Me.tpgOptions.ResumeLayout(False)
        Me.fraPlot.ResumeLayout(False)
        Me.pnlSpider.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.nudSpiderWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlPost.ResumeLayout(False)
        Me.fraPost.ResumeLayout(False)
        CType(Me.nudPostIconScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlSymbol.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.pnlSymbolColorMax.ResumeLayout(False)
        Me.pnlTrajectory.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.nudTrajectoryWidth, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraImageParameters.ResumeLayout(False)
        CType(Me.nudImageOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudImageRotation, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraImage.ResumeLayout(False)
        Me.pnlImageFile.ResumeLayout(False)
        Me.pnlImageTerraServer.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        CType(Me.nudOpacity, System.ComponentModel.ISupportInitialize).EndInit()
        Me.pnlHeight.ResumeLayout(False)
        Me.fraColumns.ResumeLayout(False)
        Me.pnlDataLabels.ResumeLayout(False)
        CType(Me.grdDataColumns, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraTransform.ResumeLayout(False)
        Me.pnlContour.ResumeLayout(False)
        Me.fraContour1.ResumeLayout(False)
        CType(Me.nudContourGridPointsY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudContourGridPointsX, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraContour2.ResumeLayout(False)
        Me.pnlContourLevelsAuto.ResumeLayout(False)
        Me.pnlContourLevelsUser.ResumeLayout(False)
        CType(Me.grdContourLevels, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraImagePreview.ResumeLayout(False)
        Me.pnlImage.ResumeLayout(False)
        Me.fraExample.ResumeLayout(False)
        Me.tpgData.ResumeLayout(False)
        CType(Me.grdData, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.sbpStatus, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

#End Region

End Class
