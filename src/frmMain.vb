Partial Public Class frmMain
    Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Each control field from here on is declared WithEvents, so any method in frmMain whose
    ''' Handles clause names the field is hooked up when the field is assigned. Assigning a
    ''' different control to the field unhooks those handlers from the old control and hooks them to
    ''' the new one, and setting the field to Nothing leaves the handlers with no source.
    ''' </summary>
    Friend WithEvents fraImage As System.Windows.Forms.GroupBox
    Friend WithEvents fraImagePreview As System.Windows.Forms.GroupBox
    Friend WithEvents pnlImageTerraServer As System.Windows.Forms.Panel
    ''' <summary>
    ''' This text box and the ones for the other three directions hold their values only as Text
    ''' strings. The control does not limit input to numbers, so any numeric use must parse the text
    ''' and decide what to do with blank or non-numeric entries.
    ''' </summary>
    Friend WithEvents txtImageEast As System.Windows.Forms.TextBox
    Friend WithEvents txtImageWest As System.Windows.Forms.TextBox
    Friend WithEvents lblImageWest As System.Windows.Forms.Label
    Friend WithEvents pnlImageFile As System.Windows.Forms.Panel
    Friend WithEvents btnImageLoad As System.Windows.Forms.Button
    ''' <summary>
    ''' CheckedChanged fires both when a radio button becomes checked and when it is cleared, so a
    ''' handler for this button or optImageFile should read Checked before acting, or it may run its
    ''' work twice for one click.
    ''' </summary>
    Friend WithEvents optImageTerraServer As System.Windows.Forms.RadioButton
    Friend WithEvents optImageFile As System.Windows.Forms.RadioButton
    Friend WithEvents txtImageNorth As System.Windows.Forms.TextBox
    Friend WithEvents txtImageSouth As System.Windows.Forms.TextBox
    ''' <summary>
    ''' Unlike tool bar buttons, each MenuItem raises its own Click event, so every menu field that
    ''' does something needs its own handler. An item that has sub-items raises Popup just before
    ''' its list opens.
    ''' </summary>
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents pnlContourLevelsUser As System.Windows.Forms.Panel
    Friend WithEvents pnlContourLevelsAuto As System.Windows.Forms.Panel
    Friend WithEvents cboContourGridMethod As System.Windows.Forms.ComboBox
    Friend WithEvents cboContourStyle As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' This grid, grdData and grdDataColumns come from the C1FlexGrid library, not the standard
    ''' controls. Their rows, columns and cells are reached through that library's own members, and
    ''' handlers bound through WithEvents must match the event signatures it declares.
    ''' </summary>
    Friend WithEvents grdContourLevels As C1.Win.C1FlexGrid.C1FlexGrid
    ''' <summary>
    ''' A ComboBox reports SelectedIndex as -1 and SelectedItem as Nothing while no item is
    ''' selected. Code that reads the choice from this or any other combo box here must handle that
    ''' case before it casts the item or uses the index.
    ''' </summary>
    Friend WithEvents cboContourLevelType As System.Windows.Forms.ComboBox
    Friend WithEvents txtImageFile As System.Windows.Forms.TextBox
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents tabPlot As System.Windows.Forms.TabControl
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents MenuItem18 As System.Windows.Forms.MenuItem
    Friend WithEvents miPlot As System.Windows.Forms.MenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents miToolsFlyover As System.Windows.Forms.MenuItem
    Friend WithEvents miToolsSep2 As System.Windows.Forms.MenuItem
    Friend WithEvents txtContourColorMax As System.Windows.Forms.TextBox
    Friend WithEvents miToolsSep1 As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' ToolBarButton raises no click event of its own; the owning ToolBar raises ButtonClick and
    ''' passes the button in e.Button. Handlers therefore tell the buttons apart by comparing
    ''' e.Button with fields such as this one.
    ''' </summary>
    Friend WithEvents tbbSep3 As System.Windows.Forms.ToolBarButton
    Friend WithEvents fraImageParameters As System.Windows.Forms.GroupBox
    Friend WithEvents tbbToolsTransformData As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbToolsEditLabels As System.Windows.Forms.ToolBarButton
    Friend WithEvents txtContourColorMin As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents miHelpUsersGuide As System.Windows.Forms.MenuItem
    Friend WithEvents miToolsTransformData As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Rtf holds formatted rich text markup, while Text holds only the plain characters. Assigning
    ''' a string to Rtf that is not valid rich text format throws ArgumentException, so plain
    ''' content belongs in Text.
    ''' </summary>
    Friend WithEvents rtfExample As System.Windows.Forms.RichTextBox
    Friend WithEvents fraExample As System.Windows.Forms.GroupBox
    Friend WithEvents miToolsEditLabels As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Value is a Decimal kept between Minimum and Maximum. Setting it outside that range throws
    ''' ArgumentOutOfRangeException, so code that loads saved settings into this or the other
    ''' up-down fields must clamp the value first. CInt rounds half to even when converting, so 2.5
    ''' becomes 2 and 3.5 becomes 4.
    ''' </summary>
    Friend WithEvents nudContourGridPointsY As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudImageRotation As System.Windows.Forms.NumericUpDown
    Friend WithEvents lblHeightUnits As System.Windows.Forms.Label
    Friend WithEvents cboPostVariation As System.Windows.Forms.ComboBox
    Friend WithEvents pnlDataLabels As System.Windows.Forms.Panel
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents nudContourGridPointsX As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label49 As System.Windows.Forms.Label
    Friend WithEvents cboDataLabels As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents btnSpiderColor As System.Windows.Forms.Button
    Friend WithEvents txtSpiderColor As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents nudSpiderWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label39 As System.Windows.Forms.Label
    Friend WithEvents miFile As System.Windows.Forms.MenuItem
    Friend WithEvents miFileExit As System.Windows.Forms.MenuItem
    Friend WithEvents Label48 As System.Windows.Forms.Label
    Friend WithEvents Label47 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents miFileNew As System.Windows.Forms.MenuItem
    Friend WithEvents miFileOpen As System.Windows.Forms.MenuItem
    Friend WithEvents miFileSaveAs As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem22 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem23 As System.Windows.Forms.MenuItem
    Friend WithEvents Label40 As System.Windows.Forms.Label
    Friend WithEvents grdData As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents miPlotGoogle As System.Windows.Forms.MenuItem
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtSpiderLon As System.Windows.Forms.TextBox
    ''' <summary>
    ''' A StatusBarPanel such as sbpStatus is drawn only while the status bar's ShowPanels is True.
    ''' Otherwise the bar shows its own Text, and text written to the panel is not visible.
    ''' </summary>
    Friend WithEvents sbMain As System.Windows.Forms.StatusBar
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents cboContourLevels As System.Windows.Forms.ComboBox
    Friend WithEvents sbpStatus As System.Windows.Forms.StatusBarPanel
    Friend WithEvents cboPlotType As System.Windows.Forms.ComboBox
    Friend WithEvents pnlContour As System.Windows.Forms.Panel
    Friend WithEvents nudImageOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents tpgData As System.Windows.Forms.TabPage
    Friend WithEvents fraPlot As System.Windows.Forms.GroupBox
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents txtSpiderLat As System.Windows.Forms.TextBox
    Friend WithEvents nudPostIconScale As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboPostIcon As System.Windows.Forms.ComboBox
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents pnlSymbol As System.Windows.Forms.Panel
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents cboSymbol As System.Windows.Forms.ComboBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents pnlSpider As System.Windows.Forms.Panel
    Friend WithEvents txtSymbolSizeMax As System.Windows.Forms.TextBox
    Friend WithEvents pnlPost As System.Windows.Forms.Panel
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents txtSymbolSizeMin As System.Windows.Forms.TextBox
    Friend WithEvents Label34 As System.Windows.Forms.Label
    Friend WithEvents Label35 As System.Windows.Forms.Label
    Friend WithEvents txtTitle As System.Windows.Forms.TextBox
    Friend WithEvents fraLine As System.Windows.Forms.GroupBox
    Friend WithEvents miPlotExport As System.Windows.Forms.MenuItem
    Friend WithEvents miHelpAbout As System.Windows.Forms.MenuItem
    ''' <summary>
    ''' Checked tells only whether a mark is shown. If ThreeState is turned on, the indeterminate
    ''' state also reports Checked as True, and only CheckState tells it apart from a full check.
    ''' </summary>
    Friend WithEvents chkDataIgnore As System.Windows.Forms.CheckBox
    Friend WithEvents txtDataIgnore As System.Windows.Forms.TextBox
    Friend WithEvents grdDataColumns As C1.Win.C1FlexGrid.C1FlexGrid
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label43 As System.Windows.Forms.Label
    Friend WithEvents nudOpacity As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label42 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents miView As System.Windows.Forms.MenuItem
    Friend WithEvents chkExtrude As System.Windows.Forms.CheckBox
    Friend WithEvents miViewOptions As System.Windows.Forms.MenuItem
    Friend WithEvents miViewData As System.Windows.Forms.MenuItem
    Friend WithEvents tpgOptions As System.Windows.Forms.TabPage
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents txtHeight As System.Windows.Forms.TextBox
    Friend WithEvents fraPost As System.Windows.Forms.GroupBox
    Friend WithEvents fraContour1 As System.Windows.Forms.GroupBox
    Friend WithEvents fraContour2 As System.Windows.Forms.GroupBox

	' MainMenuControl Declaration
    Friend WithEvents mmMain As System.Windows.Forms.MainMenu

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

#End Region

    ''' <summary>
    ''' This field and the next are Friend, so other types in the same assembly can read and change
    ''' them directly. The title and start directory can therefore change from outside frmMain, and
    ''' code in this class should not assume only it sets them. Like every String field, both stay
    ''' Nothing until something assigns them, so string calls on them need a value first.
    ''' </summary>
    Friend m_strTitle As String
    Friend m_strStartDir As String
    ''' <summary>
    ''' The fields from here on are Private and reachable only from code in frmMain. The String
    ''' fields hold Nothing until they are assigned, not an empty string.
    ''' </summary>
    Private m_strCache As String
    ''' <summary>
    ''' The VB = operator treats Nothing as equal to an empty string, so a test such as m_strVersion
    ''' = "" is True before any assignment. A member call such as .Length or .Trim on this field or
    ''' m_strUserName throws NullReferenceException until a value is assigned; String.IsNullOrEmpty
    ''' covers both cases.
    ''' </summary>
    Private m_strVersion As String
    Private m_strUserName As String
End Class
