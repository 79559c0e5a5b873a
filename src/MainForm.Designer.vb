<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.comPortStripDropDownButton = New System.Windows.Forms.ToolStripDropDownButton
        Me.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.logToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel
        Me.lCommLED = New System.Windows.Forms.ToolStripStatusLabel
        Me.tmrLookForPortChanges = New System.Windows.Forms.Timer(Me.components)
        Me.contextMenuStripTable = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.insertToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.deleteToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.dsIgnition = New System.Data.DataSet
        Me.dataTableAdvance = New System.Data.DataTable
        Me.dataColumn1 = New System.Data.DataColumn
        Me.dataColumn2 = New System.Data.DataColumn
        Me.dataColumn3 = New System.Data.DataColumn
        Me.RPM = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.threadLogger = New System.ComponentModel.BackgroundWorker
        Me.ofDialogTable = New System.Windows.Forms.OpenFileDialog
        Me.sfDialogTable = New System.Windows.Forms.SaveFileDialog
        Me.menuMain = New System.Windows.Forms.MenuStrip
        Me.fileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.settingsTtoolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.exitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.curveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.clearToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.loadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.saveToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.downloadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.uploadToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.monitorToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.showAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.hideAllToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.tileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.cascadeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator
        Me.rpmToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.angleToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.curvesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.helpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.contentsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.aboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.panel12 = New System.Windows.Forms.Panel
        Me.panel2 = New System.Windows.Forms.Panel
        Me.panel10 = New System.Windows.Forms.Panel
        Me.groupBox2 = New System.Windows.Forms.GroupBox
        Me.zgCurve = New ZedGraph.ZedGraphControl
        Me.panel1 = New System.Windows.Forms.Panel
        Me.groupBox4 = New System.Windows.Forms.GroupBox
        Me.panel8 = New System.Windows.Forms.Panel
        Me.dgAdvanceTable = New System.Windows.Forms.DataGridView
        Me.rPMDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.laptimeDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.angleDataGridViewTextBoxColumn = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.tmrProgramModeCheck = New System.Windows.Forms.Timer(Me.components)
        Me.tmrClearStatusLable = New System.Windows.Forms.Timer(Me.components)
        Me.StatusStrip.SuspendLayout()
        Me.contextMenuStripTable.SuspendLayout()
        CType(Me.dsIgnition, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dataTableAdvance, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.menuMain.SuspendLayout()
        Me.panel12.SuspendLayout()
        Me.panel2.SuspendLayout()
        Me.panel10.SuspendLayout()
        Me.groupBox2.SuspendLayout()
        Me.panel1.SuspendLayout()
        Me.groupBox4.SuspendLayout()
        Me.panel8.SuspendLayout()
        CType(Me.dgAdvanceTable, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.comPortStripDropDownButton, Me.ToolStripStatusLabel, Me.logToolStripStatusLabel, Me.lCommLED})
        resources.ApplyResources(Me.StatusStrip, "StatusStrip")
        Me.StatusStrip.Name = "StatusStrip"
        '
        'comPortStripDropDownButton
        '
        Me.comPortStripDropDownButton.BackColor = System.Drawing.Color.Transparent
        Me.comPortStripDropDownButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.comPortStripDropDownButton.ForeColor = System.Drawing.Color.Red
        resources.ApplyResources(Me.comPortStripDropDownButton, "comPortStripDropDownButton")
        Me.comPortStripDropDownButton.Name = "comPortStripDropDownButton"
        '
        'ToolStripStatusLabel
        '
        Me.ToolStripStatusLabel.BackColor = System.Drawing.Color.Transparent
        resources.ApplyResources(Me.ToolStripStatusLabel, "ToolStripStatusLabel")
        Me.ToolStripStatusLabel.Name = "ToolStripStatusLabel"
        '
        'logToolStripStatusLabel
        '
        Me.logToolStripStatusLabel.BackColor = System.Drawing.Color.Transparent
        Me.logToolStripStatusLabel.Margin = New System.Windows.Forms.Padding(50, 3, 0, 2)
        Me.logToolStripStatusLabel.Name = "logToolStripStatusLabel"
        resources.ApplyResources(Me.logToolStripStatusLabel, "logToolStripStatusLabel")
        Me.logToolStripStatusLabel.Spring = True
        AddHandler Me.logToolStripStatusLabel.TextChanged, New System.EventHandler(AddressOf Me.OnStatusLabelTextChanged)
        '
        'lCommLED
        '
        Me.lCommLED.AutoToolTip = True
        Me.lCommLED.BackColor = System.Drawing.SystemColors.Control
        Me.lCommLED.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lCommLED.BorderStyle = System.Windows.Forms.Border3DStyle.Bump
        Me.lCommLED.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.lCommLED.Name = "lCommLED"
        resources.ApplyResources(Me.lCommLED, "lCommLED")
        '
        'tmrLookForPortChanges
        '
        Me.tmrLookForPortChanges.Interval = 1000
        AddHandler Me.tmrLookForPortChanges.Tick, New System.EventHandler(AddressOf Me.tmrLookForPortChanges_Tick)
        '
        'contextMenuStripTable
        '
        Me.contextMenuStripTable.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.insertToolStripMenuItem, Me.deleteToolStripMenuItem})
        Me.contextMenuStripTable.Name = "contextMenuStripTable"
        resources.ApplyResources(Me.contextMenuStripTable, "contextMenuStripTable")
        '
        'insertToolStripMenuItem
        '
        Me.insertToolStripMenuItem.Name = "insertToolStripMenuItem"
        resources.ApplyResources(Me.insertToolStripMenuItem, "insertToolStripMenuItem")
        AddHandler Me.insertToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.insertToolStripMenuItem_Click)
        '
        'deleteToolStripMenuItem
        '
        Me.deleteToolStripMenuItem.Name = "deleteToolStripMenuItem"
        resources.ApplyResources(Me.deleteToolStripMenuItem, "deleteToolStripMenuItem")
        AddHandler Me.deleteToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.toolStripMenuItemDelete_Click)
        '
        'dsIgnition
        '
        Me.dsIgnition.CaseSensitive = True
        Me.dsIgnition.DataSetName = "AdvanceTable"
        Me.dsIgnition.Locale = New System.Globalization.CultureInfo("en-US")
        Me.dsIgnition.Tables.AddRange(New System.Data.DataTable() {Me.dataTableAdvance})
        '
        'dataTableAdvance
        '
        Me.dataTableAdvance.Columns.AddRange(New System.Data.DataColumn() {Me.dataColumn1, Me.dataColumn2, Me.dataColumn3})
        Me.dataTableAdvance.Constraints.AddRange(New System.Data.Constraint() {New System.Data.UniqueConstraint("Constraint1", New String() {"RPM"}, True)})
        Me.dataTableAdvance.Locale = New System.Globalization.CultureInfo("")
        Me.dataTableAdvance.MinimumCapacity = 10
        Me.dataTableAdvance.PrimaryKey = New System.Data.DataColumn() {Me.dataColumn1}
        Me.dataTableAdvance.TableName = "Advance"
        '
        'dataColumn1
        '
        Me.dataColumn1.AllowDBNull = False
        Me.dataColumn1.Caption = "RPM"
        Me.dataColumn1.ColumnName = "RPM"
        Me.dataColumn1.DataType = GetType(Integer)
        '
        'dataColumn2
        '
        Me.dataColumn2.AllowDBNull = False
        Me.dataColumn2.Caption = "Laptime (µsec)"
        Me.dataColumn2.ColumnName = "Laptime"
        Me.dataColumn2.DataType = GetType(Integer)
        '
        'dataColumn3
        '
        Me.dataColumn3.Caption = "Angle (º)"
        Me.dataColumn3.ColumnName = "Angle"
        Me.dataColumn3.DataType = GetType(Integer)
        '
        'RPM
        '
        resources.ApplyResources(Me.RPM, "RPM")
        Me.RPM.Name = "RPM"
        Me.RPM.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'threadLogger
        '
        Me.threadLogger.WorkerReportsProgress = True
        Me.threadLogger.WorkerSupportsCancellation = True
        AddHandler Me.threadLogger.DoWork, New System.ComponentModel.DoWorkEventHandler(AddressOf Me.threadLogger_DoWork)
        AddHandler Me.threadLogger.ProgressChanged, New System.ComponentModel.ProgressChangedEventHandler(AddressOf Me.threadLogger_ProgressChanged)
        '
        'ofDialogTable
        '
        Me.ofDialogTable.AddExtension = False
        Me.ofDialogTable.DefaultExt = "xml"
        resources.ApplyResources(Me.ofDialogTable, "ofDialogTable")
        AddHandler Me.ofDialogTable.FileOk, New System.ComponentModel.CancelEventHandler(AddressOf Me.ofDialogTable_FileOk)
        '
        'sfDialogTable
        '
        Me.sfDialogTable.DefaultExt = "xml"
        Me.sfDialogTable.FileName = "advanceTable.xml"
        resources.ApplyResources(Me.sfDialogTable, "sfDialogTable")
        Me.sfDialogTable.SupportMultiDottedExtensions = True
        AddHandler Me.sfDialogTable.FileOk, New System.ComponentModel.CancelEventHandler(AddressOf Me.sfDialogTable_FileOk)
        '
        'menuMain
        '
        Me.menuMain.BackColor = System.Drawing.Color.Transparent
        Me.menuMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.fileToolStripMenuItem, Me.curveToolStripMenuItem, Me.monitorToolStripMenuItem, Me.helpToolStripMenuItem})
        resources.ApplyResources(Me.menuMain, "menuMain")
        Me.menuMain.Name = "menuMain"
        '
        'fileToolStripMenuItem
        '
        Me.fileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.settingsTtoolStripMenuItem, Me.toolStripSeparator2, Me.exitToolStripMenuItem})
        Me.fileToolStripMenuItem.Name = "fileToolStripMenuItem"
        resources.ApplyResources(Me.fileToolStripMenuItem, "fileToolStripMenuItem")
        '
        'settingsTtoolStripMenuItem
        '
        Me.settingsTtoolStripMenuItem.Name = "settingsTtoolStripMenuItem"
        resources.ApplyResources(Me.settingsTtoolStripMenuItem, "settingsTtoolStripMenuItem")
        AddHandler Me.settingsTtoolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OnSettingsClick)
        '
        'toolStripSeparator2
        '
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        resources.ApplyResources(Me.toolStripSeparator2, "toolStripSeparator2")
        '
        'exitToolStripMenuItem
        '
        Me.exitToolStripMenuItem.Name = "exitToolStripMenuItem"
        resources.ApplyResources(Me.exitToolStripMenuItem, "exitToolStripMenuItem")
        AddHandler Me.exitToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OnExitClick)
        '
        'curveToolStripMenuItem
        '
        Me.curveToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.clearToolStripMenuItem, Me.toolStripSeparator3, Me.loadToolStripMenuItem, Me.saveToolStripMenuItem, Me.toolStripSeparator1, Me.downloadToolStripMenuItem, Me.uploadToolStripMenuItem})
        Me.curveToolStripMenuItem.Name = "curveToolStripMenuItem"
        resources.ApplyResources(Me.curveToolStripMenuItem, "curveToolStripMenuItem")
        '
        'clearToolStripMenuItem
        '
        Me.clearToolStripMenuItem.Name = "clearToolStripMenuItem"
        resources.ApplyResources(Me.clearToolStripMenuItem, "clearToolStripMenuItem")
        AddHandler Me.clearToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.bClear_Click)
        '
        'toolStripSeparator3
        '
        Me.toolStripSeparator3.Name = "toolStripSeparator3"
        resources.ApplyResources(Me.toolStripSeparator3, "toolStripSeparator3")
        '
        'loadToolStripMenuItem
        '
        Me.loadToolStripMenuItem.Name = "loadToolStripMenuItem"
        resources.ApplyResources(Me.loadToolStripMenuItem, "loadToolStripMenuItem")
        AddHandler Me.loadToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.button_OpenFile_Click)
        '
        'saveToolStripMenuItem
        '
        Me.saveToolStripMenuItem.Name = "saveToolStripMenuItem"
        resources.ApplyResources(Me.saveToolStripMenuItem, "saveToolStripMenuItem")
        AddHandler Me.saveToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.bSaveTable_Click)
        '
        'toolStripSeparator1
        '
        Me.toolStripSeparator1.Name = "toolStripSeparator1"
        resources.ApplyResources(Me.toolStripSeparator1, "toolStripSeparator1")
        '
        'downloadToolStripMenuItem
        '
        resources.ApplyResources(Me.downloadToolStripMenuItem, "downloadToolStripMenuItem")
        Me.downloadToolStripMenuItem.Name = "downloadToolStripMenuItem"
        AddHandler Me.downloadToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.bDownload_Click)
        '
        'uploadToolStripMenuItem
        '
        resources.ApplyResources(Me.uploadToolStripMenuItem, "uploadToolStripMenuItem")
        Me.uploadToolStripMenuItem.Name = "uploadToolStripMenuItem"
        AddHandler Me.uploadToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.bUpload_Click)
        '
        'monitorToolStripMenuItem
        '
        Me.monitorToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.showAllToolStripMenuItem, Me.hideAllToolStripMenuItem, Me.toolStripMenuItem1, Me.tileToolStripMenuItem, Me.cascadeToolStripMenuItem, Me.toolStripSeparator4, Me.rpmToolStripMenuItem, Me.angleToolStripMenuItem, Me.curvesToolStripMenuItem})
        Me.monitorToolStripMenuItem.Name = "monitorToolStripMenuItem"
        resources.ApplyResources(Me.monitorToolStripMenuItem, "monitorToolStripMenuItem")
        '
        'showAllToolStripMenuItem
        '
        Me.showAllToolStripMenuItem.Name = "showAllToolStripMenuItem"
        resources.ApplyResources(Me.showAllToolStripMenuItem, "showAllToolStripMenuItem")
        AddHandler Me.showAllToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OnShowAllClicked)
        '
        'hideAllToolStripMenuItem
        '
        Me.hideAllToolStripMenuItem.Name = "hideAllToolStripMenuItem"
        resources.ApplyResources(Me.hideAllToolStripMenuItem, "hideAllToolStripMenuItem")
        AddHandler Me.hideAllToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OnHideAllClicked)
        '
        'toolStripMenuItem1
        '
        Me.toolStripMenuItem1.Name = "toolStripMenuItem1"
        resources.ApplyResources(Me.toolStripMenuItem1, "toolStripMenuItem1")
        '
        'tileToolStripMenuItem
        '
        Me.tileToolStripMenuItem.Name = "tileToolStripMenuItem"
        resources.ApplyResources(Me.tileToolStripMenuItem, "tileToolStripMenuItem")
        AddHandler Me.tileToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OnTileAllClick)
        '
        'cascadeToolStripMenuItem
        '
        Me.cascadeToolStripMenuItem.Name = "cascadeToolStripMenuItem"
        resources.ApplyResources(Me.cascadeToolStripMenuItem, "cascadeToolStripMenuItem")
        AddHandler Me.cascadeToolStripMenuItem.Click, New System.EventHandler(AddressOf Me.OnCascadeClick)
        '
        'toolStripSeparator4
        '
        Me.toolStripSeparator4.Name = "toolStripSeparator4"
        resources.ApplyResources(Me.toolStripSeparator4, "toolStripSeparator4")
        '
        'rpmToolStripMenuItem
        '
        Me.rpmToolStripMenuItem.CheckOnClick = True
        Me.rpmToolStripMenuItem.Name = "rpmToolStripMenuItem"
        resources.ApplyResources(Me.rpmToolStripMenuItem, "rpmToolStripMenuItem")
        AddHandler Me.rpmToolStripMenuItem.CheckedChanged, New System.EventHandler(AddressOf Me.OnCheckedChanged)
        '
        'angleToolStripMenuItem
        '
        Me.angleToolStripMenuItem.CheckOnClick = True
        Me.angleToolStripMenuItem.Name = "angleToolStripMenuItem"
        resources.ApplyResources(Me.angleToolStripMenuItem, "angleToolStripMenuItem")
        AddHandler Me.angleToolStripMenuItem.CheckedChanged, New System.EventHandler(AddressOf Me.OnCheckedChanged)
        '
        'curvesToolStripMenuItem
        '
        Me.curvesToolStripMenuItem.CheckOnClick = True
        Me.curvesToolStripMenuItem.Name = "curvesToolStripMenuItem"
        resources.ApplyResources(Me.curvesToolStripMenuItem, "curvesToolStripMenuItem")
        AddHandler Me.curvesToolStripMenuItem.CheckedChanged, New System.EventHandler(AddressOf Me.OnCheckedChanged)
        '
        'helpToolStripMenuItem
        '
        Me.helpToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.contentsToolStripMenuItem, Me.aboutToolStripMenuItem})
        resources.ApplyResources(Me.helpToolStripMenuItem, "helpToolStripMenuItem")
        Me.helpToolStripMenuItem.Name = "helpToolStripMenuItem"
        '
        'contentsToolStripMenuItem
        '
        Me.contentsToolStripMenuItem.Name = "contentsToolStripMenuItem"
        resources.ApplyResources(Me.contentsToolStripMenuItem, "contentsToolStripMenuItem")
        '
        'aboutToolStripMenuItem
        '
        Me.aboutToolStripMenuItem.Name = "aboutToolStripMenuItem"
        resources.ApplyResources(Me.aboutToolStripMenuItem, "aboutToolStripMenuItem")
        '
        'panel12
        '
        Me.panel12.Controls.Add(Me.panel2)
        Me.panel12.Controls.Add(Me.panel1)
        resources.ApplyResources(Me.panel12, "panel12")
        Me.panel12.Name = "panel12"
        '
        'panel2
        '
        Me.panel2.Controls.Add(Me.panel10)
        resources.ApplyResources(Me.panel2, "panel2")
        Me.panel2.Name = "panel2"
        '
        'panel10
        '
        Me.panel10.Controls.Add(Me.groupBox2)
        resources.ApplyResources(Me.panel10, "panel10")
        Me.panel10.Name = "panel10"
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.zgCurve)
        resources.ApplyResources(Me.groupBox2, "groupBox2")
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.TabStop = False
        '
        'zgCurve
        '
        resources.ApplyResources(Me.zgCurve, "zgCurve")
        Me.zgCurve.EditButtons = System.Windows.Forms.MouseButtons.Left
        Me.zgCurve.IsAutoScrollRange = True
        Me.zgCurve.IsEnableHEdit = True
        Me.zgCurve.IsEnableVEdit = True
        Me.zgCurve.IsShowPointValues = True
        Me.zgCurve.Name = "zgCurve"
        Me.zgCurve.PointValueFormat = "N"
        Me.zgCurve.ScrollGrace = 0
        Me.zgCurve.ScrollMaxX = 0
        Me.zgCurve.ScrollMaxY = 0
        Me.zgCurve.ScrollMaxY2 = 0
        Me.zgCurve.ScrollMinX = 0
        Me.zgCurve.ScrollMinY = 0
        Me.zgCurve.ScrollMinY2 = 0
        AddHandler Me.zgCurve.ContextMenuBuilder, New ZedGraph.ZedGraphControl.ContextMenuBuilderEventHandler(AddressOf Me.zgCurve_ContextMenuBuilder)
        AddHandler Me.zgCurve.PointEditEvent, New ZedGraph.ZedGraphControl.PointEditHandler(AddressOf Me.zgCurve_PointEditEvent)
        '
        'panel1
        '
        Me.panel1.Controls.Add(Me.groupBox4)
        resources.ApplyResources(Me.panel1, "panel1")
        Me.panel1.Name = "panel1"
        '
        'groupBox4
        '
        Me.groupBox4.Controls.Add(Me.panel8)
        resources.ApplyResources(Me.groupBox4, "groupBox4")
        Me.groupBox4.Name = "groupBox4"
        Me.groupBox4.TabStop = False
        '
        'panel8
        '
        Me.panel8.Controls.Add(Me.dgAdvanceTable)
        resources.ApplyResources(Me.panel8, "panel8")
        Me.panel8.Name = "panel8"
        '
        'dgAdvanceTable
        '
        Me.dgAdvanceTable.AllowUserToAddRows = False
        Me.dgAdvanceTable.AllowUserToResizeRows = False
        Me.dgAdvanceTable.AutoGenerateColumns = False
        Me.dgAdvanceTable.BackgroundColor = System.Drawing.SystemColors.Window
        Me.dgAdvanceTable.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.dgAdvanceTable.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgAdvanceTable.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.rPMDataGridViewTextBoxColumn, Me.laptimeDataGridViewTextBoxColumn, Me.angleDataGridViewTextBoxColumn})
        Me.dgAdvanceTable.ContextMenuStrip = Me.contextMenuStripTable
        Me.dgAdvanceTable.DataMember = "Advance"
        Me.dgAdvanceTable.DataSource = Me.dsIgnition
        Me.dgAdvanceTable.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.DisplayedCells
        resources.ApplyResources(Me.dgAdvanceTable, "dgAdvanceTable")
        Me.dgAdvanceTable.Name = "dgAdvanceTable"
        Me.dgAdvanceTable.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.Format = "D"
        DataGridViewCellStyle4.NullValue = Nothing
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgAdvanceTable.RowsDefaultCellStyle = DataGridViewCellStyle4
        AddHandler Me.dgAdvanceTable.CellEndEdit, New System.Windows.Forms.DataGridViewCellEventHandler(AddressOf Me.OnEndEdit)
        AddHandler Me.dgAdvanceTable.CellValidating, New System.Windows.Forms.DataGridViewCellValidatingEventHandler(AddressOf Me.OnCellValidating)
        AddHandler Me.dgAdvanceTable.RowsAdded, New System.Windows.Forms.DataGridViewRowsAddedEventHandler(AddressOf Me.dgAdvanceTable_RowsAdded)
        AddHandler Me.dgAdvanceTable.RowsRemoved, New System.Windows.Forms.DataGridViewRowsRemovedEventHandler(AddressOf Me.dgAdvanceTable_RowsRemoved)
        '
        'rPMDataGridViewTextBoxColumn
        '
        Me.rPMDataGridViewTextBoxColumn.DataPropertyName = "RPM"
        resources.ApplyResources(Me.rPMDataGridViewTextBoxColumn, "rPMDataGridViewTextBoxColumn")
        Me.rPMDataGridViewTextBoxColumn.Name = "rPMDataGridViewTextBoxColumn"
        Me.rPMDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.rPMDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'laptimeDataGridViewTextBoxColumn
        '
        Me.laptimeDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.laptimeDataGridViewTextBoxColumn.DataPropertyName = "Laptime"
        resources.ApplyResources(Me.laptimeDataGridViewTextBoxColumn, "laptimeDataGridViewTextBoxColumn")
        Me.laptimeDataGridViewTextBoxColumn.Name = "laptimeDataGridViewTextBoxColumn"
        Me.laptimeDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'angleDataGridViewTextBoxColumn
        '
        Me.angleDataGridViewTextBoxColumn.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.angleDataGridViewTextBoxColumn.DataPropertyName = "Angle"
        resources.ApplyResources(Me.angleDataGridViewTextBoxColumn, "angleDataGridViewTextBoxColumn")
        Me.angleDataGridViewTextBoxColumn.Name = "angleDataGridViewTextBoxColumn"
        Me.angleDataGridViewTextBoxColumn.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'tmrProgramModeCheck
        '
        Me.tmrProgramModeCheck.Interval = 1000
        AddHandler Me.tmrProgramModeCheck.Tick, New System.EventHandler(AddressOf Me.OnTimerProgramModeCheck)
        '
        'tmrClearStatusLable
        '
        Me.tmrClearStatusLable.Interval = 2000
        AddHandler Me.tmrClearStatusLable.Tick, New System.EventHandler(AddressOf Me.OnTimerClearStatusLabelTick)
        '
        'MainForm
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.ContextMenuStrip = Me.contextMenuStripTable
        Me.Controls.Add(Me.panel12)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.menuMain)
        Me.HelpButton = True
        Me.MainMenuStrip = Me.menuMain
        Me.Name = "MainForm"
        '
        'MainForm
        '
        AddHandler Me.Activated, New System.EventHandler(AddressOf Me.OnFocus)
        AddHandler Me.Deactivate, New System.EventHandler(AddressOf Me.OnLostFocus)
        AddHandler Me.FormClosing, New System.Windows.Forms.FormClosingEventHandler(AddressOf Me.OnFormClose)
        AddHandler Me.FormClosed, New System.Windows.Forms.FormClosedEventHandler(AddressOf Me.OnFormClosed)
        AddHandler Me.Load, New System.EventHandler(AddressOf Me.OnFormLoad)
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.contextMenuStripTable.ResumeLayout(False)
        CType(Me.dsIgnition, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dataTableAdvance, System.ComponentModel.ISupportInitialize).EndInit()
        Me.menuMain.ResumeLayout(False)
        Me.menuMain.PerformLayout()
        Me.panel12.ResumeLayout(False)
        Me.panel2.ResumeLayout(False)
        Me.panel10.ResumeLayout(False)
        Me.groupBox2.ResumeLayout(False)
        Me.panel1.ResumeLayout(False)
        Me.groupBox4.ResumeLayout(False)
        Me.panel8.ResumeLayout(False)
        CType(Me.dgAdvanceTable, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend StatusStrip As System.Windows.Forms.StatusStrip
    Friend ToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend tmrLookForPortChanges As System.Windows.Forms.Timer
    Private dsIgnition As System.Data.DataSet
    Private RPM As System.Windows.Forms.DataGridViewTextBoxColumn
    Private dataTableAdvance As System.Data.DataTable
    Private dataColumn1 As System.Data.DataColumn
    Private threadLogger As System.ComponentModel.BackgroundWorker
    Private ofDialogTable As System.Windows.Forms.OpenFileDialog
    Private sfDialogTable As System.Windows.Forms.SaveFileDialog
    Private lCommLED As System.Windows.Forms.ToolStripStatusLabel
    Private contextMenuStripTable As System.Windows.Forms.ContextMenuStrip
    Private deleteToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private insertToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private logToolStripStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Private dataColumn2 As System.Data.DataColumn
    Private dataColumn3 As System.Data.DataColumn
    Private menuMain As System.Windows.Forms.MenuStrip
    Private fileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private exitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private curveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private helpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private contentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private aboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private loadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private clearToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Private saveToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private settingsTtoolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private panel12 As System.Windows.Forms.Panel
    Private panel2 As System.Windows.Forms.Panel
    Private panel10 As System.Windows.Forms.Panel
    Private groupBox2 As System.Windows.Forms.GroupBox
    Private zgCurve As ZedGraph.ZedGraphControl
    Private panel1 As System.Windows.Forms.Panel
    Private groupBox4 As System.Windows.Forms.GroupBox
    Private panel8 As System.Windows.Forms.Panel
    Private dgAdvanceTable As System.Windows.Forms.DataGridView
    Private monitorToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private showAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private hideAllToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Private rpmToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private angleToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private curvesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private comPortStripDropDownButton As System.Windows.Forms.ToolStripDropDownButton
    Private toolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Private downloadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private uploadToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private tileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private cascadeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Private toolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Private tmrProgramModeCheck As System.Windows.Forms.Timer
    Private tmrClearStatusLable As System.Windows.Forms.Timer
    Private rPMDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private laptimeDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
    Private angleDataGridViewTextBoxColumn As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
