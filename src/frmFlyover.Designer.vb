<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class frmFlyover
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmFlyover))
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cboSpeed = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.cmdStop = New System.Windows.Forms.Button()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.tmrFlyover = New System.Windows.Forms.Timer(Me.components)
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.cboHeading = New System.Windows.Forms.ComboBox()
        Me.fraParameters = New System.Windows.Forms.GroupBox()
        Me.nudSpeed = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.nudRefresh = New System.Windows.Forms.NumericUpDown()
        Me.nudTilt = New System.Windows.Forms.NumericUpDown()
        Me.nudAltitude = New System.Windows.Forms.NumericUpDown()
        Me.nudHeading = New System.Windows.Forms.NumericUpDown()
        Me.fraColumns = New System.Windows.Forms.GroupBox()
        Me.lblAltitude = New System.Windows.Forms.Label()
        Me.cboAltitude = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.cboLatitude = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.cboLongitude = New System.Windows.Forms.ComboBox()
        Me.fraOptions = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cboType = New System.Windows.Forms.ComboBox()
        Me.cmdResume = New System.Windows.Forms.Button()
        Me.fraStatus = New System.Windows.Forms.GroupBox()
        Me.rtfStatus = New System.Windows.Forms.RichTextBox()
        Me.pnlView = New System.Windows.Forms.Panel()
        Me.fraParameters.SuspendLayout()
        CType(Me.nudSpeed, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudTilt, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudAltitude, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.nudHeading, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.fraColumns.SuspendLayout()
        Me.fraOptions.SuspendLayout()
        Me.fraStatus.SuspendLayout()
        Me.pnlView.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(216, 376)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(80, 24)
        Me.cmdClose.TabIndex = 7
        Me.cmdClose.Text = "Close"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(208, 187)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 24)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "degrees"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(16, 187)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 24)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Tilt"
        '
        'cboSpeed
        '
        Me.cboSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSpeed.Location = New System.Drawing.Point(208, 24)
        Me.cboSpeed.Name = "cboSpeed"
        Me.cboSpeed.Size = New System.Drawing.Size(64, 21)
        Me.cboSpeed.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(16, 27)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(88, 24)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Speed"
        '
        'cmdStop
        '
        Me.cmdStop.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStop.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStop.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStop.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStop.Location = New System.Drawing.Point(96, 376)
        Me.cmdStop.Name = "cmdStop"
        Me.cmdStop.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStop.Size = New System.Drawing.Size(80, 24)
        Me.cmdStop.TabIndex = 6
        Me.cmdStop.Text = "Stop"
        '
        'cmdStart
        '
        Me.cmdStart.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStart.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStart.Location = New System.Drawing.Point(8, 376)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStart.Size = New System.Drawing.Size(80, 24)
        Me.cmdStart.TabIndex = 4
        Me.cmdStart.Text = "Start"
        '
        'tmrFlyover
        '
        Me.tmrFlyover.Interval = 1000
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(208, 123)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 24)
        Me.Label4.TabIndex = 22
        Me.Label4.Text = "degrees"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(16, 123)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(88, 24)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "Heading"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(16, 155)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 24)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Altitude"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(208, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(72, 24)
        Me.Label7.TabIndex = 25
        Me.Label7.Text = "meters"
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(16, 91)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(88, 24)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "Heading mode"
        '
        'cboHeading
        '
        Me.cboHeading.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboHeading.ItemHeight = 13
        Me.cboHeading.Location = New System.Drawing.Point(112, 88)
        Me.cboHeading.Name = "cboHeading"
        Me.cboHeading.Size = New System.Drawing.Size(160, 21)
        Me.cboHeading.TabIndex = 3
        '
        'fraParameters
        '
        Me.fraParameters.Controls.Add(Me.Label9)
        Me.fraParameters.Controls.Add(Me.cboHeading)
        Me.fraParameters.Controls.Add(Me.Label1)
        Me.fraParameters.Controls.Add(Me.cboSpeed)
        Me.fraParameters.Controls.Add(Me.nudSpeed)
        Me.fraParameters.Controls.Add(Me.Label13)
        Me.fraParameters.Controls.Add(Me.Label8)
        Me.fraParameters.Controls.Add(Me.nudRefresh)
        Me.fraParameters.Controls.Add(Me.nudTilt)
        Me.fraParameters.Controls.Add(Me.Label3)
        Me.fraParameters.Controls.Add(Me.Label2)
        Me.fraParameters.Controls.Add(Me.Label6)
        Me.fraParameters.Controls.Add(Me.Label7)
        Me.fraParameters.Controls.Add(Me.nudAltitude)
        Me.fraParameters.Controls.Add(Me.nudHeading)
        Me.fraParameters.Controls.Add(Me.Label4)
        Me.fraParameters.Controls.Add(Me.Label5)
        Me.fraParameters.Location = New System.Drawing.Point(8, 8)
        Me.fraParameters.Name = "fraParameters"
        Me.fraParameters.Size = New System.Drawing.Size(288, 224)
        Me.fraParameters.TabIndex = 2
        Me.fraParameters.TabStop = False
        Me.fraParameters.Text = "Parameters"
        '
        'nudSpeed
        '
        Me.nudSpeed.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudSpeed.Location = New System.Drawing.Point(112, 24)
        Me.nudSpeed.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudSpeed.Name = "nudSpeed"
        Me.nudSpeed.Size = New System.Drawing.Size(88, 20)
        Me.nudSpeed.TabIndex = 0
        Me.nudSpeed.Value = New Decimal(New Integer() {100, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(208, 59)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(72, 24)
        Me.Label13.TabIndex = 32
        Me.Label13.Text = "seconds"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(16, 59)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(88, 24)
        Me.Label8.TabIndex = 31
        Me.Label8.Text = "Refresh rate"
        '
        'nudRefresh
        '
        Me.nudRefresh.DecimalPlaces = 1
        Me.nudRefresh.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudRefresh.Location = New System.Drawing.Point(112, 56)
        Me.nudRefresh.Maximum = New Decimal(New Integer() {3600, 0, 0, 0})
        Me.nudRefresh.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.nudRefresh.Name = "nudRefresh"
        Me.nudRefresh.Size = New System.Drawing.Size(88, 20)
        Me.nudRefresh.TabIndex = 2
        Me.nudRefresh.Value = New Decimal(New Integer() {10, 0, 0, 65536})
        '
        'nudTilt
        '
        Me.nudTilt.Location = New System.Drawing.Point(112, 184)
        Me.nudTilt.Maximum = New Decimal(New Integer() {89, 0, 0, 0})
        Me.nudTilt.Name = "nudTilt"
        Me.nudTilt.Size = New System.Drawing.Size(88, 20)
        Me.nudTilt.TabIndex = 6
        '
        'nudAltitude
        '
        Me.nudAltitude.Increment = New Decimal(New Integer() {10, 0, 0, 0})
        Me.nudAltitude.Location = New System.Drawing.Point(112, 152)
        Me.nudAltitude.Maximum = New Decimal(New Integer() {100000, 0, 0, 0})
        Me.nudAltitude.Name = "nudAltitude"
        Me.nudAltitude.Size = New System.Drawing.Size(88, 20)
        Me.nudAltitude.TabIndex = 5
        Me.nudAltitude.Value = New Decimal(New Integer() {3000, 0, 0, 0})
        '
        'nudHeading
        '
        Me.nudHeading.Location = New System.Drawing.Point(112, 120)
        Me.nudHeading.Maximum = New Decimal(New Integer() {360, 0, 0, 0})
        Me.nudHeading.Minimum = New Decimal(New Integer() {360, 0, 0, -2147483648})
        Me.nudHeading.Name = "nudHeading"
        Me.nudHeading.Size = New System.Drawing.Size(88, 20)
        Me.nudHeading.TabIndex = 4
        '
        'fraColumns
        '
        Me.fraColumns.Controls.Add(Me.lblAltitude)
        Me.fraColumns.Controls.Add(Me.cboAltitude)
        Me.fraColumns.Controls.Add(Me.Label12)
        Me.fraColumns.Controls.Add(Me.cboLatitude)
        Me.fraColumns.Controls.Add(Me.Label11)
        Me.fraColumns.Controls.Add(Me.cboLongitude)
        Me.fraColumns.Location = New System.Drawing.Point(8, 80)
        Me.fraColumns.Name = "fraColumns"
        Me.fraColumns.Size = New System.Drawing.Size(288, 128)
        Me.fraColumns.TabIndex = 1
        Me.fraColumns.TabStop = False
        Me.fraColumns.Text = "Data columns"
        '
        'lblAltitude
        '
        Me.lblAltitude.Location = New System.Drawing.Point(16, 91)
        Me.lblAltitude.Name = "lblAltitude"
        Me.lblAltitude.Size = New System.Drawing.Size(88, 24)
        Me.lblAltitude.TabIndex = 35
        Me.lblAltitude.Text = "Altitude"
        '
        'cboAltitude
        '
        Me.cboAltitude.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboAltitude.ItemHeight = 13
        Me.cboAltitude.Location = New System.Drawing.Point(112, 88)
        Me.cboAltitude.Name = "cboAltitude"
        Me.cboAltitude.Size = New System.Drawing.Size(160, 21)
        Me.cboAltitude.TabIndex = 2
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(16, 59)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(88, 24)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Latitude"
        '
        'cboLatitude
        '
        Me.cboLatitude.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLatitude.ItemHeight = 13
        Me.cboLatitude.Location = New System.Drawing.Point(112, 56)
        Me.cboLatitude.Name = "cboLatitude"
        Me.cboLatitude.Size = New System.Drawing.Size(160, 21)
        Me.cboLatitude.TabIndex = 1
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(16, 27)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(88, 24)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Longitude"
        '
        'cboLongitude
        '
        Me.cboLongitude.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLongitude.ItemHeight = 13
        Me.cboLongitude.Location = New System.Drawing.Point(112, 24)
        Me.cboLongitude.Name = "cboLongitude"
        Me.cboLongitude.Size = New System.Drawing.Size(160, 21)
        Me.cboLongitude.TabIndex = 0
        '
        'fraOptions
        '
        Me.fraOptions.Controls.Add(Me.Label10)
        Me.fraOptions.Controls.Add(Me.cboType)
        Me.fraOptions.Location = New System.Drawing.Point(8, 8)
        Me.fraOptions.Name = "fraOptions"
        Me.fraOptions.Size = New System.Drawing.Size(288, 64)
        Me.fraOptions.TabIndex = 0
        Me.fraOptions.TabStop = False
        Me.fraOptions.Text = "Options"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(16, 27)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(88, 24)
        Me.Label10.TabIndex = 29
        Me.Label10.Text = "Altitude mode"
        '
        'cboType
        '
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.ItemHeight = 13
        Me.cboType.Location = New System.Drawing.Point(112, 24)
        Me.cboType.Name = "cboType"
        Me.cboType.Size = New System.Drawing.Size(160, 21)
        Me.cboType.TabIndex = 0
        '
        'cmdResume
        '
        Me.cmdResume.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResume.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResume.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResume.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResume.Location = New System.Drawing.Point(8, 376)
        Me.cmdResume.Name = "cmdResume"
        Me.cmdResume.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResume.Size = New System.Drawing.Size(80, 24)
        Me.cmdResume.TabIndex = 5
        Me.cmdResume.Text = "Resume"
        Me.cmdResume.Visible = False
        '
        'fraStatus
        '
        Me.fraStatus.Controls.Add(Me.rtfStatus)
        Me.fraStatus.Location = New System.Drawing.Point(8, 240)
        Me.fraStatus.Name = "fraStatus"
        Me.fraStatus.Size = New System.Drawing.Size(288, 120)
        Me.fraStatus.TabIndex = 3
        Me.fraStatus.TabStop = False
        Me.fraStatus.Text = "Status"
        '
        'rtfStatus
        '
        Me.rtfStatus.BackColor = System.Drawing.SystemColors.Control
        Me.rtfStatus.Location = New System.Drawing.Point(16, 24)
        Me.rtfStatus.Name = "rtfStatus"
        Me.rtfStatus.ReadOnly = True
        Me.rtfStatus.Size = New System.Drawing.Size(256, 80)
        Me.rtfStatus.TabIndex = 0
        Me.rtfStatus.Text = ""
        '
        'pnlView
        '
        Me.pnlView.Controls.Add(Me.fraParameters)
        Me.pnlView.Controls.Add(Me.fraStatus)
        Me.pnlView.Controls.Add(Me.cmdStart)
        Me.pnlView.Controls.Add(Me.cmdStop)
        Me.pnlView.Controls.Add(Me.cmdClose)
        Me.pnlView.Location = New System.Drawing.Point(304, 0)
        Me.pnlView.Name = "pnlView"
        Me.pnlView.Size = New System.Drawing.Size(304, 408)
        Me.pnlView.TabIndex = 2
        '
        'frmFlyover
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.ClientSize = New System.Drawing.Size(610, 408)
        Me.Controls.Add(Me.pnlView)
        Me.Controls.Add(Me.cmdResume)
        Me.Controls.Add(Me.fraOptions)
        Me.Controls.Add(Me.fraColumns)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "frmFlyover"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Flyover"
        Me.fraParameters.ResumeLayout(False)
        CType(Me.nudSpeed, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudTilt, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudAltitude, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.nudHeading, System.ComponentModel.ISupportInitialize).EndInit()
        Me.fraColumns.ResumeLayout(False)
        Me.fraOptions.ResumeLayout(False)
        Me.fraStatus.ResumeLayout(False)
        Me.pnlView.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents cmdStart As System.Windows.Forms.Button
    Public WithEvents cmdStop As System.Windows.Forms.Button
    Friend WithEvents cboSpeed As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents cboHeading As System.Windows.Forms.ComboBox
    Friend WithEvents fraColumns As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents cmdResume As System.Windows.Forms.Button
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents cboLongitude As System.Windows.Forms.ComboBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents cboLatitude As System.Windows.Forms.ComboBox
    Friend WithEvents nudHeading As System.Windows.Forms.NumericUpDown
    Friend WithEvents nudTilt As System.Windows.Forms.NumericUpDown
    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents cboAltitude As System.Windows.Forms.ComboBox
    Friend WithEvents lblAltitude As System.Windows.Forms.Label
    Friend WithEvents nudRefresh As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents fraOptions As System.Windows.Forms.GroupBox
    Friend WithEvents fraStatus As System.Windows.Forms.GroupBox
    Friend WithEvents rtfStatus As System.Windows.Forms.RichTextBox
    Friend WithEvents tmrFlyover As System.Windows.Forms.Timer
    Friend WithEvents nudSpeed As System.Windows.Forms.NumericUpDown
    Friend WithEvents fraParameters As System.Windows.Forms.GroupBox
    Friend WithEvents nudAltitude As System.Windows.Forms.NumericUpDown
    Friend WithEvents pnlView As System.Windows.Forms.Panel
End Class
