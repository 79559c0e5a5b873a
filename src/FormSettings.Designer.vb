<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormSettings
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSettings))
        Me.groupBox2 = New System.Windows.Forms.GroupBox()
        Me.rtbTableLog = New System.Windows.Forms.RichTextBox()
        Me.pLogHeader = New System.Windows.Forms.Panel()
        Me.cbLogMessages = New System.Windows.Forms.CheckBox()
        Me.checkBox1 = New System.Windows.Forms.CheckBox()
        Me.groupBox5 = New System.Windows.Forms.GroupBox()
        Me.udPickup = New System.Windows.Forms.NumericUpDown()
        Me.udDwelltime = New System.Windows.Forms.NumericUpDown()
        Me.udEasyStart = New System.Windows.Forms.NumericUpDown()
        Me.label2 = New System.Windows.Forms.Label()
        Me.bGetAll = New System.Windows.Forms.Button()
        Me.lProgramModeWarning = New System.Windows.Forms.Label()
        Me.tbPickup = New System.Windows.Forms.TrackBar()
        Me.button_Pickup_Get = New System.Windows.Forms.Button()
        Me.button_Pickup_Set = New System.Windows.Forms.Button()
        Me.label1 = New System.Windows.Forms.Label()
        Me.lPickup = New System.Windows.Forms.Label()
        Me.rbTciMode = New System.Windows.Forms.RadioButton()
        Me.rbCdiMode = New System.Windows.Forms.RadioButton()
        Me.tbDwelltime = New System.Windows.Forms.TrackBar()
        Me.tbEasyStart = New System.Windows.Forms.TrackBar()
        Me.button_Dwelltime_Get = New System.Windows.Forms.Button()
        Me.button_Dwelltime_Set = New System.Windows.Forms.Button()
        Me.label9 = New System.Windows.Forms.Label()
        Me.lDwellTime = New System.Windows.Forms.Label()
        Me.button_EasyStart_Get = New System.Windows.Forms.Button()
        Me.button_EasyStart_Set = New System.Windows.Forms.Button()
        Me.label3 = New System.Windows.Forms.Label()
        Me.label4 = New System.Windows.Forms.Label()
        Me.tmrProgramModeCheck = New System.Windows.Forms.Timer(Me.components)
        Me.groupBox2.SuspendLayout()
        Me.pLogHeader.SuspendLayout()
        Me.groupBox5.SuspendLayout()
        CType(Me.udPickup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udDwelltime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.udEasyStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbPickup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbDwelltime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.tbEasyStart, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'groupBox2
        '
        Me.groupBox2.Controls.Add(Me.rtbTableLog)
        Me.groupBox2.Controls.Add(Me.pLogHeader)
        resources.ApplyResources(Me.groupBox2, "groupBox2")
        Me.groupBox2.Name = "groupBox2"
        Me.groupBox2.TabStop = False
        '
        'rtbTableLog
        '
        Me.rtbTableLog.BackColor = System.Drawing.SystemColors.Window
        Me.rtbTableLog.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.rtbTableLog.Cursor = System.Windows.Forms.Cursors.No
        resources.ApplyResources(Me.rtbTableLog, "rtbTableLog")
        Me.rtbTableLog.Name = "rtbTableLog"
        Me.rtbTableLog.ReadOnly = True
        Me.rtbTableLog.TabStop = False
        '
        'pLogHeader
        '
        Me.pLogHeader.Controls.Add(Me.cbLogMessages)
        Me.pLogHeader.Controls.Add(Me.checkBox1)
        resources.ApplyResources(Me.pLogHeader, "pLogHeader")
        Me.pLogHeader.Name = "pLogHeader"
        '
        'cbLogMessages
        '
        resources.ApplyResources(Me.cbLogMessages, "cbLogMessages")
        Me.cbLogMessages.Checked = True
        Me.cbLogMessages.CheckState = System.Windows.Forms.CheckState.Checked
        Me.cbLogMessages.Name = "cbLogMessages"
        Me.cbLogMessages.UseVisualStyleBackColor = True
        '
        'checkBox1
        '
        resources.ApplyResources(Me.checkBox1, "checkBox1")
        Me.checkBox1.Checked = True
        Me.checkBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.checkBox1.Name = "checkBox1"
        Me.checkBox1.UseVisualStyleBackColor = True
        '
        'groupBox5
        '
        Me.groupBox5.Controls.Add(Me.udPickup)
        Me.groupBox5.Controls.Add(Me.udDwelltime)
        Me.groupBox5.Controls.Add(Me.udEasyStart)
        Me.groupBox5.Controls.Add(Me.label2)
        Me.groupBox5.Controls.Add(Me.bGetAll)
        Me.groupBox5.Controls.Add(Me.lProgramModeWarning)
        Me.groupBox5.Controls.Add(Me.tbPickup)
        Me.groupBox5.Controls.Add(Me.button_Pickup_Get)
        Me.groupBox5.Controls.Add(Me.button_Pickup_Set)
        Me.groupBox5.Controls.Add(Me.label1)
        Me.groupBox5.Controls.Add(Me.lPickup)
        Me.groupBox5.Controls.Add(Me.rbTciMode)
        Me.groupBox5.Controls.Add(Me.rbCdiMode)
        Me.groupBox5.Controls.Add(Me.tbDwelltime)
        Me.groupBox5.Controls.Add(Me.tbEasyStart)
        Me.groupBox5.Controls.Add(Me.button_Dwelltime_Get)
        Me.groupBox5.Controls.Add(Me.button_Dwelltime_Set)
        Me.groupBox5.Controls.Add(Me.label9)
        Me.groupBox5.Controls.Add(Me.lDwellTime)
        Me.groupBox5.Controls.Add(Me.button_EasyStart_Get)
        Me.groupBox5.Controls.Add(Me.button_EasyStart_Set)
        Me.groupBox5.Controls.Add(Me.label3)
        Me.groupBox5.Controls.Add(Me.label4)
        resources.ApplyResources(Me.groupBox5, "groupBox5")
        Me.groupBox5.Name = "groupBox5"
        Me.groupBox5.TabStop = False
        '
        'udPickup
        '
        resources.ApplyResources(Me.udPickup, "udPickup")
        Me.udPickup.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.udPickup.Name = "udPickup"
        Me.udPickup.Value = New Decimal(New Integer() {40, 0, 0, 0})
        AddHandler Me.udPickup.ValueChanged, AddressOf Me.CDISettingValueChanged
        '
        'udDwelltime
        '
        resources.ApplyResources(Me.udDwelltime, "udDwelltime")
        Me.udDwelltime.Increment = New Decimal(New Integer() {32, 0, 0, 0})
        Me.udDwelltime.Maximum = New Decimal(New Integer() {8160, 0, 0, 0})
        Me.udDwelltime.Minimum = New Decimal(New Integer() {32, 0, 0, 0})
        Me.udDwelltime.Name = "udDwelltime"
        Me.udDwelltime.Value = New Decimal(New Integer() {32, 0, 0, 0})
        AddHandler Me.udDwelltime.ValueChanged, AddressOf Me.CDISettingValueChanged
        '
        'udEasyStart
        '
        resources.ApplyResources(Me.udEasyStart, "udEasyStart")
        Me.udEasyStart.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.udEasyStart.Name = "udEasyStart"
        Me.udEasyStart.Value = New Decimal(New Integer() {5, 0, 0, 0})
        AddHandler Me.udEasyStart.ValueChanged, AddressOf Me.CDISettingValueChanged
        '
        'label2
        '
        resources.ApplyResources(Me.label2, "label2")
        Me.label2.Name = "label2"
        '
        'bGetAll
        '
        resources.ApplyResources(Me.bGetAll, "bGetAll")
        Me.bGetAll.Name = "bGetAll"
        Me.bGetAll.UseVisualStyleBackColor = True
        AddHandler Me.bGetAll.Click, AddressOf Me.OnGetAllClick
        '
        'lProgramModeWarning
        '
        Me.lProgramModeWarning.AutoEllipsis = True
        resources.ApplyResources(Me.lProgramModeWarning, "lProgramModeWarning")
        Me.lProgramModeWarning.ForeColor = System.Drawing.Color.Tomato
        Me.lProgramModeWarning.Name = "lProgramModeWarning"
        '
        'tbPickup
        '
        resources.ApplyResources(Me.tbPickup, "tbPickup")
        Me.tbPickup.BackColor = System.Drawing.SystemColors.Window
        Me.tbPickup.Maximum = 255
        Me.tbPickup.Name = "tbPickup"
        Me.tbPickup.TickFrequency = 15
        Me.tbPickup.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tbPickup.Value = 40
        AddHandler Me.tbPickup.ValueChanged, AddressOf Me.CDISettingValueChanged
        '
        'button_Pickup_Get
        '
        resources.ApplyResources(Me.button_Pickup_Get, "button_Pickup_Get")
        Me.button_Pickup_Get.Name = "button_Pickup_Get"
        Me.button_Pickup_Get.UseVisualStyleBackColor = True
        AddHandler Me.button_Pickup_Get.Click, AddressOf Me.OnGetSetClick
        '
        'button_Pickup_Set
        '
        resources.ApplyResources(Me.button_Pickup_Set, "button_Pickup_Set")
        Me.button_Pickup_Set.Name = "button_Pickup_Set"
        Me.button_Pickup_Set.UseVisualStyleBackColor = True
        AddHandler Me.button_Pickup_Set.Click, AddressOf Me.OnGetSetClick
        '
        'label1
        '
        resources.ApplyResources(Me.label1, "label1")
        Me.label1.Name = "label1"
        '
        'lPickup
        '
        resources.ApplyResources(Me.lPickup, "lPickup")
        Me.lPickup.Name = "lPickup"
        '
        'rbTciMode
        '
        Me.rbTciMode.Checked = True
        resources.ApplyResources(Me.rbTciMode, "rbTciMode")
        Me.rbTciMode.Name = "rbTciMode"
        Me.rbTciMode.TabStop = True
        Me.rbTciMode.UseVisualStyleBackColor = True
        AddHandler Me.rbTciMode.Click, AddressOf Me.OnCdiTciClick
        '
        'rbCdiMode
        '
        resources.ApplyResources(Me.rbCdiMode, "rbCdiMode")
        Me.rbCdiMode.Name = "rbCdiMode"
        Me.rbCdiMode.UseVisualStyleBackColor = True
        AddHandler Me.rbCdiMode.Click, AddressOf Me.OnCdiTciClick
        '
        'tbDwelltime
        '
        resources.ApplyResources(Me.tbDwelltime, "tbDwelltime")
        Me.tbDwelltime.BackColor = System.Drawing.SystemColors.Window
        Me.tbDwelltime.LargeChange = 320
        Me.tbDwelltime.Maximum = 8160
        Me.tbDwelltime.Minimum = 32
        Me.tbDwelltime.Name = "tbDwelltime"
        Me.tbDwelltime.SmallChange = 32
        Me.tbDwelltime.TickFrequency = 512
        Me.tbDwelltime.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tbDwelltime.Value = 32
        AddHandler Me.tbDwelltime.ValueChanged, AddressOf Me.CDISettingValueChanged
        '
        'tbEasyStart
        '
        resources.ApplyResources(Me.tbEasyStart, "tbEasyStart")
        Me.tbEasyStart.BackColor = System.Drawing.SystemColors.Window
        Me.tbEasyStart.Maximum = 255
        Me.tbEasyStart.Name = "tbEasyStart"
        Me.tbEasyStart.TickFrequency = 15
        Me.tbEasyStart.TickStyle = System.Windows.Forms.TickStyle.TopLeft
        Me.tbEasyStart.Value = 5
        AddHandler Me.tbEasyStart.ValueChanged, AddressOf Me.CDISettingValueChanged
        '
        'button_Dwelltime_Get
        '
        resources.ApplyResources(Me.button_Dwelltime_Get, "button_Dwelltime_Get")
        Me.button_Dwelltime_Get.Name = "button_Dwelltime_Get"
        Me.button_Dwelltime_Get.UseVisualStyleBackColor = True
        AddHandler Me.button_Dwelltime_Get.Click, AddressOf Me.OnGetSetClick
        '
        'button_Dwelltime_Set
        '
        resources.ApplyResources(Me.button_Dwelltime_Set, "button_Dwelltime_Set")
        Me.button_Dwelltime_Set.Name = "button_Dwelltime_Set"
        Me.button_Dwelltime_Set.UseVisualStyleBackColor = True
        AddHandler Me.button_Dwelltime_Set.Click, AddressOf Me.OnGetSetClick
        '
        'label9
        '
        resources.ApplyResources(Me.label9, "label9")
        Me.label9.Name = "label9"
        '
        'lDwellTime
        '
        resources.ApplyResources(Me.lDwellTime, "lDwellTime")
        Me.lDwellTime.Name = "lDwellTime"
        '
        'button_EasyStart_Get
        '
        resources.ApplyResources(Me.button_EasyStart_Get, "button_EasyStart_Get")
        Me.button_EasyStart_Get.Name = "button_EasyStart_Get"
        Me.button_EasyStart_Get.UseVisualStyleBackColor = True
        AddHandler Me.button_EasyStart_Get.Click, AddressOf Me.OnGetSetClick
        '
        'button_EasyStart_Set
        '
        resources.ApplyResources(Me.button_EasyStart_Set, "button_EasyStart_Set")
        Me.button_EasyStart_Set.Name = "button_EasyStart_Set"
        Me.button_EasyStart_Set.UseVisualStyleBackColor = True
        AddHandler Me.button_EasyStart_Set.Click, AddressOf Me.OnGetSetClick
        '
        'label3
        '
        resources.ApplyResources(Me.label3, "label3")
        Me.label3.Name = "label3"
        '
        'label4
        '
        resources.ApplyResources(Me.label4, "label4")
        Me.label4.Name = "label4"
        '
        'tmrProgramModeCheck
        '
        Me.tmrProgramModeCheck.Interval = 1000
        AddHandler Me.tmrProgramModeCheck.Tick, AddressOf Me.OnTimerProgramModeCheck
        '
        'FormSettings
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Window
        Me.CausesValidation = False
        Me.Controls.Add(Me.groupBox2)
        Me.Controls.Add(Me.groupBox5)
        Me.Name = "FormSettings"
        Me.ShowIcon = False
        AddHandler Me.Activated, AddressOf Me.OnFocus
        AddHandler Me.Deactivate, AddressOf Me.OnLostFocus
        AddHandler Me.FormClosing, AddressOf Me.OnFormClose
        AddHandler Me.Load, AddressOf Me.OnFormLoad
        Me.groupBox2.ResumeLayout(False)
        Me.pLogHeader.ResumeLayout(False)
        Me.pLogHeader.PerformLayout()
        Me.groupBox5.ResumeLayout(False)
        Me.groupBox5.PerformLayout()
        CType(Me.udPickup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udDwelltime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.udEasyStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbPickup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbDwelltime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.tbEasyStart, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Private label2 As System.Windows.Forms.Label
    Private bGetAll As System.Windows.Forms.Button
    Private lProgramModeWarning As System.Windows.Forms.Label
    Private tmrProgramModeCheck As System.Windows.Forms.Timer
    Private udEasyStart As System.Windows.Forms.NumericUpDown
    Private label3 As System.Windows.Forms.Label
    Private label4 As System.Windows.Forms.Label
    Private button_EasyStart_Get As System.Windows.Forms.Button
    Private button_EasyStart_Set As System.Windows.Forms.Button
    Private lDwellTime As System.Windows.Forms.Label
    Private udDwelltime As System.Windows.Forms.NumericUpDown
    Private tbEasyStart As System.Windows.Forms.TrackBar
    Private label9 As System.Windows.Forms.Label
    Private button_Dwelltime_Set As System.Windows.Forms.Button
    Private button_Dwelltime_Get As System.Windows.Forms.Button
    Private tbDwelltime As System.Windows.Forms.TrackBar
    Private rbCdiMode As System.Windows.Forms.RadioButton
    Private rbTciMode As System.Windows.Forms.RadioButton
    Private label1 As System.Windows.Forms.Label
    Private udPickup As System.Windows.Forms.NumericUpDown
    Private lPickup As System.Windows.Forms.Label
    Private tbPickup As System.Windows.Forms.TrackBar
    Private button_Pickup_Get As System.Windows.Forms.Button
    Private button_Pickup_Set As System.Windows.Forms.Button
    Private groupBox5 As System.Windows.Forms.GroupBox

    Private groupBox2 As System.Windows.Forms.GroupBox
    Private rtbTableLog As System.Windows.Forms.RichTextBox
    Private pLogHeader As System.Windows.Forms.Panel
    Private cbLogMessages As System.Windows.Forms.CheckBox
    Private checkBox1 As System.Windows.Forms.CheckBox

End Class
