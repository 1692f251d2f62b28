Partial Public Class MainDialog
    Inherits System.Windows.Forms.Form


#Region " Windows Form Designer generated code "

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainDialog))
        Dim ChartArea1 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend1 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series1 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Dim ChartArea2 As System.Windows.Forms.DataVisualization.Charting.ChartArea = New System.Windows.Forms.DataVisualization.Charting.ChartArea()
        Dim Legend2 As System.Windows.Forms.DataVisualization.Charting.Legend = New System.Windows.Forms.DataVisualization.Charting.Legend()
        Dim Series2 As System.Windows.Forms.DataVisualization.Charting.Series = New System.Windows.Forms.DataVisualization.Charting.Series()
        Me.timerStatus = New System.Windows.Forms.Timer(Me.components)
        Me.hlpPopUp = New System.Windows.Forms.HelpProvider()
        Me.timerAlg = New System.Windows.Forms.Timer(Me.components)
        Me.bgwDatabase = New System.ComponentModel.BackgroundWorker()
        Me.timerDummy = New System.Windows.Forms.Timer(Me.components)
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DBOnlineToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.GetFromDeltaQDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadToDeltaQDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearChargerRecordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OpenToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChargerRecordsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExportToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AllToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChargerRecordsToolStripMenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveAsCSVToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SetCOMPortToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ReferenceVoltageDisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FilteredVoltageToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TemperatureCompensatedToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ChargeEventDBOption = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualDownloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.UploadChargeEventsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AutoUploadDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ManualUploadDBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CommandToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.NewBatteryToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StepChargingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearSystemEventsToolStrip = New System.Windows.Forms.ToolStripMenuItem()
        Me.ClearChargeEventsToolStrip = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip()
        Me.HelpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RegisterTechnicianModeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.tabContain = New System.Windows.Forms.TabControl()
        Me.tpChargeStatus = New System.Windows.Forms.TabPage()
        Me.ChargeStatusSplitContainer = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel4 = New System.Windows.Forms.TableLayoutPanel()
        Me.butBrowse = New System.Windows.Forms.Button()
        Me.txtFolder = New System.Windows.Forms.TextBox()
        Me.ProgrammingTableContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.grpComputer = New System.Windows.Forms.GroupBox()
        Me.ComputerSideContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.lblSoftware = New System.Windows.Forms.Label()
        Me.lstSoftware = New System.Windows.Forms.ListBox()
        Me.lstAlgorithm = New TelneRio.AlgListBox()
        Me.lblAlgorithm = New System.Windows.Forms.Label()
        Me.grpCharger = New System.Windows.Forms.GroupBox()
        Me.ChargerSideContainer = New System.Windows.Forms.TableLayoutPanel()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.txtStatus = New System.Windows.Forms.TextBox()
        Me.lblCharger = New System.Windows.Forms.Label()
        Me.lstCharger = New System.Windows.Forms.ListBox()
        Me.picLeftDown = New System.Windows.Forms.PictureBox()
        Me.picLeftUp = New System.Windows.Forms.PictureBox()
        Me.picRightDown = New System.Windows.Forms.PictureBox()
        Me.picRightUp = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.picTorvaNo = New System.Windows.Forms.PictureBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.picRight = New System.Windows.Forms.PictureBox()
        Me.lblRight = New System.Windows.Forms.Label()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.picUp = New System.Windows.Forms.PictureBox()
        Me.lblChangeDefault = New System.Windows.Forms.Label()
        Me.SplitContainer3 = New System.Windows.Forms.SplitContainer()
        Me.picLeft = New System.Windows.Forms.PictureBox()
        Me.lblLeft = New System.Windows.Forms.Label()
        Me.picUpDisabled = New System.Windows.Forms.PictureBox()
        Me.picLeftDisabled = New System.Windows.Forms.PictureBox()
        Me.picRightDisabled = New System.Windows.Forms.PictureBox()
        Me.picUpUp = New System.Windows.Forms.PictureBox()
        Me.picUpDown = New System.Windows.Forms.PictureBox()
        Me.tpChargeEventsUser = New System.Windows.Forms.TabPage()
        Me.ChargerSummaryButton = New System.Windows.Forms.Button()
        Me.lblChargeEventDisable2 = New System.Windows.Forms.Label()
        Me.lblChargeEventDisable1 = New System.Windows.Forms.Label()
        Me.lblChargeSummaryInfo1 = New System.Windows.Forms.Label()
        Me.lblChargeSummaryInfo2 = New System.Windows.Forms.Label()
        Me.lblChargeSummaryInfo3 = New System.Windows.Forms.Label()
        Me.lblChargeSummaryInfo4 = New System.Windows.Forms.Label()
        Me.tpChargeEvents = New System.Windows.Forms.TabPage()
        Me.ChargeEventDatabaseSplitPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.SplittViewLayoutPanel = New System.Windows.Forms.TableLayoutPanel()
        Me.gridChargeView = New TelneRio.QCChargeGridView()
        Me.gridSystemView = New TelneRio.QCSystemGridView()
        Me.ChargeEventRecordRangePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.lbChargeRecordNum = New System.Windows.Forms.Label()
        Me.chargeEventFromField = New System.Windows.Forms.TextBox()
        Me.chargeEventToField = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SystemEventRecordRangePanel = New System.Windows.Forms.TableLayoutPanel()
        Me.systemEventToField = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.systemEventFromField = New System.Windows.Forms.TextBox()
        Me.lbSystemEventNum = New System.Windows.Forms.Label()
        Me.cbSeparate = New System.Windows.Forms.CheckBox()
        Me.tpActiveCharge = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.ActiveChargeChargeTabContain = New System.Windows.Forms.TabControl()
        Me.ActiveChargeTextTab = New System.Windows.Forms.TabPage()
        Me.SplitContainer4 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel10 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblChargeDuration = New System.Windows.Forms.Label()
        Me.lblVoltageRef = New System.Windows.Forms.Label()
        Me.lblTerminate = New System.Windows.Forms.Label()
        Me.lblCurrentRef = New System.Windows.Forms.Label()
        Me.lblAmpHours = New System.Windows.Forms.Label()
        Me.lblVoltageBattFilt = New System.Windows.Forms.Label()
        Me.lblBattTempC = New System.Windows.Forms.Label()
        Me.lblCurrentBattFilt = New System.Windows.Forms.Label()
        Me.lblInternalTemp = New System.Windows.Forms.Label()
        Me.lblTotAmpHours = New System.Windows.Forms.Label()
        Me.ActiveChargeGraphTab = New System.Windows.Forms.TabPage()
        Me.TableLayoutPanel5 = New System.Windows.Forms.TableLayoutPanel()
        Me.chartAmps = New TelneRio.RunningDisplay()
        Me.chartVolts = New TelneRio.RunningDisplay()
        Me.gbChgStatus = New System.Windows.Forms.GroupBox()
        Me.SplitContainer5 = New System.Windows.Forms.SplitContainer()
        Me.SplitContainer6 = New System.Windows.Forms.SplitContainer()
        Me.TableLayoutPanel11 = New System.Windows.Forms.TableLayoutPanel()
        Me.lblChargeState = New System.Windows.Forms.Label()
        Me.lblChargeStatus = New System.Windows.Forms.Label()
        Me.lblEventID = New System.Windows.Forms.Label()
        Me.lblAlgState = New System.Windows.Forms.Label()
        Me.lblStackRemaining = New System.Windows.Forms.Label()
        Me.lblHardwareVer = New System.Windows.Forms.Label()
        Me.SplitContainer7 = New System.Windows.Forms.SplitContainer()
        Me.lblChargeExcep = New System.Windows.Forms.Label()
        Me.lblDebugInfo = New System.Windows.Forms.Label()
        Me.gbFaults = New System.Windows.Forms.GroupBox()
        Me.lblFaultCode = New System.Windows.Forms.Label()
        Me.lblViewWarning = New System.Windows.Forms.Label()
        Me.tpProgEvents = New System.Windows.Forms.TabPage()
        Me.gridProgView = New TelneRio.QProgGridView()
        Me.TableLayoutPanel8 = New System.Windows.Forms.TableLayoutPanel()
        Me.picLogo2 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel9 = New System.Windows.Forms.TableLayoutPanel()
        Me.TableLayoutPanel13 = New System.Windows.Forms.TableLayoutPanel()
        Me.barProgress = New System.Windows.Forms.ProgressBar()
        Me.lblProgramming = New System.Windows.Forms.Label()
        Me.TableLayoutPanel14 = New System.Windows.Forms.TableLayoutPanel()
        Me.pictBoxDownload = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel15 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbDownInfo = New System.Windows.Forms.Label()
        Me.lbDownload = New System.Windows.Forms.Label()
        Me.lblFolder = New System.Windows.Forms.Label()
        Me.timerDBStatus = New System.Windows.Forms.Timer(Me.components)
        Me.gridAllView = New TelneRio.QCGridAllView()
        Me.MenuStrip1.SuspendLayout()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.tabContain.SuspendLayout()
        Me.tpChargeStatus.SuspendLayout()
        CType(Me.ChargeStatusSplitContainer, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChargeStatusSplitContainer.Panel1.SuspendLayout()
        Me.ChargeStatusSplitContainer.Panel2.SuspendLayout()
        Me.ChargeStatusSplitContainer.SuspendLayout()
        Me.TableLayoutPanel4.SuspendLayout()
        Me.ProgrammingTableContainer.SuspendLayout()
        Me.grpComputer.SuspendLayout()
        Me.ComputerSideContainer.SuspendLayout()
        Me.grpCharger.SuspendLayout()
        Me.ChargerSideContainer.SuspendLayout()
        CType(Me.picLeftDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeftUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRightDown, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRightUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        CType(Me.picTorvaNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.picRight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer3.Panel1.SuspendLayout()
        Me.SplitContainer3.Panel2.SuspendLayout()
        Me.SplitContainer3.SuspendLayout()
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUpDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picLeftDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRightDisabled, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUpUp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picUpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.tpChargeEventsUser.SuspendLayout()
        Me.tpChargeEvents.SuspendLayout()
        Me.ChargeEventDatabaseSplitPanel.SuspendLayout()
        Me.SplittViewLayoutPanel.SuspendLayout()
        CType(Me.gridChargeView, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.gridSystemView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ChargeEventRecordRangePanel.SuspendLayout()
        Me.SystemEventRecordRangePanel.SuspendLayout()
        Me.tpActiveCharge.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.ActiveChargeChargeTabContain.SuspendLayout()
        Me.ActiveChargeTextTab.SuspendLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer4.Panel1.SuspendLayout()
        Me.SplitContainer4.Panel2.SuspendLayout()
        Me.SplitContainer4.SuspendLayout()
        Me.TableLayoutPanel10.SuspendLayout()
        Me.ActiveChargeGraphTab.SuspendLayout()
        Me.TableLayoutPanel5.SuspendLayout()
        CType(Me.chartAmps, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.chartVolts, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbChgStatus.SuspendLayout()
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer5.Panel1.SuspendLayout()
        Me.SplitContainer5.Panel2.SuspendLayout()
        Me.SplitContainer5.SuspendLayout()
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer6.Panel1.SuspendLayout()
        Me.SplitContainer6.Panel2.SuspendLayout()
        Me.SplitContainer6.SuspendLayout()
        Me.TableLayoutPanel11.SuspendLayout()
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer7.Panel1.SuspendLayout()
        Me.SplitContainer7.Panel2.SuspendLayout()
        Me.SplitContainer7.SuspendLayout()
        Me.gbFaults.SuspendLayout()
        Me.tpProgEvents.SuspendLayout()
        CType(Me.gridProgView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel8.SuspendLayout()
        CType(Me.picLogo2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel9.SuspendLayout()
        Me.TableLayoutPanel13.SuspendLayout()
        Me.TableLayoutPanel14.SuspendLayout()
        CType(Me.pictBoxDownload, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel15.SuspendLayout()
        CType(Me.gridAllView, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'timerStatus
        '
        Me.timerStatus.Interval = REFRESH_INTERVAL
        '
        'timerAlg
        '
        Me.timerAlg.Interval = 833
        '
        'bgwDatabase
        '
        Me.bgwDatabase.WorkerReportsProgress = True
        '
        'timerDummy
        '
        Me.timerDummy.Interval = 7777
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DBOnlineToolStripMenuItem, Me.ClearToolStripMenuItem, Me.OpenToolStripMenuItem, Me.ExportToolStripMenuItem, Me.UploadToolStripMenuItem, Me.DownloadToolStripMenuItem, Me.SaveAsCSVToolStripMenuItem, Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FileToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FileToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(40, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'DBOnlineToolStripMenuItem
        '
        Me.DBOnlineToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.DBOnlineToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.GetFromDeltaQDBToolStripMenuItem, Me.UploadToDeltaQDBToolStripMenuItem})
        Me.DBOnlineToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DBOnlineToolStripMenuItem.Name = "DBOnlineToolStripMenuItem"
        Me.DBOnlineToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.DBOnlineToolStripMenuItem.Text = "TorvaNo DB"
        '
        'GetFromDeltaQDBToolStripMenuItem
        '
        Me.GetFromDeltaQDBToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.GetFromDeltaQDBToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.GetFromDeltaQDBToolStripMenuItem.Name = "GetFromDeltaQDBToolStripMenuItem"
        Me.GetFromDeltaQDBToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.GetFromDeltaQDBToolStripMenuItem.Text = "Get From TorvaNo DB"
        '
        'UploadToDeltaQDBToolStripMenuItem
        '
        Me.UploadToDeltaQDBToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.UploadToDeltaQDBToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.UploadToDeltaQDBToolStripMenuItem.Name = "UploadToDeltaQDBToolStripMenuItem"
        Me.UploadToDeltaQDBToolStripMenuItem.Size = New System.Drawing.Size(205, 22)
        Me.UploadToDeltaQDBToolStripMenuItem.Text = "Upload to TorvaNo DB"
        '
        'ClearToolStripMenuItem
        '
        Me.ClearToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ClearToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ClearAllToolStripMenuItem, Me.ClearChargerRecordsToolStripMenuItem})
        Me.ClearToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClearToolStripMenuItem.Name = "ClearToolStripMenuItem"
        Me.ClearToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ClearToolStripMenuItem.Text = "&Clear"
        '
        'ClearAllToolStripMenuItem
        '
        Me.ClearAllToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ClearAllToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClearAllToolStripMenuItem.Name = "ClearAllToolStripMenuItem"
        Me.ClearAllToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.ClearAllToolStripMenuItem.Text = "&All..."
        '
        'ClearChargerRecordsToolStripMenuItem
        '
        Me.ClearChargerRecordsToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ClearChargerRecordsToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClearChargerRecordsToolStripMenuItem.Name = "ClearChargerRecordsToolStripMenuItem"
        Me.ClearChargerRecordsToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.ClearChargerRecordsToolStripMenuItem.Text = "Charger &Records..."
        '
        'OpenToolStripMenuItem
        '
        Me.OpenToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.OpenToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllToolStripMenuItem, Me.ChargerRecordsToolStripMenuItem})
        Me.OpenToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OpenToolStripMenuItem.Name = "OpenToolStripMenuItem"
        Me.OpenToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.OpenToolStripMenuItem.Text = "&Import from DB File"
        '
        'AllToolStripMenuItem
        '
        Me.AllToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.AllToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AllToolStripMenuItem.Name = "AllToolStripMenuItem"
        Me.AllToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.AllToolStripMenuItem.Text = "&All..."
        '
        'ChargerRecordsToolStripMenuItem
        '
        Me.ChargerRecordsToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ChargerRecordsToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChargerRecordsToolStripMenuItem.Name = "ChargerRecordsToolStripMenuItem"
        Me.ChargerRecordsToolStripMenuItem.Size = New System.Drawing.Size(197, 22)
        Me.ChargerRecordsToolStripMenuItem.Text = "Charger &Records..."
        '
        'ExportToolStripMenuItem
        '
        Me.ExportToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ExportToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AllToolStripMenuItem2, Me.ChargerRecordsToolStripMenuItem2})
        Me.ExportToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExportToolStripMenuItem.Name = "ExportToolStripMenuItem"
        Me.ExportToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ExportToolStripMenuItem.Text = "E&xport to DB File"
        '
        'AllToolStripMenuItem2
        '
        Me.AllToolStripMenuItem2.BackColor = System.Drawing.Color.Black
        Me.AllToolStripMenuItem2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AllToolStripMenuItem2.Name = "AllToolStripMenuItem2"
        Me.AllToolStripMenuItem2.Size = New System.Drawing.Size(197, 22)
        Me.AllToolStripMenuItem2.Text = "&All..."
        '
        'ChargerRecordsToolStripMenuItem2
        '
        Me.ChargerRecordsToolStripMenuItem2.BackColor = System.Drawing.Color.Black
        Me.ChargerRecordsToolStripMenuItem2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChargerRecordsToolStripMenuItem2.Name = "ChargerRecordsToolStripMenuItem2"
        Me.ChargerRecordsToolStripMenuItem2.Size = New System.Drawing.Size(197, 22)
        Me.ChargerRecordsToolStripMenuItem2.Text = "Charger &Records..."
        '
        'UploadToolStripMenuItem
        '
        Me.UploadToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.UploadToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.UploadToolStripMenuItem.Name = "UploadToolStripMenuItem"
        Me.UploadToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.UploadToolStripMenuItem.Text = "&Receive Charger Events"
        '
        'DownloadToolStripMenuItem
        '
        Me.DownloadToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.DownloadToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.DownloadToolStripMenuItem.Name = "DownloadToolStripMenuItem"
        Me.DownloadToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.DownloadToolStripMenuItem.Text = "&Upload to Charger"
        '
        'SaveAsCSVToolStripMenuItem
        '
        Me.SaveAsCSVToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.SaveAsCSVToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SaveAsCSVToolStripMenuItem.Name = "SaveAsCSVToolStripMenuItem"
        Me.SaveAsCSVToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.SaveAsCSVToolStripMenuItem.Text = "&Save as CSV..."
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ExitToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(231, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.OptionsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SetCOMPortToolStripMenuItem, Me.ReferenceVoltageDisplayToolStripMenuItem, Me.ChargeEventDBOption, Me.UploadChargeEventsToolStripMenuItem})
        Me.OptionsToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.OptionsToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.OptionsToolStripMenuItem.ImageTransparentColor = System.Drawing.Color.White
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(69, 20)
        Me.OptionsToolStripMenuItem.Text = "&Options"
        '
        'SetCOMPortToolStripMenuItem
        '
        Me.SetCOMPortToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.SetCOMPortToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.SetCOMPortToolStripMenuItem.Name = "SetCOMPortToolStripMenuItem"
        Me.SetCOMPortToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.SetCOMPortToolStripMenuItem.Text = "Set &COM Port..."
        '
        'ReferenceVoltageDisplayToolStripMenuItem
        '
        Me.ReferenceVoltageDisplayToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ReferenceVoltageDisplayToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FilteredVoltageToolStripMenuItem, Me.TemperatureCompensatedToolStripMenuItem})
        Me.ReferenceVoltageDisplayToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ReferenceVoltageDisplayToolStripMenuItem.Name = "ReferenceVoltageDisplayToolStripMenuItem"
        Me.ReferenceVoltageDisplayToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.ReferenceVoltageDisplayToolStripMenuItem.Text = "Battery &Voltage Display"
        '
        'FilteredVoltageToolStripMenuItem
        '
        Me.FilteredVoltageToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.FilteredVoltageToolStripMenuItem.Checked = True
        Me.FilteredVoltageToolStripMenuItem.CheckOnClick = True
        Me.FilteredVoltageToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.FilteredVoltageToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.FilteredVoltageToolStripMenuItem.Name = "FilteredVoltageToolStripMenuItem"
        Me.FilteredVoltageToolStripMenuItem.Size = New System.Drawing.Size(LISTALGBOX_X, 22)
        Me.FilteredVoltageToolStripMenuItem.Text = "&Filtered"
        '
        'TemperatureCompensatedToolStripMenuItem
        '
        Me.TemperatureCompensatedToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.TemperatureCompensatedToolStripMenuItem.CheckOnClick = True
        Me.TemperatureCompensatedToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.TemperatureCompensatedToolStripMenuItem.Name = "TemperatureCompensatedToolStripMenuItem"
        Me.TemperatureCompensatedToolStripMenuItem.Size = New System.Drawing.Size(LISTALGBOX_X, 22)
        Me.TemperatureCompensatedToolStripMenuItem.Text = "&Temperature Compensated"
        '
        'ChargeEventDBOption
        '
        Me.ChargeEventDBOption.BackColor = System.Drawing.Color.Black
        Me.ChargeEventDBOption.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoDownloadToolStripMenuItem, Me.ManualDownloadToolStripMenuItem})
        Me.ChargeEventDBOption.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ChargeEventDBOption.Name = "ChargeEventDBOption"
        Me.ChargeEventDBOption.Size = New System.Drawing.Size(276, 22)
        Me.ChargeEventDBOption.Text = "Getting Charge Events"
        '
        'AutoDownloadToolStripMenuItem
        '
        Me.AutoDownloadToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.AutoDownloadToolStripMenuItem.Checked = True
        Me.AutoDownloadToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoDownloadToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AutoDownloadToolStripMenuItem.Name = "AutoDownloadToolStripMenuItem"
        Me.AutoDownloadToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.AutoDownloadToolStripMenuItem.Text = "Automatically"
        '
        'ManualDownloadToolStripMenuItem
        '
        Me.ManualDownloadToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ManualDownloadToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ManualDownloadToolStripMenuItem.Name = "ManualDownloadToolStripMenuItem"
        Me.ManualDownloadToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.ManualDownloadToolStripMenuItem.Text = "Manually"
        '
        'UploadChargeEventsToolStripMenuItem
        '
        Me.UploadChargeEventsToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.UploadChargeEventsToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AutoUploadDBToolStripMenuItem, Me.ManualUploadDBToolStripMenuItem})
        Me.UploadChargeEventsToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.UploadChargeEventsToolStripMenuItem.Name = "UploadChargeEventsToolStripMenuItem"
        Me.UploadChargeEventsToolStripMenuItem.Size = New System.Drawing.Size(276, 22)
        Me.UploadChargeEventsToolStripMenuItem.Text = "Uploading Charge Events to DQ"
        '
        'AutoUploadDBToolStripMenuItem
        '
        Me.AutoUploadDBToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.AutoUploadDBToolStripMenuItem.Checked = True
        Me.AutoUploadDBToolStripMenuItem.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoUploadDBToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AutoUploadDBToolStripMenuItem.Name = "AutoUploadDBToolStripMenuItem"
        Me.AutoUploadDBToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.AutoUploadDBToolStripMenuItem.Text = "Automatically"
        '
        'ManualUploadDBToolStripMenuItem
        '
        Me.ManualUploadDBToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.ManualUploadDBToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ManualUploadDBToolStripMenuItem.Name = "ManualUploadDBToolStripMenuItem"
        Me.ManualUploadDBToolStripMenuItem.Size = New System.Drawing.Size(165, 22)
        Me.ManualUploadDBToolStripMenuItem.Text = "Manually"
        '
        'CommandToolStripMenuItem
        '
        Me.CommandToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.CommandToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewBatteryToolStripMenuItem, Me.StepChargingToolStripMenuItem, Me.ClearSystemEventsToolStrip, Me.ClearChargeEventsToolStrip})
        Me.CommandToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CommandToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.CommandToolStripMenuItem.Name = "CommandToolStripMenuItem"
        Me.CommandToolStripMenuItem.Size = New System.Drawing.Size(82, 20)
        Me.CommandToolStripMenuItem.Text = "&Command"
        '
        'NewBatteryToolStripMenuItem
        '
        Me.NewBatteryToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.NewBatteryToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.NewBatteryToolStripMenuItem.Name = "NewBatteryToolStripMenuItem"
        Me.NewBatteryToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.NewBatteryToolStripMenuItem.Text = "&New Battery..."
        '
        'StepChargingToolStripMenuItem
        '
        Me.StepChargingToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.StepChargingToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.StepChargingToolStripMenuItem.Name = "StepChargingToolStripMenuItem"
        Me.StepChargingToolStripMenuItem.Size = New System.Drawing.Size(209, 22)
        Me.StepChargingToolStripMenuItem.Text = "&Step Charge State..."
        '
        'ClearSystemEventsToolStrip
        '
        Me.ClearSystemEventsToolStrip.BackColor = System.Drawing.Color.Black
        Me.ClearSystemEventsToolStrip.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClearSystemEventsToolStrip.Name = "ClearSystemEventsToolStrip"
        Me.ClearSystemEventsToolStrip.Size = New System.Drawing.Size(209, 22)
        Me.ClearSystemEventsToolStrip.Text = "&Clear System Events"
        '
        'ClearChargeEventsToolStrip
        '
        Me.ClearChargeEventsToolStrip.BackColor = System.Drawing.Color.Black
        Me.ClearChargeEventsToolStrip.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ClearChargeEventsToolStrip.Name = "ClearChargeEventsToolStrip"
        Me.ClearChargeEventsToolStrip.Size = New System.Drawing.Size(209, 22)
        Me.ClearChargeEventsToolStrip.Text = "C&lear Charge Events"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.BackColor = System.Drawing.Color.Black
        Me.MenuStrip1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.MenuStrip1.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.OptionsToolStripMenuItem, Me.CommandToolStripMenuItem, Me.HelpToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1184, 24)
        Me.MenuStrip1.TabIndex = 0
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'HelpToolStripMenuItem
        '
        Me.HelpToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.HelpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AboutToolStripMenuItem, Me.RegisterTechnicianModeToolStripMenuItem})
        Me.HelpToolStripMenuItem.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.HelpToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.HelpToolStripMenuItem.Name = "HelpToolStripMenuItem"
        Me.HelpToolStripMenuItem.Size = New System.Drawing.Size(48, 20)
        Me.HelpToolStripMenuItem.Text = "&Help"
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.AboutToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(253, 22)
        Me.AboutToolStripMenuItem.Text = "&About..."
        '
        'RegisterTechnicianModeToolStripMenuItem
        '
        Me.RegisterTechnicianModeToolStripMenuItem.BackColor = System.Drawing.Color.Black
        Me.RegisterTechnicianModeToolStripMenuItem.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RegisterTechnicianModeToolStripMenuItem.Name = "RegisterTechnicianModeToolStripMenuItem"
        Me.RegisterTechnicianModeToolStripMenuItem.Size = New System.Drawing.Size(253, 22)
        Me.RegisterTechnicianModeToolStripMenuItem.Text = "Register Technician Mode..."
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 1
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.tabContain, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel8, 0, 1)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 24)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 2
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 123.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(1184, 788)
        Me.TableLayoutPanel1.TabIndex = 1
        '
        'tabContain
        '
        Me.tabContain.Controls.Add(Me.tpChargeStatus)
        Me.tabContain.Controls.Add(Me.tpChargeEventsUser)
        Me.tabContain.Controls.Add(Me.tpChargeEvents)
        Me.tabContain.Controls.Add(Me.tpActiveCharge)
        Me.tabContain.Controls.Add(Me.tpProgEvents)
        Me.tabContain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tabContain.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.tabContain.ImeMode = System.Windows.Forms.ImeMode.Off
        Me.tabContain.ItemSize = New System.Drawing.Size(200, 18)
        Me.tabContain.Location = New System.Drawing.Point(0, 0)
        Me.tabContain.Margin = New System.Windows.Forms.Padding(0)
        Me.tabContain.Multiline = True
        Me.tabContain.Name = "tabContain"
        Me.tabContain.Padding = New System.Drawing.Point(0, 0)
        Me.tabContain.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tabContain.SelectedIndex = 0
        Me.tabContain.Size = New System.Drawing.Size(1184, 665)
        Me.tabContain.SizeMode = System.Windows.Forms.TabSizeMode.FillToRight
        Me.tabContain.TabIndex = 77
        '
        'tpChargeStatus
        '
        Me.tpChargeStatus.BackColor = System.Drawing.Color.Black
        Me.tpChargeStatus.Controls.Add(Me.ChargeStatusSplitContainer)
        Me.tpChargeStatus.Controls.Add(Me.picUpDisabled)
        Me.tpChargeStatus.Controls.Add(Me.picLeftDisabled)
        Me.tpChargeStatus.Controls.Add(Me.picRightDisabled)
        Me.tpChargeStatus.Controls.Add(Me.picUpUp)
        Me.tpChargeStatus.Controls.Add(Me.picUpDown)
        Me.tpChargeStatus.Location = New System.Drawing.Point(4, 22)
        Me.tpChargeStatus.Name = "tpChargeStatus"
        Me.tpChargeStatus.Size = New System.Drawing.Size(1176, 639)
        Me.tpChargeStatus.TabIndex = 2
        Me.tpChargeStatus.Text = "Charger Status"
        '
        'ChargeStatusSplitContainer
        '
        Me.ChargeStatusSplitContainer.BackColor = System.Drawing.Color.Black
        Me.ChargeStatusSplitContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChargeStatusSplitContainer.Location = New System.Drawing.Point(0, 0)
        Me.ChargeStatusSplitContainer.Name = "ChargeStatusSplitContainer"
        Me.ChargeStatusSplitContainer.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'ChargeStatusSplitContainer.Panel1
        '
        Me.ChargeStatusSplitContainer.Panel1.Controls.Add(Me.TableLayoutPanel4)
        Me.ChargeStatusSplitContainer.Panel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        '
        'ChargeStatusSplitContainer.Panel2
        '
        Me.ChargeStatusSplitContainer.Panel2.Controls.Add(Me.ProgrammingTableContainer)
        Me.ChargeStatusSplitContainer.Panel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ChargeStatusSplitContainer.Size = New System.Drawing.Size(1176, 639)
        Me.ChargeStatusSplitContainer.SplitterDistance = 54
        Me.ChargeStatusSplitContainer.TabIndex = 81
        '
        'TableLayoutPanel4
        '
        Me.TableLayoutPanel4.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel4.ColumnCount = 3
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 101.0!))
        Me.TableLayoutPanel4.Controls.Add(Me.butBrowse, 2, 0)
        Me.TableLayoutPanel4.Controls.Add(Me.txtFolder, 1, 0)
        Me.TableLayoutPanel4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel4.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel4.Name = "TableLayoutPanel4"
        Me.TableLayoutPanel4.RowCount = 1
        Me.TableLayoutPanel4.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel4.Size = New System.Drawing.Size(1176, 54)
        Me.TableLayoutPanel4.TabIndex = 69
        '
        'butBrowse
        '
        Me.butBrowse.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.butBrowse.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.butBrowse.BackColor = System.Drawing.SystemColors.Control
        Me.butBrowse.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butBrowse.ForeColor = System.Drawing.SystemColors.ControlText
        Me.butBrowse.Location = New System.Drawing.Point(1079, 14)
        Me.butBrowse.Margin = New System.Windows.Forms.Padding(4)
        Me.butBrowse.Name = "butBrowse"
        Me.butBrowse.Padding = New System.Windows.Forms.Padding(2)
        Me.butBrowse.Size = New System.Drawing.Size(93, 25)
        Me.butBrowse.TabIndex = 68
        Me.butBrowse.Text = "&Browse..."
        Me.butBrowse.UseVisualStyleBackColor = False
        '
        'txtFolder
        '
        Me.txtFolder.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFolder.BackColor = System.Drawing.Color.Gray
        Me.txtFolder.ForeColor = System.Drawing.SystemColors.Info
        Me.txtFolder.Location = New System.Drawing.Point(31, 17)
        Me.txtFolder.Margin = New System.Windows.Forms.Padding(0)
        Me.txtFolder.Name = "txtFolder"
        Me.txtFolder.Size = New System.Drawing.Size(1044, 20)
        Me.txtFolder.TabIndex = 66
        '
        'ProgrammingTableContainer
        '
        Me.ProgrammingTableContainer.AutoSize = True
        Me.ProgrammingTableContainer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ProgrammingTableContainer.ColumnCount = 3
        Me.ProgrammingTableContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ProgrammingTableContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 120.0!))
        Me.ProgrammingTableContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ProgrammingTableContainer.Controls.Add(Me.grpComputer, 0, 0)
        Me.ProgrammingTableContainer.Controls.Add(Me.grpCharger, 2, 0)
        Me.ProgrammingTableContainer.Controls.Add(Me.TableLayoutPanel2, 1, 0)
        Me.ProgrammingTableContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProgrammingTableContainer.Location = New System.Drawing.Point(0, 0)
        Me.ProgrammingTableContainer.Name = "ProgrammingTableContainer"
        Me.ProgrammingTableContainer.RowCount = 1
        Me.ProgrammingTableContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ProgrammingTableContainer.Size = New System.Drawing.Size(1176, 581)
        Me.ProgrammingTableContainer.TabIndex = 0
        '
        'grpComputer
        '
        Me.grpComputer.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpComputer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.grpComputer.BackColor = System.Drawing.Color.Black
        Me.grpComputer.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.grpComputer.Controls.Add(Me.ComputerSideContainer)
        Me.grpComputer.Location = New System.Drawing.Point(3, 3)
        Me.grpComputer.Name = "grpComputer"
        Me.grpComputer.Size = New System.Drawing.Size(522, 575)
        Me.grpComputer.TabIndex = 69
        Me.grpComputer.TabStop = False
        '
        'ComputerSideContainer
        '
        Me.ComputerSideContainer.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ComputerSideContainer.ColumnCount = 1
        Me.ComputerSideContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ComputerSideContainer.Controls.Add(Me.lblSoftware, 0, 0)
        Me.ComputerSideContainer.Controls.Add(Me.lstSoftware, 0, 1)
        Me.ComputerSideContainer.Controls.Add(Me.lstAlgorithm, 0, 3)
        Me.ComputerSideContainer.Controls.Add(Me.lblAlgorithm, 0, 2)
        Me.ComputerSideContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ComputerSideContainer.Location = New System.Drawing.Point(3, 16)
        Me.ComputerSideContainer.Name = "ComputerSideContainer"
        Me.ComputerSideContainer.RowCount = 4
        Me.ComputerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ComputerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ComputerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ComputerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ComputerSideContainer.Size = New System.Drawing.Size(516, 556)
        Me.ComputerSideContainer.TabIndex = 4
        '
        'lblSoftware
        '
        Me.lblSoftware.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblSoftware.AutoSize = True
        Me.lblSoftware.Location = New System.Drawing.Point(3, 3)
        Me.lblSoftware.Name = "lblSoftware"
        Me.lblSoftware.Size = New System.Drawing.Size(161, 13)
        Me.lblSoftware.TabIndex = 0
        Me.lblSoftware.Text = "Charger Software Versions:"
        '
        'lstSoftware
        '
        Me.lstSoftware.BackColor = System.Drawing.Color.Gray
        Me.lstSoftware.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstSoftware.ForeColor = System.Drawing.SystemColors.Info
        Me.lstSoftware.Location = New System.Drawing.Point(3, 23)
        Me.lstSoftware.Name = "lstSoftware"
        Me.lstSoftware.Size = New System.Drawing.Size(510, LISTALGBOX_X)
        Me.lstSoftware.TabIndex = 1
        '
        'lstAlgorithm
        '
        Me.lstAlgorithm.BackColor = System.Drawing.Color.Gray
        Me.lstAlgorithm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstAlgorithm.ForeColor = System.Drawing.SystemColors.Info
        Me.lstAlgorithm.Location = New System.Drawing.Point(3, 301)
        Me.lstAlgorithm.Name = "lstAlgorithm"
        Me.lstAlgorithm.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstAlgorithm.Size = New System.Drawing.Size(510, LISTALGBOX_X)
        Me.lstAlgorithm.TabIndex = 3
        '
        'lblAlgorithm
        '
        Me.lblAlgorithm.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblAlgorithm.AutoSize = True
        Me.lblAlgorithm.Location = New System.Drawing.Point(3, 281)
        Me.lblAlgorithm.Name = "lblAlgorithm"
        Me.lblAlgorithm.Size = New System.Drawing.Size(157, 13)
        Me.lblAlgorithm.TabIndex = 2
        Me.lblAlgorithm.Text = "Battery Charge Algorithms:"
        '
        'grpCharger
        '
        Me.grpCharger.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.grpCharger.BackColor = System.Drawing.Color.Black
        Me.grpCharger.Controls.Add(Me.ChargerSideContainer)
        Me.grpCharger.Controls.Add(Me.picLeftDown)
        Me.grpCharger.Controls.Add(Me.picLeftUp)
        Me.grpCharger.Controls.Add(Me.picRightDown)
        Me.grpCharger.Controls.Add(Me.picRightUp)
        Me.grpCharger.Location = New System.Drawing.Point(651, 3)
        Me.grpCharger.Name = "grpCharger"
        Me.grpCharger.Size = New System.Drawing.Size(522, 575)
        Me.grpCharger.TabIndex = 2
        Me.grpCharger.TabStop = False
        '
        'ChargerSideContainer
        '
        Me.ChargerSideContainer.BackColor = System.Drawing.Color.Black
        Me.ChargerSideContainer.ColumnCount = 1
        Me.ChargerSideContainer.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ChargerSideContainer.Controls.Add(Me.lblStatus, 0, 0)
        Me.ChargerSideContainer.Controls.Add(Me.txtStatus, 0, 1)
        Me.ChargerSideContainer.Controls.Add(Me.lblCharger, 0, 2)
        Me.ChargerSideContainer.Controls.Add(Me.lstCharger, 0, 3)
        Me.ChargerSideContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChargerSideContainer.Location = New System.Drawing.Point(3, 16)
        Me.ChargerSideContainer.Name = "ChargerSideContainer"
        Me.ChargerSideContainer.RowCount = 4
        Me.ChargerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ChargerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ChargerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 20.0!))
        Me.ChargerSideContainer.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.ChargerSideContainer.Size = New System.Drawing.Size(516, 556)
        Me.ChargerSideContainer.TabIndex = 75
        '
        'lblStatus
        '
        Me.lblStatus.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(3, 3)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(47, 13)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "Status:"
        '
        'txtStatus
        '
        Me.txtStatus.BackColor = System.Drawing.Color.Gray
        Me.txtStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtStatus.Font = New System.Drawing.Font("Courier New", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtStatus.ForeColor = System.Drawing.SystemColors.Info
        Me.txtStatus.Location = New System.Drawing.Point(3, 23)
        Me.txtStatus.Multiline = True
        Me.txtStatus.Name = "txtStatus"
        Me.txtStatus.Size = New System.Drawing.Size(510, LISTALGBOX_X)
        Me.txtStatus.TabIndex = 1
        '
        'lblCharger
        '
        Me.lblCharger.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblCharger.AutoSize = True
        Me.lblCharger.Location = New System.Drawing.Point(3, 281)
        Me.lblCharger.Name = "lblCharger"
        Me.lblCharger.Size = New System.Drawing.Size(116, 13)
        Me.lblCharger.TabIndex = 2
        Me.lblCharger.Text = "Algorithms Present:"
        '
        'lstCharger
        '
        Me.lstCharger.BackColor = System.Drawing.Color.Gray
        Me.lstCharger.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstCharger.ForeColor = System.Drawing.SystemColors.Info
        Me.lstCharger.Location = New System.Drawing.Point(3, 301)
        Me.lstCharger.Name = "lstCharger"
        Me.lstCharger.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstCharger.Size = New System.Drawing.Size(510, LISTALGBOX_X)
        Me.lstCharger.TabIndex = 3
        '
        'picLeftDown
        '
        Me.picLeftDown.Image = CType(resources.GetObject("picLeftDown.Image"), System.Drawing.Image)
        Me.picLeftDown.Location = New System.Drawing.Point(114, 312)
        Me.picLeftDown.Name = "picLeftDown"
        Me.picLeftDown.Size = New System.Drawing.Size(36, 36)
        Me.picLeftDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLeftDown.TabIndex = 72
        Me.picLeftDown.TabStop = False
        Me.picLeftDown.Visible = False
        '
        'picLeftUp
        '
        Me.picLeftUp.Image = CType(resources.GetObject("picLeftUp.Image"), System.Drawing.Image)
        Me.picLeftUp.Location = New System.Drawing.Point(124, 312)
        Me.picLeftUp.Name = "picLeftUp"
        Me.picLeftUp.Size = New System.Drawing.Size(36, 36)
        Me.picLeftUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLeftUp.TabIndex = 71
        Me.picLeftUp.TabStop = False
        Me.picLeftUp.Visible = False
        '
        'picRightDown
        '
        Me.picRightDown.Image = CType(resources.GetObject("picRightDown.Image"), System.Drawing.Image)
        Me.picRightDown.Location = New System.Drawing.Point(51, 312)
        Me.picRightDown.Name = "picRightDown"
        Me.picRightDown.Size = New System.Drawing.Size(36, 36)
        Me.picRightDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRightDown.TabIndex = 74
        Me.picRightDown.TabStop = False
        Me.picRightDown.Visible = False
        '
        'picRightUp
        '
        Me.picRightUp.Image = CType(resources.GetObject("picRightUp.Image"), System.Drawing.Image)
        Me.picRightUp.Location = New System.Drawing.Point(43, 312)
        Me.picRightUp.Name = "picRightUp"
        Me.picRightUp.Size = New System.Drawing.Size(36, 36)
        Me.picRightUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRightUp.TabIndex = 73
        Me.picRightUp.TabStop = False
        Me.picRightUp.Visible = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TableLayoutPanel2.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.TableLayoutPanel2.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel2.ColumnCount = 3
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 8.0!))
        Me.TableLayoutPanel2.Controls.Add(Me.picTorvaNo, 1, 1)
        Me.TableLayoutPanel2.Controls.Add(Me.SplitContainer1, 1, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.SplitContainer2, 1, 2)
        Me.TableLayoutPanel2.Controls.Add(Me.SplitContainer3, 1, 3)
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(531, 3)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 4
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 26.77596!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 15.30055!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 26.95036!))
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.73286!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(114, 575)
        Me.TableLayoutPanel2.TabIndex = 75
        '
        'picTorvaNo
        '
        Me.picTorvaNo.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picTorvaNo.Image = CType(resources.GetObject("picTorvaNo.Image"), System.Drawing.Image)
        Me.picTorvaNo.Location = New System.Drawing.Point(22, 175)
        Me.picTorvaNo.Name = "picTorvaNo"
        Me.picTorvaNo.Size = New System.Drawing.Size(70, 45)
        Me.picTorvaNo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.picTorvaNo.TabIndex = 70
        Me.picTorvaNo.TabStop = False
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Location = New System.Drawing.Point(11, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.picRight)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.lblRight)
        Me.SplitContainer1.Size = New System.Drawing.Size(92, 86)
        Me.SplitContainer1.SplitterDistance = 54
        Me.SplitContainer1.TabIndex = 76
        '
        'picRight
        '
        Me.picRight.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picRight.Image = CType(resources.GetObject("picRight.Image"), System.Drawing.Image)
        Me.picRight.Location = New System.Drawing.Point(28, 16)
        Me.picRight.Name = "picRight"
        Me.picRight.Size = New System.Drawing.Size(36, 36)
        Me.picRight.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRight.TabIndex = 75
        Me.picRight.TabStop = False
        '
        'lblRight
        '
        Me.lblRight.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblRight.AutoSize = True
        Me.lblRight.Location = New System.Drawing.Point(22, 0)
        Me.lblRight.Name = "lblRight"
        Me.lblRight.Size = New System.Drawing.Size(51, 26)
        Me.lblRight.TabIndex = 67
        Me.lblRight.Text = "Add to " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Charger"
        Me.lblRight.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Location = New System.Drawing.Point(11, 245)
        Me.SplitContainer2.Name = "SplitContainer2"
        Me.SplitContainer2.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.picUp)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.lblChangeDefault)
        Me.SplitContainer2.Size = New System.Drawing.Size(92, 86)
        Me.SplitContainer2.SplitterDistance = 43
        Me.SplitContainer2.TabIndex = 77
        '
        'picUp
        '
        Me.picUp.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.picUp.Image = CType(resources.GetObject("picUp.Image"), System.Drawing.Image)
        Me.picUp.Location = New System.Drawing.Point(28, 8)
        Me.picUp.Name = "picUp"
        Me.picUp.Size = New System.Drawing.Size(36, 36)
        Me.picUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picUp.TabIndex = 57
        Me.picUp.TabStop = False
        '
        'lblChangeDefault
        '
        Me.lblChangeDefault.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblChangeDefault.AutoSize = True
        Me.lblChangeDefault.Location = New System.Drawing.Point(22, 6)
        Me.lblChangeDefault.Name = "lblChangeDefault"
        Me.lblChangeDefault.Size = New System.Drawing.Size(48, 26)
        Me.lblChangeDefault.TabIndex = 4
        Me.lblChangeDefault.Text = "Set As" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Default"
        Me.lblChangeDefault.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SplitContainer3
        '
        Me.SplitContainer3.Location = New System.Drawing.Point(11, 400)
        Me.SplitContainer3.Name = "SplitContainer3"
        Me.SplitContainer3.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer3.Panel1
        '
        Me.SplitContainer3.Panel1.Controls.Add(Me.picLeft)
        '
        'SplitContainer3.Panel2
        '
        Me.SplitContainer3.Panel2.Controls.Add(Me.lblLeft)
        Me.SplitContainer3.Size = New System.Drawing.Size(92, 101)
        Me.SplitContainer3.SplitterDistance = 37
        Me.SplitContainer3.TabIndex = 78
        '
        'picLeft
        '
        Me.picLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.picLeft.Image = CType(resources.GetObject("picLeft.Image"), System.Drawing.Image)
        Me.picLeft.Location = New System.Drawing.Point(28, 2)
        Me.picLeft.Name = "picLeft"
        Me.picLeft.Size = New System.Drawing.Size(36, 36)
        Me.picLeft.TabIndex = 54
        Me.picLeft.TabStop = False
        '
        'lblLeft
        '
        Me.lblLeft.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblLeft.AutoSize = True
        Me.lblLeft.Location = New System.Drawing.Point(8, 2)
        Me.lblLeft.Name = "lblLeft"
        Me.lblLeft.Size = New System.Drawing.Size(79, 26)
        Me.lblLeft.TabIndex = 5
        Me.lblLeft.Text = "Delete" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "from Charger"
        Me.lblLeft.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'picUpDisabled
        '
        Me.picUpDisabled.Image = CType(resources.GetObject("picUpDisabled.Image"), System.Drawing.Image)
        Me.picUpDisabled.Location = New System.Drawing.Point(883, 347)
        Me.picUpDisabled.Name = "picUpDisabled"
        Me.picUpDisabled.Size = New System.Drawing.Size(36, 36)
        Me.picUpDisabled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picUpDisabled.TabIndex = 79
        Me.picUpDisabled.TabStop = False
        Me.picUpDisabled.Visible = False
        '
        'picLeftDisabled
        '
        Me.picLeftDisabled.Image = CType(resources.GetObject("picLeftDisabled.Image"), System.Drawing.Image)
        Me.picLeftDisabled.Location = New System.Drawing.Point(841, 347)
        Me.picLeftDisabled.Name = "picLeftDisabled"
        Me.picLeftDisabled.Size = New System.Drawing.Size(36, 36)
        Me.picLeftDisabled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLeftDisabled.TabIndex = 80
        Me.picLeftDisabled.TabStop = False
        Me.picLeftDisabled.Visible = False
        '
        'picRightDisabled
        '
        Me.picRightDisabled.Image = CType(resources.GetObject("picRightDisabled.Image"), System.Drawing.Image)
        Me.picRightDisabled.Location = New System.Drawing.Point(702, 347)
        Me.picRightDisabled.Name = "picRightDisabled"
        Me.picRightDisabled.Size = New System.Drawing.Size(36, 36)
        Me.picRightDisabled.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picRightDisabled.TabIndex = 78
        Me.picRightDisabled.TabStop = False
        Me.picRightDisabled.Visible = False
        '
        'picUpUp
        '
        Me.picUpUp.Image = CType(resources.GetObject("picUpUp.Image"), System.Drawing.Image)
        Me.picUpUp.Location = New System.Drawing.Point(757, 347)
        Me.picUpUp.Name = "picUpUp"
        Me.picUpUp.Size = New System.Drawing.Size(36, 36)
        Me.picUpUp.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picUpUp.TabIndex = 76
        Me.picUpUp.TabStop = False
        Me.picUpUp.Visible = False
        '
        'picUpDown
        '
        Me.picUpDown.Image = CType(resources.GetObject("picUpDown.Image"), System.Drawing.Image)
        Me.picUpDown.Location = New System.Drawing.Point(799, 347)
        Me.picUpDown.Name = "picUpDown"
        Me.picUpDown.Size = New System.Drawing.Size(36, 36)
        Me.picUpDown.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picUpDown.TabIndex = 77
        Me.picUpDown.TabStop = False
        Me.picUpDown.Visible = False
        '
        'tpChargeEventsUser
        '
        Me.tpChargeEventsUser.BackColor = System.Drawing.Color.Black
        Me.tpChargeEventsUser.Controls.Add(Me.ChargerSummaryButton)
        Me.tpChargeEventsUser.Controls.Add(Me.lblChargeEventDisable2)
        Me.tpChargeEventsUser.Controls.Add(Me.lblChargeEventDisable1)
        Me.tpChargeEventsUser.Controls.Add(Me.lblChargeSummaryInfo1)
        Me.tpChargeEventsUser.Controls.Add(Me.lblChargeSummaryInfo2)
        Me.tpChargeEventsUser.Controls.Add(Me.lblChargeSummaryInfo3)
        Me.tpChargeEventsUser.Controls.Add(Me.lblChargeSummaryInfo4)
        Me.tpChargeEventsUser.Location = New System.Drawing.Point(4, 22)
        Me.tpChargeEventsUser.Name = "tpChargeEventsUser"
        Me.tpChargeEventsUser.Padding = New System.Windows.Forms.Padding(3)
        Me.tpChargeEventsUser.Size = New System.Drawing.Size(1176, 639)
        Me.tpChargeEventsUser.TabIndex = 4
        Me.tpChargeEventsUser.Text = "Charge Event Database"
        '
        'ChargerSummaryButton
        '
        Me.ChargerSummaryButton.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.ChargerSummaryButton.BackColor = System.Drawing.SystemColors.Control
        Me.ChargerSummaryButton.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold)
        Me.ChargerSummaryButton.ForeColor = System.Drawing.Color.Black
        Me.ChargerSummaryButton.Location = New System.Drawing.Point(489, 282)
        Me.ChargerSummaryButton.Name = "ChargerSummaryButton"
        Me.ChargerSummaryButton.Size = New System.Drawing.Size(208, 44)
        Me.ChargerSummaryButton.TabIndex = 16
        Me.ChargerSummaryButton.Text = "Charger Summary"
        Me.ChargerSummaryButton.UseVisualStyleBackColor = False
        '
        'lblChargeEventDisable2
        '
        Me.lblChargeEventDisable2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChargeEventDisable2.AutoSize = True
        Me.lblChargeEventDisable2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChargeEventDisable2.Location = New System.Drawing.Point(297, 250)
        Me.lblChargeEventDisable2.Name = "lblChargeEventDisable2"
        Me.lblChargeEventDisable2.Size = New System.Drawing.Size(591, 20)
        Me.lblChargeEventDisable2.TabIndex = 12
        Me.lblChargeEventDisable2.Text = "Detailed Charge/System Event Log Data Accessible via Technician Mode"
        Me.lblChargeEventDisable2.Visible = False
        '
        'lblChargeEventDisable1
        '
        Me.lblChargeEventDisable1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChargeEventDisable1.AutoSize = True
        Me.lblChargeEventDisable1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChargeEventDisable1.Location = New System.Drawing.Point(297, 230)
        Me.lblChargeEventDisable1.Name = "lblChargeEventDisable1"
        Me.lblChargeEventDisable1.Size = New System.Drawing.Size(567, 20)
        Me.lblChargeEventDisable1.TabIndex = 11
        Me.lblChargeEventDisable1.Text = "The Charge Event page is blank because the connected charger must"
        Me.lblChargeEventDisable1.Visible = False
        '
        'lblChargeSummaryInfo1
        '
        Me.lblChargeSummaryInfo1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChargeSummaryInfo1.AutoSize = True
        Me.lblChargeSummaryInfo1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChargeSummaryInfo1.Location = New System.Drawing.Point(297, 340)
        Me.lblChargeSummaryInfo1.Name = "lblChargeSummaryInfo1"
        Me.lblChargeSummaryInfo1.Size = New System.Drawing.Size(533, 20)
        Me.lblChargeSummaryInfo1.TabIndex = 13
        Me.lblChargeSummaryInfo1.Text = "Press Button Above For Updated Charge Tracking Data Summary"
        Me.lblChargeSummaryInfo1.Visible = False
        '
        'lblChargeSummaryInfo2
        '
        Me.lblChargeSummaryInfo2.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChargeSummaryInfo2.AutoSize = True
        Me.lblChargeSummaryInfo2.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lblChargeSummaryInfo2.Location = New System.Drawing.Point(297, 360)
        Me.lblChargeSummaryInfo2.Name = "lblChargeSummaryInfo2"
        Me.lblChargeSummaryInfo2.Size = New System.Drawing.Size(591, 20)
        Me.lblChargeSummaryInfo2.TabIndex = MAX_CHARGER_SLOTS
        Me.lblChargeSummaryInfo2.Text = "Detailed Charge/System Event Log Data Accessible via Technician Mode"
        Me.lblChargeSummaryInfo2.Visible = False
        '
        'lblChargeSummaryInfo3
        '
        Me.lblChargeSummaryInfo3.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChargeSummaryInfo3.AutoSize = True
        Me.lblChargeSummaryInfo3.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChargeSummaryInfo3.Location = New System.Drawing.Point(298, 393)
        Me.lblChargeSummaryInfo3.Name = "lblChargeSummaryInfo3"
        Me.lblChargeSummaryInfo3.Size = New System.Drawing.Size(399, 16)
        Me.lblChargeSummaryInfo3.TabIndex = 14
        Me.lblChargeSummaryInfo3.Text = "Please contact sales@vendor.example for further information"
        Me.lblChargeSummaryInfo3.Visible = False
        '
        'lblChargeSummaryInfo4
        '
        Me.lblChargeSummaryInfo4.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblChargeSummaryInfo4.AutoSize = True
        Me.lblChargeSummaryInfo4.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Italic), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblChargeSummaryInfo4.Location = New System.Drawing.Point(298, 409)
        Me.lblChargeSummaryInfo4.Name = "lblChargeSummaryInfo4"
        Me.lblChargeSummaryInfo4.Size = New System.Drawing.Size(441, 16)
        Me.lblChargeSummaryInfo4.TabIndex = 15
        Me.lblChargeSummaryInfo4.Text = "on Technician Mode, including License Key distribution options"
        Me.lblChargeSummaryInfo4.Visible = False
        '
        'tpChargeEvents
        '
        Me.tpChargeEvents.BackColor = System.Drawing.Color.Black
        Me.tpChargeEvents.Controls.Add(Me.ChargeEventDatabaseSplitPanel)
        Me.tpChargeEvents.Location = New System.Drawing.Point(4, 22)
        Me.tpChargeEvents.Name = "tpChargeEvents"
        Me.tpChargeEvents.Padding = New System.Windows.Forms.Padding(3)
        Me.tpChargeEvents.Size = New System.Drawing.Size(1176, 639)
        Me.tpChargeEvents.TabIndex = 0
        Me.tpChargeEvents.Text = "Charge Event Database"
        '
        'ChargeEventDatabaseSplitPanel
        '
        Me.ChargeEventDatabaseSplitPanel.ColumnCount = 1
        Me.ChargeEventDatabaseSplitPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ChargeEventDatabaseSplitPanel.Controls.Add(Me.SplittViewLayoutPanel, 0, 0)
        Me.ChargeEventDatabaseSplitPanel.Controls.Add(Me.cbSeparate, 0, 1)
        Me.ChargeEventDatabaseSplitPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChargeEventDatabaseSplitPanel.Location = New System.Drawing.Point(3, 3)
        Me.ChargeEventDatabaseSplitPanel.Name = "ChargeEventDatabaseSplitPanel"
        Me.ChargeEventDatabaseSplitPanel.RowCount = 2
        Me.ChargeEventDatabaseSplitPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ChargeEventDatabaseSplitPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.ChargeEventDatabaseSplitPanel.Size = New System.Drawing.Size(1170, 633)
        Me.ChargeEventDatabaseSplitPanel.TabIndex = 80
        '
        'SplittViewLayoutPanel
        '
        Me.SplittViewLayoutPanel.ColumnCount = 1
        Me.SplittViewLayoutPanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SplittViewLayoutPanel.Controls.Add(Me.gridChargeView, 0, 1)
        Me.SplittViewLayoutPanel.Controls.Add(Me.gridSystemView, 0, 3)
        Me.SplittViewLayoutPanel.Controls.Add(Me.ChargeEventRecordRangePanel, 0, 0)
        Me.SplittViewLayoutPanel.Controls.Add(Me.SystemEventRecordRangePanel, 0, 2)
        Me.SplittViewLayoutPanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplittViewLayoutPanel.Location = New System.Drawing.Point(3, 3)
        Me.SplittViewLayoutPanel.Name = "SplittViewLayoutPanel"
        Me.SplittViewLayoutPanel.RowCount = 4
        Me.SplittViewLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SplittViewLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 65.0!))
        Me.SplittViewLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.SplittViewLayoutPanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 35.0!))
        Me.SplittViewLayoutPanel.Size = New System.Drawing.Size(1164, 597)
        Me.SplittViewLayoutPanel.TabIndex = 78
        '
        'gridChargeView
        '
        Me.gridChargeView.AllowUserToAddRows = False
        Me.gridChargeView.AllowUserToDeleteRows = False
        Me.gridChargeView.BackgroundColor = System.Drawing.Color.Gray
        Me.gridChargeView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridChargeView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridChargeView.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.gridChargeView.GridColor = System.Drawing.Color.DarkGray
        Me.gridChargeView.Location = New System.Drawing.Point(3, 33)
        Me.gridChargeView.MultiSelect = False
        Me.gridChargeView.Name = "gridChargeView"
        Me.gridChargeView.ReadOnly = True
        Me.gridChargeView.ShowEditingIcon = False
        Me.gridChargeView.Size = New System.Drawing.Size(1158, 343)
        Me.gridChargeView.TabIndex = 0
        '
        'gridSystemView
        '
        Me.gridSystemView.AllowUserToAddRows = False
        Me.gridSystemView.AllowUserToDeleteRows = False
        Me.gridSystemView.BackgroundColor = System.Drawing.Color.Gray
        Me.gridSystemView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridSystemView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gridSystemView.GridColor = System.Drawing.Color.DarkGray
        Me.gridSystemView.Location = New System.Drawing.Point(3, 412)
        Me.gridSystemView.MultiSelect = False
        Me.gridSystemView.Name = "gridSystemView"
        Me.gridSystemView.ReadOnly = True
        Me.gridSystemView.Size = New System.Drawing.Size(1158, 182)
        Me.gridSystemView.TabIndex = 0
        '
        'ChargeEventRecordRangePanel
        '
        Me.ChargeEventRecordRangePanel.ColumnCount = 4
        Me.ChargeEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.ChargeEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.ChargeEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.ChargeEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.ChargeEventRecordRangePanel.Controls.Add(Me.lbChargeRecordNum, 3, 0)
        Me.ChargeEventRecordRangePanel.Controls.Add(Me.chargeEventFromField, 0, 0)
        Me.ChargeEventRecordRangePanel.Controls.Add(Me.chargeEventToField, 2, 0)
        Me.ChargeEventRecordRangePanel.Controls.Add(Me.Label1, 1, 0)
        Me.ChargeEventRecordRangePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ChargeEventRecordRangePanel.Location = New System.Drawing.Point(3, 3)
        Me.ChargeEventRecordRangePanel.Name = "ChargeEventRecordRangePanel"
        Me.ChargeEventRecordRangePanel.RowCount = 1
        Me.ChargeEventRecordRangePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.ChargeEventRecordRangePanel.Size = New System.Drawing.Size(1158, 24)
        Me.ChargeEventRecordRangePanel.TabIndex = 1
        '
        'lbChargeRecordNum
        '
        Me.lbChargeRecordNum.AutoSize = True
        Me.lbChargeRecordNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbChargeRecordNum.Location = New System.Drawing.Point(812, 0)
        Me.lbChargeRecordNum.Name = "lbChargeRecordNum"
        Me.lbChargeRecordNum.Size = New System.Drawing.Size(343, 24)
        Me.lbChargeRecordNum.TabIndex = 3
        Me.lbChargeRecordNum.Text = "of Charge Events"
        Me.lbChargeRecordNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chargeEventFromField
        '
        Me.chargeEventFromField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chargeEventFromField.Location = New System.Drawing.Point(3, 3)
        Me.chargeEventFromField.Name = "chargeEventFromField"
        Me.chargeEventFromField.Size = New System.Drawing.Size(341, 20)
        Me.chargeEventFromField.TabIndex = 0
        '
        'chargeEventToField
        '
        Me.chargeEventToField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.chargeEventToField.Location = New System.Drawing.Point(465, 3)
        Me.chargeEventToField.Name = "chargeEventToField"
        Me.chargeEventToField.Size = New System.Drawing.Size(341, 20)
        Me.chargeEventToField.TabIndex = 1
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(350, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(109, 24)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "to"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SystemEventRecordRangePanel
        '
        Me.SystemEventRecordRangePanel.ColumnCount = 4
        Me.SystemEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.SystemEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.0!))
        Me.SystemEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.SystemEventRecordRangePanel.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 30.0!))
        Me.SystemEventRecordRangePanel.Controls.Add(Me.systemEventToField, 2, 0)
        Me.SystemEventRecordRangePanel.Controls.Add(Me.Label2, 1, 0)
        Me.SystemEventRecordRangePanel.Controls.Add(Me.systemEventFromField, 0, 0)
        Me.SystemEventRecordRangePanel.Controls.Add(Me.lbSystemEventNum, 3, 0)
        Me.SystemEventRecordRangePanel.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SystemEventRecordRangePanel.Location = New System.Drawing.Point(3, 382)
        Me.SystemEventRecordRangePanel.Name = "SystemEventRecordRangePanel"
        Me.SystemEventRecordRangePanel.RowCount = 1
        Me.SystemEventRecordRangePanel.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.SystemEventRecordRangePanel.Size = New System.Drawing.Size(1158, 24)
        Me.SystemEventRecordRangePanel.TabIndex = 2
        '
        'systemEventToField
        '
        Me.systemEventToField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.systemEventToField.Location = New System.Drawing.Point(465, 3)
        Me.systemEventToField.Name = "systemEventToField"
        Me.systemEventToField.Size = New System.Drawing.Size(341, 20)
        Me.systemEventToField.TabIndex = 4
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label2.Location = New System.Drawing.Point(350, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(109, 24)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "to"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'systemEventFromField
        '
        Me.systemEventFromField.Dock = System.Windows.Forms.DockStyle.Fill
        Me.systemEventFromField.Location = New System.Drawing.Point(3, 3)
        Me.systemEventFromField.Name = "systemEventFromField"
        Me.systemEventFromField.Size = New System.Drawing.Size(341, 20)
        Me.systemEventFromField.TabIndex = 1
        '
        'lbSystemEventNum
        '
        Me.lbSystemEventNum.AutoSize = True
        Me.lbSystemEventNum.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbSystemEventNum.Location = New System.Drawing.Point(812, 0)
        Me.lbSystemEventNum.Name = "lbSystemEventNum"
        Me.lbSystemEventNum.Size = New System.Drawing.Size(343, 24)
        Me.lbSystemEventNum.TabIndex = 5
        Me.lbSystemEventNum.Text = "of System Events"
        Me.lbSystemEventNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cbSeparate
        '
        Me.cbSeparate.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.cbSeparate.AutoSize = True
        Me.cbSeparate.Location = New System.Drawing.Point(3, 609)
        Me.cbSeparate.Name = "cbSeparate"
        Me.cbSeparate.Size = New System.Drawing.Size(264, 17)
        Me.cbSeparate.TabIndex = 77
        Me.cbSeparate.Text = "&Display Charge/System Events Separately"
        Me.cbSeparate.UseVisualStyleBackColor = True
        '
        'tpActiveCharge
        '
        Me.tpActiveCharge.BackColor = System.Drawing.Color.Black
        Me.tpActiveCharge.Controls.Add(Me.TableLayoutPanel3)
        Me.tpActiveCharge.Location = New System.Drawing.Point(4, 22)
        Me.tpActiveCharge.Name = "tpActiveCharge"
        Me.tpActiveCharge.Padding = New System.Windows.Forms.Padding(3)
        Me.tpActiveCharge.Size = New System.Drawing.Size(1176, 639)
        Me.tpActiveCharge.TabIndex = 1
        Me.tpActiveCharge.Text = "Active Charge"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.ActiveChargeChargeTabContain, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.gbChgStatus, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.lblViewWarning, 0, 1)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 3
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 167.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 12.3506!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 87.6494!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(1170, 633)
        Me.TableLayoutPanel3.TabIndex = 5
        '
        'ActiveChargeChargeTabContain
        '
        Me.ActiveChargeChargeTabContain.Controls.Add(Me.ActiveChargeTextTab)
        Me.ActiveChargeChargeTabContain.Controls.Add(Me.ActiveChargeGraphTab)
        Me.ActiveChargeChargeTabContain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ActiveChargeChargeTabContain.DrawMode = System.Windows.Forms.TabDrawMode.OwnerDrawFixed
        Me.ActiveChargeChargeTabContain.Location = New System.Drawing.Point(3, 227)
        Me.ActiveChargeChargeTabContain.Name = "ActiveChargeChargeTabContain"
        Me.ActiveChargeChargeTabContain.SelectedIndex = 0
        Me.ActiveChargeChargeTabContain.Size = New System.Drawing.Size(1164, 403)
        Me.ActiveChargeChargeTabContain.TabIndex = 5
        '
        'ActiveChargeTextTab
        '
        Me.ActiveChargeTextTab.BackColor = System.Drawing.Color.Black
        Me.ActiveChargeTextTab.Controls.Add(Me.SplitContainer4)
        Me.ActiveChargeTextTab.Location = New System.Drawing.Point(4, 22)
        Me.ActiveChargeTextTab.Name = "ActiveChargeTextTab"
        Me.ActiveChargeTextTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ActiveChargeTextTab.Size = New System.Drawing.Size(1156, 377)
        Me.ActiveChargeTextTab.TabIndex = 0
        Me.ActiveChargeTextTab.Text = "Active Charge"
        '
        'SplitContainer4
        '
        Me.SplitContainer4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer4.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer4.Name = "SplitContainer4"
        Me.SplitContainer4.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer4.Panel1
        '
        Me.SplitContainer4.Panel1.Controls.Add(Me.TableLayoutPanel10)
        '
        'SplitContainer4.Panel2
        '
        Me.SplitContainer4.Panel2.Controls.Add(Me.lblTotAmpHours)
        Me.SplitContainer4.Size = New System.Drawing.Size(1150, 371)
        Me.SplitContainer4.SplitterDistance = 213
        Me.SplitContainer4.TabIndex = 11
        '
        'TableLayoutPanel10
        '
        Me.TableLayoutPanel10.ColumnCount = 2
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.86226!))
        Me.TableLayoutPanel10.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.13774!))
        Me.TableLayoutPanel10.Controls.Add(Me.lblChargeDuration, 0, 0)
        Me.TableLayoutPanel10.Controls.Add(Me.lblVoltageRef, 0, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.lblTerminate, 0, 5)
        Me.TableLayoutPanel10.Controls.Add(Me.lblCurrentRef, 1, 1)
        Me.TableLayoutPanel10.Controls.Add(Me.lblAmpHours, 0, 4)
        Me.TableLayoutPanel10.Controls.Add(Me.lblVoltageBattFilt, 0, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.lblBattTempC, 1, 3)
        Me.TableLayoutPanel10.Controls.Add(Me.lblCurrentBattFilt, 1, 2)
        Me.TableLayoutPanel10.Controls.Add(Me.lblInternalTemp, 0, 3)
        Me.TableLayoutPanel10.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel10.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel10.Name = "TableLayoutPanel10"
        Me.TableLayoutPanel10.RowCount = 6
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel10.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel10.Size = New System.Drawing.Size(1150, 213)
        Me.TableLayoutPanel10.TabIndex = MAX_CHARGER_SLOTS
        '
        'lblChargeDuration
        '
        Me.lblChargeDuration.AutoSize = True
        Me.lblChargeDuration.Location = New System.Drawing.Point(3, 0)
        Me.lblChargeDuration.Name = "lblChargeDuration"
        Me.lblChargeDuration.Size = New System.Drawing.Size(127, 13)
        Me.lblChargeDuration.TabIndex = 0
        Me.lblChargeDuration.Text = "Charge Duration field"
        '
        'lblVoltageRef
        '
        Me.lblVoltageRef.AutoSize = True
        Me.lblVoltageRef.Location = New System.Drawing.Point(3, 35)
        Me.lblVoltageRef.Name = "lblVoltageRef"
        Me.lblVoltageRef.Size = New System.Drawing.Size(105, 13)
        Me.lblVoltageRef.TabIndex = 1
        Me.lblVoltageRef.Text = "DC Volt Ref Field"
        '
        'lblTerminate
        '
        Me.lblTerminate.AutoSize = True
        Me.lblTerminate.Location = New System.Drawing.Point(3, 175)
        Me.lblTerminate.Name = "lblTerminate"
        Me.lblTerminate.Size = New System.Drawing.Size(151, 13)
        Me.lblTerminate.TabIndex = 9
        Me.lblTerminate.Text = "Termination Reason Field"
        '
        'lblCurrentRef
        '
        Me.lblCurrentRef.AutoSize = True
        Me.lblCurrentRef.Location = New System.Drawing.Point(576, 35)
        Me.lblCurrentRef.Name = "lblCurrentRef"
        Me.lblCurrentRef.Size = New System.Drawing.Size(102, 13)
        Me.lblCurrentRef.TabIndex = 2
        Me.lblCurrentRef.Text = "DC Cur Ref Field"
        '
        'lblAmpHours
        '
        Me.lblAmpHours.AutoSize = True
        Me.lblAmpHours.Location = New System.Drawing.Point(3, 140)
        Me.lblAmpHours.Name = "lblAmpHours"
        Me.lblAmpHours.Size = New System.Drawing.Size(96, 13)
        Me.lblAmpHours.TabIndex = 7
        Me.lblAmpHours.Text = "Amp-Hours field"
        '
        'lblVoltageBattFilt
        '
        Me.lblVoltageBattFilt.AutoSize = True
        Me.lblVoltageBattFilt.Location = New System.Drawing.Point(3, 70)
        Me.lblVoltageBattFilt.Name = "lblVoltageBattFilt"
        Me.lblVoltageBattFilt.Size = New System.Drawing.Size(125, 13)
        Me.lblVoltageBattFilt.TabIndex = 3
        Me.lblVoltageBattFilt.Text = "DC Volt BattFilt Field"
        '
        'lblBattTempC
        '
        Me.lblBattTempC.AutoSize = True
        Me.lblBattTempC.Location = New System.Drawing.Point(576, 105)
        Me.lblBattTempC.Name = "lblBattTempC"
        Me.lblBattTempC.Size = New System.Drawing.Size(104, 13)
        Me.lblBattTempC.TabIndex = 6
        Me.lblBattTempC.Text = "Batt TempC Field"
        '
        'lblCurrentBattFilt
        '
        Me.lblCurrentBattFilt.AutoSize = True
        Me.lblCurrentBattFilt.Location = New System.Drawing.Point(576, 70)
        Me.lblCurrentBattFilt.Name = "lblCurrentBattFilt"
        Me.lblCurrentBattFilt.Size = New System.Drawing.Size(122, 13)
        Me.lblCurrentBattFilt.TabIndex = 4
        Me.lblCurrentBattFilt.Text = "DC Cur BattFilt Field"
        '
        'lblInternalTemp
        '
        Me.lblInternalTemp.AutoSize = True
        Me.lblInternalTemp.Location = New System.Drawing.Point(3, 105)
        Me.lblInternalTemp.Name = "lblInternalTemp"
        Me.lblInternalTemp.Size = New System.Drawing.Size(96, 13)
        Me.lblInternalTemp.TabIndex = 5
        Me.lblInternalTemp.Text = "Int TempC Field"
        '
        'lblTotAmpHours
        '
        Me.lblTotAmpHours.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblTotAmpHours.AutoSize = True
        Me.lblTotAmpHours.Font = New System.Drawing.Font("Microsoft Sans Serif", 27.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTotAmpHours.Location = New System.Drawing.Point(380, 0)
        Me.lblTotAmpHours.Name = "lblTotAmpHours"
        Me.lblTotAmpHours.Size = New System.Drawing.Size(367, 42)
        Me.lblTotAmpHours.TabIndex = 8
        Me.lblTotAmpHours.Text = "Tot Amp-Hours field"
        '
        'ActiveChargeGraphTab
        '
        Me.ActiveChargeGraphTab.BackColor = System.Drawing.Color.Black
        Me.ActiveChargeGraphTab.Controls.Add(Me.TableLayoutPanel5)
        Me.ActiveChargeGraphTab.Location = New System.Drawing.Point(4, 22)
        Me.ActiveChargeGraphTab.Name = "ActiveChargeGraphTab"
        Me.ActiveChargeGraphTab.Padding = New System.Windows.Forms.Padding(3)
        Me.ActiveChargeGraphTab.Size = New System.Drawing.Size(1156, 377)
        Me.ActiveChargeGraphTab.TabIndex = 1
        Me.ActiveChargeGraphTab.Text = "Graphs"
        '
        'TableLayoutPanel5
        '
        Me.TableLayoutPanel5.BackColor = System.Drawing.Color.Black
        Me.TableLayoutPanel5.ColumnCount = 2
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Controls.Add(Me.chartAmps, 0, 0)
        Me.TableLayoutPanel5.Controls.Add(Me.chartVolts, 1, 0)
        Me.TableLayoutPanel5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel5.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel5.Name = "TableLayoutPanel5"
        Me.TableLayoutPanel5.RowCount = 1
        Me.TableLayoutPanel5.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel5.Size = New System.Drawing.Size(1150, 371)
        Me.TableLayoutPanel5.TabIndex = 0
        '
        'chartAmps
        '
        ChartArea1.Name = "ChartArea1"
        Me.chartAmps.ChartAreas.Add(ChartArea1)
        Me.chartAmps.Dock = System.Windows.Forms.DockStyle.Fill
        Legend1.Name = "Legend1"
        Me.chartAmps.Legends.Add(Legend1)
        Me.chartAmps.Location = New System.Drawing.Point(3, 3)
        Me.chartAmps.Name = "chartAmps"
        Series1.ChartArea = "ChartArea1"
        Series1.Legend = "Legend1"
        Series1.Name = "Series1"
        Me.chartAmps.Series.Add(Series1)
        Me.chartAmps.Size = New System.Drawing.Size(569, 365)
        Me.chartAmps.TabIndex = 1
        Me.chartAmps.Text = "RunningDisplay1"
        '
        'chartVolts
        '
        ChartArea2.Name = "ChartArea1"
        Me.chartVolts.ChartAreas.Add(ChartArea2)
        Me.chartVolts.Dock = System.Windows.Forms.DockStyle.Fill
        Legend2.Name = "Legend1"
        Me.chartVolts.Legends.Add(Legend2)
        Me.chartVolts.Location = New System.Drawing.Point(578, 3)
        Me.chartVolts.Name = "chartVolts"
        Series2.ChartArea = "ChartArea1"
        Series2.Legend = "Legend1"
        Series2.Name = "Series1"
        Me.chartVolts.Series.Add(Series2)
        Me.chartVolts.Size = New System.Drawing.Size(569, 365)
        Me.chartVolts.TabIndex = 2
        Me.chartVolts.Text = "RunningDisplay1"
        '
        'gbChgStatus
        '
        Me.gbChgStatus.Controls.Add(Me.SplitContainer5)
        Me.gbChgStatus.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbChgStatus.Location = New System.Drawing.Point(3, 3)
        Me.gbChgStatus.Name = "gbChgStatus"
        Me.gbChgStatus.Size = New System.Drawing.Size(1164, 161)
        Me.gbChgStatus.TabIndex = 0
        Me.gbChgStatus.TabStop = False
        Me.gbChgStatus.Text = "Charge State"
        '
        'SplitContainer5
        '
        Me.SplitContainer5.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer5.Location = New System.Drawing.Point(3, 16)
        Me.SplitContainer5.Name = "SplitContainer5"
        '
        'SplitContainer5.Panel1
        '
        Me.SplitContainer5.Panel1.Controls.Add(Me.SplitContainer6)
        '
        'SplitContainer5.Panel2
        '
        Me.SplitContainer5.Panel2.Controls.Add(Me.gbFaults)
        Me.SplitContainer5.Size = New System.Drawing.Size(1158, 142)
        Me.SplitContainer5.SplitterDistance = 890
        Me.SplitContainer5.TabIndex = 9
        '
        'SplitContainer6
        '
        Me.SplitContainer6.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer6.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer6.Name = "SplitContainer6"
        '
        'SplitContainer6.Panel1
        '
        Me.SplitContainer6.Panel1.Controls.Add(Me.TableLayoutPanel11)
        '
        'SplitContainer6.Panel2
        '
        Me.SplitContainer6.Panel2.Controls.Add(Me.SplitContainer7)
        Me.SplitContainer6.Size = New System.Drawing.Size(890, 142)
        Me.SplitContainer6.SplitterDistance = 495
        Me.SplitContainer6.TabIndex = 0
        '
        'TableLayoutPanel11
        '
        Me.TableLayoutPanel11.ColumnCount = 1
        Me.TableLayoutPanel11.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel11.Controls.Add(Me.lblChargeState, 0, 0)
        Me.TableLayoutPanel11.Controls.Add(Me.lblChargeStatus, 0, 3)
        Me.TableLayoutPanel11.Controls.Add(Me.lblEventID, 0, 1)
        Me.TableLayoutPanel11.Controls.Add(Me.lblAlgState, 0, 2)
        Me.TableLayoutPanel11.Controls.Add(Me.lblStackRemaining, 0, 4)
        Me.TableLayoutPanel11.Controls.Add(Me.lblHardwareVer, 0, 5)
        Me.TableLayoutPanel11.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel11.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel11.Name = "TableLayoutPanel11"
        Me.TableLayoutPanel11.RowCount = 6
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel11.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 16.66667!))
        Me.TableLayoutPanel11.Size = New System.Drawing.Size(495, 142)
        Me.TableLayoutPanel11.TabIndex = 1
        '
        'lblChargeState
        '
        Me.lblChargeState.AutoSize = True
        Me.lblChargeState.Location = New System.Drawing.Point(3, 0)
        Me.lblChargeState.Name = "lblChargeState"
        Me.lblChargeState.Size = New System.Drawing.Size(112, 13)
        Me.lblChargeState.TabIndex = 0
        Me.lblChargeState.Text = "Charge State Field"
        '
        'lblChargeStatus
        '
        Me.lblChargeStatus.AutoSize = True
        Me.lblChargeStatus.Location = New System.Drawing.Point(3, 69)
        Me.lblChargeStatus.Name = "lblChargeStatus"
        Me.lblChargeStatus.Size = New System.Drawing.Size(118, 13)
        Me.lblChargeStatus.TabIndex = 3
        Me.lblChargeStatus.Text = "Charge Status Field"
        '
        'lblEventID
        '
        Me.lblEventID.AutoSize = True
        Me.lblEventID.Location = New System.Drawing.Point(3, 23)
        Me.lblEventID.Name = "lblEventID"
        Me.lblEventID.Size = New System.Drawing.Size(88, 13)
        Me.lblEventID.TabIndex = 1
        Me.lblEventID.Text = "Event ID Field"
        '
        'lblAlgState
        '
        Me.lblAlgState.AutoSize = True
        Me.lblAlgState.Location = New System.Drawing.Point(3, 46)
        Me.lblAlgState.Name = "lblAlgState"
        Me.lblAlgState.Size = New System.Drawing.Size(90, 13)
        Me.lblAlgState.TabIndex = 2
        Me.lblAlgState.Text = "Alg State Field"
        '
        'lblStackRemaining
        '
        Me.lblStackRemaining.AutoSize = True
        Me.lblStackRemaining.Location = New System.Drawing.Point(3, 92)
        Me.lblStackRemaining.Name = "lblStackRemaining"
        Me.lblStackRemaining.Size = New System.Drawing.Size(143, 13)
        Me.lblStackRemaining.TabIndex = 4
        Me.lblStackRemaining.Text = "Stack Space Remaining"
        '
        'lblHardwareVer
        '
        Me.lblHardwareVer.AutoSize = True
        Me.lblHardwareVer.Location = New System.Drawing.Point(3, 115)
        Me.lblHardwareVer.Name = "lblHardwareVer"
        Me.lblHardwareVer.Size = New System.Drawing.Size(82, 13)
        Me.lblHardwareVer.TabIndex = 5
        Me.lblHardwareVer.Text = "HW Ver Here"
        '
        'SplitContainer7
        '
        Me.SplitContainer7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer7.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer7.Name = "SplitContainer7"
        Me.SplitContainer7.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer7.Panel1
        '
        Me.SplitContainer7.Panel1.Controls.Add(Me.lblChargeExcep)
        '
        'SplitContainer7.Panel2
        '
        Me.SplitContainer7.Panel2.Controls.Add(Me.lblDebugInfo)
        Me.SplitContainer7.Size = New System.Drawing.Size(391, 142)
        Me.SplitContainer7.SplitterDistance = 61
        Me.SplitContainer7.TabIndex = 0
        '
        'lblChargeExcep
        '
        Me.lblChargeExcep.AutoSize = True
        Me.lblChargeExcep.Location = New System.Drawing.Point(-3, 0)
        Me.lblChargeExcep.Name = "lblChargeExcep"
        Me.lblChargeExcep.Size = New System.Drawing.Size(144, 13)
        Me.lblChargeExcep.TabIndex = 6
        Me.lblChargeExcep.Text = "Charge Exceptions Field"
        '
        'lblDebugInfo
        '
        Me.lblDebugInfo.AutoSize = True
        Me.lblDebugInfo.Location = New System.Drawing.Point(-3, 0)
        Me.lblDebugInfo.Name = "lblDebugInfo"
        Me.lblDebugInfo.Size = New System.Drawing.Size(99, 13)
        Me.lblDebugInfo.TabIndex = 7
        Me.lblDebugInfo.Text = "Debug Info here"
        '
        'gbFaults
        '
        Me.gbFaults.Controls.Add(Me.lblFaultCode)
        Me.gbFaults.Dock = System.Windows.Forms.DockStyle.Fill
        Me.gbFaults.Location = New System.Drawing.Point(0, 0)
        Me.gbFaults.Name = "gbFaults"
        Me.gbFaults.Size = New System.Drawing.Size(264, 142)
        Me.gbFaults.TabIndex = 8
        Me.gbFaults.TabStop = False
        '
        'lblFaultCode
        '
        Me.lblFaultCode.AutoSize = True
        Me.lblFaultCode.Location = New System.Drawing.Point(16, 16)
        Me.lblFaultCode.Name = "lblFaultCode"
        Me.lblFaultCode.Size = New System.Drawing.Size(99, 13)
        Me.lblFaultCode.TabIndex = 0
        Me.lblFaultCode.Text = "Fault Code Field"
        '
        'lblViewWarning
        '
        Me.lblViewWarning.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.lblViewWarning.AutoSize = True
        Me.lblViewWarning.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblViewWarning.Location = New System.Drawing.Point(296, 167)
        Me.lblViewWarning.Name = "lblViewWarning"
        Me.lblViewWarning.Size = New System.Drawing.Size(577, 20)
        Me.lblViewWarning.TabIndex = 4
        Me.lblViewWarning.Text = "The Active Charge page is blank because there is no charger detected."
        '
        'tpProgEvents
        '
        Me.tpProgEvents.BackColor = System.Drawing.Color.Black
        Me.tpProgEvents.Controls.Add(Me.gridProgView)
        Me.tpProgEvents.Location = New System.Drawing.Point(4, 22)
        Me.tpProgEvents.Name = "tpProgEvents"
        Me.tpProgEvents.Size = New System.Drawing.Size(1176, 639)
        Me.tpProgEvents.TabIndex = 3
        Me.tpProgEvents.Text = "Program Events"
        '
        'gridProgView
        '
        Me.gridProgView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridProgView.Location = New System.Drawing.Point(21, 21)
        Me.gridProgView.Name = "gridProgView"
        Me.gridProgView.Size = New System.Drawing.Size(667, 351)
        Me.gridProgView.TabIndex = 0
        '
        'TableLayoutPanel8
        '
        Me.TableLayoutPanel8.ColumnCount = 2
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 132.0!))
        Me.TableLayoutPanel8.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Controls.Add(Me.picLogo2, 0, 0)
        Me.TableLayoutPanel8.Controls.Add(Me.TableLayoutPanel9, 1, 0)
        Me.TableLayoutPanel8.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel8.Location = New System.Drawing.Point(0, 665)
        Me.TableLayoutPanel8.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel8.Name = "TableLayoutPanel8"
        Me.TableLayoutPanel8.RowCount = 1
        Me.TableLayoutPanel8.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel8.Size = New System.Drawing.Size(1184, 123)
        Me.TableLayoutPanel8.TabIndex = 78
        '
        'picLogo2
        '
        Me.picLogo2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picLogo2.ErrorImage = My.Resources.Resources.Q_logo_yellow1
        Me.picLogo2.Image = My.Resources.Resources.Q_logo_yellow1
        Me.picLogo2.InitialImage = My.Resources.Resources.Q_logo_yellow1
        Me.picLogo2.Location = New System.Drawing.Point(0, 0)
        Me.picLogo2.Margin = New System.Windows.Forms.Padding(0)
        Me.picLogo2.Name = "picLogo2"
        Me.picLogo2.Size = New System.Drawing.Size(132, 123)
        Me.picLogo2.TabIndex = 2
        Me.picLogo2.TabStop = False
        '
        'TableLayoutPanel9
        '
        Me.TableLayoutPanel9.ColumnCount = 1
        Me.TableLayoutPanel9.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel13, 0, 0)
        Me.TableLayoutPanel9.Controls.Add(Me.TableLayoutPanel14, 0, 1)
        Me.TableLayoutPanel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel9.Location = New System.Drawing.Point(132, 0)
        Me.TableLayoutPanel9.Margin = New System.Windows.Forms.Padding(0)
        Me.TableLayoutPanel9.Name = "TableLayoutPanel9"
        Me.TableLayoutPanel9.RowCount = 2
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 30.0813!))
        Me.TableLayoutPanel9.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 69.9187!))
        Me.TableLayoutPanel9.Size = New System.Drawing.Size(1052, 123)
        Me.TableLayoutPanel9.TabIndex = 3
        '
        'TableLayoutPanel13
        '
        Me.TableLayoutPanel13.ColumnCount = 2
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 106.0!))
        Me.TableLayoutPanel13.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel13.Controls.Add(Me.barProgress, 0, 0)
        Me.TableLayoutPanel13.Controls.Add(Me.lblProgramming, 0, 0)
        Me.TableLayoutPanel13.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel13.Location = New System.Drawing.Point(0, 5)
        Me.TableLayoutPanel13.Margin = New System.Windows.Forms.Padding(0, 5, 3, 0)
        Me.TableLayoutPanel13.Name = "TableLayoutPanel13"
        Me.TableLayoutPanel13.RowCount = 1
        Me.TableLayoutPanel13.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel13.Size = New System.Drawing.Size(1049, 31)
        Me.TableLayoutPanel13.TabIndex = 0
        '
        'barProgress
        '
        Me.barProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.barProgress.Location = New System.Drawing.Point(109, 3)
        Me.barProgress.Name = "barProgress"
        Me.barProgress.Size = New System.Drawing.Size(937, 25)
        Me.barProgress.TabIndex = 85
        '
        'lblProgramming
        '
        Me.lblProgramming.Anchor = CType((System.Windows.Forms.AnchorStyles.Left Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblProgramming.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.lblProgramming.Location = New System.Drawing.Point(MAX_CHARGER_SLOTS, 3)
        Me.lblProgramming.Margin = New System.Windows.Forms.Padding(MAX_CHARGER_SLOTS, 3, 3, 3)
        Me.lblProgramming.Name = "lblProgramming"
        Me.lblProgramming.Size = New System.Drawing.Size(93, 25)
        Me.lblProgramming.TabIndex = 83
        Me.lblProgramming.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TableLayoutPanel14
        '
        Me.TableLayoutPanel14.ColumnCount = 2
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 84.11053!))
        Me.TableLayoutPanel14.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 15.88946!))
        Me.TableLayoutPanel14.Controls.Add(Me.pictBoxDownload, 1, 0)
        Me.TableLayoutPanel14.Controls.Add(Me.TableLayoutPanel15, 0, 0)
        Me.TableLayoutPanel14.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel14.Location = New System.Drawing.Point(3, 39)
        Me.TableLayoutPanel14.Name = "TableLayoutPanel14"
        Me.TableLayoutPanel14.RowCount = 1
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel14.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 81.0!))
        Me.TableLayoutPanel14.Size = New System.Drawing.Size(1046, 81)
        Me.TableLayoutPanel14.TabIndex = 1
        '
        'pictBoxDownload
        '
        Me.pictBoxDownload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pictBoxDownload.ErrorImage = My.Resources.Resources.Communication_error_01
        Me.pictBoxDownload.Image = My.Resources.Resources.Communication_error_011
        Me.pictBoxDownload.InitialImage = My.Resources.Resources.Communication_error_01
        Me.pictBoxDownload.Location = New System.Drawing.Point(953, 0)
        Me.pictBoxDownload.Margin = New System.Windows.Forms.Padding(0)
        Me.pictBoxDownload.Name = "pictBoxDownload"
        Me.pictBoxDownload.Size = New System.Drawing.Size(93, 81)
        Me.pictBoxDownload.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.pictBoxDownload.TabIndex = 3
        Me.pictBoxDownload.TabStop = False
        '
        'TableLayoutPanel15
        '
        Me.TableLayoutPanel15.ColumnCount = 1
        Me.TableLayoutPanel15.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel15.Controls.Add(Me.lbDownInfo, 0, 1)
        Me.TableLayoutPanel15.Controls.Add(Me.lbDownload, 0, 0)
        Me.TableLayoutPanel15.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel15.Location = New System.Drawing.Point(3, 3)
        Me.TableLayoutPanel15.Name = "TableLayoutPanel15"
        Me.TableLayoutPanel15.RowCount = 2
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel15.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel15.Size = New System.Drawing.Size(873, 75)
        Me.TableLayoutPanel15.TabIndex = 4
        '
        'lbDownInfo
        '
        Me.lbDownInfo.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbDownInfo.AutoSize = True
        Me.lbDownInfo.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.lbDownInfo.Location = New System.Drawing.Point(0, 46)
        Me.lbDownInfo.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lbDownInfo.Name = "lbDownInfo"
        Me.lbDownInfo.Size = New System.Drawing.Size(144, 20)
        Me.lbDownInfo.TabIndex = 12
        Me.lbDownInfo.Text = "Instructional text"
        '
        'lbDownload
        '
        Me.lbDownload.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbDownload.AutoSize = True
        Me.lbDownload.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbDownload.Location = New System.Drawing.Point(0, 8)
        Me.lbDownload.Margin = New System.Windows.Forms.Padding(0, 0, 3, 0)
        Me.lbDownload.Name = "lbDownload"
        Me.lbDownload.Size = New System.Drawing.Size(150, 20)
        Me.lbDownload.TabIndex = 13
        Me.lbDownload.Text = "Informational text"
        '
        'lblFolder
        '
        Me.lblFolder.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.lblFolder.Location = New System.Drawing.Point(3, 19)
        Me.lblFolder.Margin = New System.Windows.Forms.Padding(3, 3, 3, 0)
        Me.lblFolder.Name = "lblFolder"
        Me.lblFolder.Size = New System.Drawing.Size(59, 18)
        Me.lblFolder.TabIndex = 65
        Me.lblFolder.Text = "Folder:"
        '
        'timerDBStatus
        '
        Me.timerDBStatus.Interval = 5000
        '
        'gridAllView
        '
        Me.gridAllView.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.gridAllView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.gridAllView.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.gridAllView.Location = New System.Drawing.Point(280, 72)
        Me.gridAllView.Name = "gridAllView"
        Me.gridAllView.ReadOnly = True
        Me.gridAllView.Size = New System.Drawing.Size(133, 90)
        Me.gridAllView.TabIndex = 0
        '
        'MainDialog
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(6, 13)
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(1184, 812)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.MinimumSize = New System.Drawing.Size(475, 500)
        Me.Name = "MainDialog"
        Me.hlpPopUp.SetShowHelp(Me, True)
        Me.Text = "QuiQ Programmer CT"
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.tabContain.ResumeLayout(False)
        Me.tpChargeStatus.ResumeLayout(False)
        Me.tpChargeStatus.PerformLayout()
        Me.ChargeStatusSplitContainer.Panel1.ResumeLayout(False)
        Me.ChargeStatusSplitContainer.Panel2.ResumeLayout(False)
        Me.ChargeStatusSplitContainer.Panel2.PerformLayout()
        CType(Me.ChargeStatusSplitContainer, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChargeStatusSplitContainer.ResumeLayout(False)
        Me.TableLayoutPanel4.ResumeLayout(False)
        Me.TableLayoutPanel4.PerformLayout()
        Me.ProgrammingTableContainer.ResumeLayout(False)
        Me.grpComputer.ResumeLayout(False)
        Me.ComputerSideContainer.ResumeLayout(False)
        Me.ComputerSideContainer.PerformLayout()
        Me.grpCharger.ResumeLayout(False)
        Me.grpCharger.PerformLayout()
        Me.ChargerSideContainer.ResumeLayout(False)
        Me.ChargerSideContainer.PerformLayout()
        CType(Me.picLeftDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeftUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRightDown, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRightUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        CType(Me.picTorvaNo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.Panel2.PerformLayout()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.picRight, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.PerformLayout()
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.Panel2.PerformLayout()
        CType(Me.SplitContainer2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer2.ResumeLayout(False)
        CType(Me.picUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.Panel1.ResumeLayout(False)
        Me.SplitContainer3.Panel2.ResumeLayout(False)
        Me.SplitContainer3.Panel2.PerformLayout()
        CType(Me.SplitContainer3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer3.ResumeLayout(False)
        CType(Me.picLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUpDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picLeftDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRightDisabled, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUpUp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picUpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.tpChargeEventsUser.ResumeLayout(False)
        Me.tpChargeEventsUser.PerformLayout()
        Me.tpChargeEvents.ResumeLayout(False)
        Me.ChargeEventDatabaseSplitPanel.ResumeLayout(False)
        Me.ChargeEventDatabaseSplitPanel.PerformLayout()
        Me.SplittViewLayoutPanel.ResumeLayout(False)
        CType(Me.gridChargeView, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.gridSystemView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ChargeEventRecordRangePanel.ResumeLayout(False)
        Me.ChargeEventRecordRangePanel.PerformLayout()
        Me.SystemEventRecordRangePanel.ResumeLayout(False)
        Me.SystemEventRecordRangePanel.PerformLayout()
        Me.tpActiveCharge.ResumeLayout(False)
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ActiveChargeChargeTabContain.ResumeLayout(False)
        Me.ActiveChargeTextTab.ResumeLayout(False)
        Me.SplitContainer4.Panel1.ResumeLayout(False)
        Me.SplitContainer4.Panel2.ResumeLayout(False)
        Me.SplitContainer4.Panel2.PerformLayout()
        CType(Me.SplitContainer4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer4.ResumeLayout(False)
        Me.TableLayoutPanel10.ResumeLayout(False)
        Me.TableLayoutPanel10.PerformLayout()
        Me.ActiveChargeGraphTab.ResumeLayout(False)
        Me.TableLayoutPanel5.ResumeLayout(False)
        CType(Me.chartAmps, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.chartVolts, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbChgStatus.ResumeLayout(False)
        Me.SplitContainer5.Panel1.ResumeLayout(False)
        Me.SplitContainer5.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer5.ResumeLayout(False)
        Me.SplitContainer6.Panel1.ResumeLayout(False)
        Me.SplitContainer6.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer6, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer6.ResumeLayout(False)
        Me.TableLayoutPanel11.ResumeLayout(False)
        Me.TableLayoutPanel11.PerformLayout()
        Me.SplitContainer7.Panel1.ResumeLayout(False)
        Me.SplitContainer7.Panel1.PerformLayout()
        Me.SplitContainer7.Panel2.ResumeLayout(False)
        Me.SplitContainer7.Panel2.PerformLayout()
        CType(Me.SplitContainer7, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer7.ResumeLayout(False)
        Me.gbFaults.ResumeLayout(False)
        Me.gbFaults.PerformLayout()
        Me.tpProgEvents.ResumeLayout(False)
        CType(Me.gridProgView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel8.ResumeLayout(False)
        CType(Me.picLogo2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel9.ResumeLayout(False)
        Me.TableLayoutPanel13.ResumeLayout(False)
        Me.TableLayoutPanel14.ResumeLayout(False)
        CType(Me.pictBoxDownload, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel15.ResumeLayout(False)
        Me.TableLayoutPanel15.PerformLayout()
        CType(Me.gridAllView, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub


#End Region

End Class
