<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ControlPanelMini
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ControlPanelMini))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MeasurementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StartMeasurementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.StopMeasurementToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.MetricAToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MetricBToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AntennaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna0ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna1ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna2ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna3ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna4ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna5ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna6ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna7ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna8ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SelectAntenna9ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.cmdCommand = New IxroLix.RoundButton()
        Me.cmdOperateStandby = New IxroLix.RoundButton()
        Me.ledPower = New IxroLix.LedBulb()
        Me.cmdOnOff = New IxroLix.RoundButton()
        Me.ledOperate = New IxroLix.LedBulb()
        Me.ledStandby = New IxroLix.LedBulb()
        Me.ledProtection = New IxroLix.LedBulb()
        Me.ledDrive = New IxroLix.LedBulb()
        Me.ledPlate = New IxroLix.LedBulb()
        Me.ledHeater = New IxroLix.LedBulb()
        Me.meterReflectedPower = New IxroLix.LEDMeter()
        Me.MatrixControl = New IxroLix.LedMatrixControl()
        Me.meterForwardPower = New IxroLix.LEDMeter()
        Me.ToolStripMenuItem2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DisconnectToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(4, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(111, 12)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "FORWARD POWER, kW"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(280, 4)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(111, 12)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "REFLECTED POWER, W"
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(428, 52)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(36, 12)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "DRIVE"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(428, 36)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(34, 12)
        Me.Label10.TabIndex = 27
        Me.Label10.Text = "PLATE"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(428, 20)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(43, 12)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "HEATER"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label8.ForeColor = System.Drawing.Color.White
        Me.Label8.Location = New System.Drawing.Point(428, 4)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(30, 12)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "PROT"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label16.ForeColor = System.Drawing.Color.White
        Me.Label16.Location = New System.Drawing.Point(496, 52)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(44, 12)
        Me.Label16.TabIndex = 34
        Me.Label16.Text = "POWER"
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.White
        Me.Label15.Location = New System.Drawing.Point(496, 20)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(24, 12)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "STB"
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.ForeColor = System.Drawing.Color.White
        Me.Label14.Location = New System.Drawing.Point(496, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(28, 12)
        Me.Label14.TabIndex = 32
        Me.Label14.Text = "OPR"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MeasurementToolStripMenuItem, Me.AntennaToolStripMenuItem, Me.ToolStripMenuItem2, Me.ConnectToolStripMenuItem, Me.DisconnectToolStripMenuItem})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(153, 120)
        '
        'MeasurementToolStripMenuItem
        '
        Me.MeasurementToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.StartMeasurementToolStripMenuItem, Me.StopMeasurementToolStripMenuItem, Me.ToolStripMenuItem1, Me.MetricAToolStripMenuItem, Me.MetricBToolStripMenuItem})
        Me.MeasurementToolStripMenuItem.Name = "MeasurementToolStripMenuItem"
        Me.MeasurementToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.MeasurementToolStripMenuItem.Text = "Measurement"
        '
        'StartMeasurementToolStripMenuItem
        '
        Me.StartMeasurementToolStripMenuItem.Name = "StartMeasurementToolStripMenuItem"
        Me.StartMeasurementToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.StartMeasurementToolStripMenuItem.Text = "Start"
        '
        'StopMeasurementToolStripMenuItem
        '
        Me.StopMeasurementToolStripMenuItem.Name = "StopMeasurementToolStripMenuItem"
        Me.StopMeasurementToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.StopMeasurementToolStripMenuItem.Text = "Stop"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(116, 6)
        '
        'MetricAToolStripMenuItem
        '
        Me.MetricAToolStripMenuItem.Name = "MetricAToolStripMenuItem"
        Me.MetricAToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.MetricAToolStripMenuItem.Text = "Metric A"
        '
        'MetricBToolStripMenuItem
        '
        Me.MetricBToolStripMenuItem.Name = "MetricBToolStripMenuItem"
        Me.MetricBToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.MetricBToolStripMenuItem.Text = "Metric B"
        '
        'AntennaToolStripMenuItem
        '
        Me.AntennaToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SelectAntenna0ToolStripMenuItem, Me.SelectAntenna1ToolStripMenuItem, Me.SelectAntenna2ToolStripMenuItem, Me.SelectAntenna3ToolStripMenuItem, Me.SelectAntenna4ToolStripMenuItem, Me.SelectAntenna5ToolStripMenuItem, Me.SelectAntenna6ToolStripMenuItem, Me.SelectAntenna7ToolStripMenuItem, Me.SelectAntenna8ToolStripMenuItem, Me.SelectAntenna9ToolStripMenuItem})
        Me.AntennaToolStripMenuItem.Name = "AntennaToolStripMenuItem"
        Me.AntennaToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.AntennaToolStripMenuItem.Text = "Antenna"
        '
        'SelectAntenna0ToolStripMenuItem
        '
        Me.SelectAntenna0ToolStripMenuItem.Name = "SelectAntenna0ToolStripMenuItem"
        Me.SelectAntenna0ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna0ToolStripMenuItem.Text = "Select Antenna 0"
        '
        'SelectAntenna1ToolStripMenuItem
        '
        Me.SelectAntenna1ToolStripMenuItem.Name = "SelectAntenna1ToolStripMenuItem"
        Me.SelectAntenna1ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna1ToolStripMenuItem.Text = "Select Antenna 1"
        '
        'SelectAntenna2ToolStripMenuItem
        '
        Me.SelectAntenna2ToolStripMenuItem.Name = "SelectAntenna2ToolStripMenuItem"
        Me.SelectAntenna2ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna2ToolStripMenuItem.Text = "Select Antenna 2"
        '
        'SelectAntenna3ToolStripMenuItem
        '
        Me.SelectAntenna3ToolStripMenuItem.Name = "SelectAntenna3ToolStripMenuItem"
        Me.SelectAntenna3ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna3ToolStripMenuItem.Text = "Select Antenna 3"
        '
        'SelectAntenna4ToolStripMenuItem
        '
        Me.SelectAntenna4ToolStripMenuItem.Name = "SelectAntenna4ToolStripMenuItem"
        Me.SelectAntenna4ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna4ToolStripMenuItem.Text = "Select Antenna 4"
        '
        'SelectAntenna5ToolStripMenuItem
        '
        Me.SelectAntenna5ToolStripMenuItem.Name = "SelectAntenna5ToolStripMenuItem"
        Me.SelectAntenna5ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna5ToolStripMenuItem.Text = "Select Antenna 5"
        '
        'SelectAntenna6ToolStripMenuItem
        '
        Me.SelectAntenna6ToolStripMenuItem.Name = "SelectAntenna6ToolStripMenuItem"
        Me.SelectAntenna6ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna6ToolStripMenuItem.Text = "Select Antenna 6"
        '
        'SelectAntenna7ToolStripMenuItem
        '
        Me.SelectAntenna7ToolStripMenuItem.Name = "SelectAntenna7ToolStripMenuItem"
        Me.SelectAntenna7ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna7ToolStripMenuItem.Text = "Select Antenna 7"
        '
        'SelectAntenna8ToolStripMenuItem
        '
        Me.SelectAntenna8ToolStripMenuItem.Name = "SelectAntenna8ToolStripMenuItem"
        Me.SelectAntenna8ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna8ToolStripMenuItem.Text = "Select Antenna 8"
        '
        'SelectAntenna9ToolStripMenuItem
        '
        Me.SelectAntenna9ToolStripMenuItem.Name = "SelectAntenna9ToolStripMenuItem"
        Me.SelectAntenna9ToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.SelectAntenna9ToolStripMenuItem.Text = "Select Antenna 9"
        '
        'cmdCommand
        '
        Me.cmdCommand.BackColor = System.Drawing.Color.Black
        Me.cmdCommand.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.cmdCommand.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.cmdCommand.ForeColor = System.Drawing.Color.White
        Me.cmdCommand.Location = New System.Drawing.Point(380, 96)
        Me.cmdCommand.Name = "cmdCommand"
        Me.cmdCommand.Size = New System.Drawing.Size(40, 40)
        Me.cmdCommand.TabIndex = 51
        Me.cmdCommand.Text = "CMD"
        Me.cmdCommand.UseVisualStyleBackColor = False
        '
        'cmdOperateStandby
        '
        Me.cmdOperateStandby.BackColor = System.Drawing.Color.Black
        Me.cmdOperateStandby.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.cmdOperateStandby.Enabled = False
        Me.cmdOperateStandby.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.cmdOperateStandby.ForeColor = System.Drawing.Color.White
        Me.cmdOperateStandby.Location = New System.Drawing.Point(464, 96)
        Me.cmdOperateStandby.Name = "cmdOperateStandby"
        Me.cmdOperateStandby.Size = New System.Drawing.Size(40, 40)
        Me.cmdOperateStandby.TabIndex = 49
        Me.cmdOperateStandby.Text = "OPR STB"
        Me.cmdOperateStandby.UseVisualStyleBackColor = False
        '
        'ledPower
        '
        Me.ledPower.Color = System.Drawing.Color.Red
        Me.ledPower.DarkColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledPower.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledPower.Location = New System.Drawing.Point(540, 52)
        Me.ledPower.Name = "ledPower"
        Me.ledPower.Size = New System.Drawing.Size(12, 12)
        Me.ledPower.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledPower.TabIndex = 31
        Me.ledPower.Text = "LedBulb1"
        '
        'cmdOnOff
        '
        Me.cmdOnOff.BackColor = System.Drawing.Color.Brown
        Me.cmdOnOff.DisabledColor = System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.cmdOnOff.Enabled = False
        Me.cmdOnOff.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.25!)
        Me.cmdOnOff.ForeColor = System.Drawing.Color.White
        Me.cmdOnOff.Location = New System.Drawing.Point(512, 96)
        Me.cmdOnOff.Name = "cmdOnOff"
        Me.cmdOnOff.Size = New System.Drawing.Size(40, 40)
        Me.cmdOnOff.TabIndex = 48
        Me.cmdOnOff.Text = "ON    OFF"
        Me.cmdOnOff.UseVisualStyleBackColor = False
        '
        'ledOperate
        '
        Me.ledOperate.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledOperate.DarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledOperate.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledOperate.Location = New System.Drawing.Point(540, 4)
        Me.ledOperate.Name = "ledOperate"
        Me.ledOperate.Size = New System.Drawing.Size(12, 12)
        Me.ledOperate.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledOperate.TabIndex = 30
        Me.ledOperate.Text = "LedBulb1"
        '
        'ledStandby
        '
        Me.ledStandby.Color = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledStandby.DarkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledStandby.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledStandby.Location = New System.Drawing.Point(540, 20)
        Me.ledStandby.Name = "ledStandby"
        Me.ledStandby.Size = New System.Drawing.Size(12, 12)
        Me.ledStandby.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledStandby.TabIndex = 29
        Me.ledStandby.Text = "LedBulb1"
        '
        'ledProtection
        '
        Me.ledProtection.Color = System.Drawing.Color.Red
        Me.ledProtection.DarkColor = System.Drawing.Color.FromArgb(CType(CType(85, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledProtection.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledProtection.Location = New System.Drawing.Point(472, 4)
        Me.ledProtection.Name = "ledProtection"
        Me.ledProtection.Size = New System.Drawing.Size(12, 12)
        Me.ledProtection.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledProtection.TabIndex = 24
        Me.ledProtection.Text = "LedBulb1"
        '
        'ledDrive
        '
        Me.ledDrive.Color = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledDrive.DarkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledDrive.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledDrive.Location = New System.Drawing.Point(472, 52)
        Me.ledDrive.Name = "ledDrive"
        Me.ledDrive.Size = New System.Drawing.Size(12, 12)
        Me.ledDrive.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledDrive.TabIndex = 23
        Me.ledDrive.Text = "LedBulb1"
        '
        'ledPlate
        '
        Me.ledPlate.Color = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledPlate.DarkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledPlate.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledPlate.Location = New System.Drawing.Point(472, 36)
        Me.ledPlate.Name = "ledPlate"
        Me.ledPlate.Size = New System.Drawing.Size(12, 12)
        Me.ledPlate.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledPlate.TabIndex = 22
        Me.ledPlate.Text = "LedBulb1"
        '
        'ledHeater
        '
        Me.ledHeater.Color = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledHeater.DarkColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledHeater.DarkDarkColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.ledHeater.Location = New System.Drawing.Point(472, 20)
        Me.ledHeater.Name = "ledHeater"
        Me.ledHeater.Size = New System.Drawing.Size(12, 12)
        Me.ledHeater.State = IxroLix.Framework.Hardware.LedStatus.Off
        Me.ledHeater.TabIndex = 21
        Me.ledHeater.Text = "LedBulb1"
        '
        'meterReflectedPower
        '
        Me.meterReflectedPower.Led1ColorOff = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.meterReflectedPower.Led1ColorOn = System.Drawing.Color.LawnGreen
        Me.meterReflectedPower.Led1Count = 7
        Me.meterReflectedPower.Led2ColorOff = System.Drawing.Color.Olive
        Me.meterReflectedPower.Led2ColorOn = System.Drawing.Color.Yellow
        Me.meterReflectedPower.Led2Count = 0
        Me.meterReflectedPower.Led3ColorOff = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.meterReflectedPower.Led3ColorOn = System.Drawing.Color.Red
        Me.meterReflectedPower.Led3Count = 1
        Me.meterReflectedPower.LedSize = New System.Drawing.Size(13, 5)
        Me.meterReflectedPower.LedSpace = 3
        Me.meterReflectedPower.Level = 0
        Me.meterReflectedPower.LevelMax = 8
        Me.meterReflectedPower.Location = New System.Drawing.Point(280, 16)
        Me.meterReflectedPower.MeterScale = IxroLix.LEDMeter.MeterScaleEnum.Analog
        Me.meterReflectedPower.Name = "meterReflectedPower"
        Me.meterReflectedPower.PeakHold = False
        Me.meterReflectedPower.Peakms = 1000
        Me.meterReflectedPower.Size = New System.Drawing.Size(131, 11)
        Me.meterReflectedPower.TabIndex = 15
        '
        'MatrixControl
        '
        Me.MatrixControl.BackColor = System.Drawing.Color.YellowGreen
        Me.MatrixControl.LedOffColor = System.Drawing.Color.FromArgb(CType(CType(116, Byte), Integer), CType(CType(154, Byte), Integer), CType(CType(33, Byte), Integer))
        Me.MatrixControl.LedOnColor = System.Drawing.Color.FromArgb(CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.MatrixControl.Location = New System.Drawing.Point(8, 36)
        Me.MatrixControl.Name = "MatrixControl"
        Me.MatrixControl.NbLedLines = 31
        Me.MatrixControl.NbLedRows = 119
        Me.MatrixControl.Size = New System.Drawing.Size(364, 100)
        Me.MatrixControl.SizeCoeff = 0.85R
        Me.MatrixControl.TabIndex = 12
        Me.MatrixControl.Text = "LedMatrixControl1"
        '
        'meterForwardPower
        '
        Me.meterForwardPower.Led1ColorOff = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(60, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.meterForwardPower.Led1ColorOn = System.Drawing.Color.LawnGreen
        Me.meterForwardPower.Led1Count = 11
        Me.meterForwardPower.Led2ColorOff = System.Drawing.Color.Olive
        Me.meterForwardPower.Led2ColorOn = System.Drawing.Color.Yellow
        Me.meterForwardPower.Led2Count = 0
        Me.meterForwardPower.Led3ColorOff = System.Drawing.Color.FromArgb(CType(CType(60, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.meterForwardPower.Led3ColorOn = System.Drawing.Color.Red
        Me.meterForwardPower.Led3Count = 5
        Me.meterForwardPower.LedSize = New System.Drawing.Size(13, 5)
        Me.meterForwardPower.LedSpace = 3
        Me.meterForwardPower.Level = 0
        Me.meterForwardPower.LevelMax = 16
        Me.meterForwardPower.Location = New System.Drawing.Point(4, 16)
        Me.meterForwardPower.MeterScale = IxroLix.LEDMeter.MeterScaleEnum.Analog
        Me.meterForwardPower.Name = "meterForwardPower"
        Me.meterForwardPower.PeakHold = False
        Me.meterForwardPower.Peakms = 3000
        Me.meterForwardPower.Size = New System.Drawing.Size(259, 11)
        Me.meterForwardPower.TabIndex = 1
        '
        'ToolStripMenuItem2
        '
        Me.ToolStripMenuItem2.Name = "ToolStripMenuItem2"
        Me.ToolStripMenuItem2.Size = New System.Drawing.Size(149, 6)
        '
        'ConnectToolStripMenuItem
        '
        Me.ConnectToolStripMenuItem.Name = "ConnectToolStripMenuItem"
        Me.ConnectToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.ConnectToolStripMenuItem.Text = "Connect"
        '
        'DisconnectToolStripMenuItem
        '
        Me.DisconnectToolStripMenuItem.Name = "DisconnectToolStripMenuItem"
        Me.DisconnectToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.DisconnectToolStripMenuItem.Text = "Disconnect"
        '
        'ControlPanelMini
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(53, Byte), Integer), CType(CType(44, Byte), Integer), CType(CType(39, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(560, 144)
        Me.Controls.Add(Me.cmdCommand)
        Me.Controls.Add(Me.cmdOperateStandby)
        Me.Controls.Add(Me.ledPower)
        Me.Controls.Add(Me.cmdOnOff)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.ledOperate)
        Me.Controls.Add(Me.ledStandby)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.ledProtection)
        Me.Controls.Add(Me.ledDrive)
        Me.Controls.Add(Me.ledPlate)
        Me.Controls.Add(Me.ledHeater)
        Me.Controls.Add(Me.meterReflectedPower)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.MatrixControl)
        Me.Controls.Add(Me.meterForwardPower)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ControlPanelMini"
        Me.Text = "VELDANIA Director (Beta)"
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
