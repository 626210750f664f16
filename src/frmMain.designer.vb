Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents cboAltitudeMode As System.Windows.Forms.ComboBox
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents pnlHeight As System.Windows.Forms.Panel
    Friend WithEvents txtContourSearchRadius As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents picPreview As System.Windows.Forms.PictureBox
    Friend WithEvents btnLoadLevels As System.Windows.Forms.Button
    Friend WithEvents btnSaveLevels As System.Windows.Forms.Button
    Friend WithEvents txtEquation As System.Windows.Forms.TextBox
    Friend WithEvents chkEquation As System.Windows.Forms.CheckBox
    Friend WithEvents lblEquation As System.Windows.Forms.Label
    Friend WithEvents txtSymbolColorMin As System.Windows.Forms.TextBox
    Friend WithEvents btnSymbolColorMin As System.Windows.Forms.Button
    Friend WithEvents lblSymbolColorMin As System.Windows.Forms.Label
    Friend WithEvents txtSymbolColorMax As System.Windows.Forms.TextBox
    Friend WithEvents btnSymbolColorMax As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents pnlSymbolColorMax As System.Windows.Forms.Panel
    Friend WithEvents btnContourColorMax As System.Windows.Forms.Button
    Friend WithEvents btnContourColorMin As System.Windows.Forms.Button
    Friend WithEvents pnlTrajectory As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents txtTrajectoryColor As System.Windows.Forms.TextBox
    Friend WithEvents btnTrajectoryColor As System.Windows.Forms.Button
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents nudTrajectoryWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents lblVariation As System.Windows.Forms.Label
    Friend WithEvents cboSymbolVariation As System.Windows.Forms.ComboBox
    Friend WithEvents cboTrajectoryVariation As System.Windows.Forms.ComboBox
    Friend WithEvents imlToolbar As System.Windows.Forms.ImageList
    Friend WithEvents tbMain As System.Windows.Forms.ToolBar
    Friend WithEvents tbbFileNew As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbFileOpen As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbFileSave As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbEditCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbEditCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbEditPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbEditDelete As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPlotGoogle As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbPlotKML As System.Windows.Forms.ToolBarButton
    Friend WithEvents miEdit As System.Windows.Forms.MenuItem
    Friend WithEvents miTools As System.Windows.Forms.MenuItem
    Friend WithEvents miHelp As System.Windows.Forms.MenuItem
    Friend WithEvents tbbSep1 As System.Windows.Forms.ToolBarButton
    Friend WithEvents tbbSep2 As System.Windows.Forms.ToolBarButton
    Friend WithEvents miEditCut As System.Windows.Forms.MenuItem
    Friend WithEvents miEditCopy As System.Windows.Forms.MenuItem
    Friend WithEvents miEditPaste As System.Windows.Forms.MenuItem
    Friend WithEvents miEditDelete As System.Windows.Forms.MenuItem
    Friend WithEvents miEditSelectAll As System.Windows.Forms.MenuItem
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label36 As System.Windows.Forms.Label
    Friend WithEvents fraColumns As System.Windows.Forms.GroupBox
    Friend WithEvents fraTransform As System.Windows.Forms.GroupBox
    Friend WithEvents cboScale As System.Windows.Forms.ComboBox
    Friend WithEvents Label37 As System.Windows.Forms.Label
    Friend WithEvents Label38 As System.Windows.Forms.Label
    Friend WithEvents cboTheme As System.Windows.Forms.ComboBox
    Friend WithEvents picImage As System.Windows.Forms.PictureBox
    Friend WithEvents imlPreview As System.Windows.Forms.ImageList
    Friend WithEvents pnlImage As System.Windows.Forms.Panel
    Friend WithEvents btnImageDownload As System.Windows.Forms.Button

#End Region

End Class
