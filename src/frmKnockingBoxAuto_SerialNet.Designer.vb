<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmKnockingBoxAuto_SerialNet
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
        Me.components = New System.ComponentModel.Container
        Dim Appearance52 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Me.UltraLabel1 = New Infragistics.Win.Misc.UltraLabel
        Me.UltraLabel2 = New Infragistics.Win.Misc.UltraLabel
        Me.txtRFiD = New Infragistics.Win.UltraWinEditors.UltraTextEditor
        Me.lblMsg = New Infragistics.Win.Misc.UltraLabel
        Me.lblPrompt = New Infragistics.Win.Misc.UltraLabel
        Me.dg = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.TagSerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.btnOpenGate = New Infragistics.Win.Misc.UltraButton
        Me.btnCloseGate = New Infragistics.Win.Misc.UltraButton
        Me.MenuStrip1 = New System.Windows.Forms.MenuStrip
        Me.FileToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ExitToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.SetupToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DatabaseToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DelayTimerToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.DisplayToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.PollingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.TimeoutToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem
        Me.AdamUnitConfigurationToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.EntrySwitchChannelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StopperChannelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.WarningChannelToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.RFiDPortSettingToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.ComportNameToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.StatusStrip = New System.Windows.Forms.StatusStrip
        Me.lblIPAddress = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblComputerName = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblSensorPort = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblRFiDPort = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblSerialTimer = New System.Windows.Forms.ToolStripStatusLabel
        Me.lblPollingTimer = New System.Windows.Forms.ToolStripStatusLabel
        Me.btnRestart = New Infragistics.Win.Misc.UltraButton
        CType(Me.txtRFiD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.MenuStrip1.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'UltraLabel1
        '
        Me.UltraLabel1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance52.TextHAlignAsString = "Center"
        Appearance52.TextVAlignAsString = "Middle"
        Me.UltraLabel1.Appearance = Appearance52
        Me.UltraLabel1.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel1.Location = New System.Drawing.Point(13, 27)
        Me.UltraLabel1.Name = "UltraLabel1"
        Me.UltraLabel1.Size = New System.Drawing.Size(984, 64)
        Me.UltraLabel1.TabIndex = 0
        Me.UltraLabel1.Text = "KNOCKING BOX DATA ENTRY"
        '
        'UltraLabel2
        '
        Appearance1.TextHAlignAsString = "Right"
        Appearance1.TextVAlignAsString = "Middle"
        Me.UltraLabel2.Appearance = Appearance1
        Me.UltraLabel2.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.UltraLabel2.Location = New System.Drawing.Point(13, 99)
        Me.UltraLabel2.Name = "UltraLabel2"
        Me.UltraLabel2.Size = New System.Drawing.Size(199, 64)
        Me.UltraLabel2.TabIndex = 1
        Me.UltraLabel2.Text = "RFiD :"
        '
        'txtRFiD
        '
        Me.txtRFiD.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtRFiD.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtRFiD.Location = New System.Drawing.Point(218, 97)
        Me.txtRFiD.Name = "txtRFiD"
        Me.txtRFiD.Size = New System.Drawing.Size(779, 68)
        Me.txtRFiD.TabIndex = 2
        '
        'lblMsg
        '
        Appearance2.TextVAlignAsString = "Middle"
        Me.lblMsg.Appearance = Appearance2
        Me.lblMsg.AutoSize = True
        Me.lblMsg.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMsg.Location = New System.Drawing.Point(13, 293)
        Me.lblMsg.Name = "lblMsg"
        Me.lblMsg.Size = New System.Drawing.Size(323, 61)
        Me.lblMsg.TabIndex = 3
        Me.lblMsg.Text = "RFiD History :"
        '
        'lblPrompt
        '
        Me.lblPrompt.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance3.TextVAlignAsString = "Top"
        Me.lblPrompt.Appearance = Appearance3
        Me.lblPrompt.Font = New System.Drawing.Font("Microsoft Sans Serif", 36.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPrompt.Location = New System.Drawing.Point(13, 171)
        Me.lblPrompt.Name = "lblPrompt"
        Me.lblPrompt.Size = New System.Drawing.Size(984, 116)
        Me.lblPrompt.TabIndex = 4
        '
        'dg
        '
        Me.dg.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance4.BackColor = System.Drawing.SystemColors.Window
        Appearance4.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.dg.DisplayLayout.Appearance = Appearance4
        Me.dg.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.dg.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance5.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance5.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance5.BorderColor = System.Drawing.SystemColors.Window
        Me.dg.DisplayLayout.GroupByBox.Appearance = Appearance5
        Appearance6.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dg.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance6
        Me.dg.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Appearance7.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance7.BackColor2 = System.Drawing.SystemColors.Control
        Appearance7.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance7.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dg.DisplayLayout.GroupByBox.PromptAppearance = Appearance7
        Me.dg.DisplayLayout.MaxColScrollRegions = 1
        Me.dg.DisplayLayout.MaxRowScrollRegions = 1
        Appearance14.BackColor = System.Drawing.SystemColors.Window
        Appearance14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dg.DisplayLayout.Override.ActiveCellAppearance = Appearance14
        Appearance15.BackColor = System.Drawing.SystemColors.Highlight
        Appearance15.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.dg.DisplayLayout.Override.ActiveRowAppearance = Appearance15
        Me.dg.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.dg.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance8.BackColor = System.Drawing.SystemColors.Window
        Me.dg.DisplayLayout.Override.CardAreaAppearance = Appearance8
        Appearance9.BorderColor = System.Drawing.Color.Silver
        Appearance9.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.dg.DisplayLayout.Override.CellAppearance = Appearance9
        Me.dg.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.EditAndSelectText
        Me.dg.DisplayLayout.Override.CellPadding = 0
        Appearance10.BackColor = System.Drawing.SystemColors.Control
        Appearance10.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance10.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance10.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance10.BorderColor = System.Drawing.SystemColors.Window
        Me.dg.DisplayLayout.Override.GroupByRowAppearance = Appearance10
        Appearance11.TextHAlignAsString = "Left"
        Me.dg.DisplayLayout.Override.HeaderAppearance = Appearance11
        Me.dg.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortMulti
        Me.dg.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance12.BackColor = System.Drawing.SystemColors.Window
        Appearance12.BorderColor = System.Drawing.Color.Silver
        Me.dg.DisplayLayout.Override.RowAppearance = Appearance12
        Me.dg.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[False]
        Appearance13.BackColor = System.Drawing.SystemColors.ControlLight
        Me.dg.DisplayLayout.Override.TemplateAddRowAppearance = Appearance13
        Me.dg.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.dg.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.dg.Location = New System.Drawing.Point(13, 361)
        Me.dg.Name = "dg"
        Me.dg.Size = New System.Drawing.Size(983, 317)
        Me.dg.TabIndex = 5
        Me.dg.Text = "UltraGrid1"
        '
        'btnOpenGate
        '
        Me.btnOpenGate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnOpenGate.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnOpenGate.Location = New System.Drawing.Point(638, 293)
        Me.btnOpenGate.Name = "btnOpenGate"
        Me.btnOpenGate.Size = New System.Drawing.Size(176, 61)
        Me.btnOpenGate.TabIndex = 6
        Me.btnOpenGate.Text = "Open Gate"
        '
        'btnCloseGate
        '
        Me.btnCloseGate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCloseGate.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnCloseGate.Location = New System.Drawing.Point(820, 293)
        Me.btnCloseGate.Name = "btnCloseGate"
        Me.btnCloseGate.Size = New System.Drawing.Size(176, 61)
        Me.btnCloseGate.TabIndex = 7
        Me.btnCloseGate.Text = "Close Gate"
        '
        'MenuStrip1
        '
        Me.MenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FileToolStripMenuItem, Me.SetupToolStripMenuItem})
        Me.MenuStrip1.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip1.Name = "MenuStrip1"
        Me.MenuStrip1.Size = New System.Drawing.Size(1008, 24)
        Me.MenuStrip1.TabIndex = 8
        Me.MenuStrip1.Text = "MenuStrip1"
        '
        'FileToolStripMenuItem
        '
        Me.FileToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ExitToolStripMenuItem})
        Me.FileToolStripMenuItem.Name = "FileToolStripMenuItem"
        Me.FileToolStripMenuItem.Size = New System.Drawing.Size(37, 20)
        Me.FileToolStripMenuItem.Text = "&File"
        '
        'ExitToolStripMenuItem
        '
        Me.ExitToolStripMenuItem.Name = "ExitToolStripMenuItem"
        Me.ExitToolStripMenuItem.Size = New System.Drawing.Size(92, 22)
        Me.ExitToolStripMenuItem.Text = "&Exit"
        '
        'SetupToolStripMenuItem
        '
        Me.SetupToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DatabaseToolStripMenuItem, Me.DelayTimerToolStripMenuItem, Me.AdamUnitConfigurationToolStripMenuItem, Me.RFiDPortSettingToolStripMenuItem})
        Me.SetupToolStripMenuItem.Name = "SetupToolStripMenuItem"
        Me.SetupToolStripMenuItem.Size = New System.Drawing.Size(49, 20)
        Me.SetupToolStripMenuItem.Text = "&Setup"
        '
        'DatabaseToolStripMenuItem
        '
        Me.DatabaseToolStripMenuItem.Name = "DatabaseToolStripMenuItem"
        Me.DatabaseToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.DatabaseToolStripMenuItem.Text = "&Database"
        '
        'DelayTimerToolStripMenuItem
        '
        Me.DelayTimerToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.DisplayToolStripMenuItem, Me.PollingToolStripMenuItem, Me.TimeoutToolStripMenuItem1})
        Me.DelayTimerToolStripMenuItem.Name = "DelayTimerToolStripMenuItem"
        Me.DelayTimerToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.DelayTimerToolStripMenuItem.Text = "Timers"
        '
        'DisplayToolStripMenuItem
        '
        Me.DisplayToolStripMenuItem.Name = "DisplayToolStripMenuItem"
        Me.DisplayToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.DisplayToolStripMenuItem.Text = "Display"
        '
        'PollingToolStripMenuItem
        '
        Me.PollingToolStripMenuItem.Name = "PollingToolStripMenuItem"
        Me.PollingToolStripMenuItem.Size = New System.Drawing.Size(119, 22)
        Me.PollingToolStripMenuItem.Text = "Polling"
        '
        'TimeoutToolStripMenuItem1
        '
        Me.TimeoutToolStripMenuItem1.Name = "TimeoutToolStripMenuItem1"
        Me.TimeoutToolStripMenuItem1.Size = New System.Drawing.Size(119, 22)
        Me.TimeoutToolStripMenuItem1.Text = "Timeout"
        '
        'AdamUnitConfigurationToolStripMenuItem
        '
        Me.AdamUnitConfigurationToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.EntrySwitchChannelToolStripMenuItem, Me.StopperChannelToolStripMenuItem, Me.WarningChannelToolStripMenuItem})
        Me.AdamUnitConfigurationToolStripMenuItem.Name = "AdamUnitConfigurationToolStripMenuItem"
        Me.AdamUnitConfigurationToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.AdamUnitConfigurationToolStripMenuItem.Text = "Adam Unit Configuration"
        '
        'EntrySwitchChannelToolStripMenuItem
        '
        Me.EntrySwitchChannelToolStripMenuItem.Name = "EntrySwitchChannelToolStripMenuItem"
        Me.EntrySwitchChannelToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.EntrySwitchChannelToolStripMenuItem.Text = "Entry Switch Channel"
        '
        'StopperChannelToolStripMenuItem
        '
        Me.StopperChannelToolStripMenuItem.Name = "StopperChannelToolStripMenuItem"
        Me.StopperChannelToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.StopperChannelToolStripMenuItem.Text = "Stopper Channel"
        '
        'WarningChannelToolStripMenuItem
        '
        Me.WarningChannelToolStripMenuItem.Name = "WarningChannelToolStripMenuItem"
        Me.WarningChannelToolStripMenuItem.Size = New System.Drawing.Size(186, 22)
        Me.WarningChannelToolStripMenuItem.Text = "Warning Channel"
        '
        'RFiDPortSettingToolStripMenuItem
        '
        Me.RFiDPortSettingToolStripMenuItem.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ComportNameToolStripMenuItem})
        Me.RFiDPortSettingToolStripMenuItem.Name = "RFiDPortSettingToolStripMenuItem"
        Me.RFiDPortSettingToolStripMenuItem.Size = New System.Drawing.Size(208, 22)
        Me.RFiDPortSettingToolStripMenuItem.Text = "RFiD Port Setting"
        '
        'ComportNameToolStripMenuItem
        '
        Me.ComportNameToolStripMenuItem.Name = "ComportNameToolStripMenuItem"
        Me.ComportNameToolStripMenuItem.Size = New System.Drawing.Size(162, 22)
        Me.ComportNameToolStripMenuItem.Text = "Serial Port Name"
        '
        'StatusStrip
        '
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.lblIPAddress, Me.lblComputerName, Me.lblSensorPort, Me.lblRFiDPort, Me.lblSerialTimer, Me.lblPollingTimer})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 706)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Size = New System.Drawing.Size(1008, 24)
        Me.StatusStrip.TabIndex = 9
        Me.StatusStrip.Text = "StatusStrip1"
        '
        'lblIPAddress
        '
        Me.lblIPAddress.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblIPAddress.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblIPAddress.Name = "lblIPAddress"
        Me.lblIPAddress.Size = New System.Drawing.Size(66, 19)
        Me.lblIPAddress.Text = "IP Address"
        '
        'lblComputerName
        '
        Me.lblComputerName.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblComputerName.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblComputerName.Name = "lblComputerName"
        Me.lblComputerName.Size = New System.Drawing.Size(97, 19)
        Me.lblComputerName.Text = "ComputerName"
        '
        'lblSensorPort
        '
        Me.lblSensorPort.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblSensorPort.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblSensorPort.Name = "lblSensorPort"
        Me.lblSensorPort.Size = New System.Drawing.Size(68, 19)
        Me.lblSensorPort.Text = "SensorPort"
        '
        'lblRFiDPort
        '
        Me.lblRFiDPort.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblRFiDPort.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblRFiDPort.Name = "lblRFiDPort"
        Me.lblRFiDPort.Size = New System.Drawing.Size(57, 19)
        Me.lblRFiDPort.Text = "RFiDPort"
        '
        'lblSerialTimer
        '
        Me.lblSerialTimer.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblSerialTimer.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblSerialTimer.Name = "lblSerialTimer"
        Me.lblSerialTimer.Size = New System.Drawing.Size(73, 19)
        Me.lblSerialTimer.Text = "Serial Timer"
        '
        'lblPollingTimer
        '
        Me.lblPollingTimer.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
                    Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.lblPollingTimer.BorderStyle = System.Windows.Forms.Border3DStyle.Sunken
        Me.lblPollingTimer.Name = "lblPollingTimer"
        Me.lblPollingTimer.Size = New System.Drawing.Size(82, 19)
        Me.lblPollingTimer.Text = "Polling Timer"
        '
        'btnRestart
        '
        Me.btnRestart.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnRestart.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnRestart.Location = New System.Drawing.Point(456, 293)
        Me.btnRestart.Name = "btnRestart"
        Me.btnRestart.Size = New System.Drawing.Size(176, 61)
        Me.btnRestart.TabIndex = 10
        Me.btnRestart.Text = "Restart"
        '
        'frmKnockingBoxAuto_SerialNet
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1008, 730)
        Me.Controls.Add(Me.btnRestart)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.btnCloseGate)
        Me.Controls.Add(Me.btnOpenGate)
        Me.Controls.Add(Me.dg)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.lblMsg)
        Me.Controls.Add(Me.txtRFiD)
        Me.Controls.Add(Me.UltraLabel2)
        Me.Controls.Add(Me.UltraLabel1)
        Me.Controls.Add(Me.MenuStrip1)
        Me.MainMenuStrip = Me.MenuStrip1
        Me.Name = "frmKnockingBoxAuto_SerialNet"
        Me.Text = "Knocking Box"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.txtRFiD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dg, System.ComponentModel.ISupportInitialize).EndInit()
        Me.MenuStrip1.ResumeLayout(False)
        Me.MenuStrip1.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents UltraLabel1 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraLabel2 As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents txtRFiD As Infragistics.Win.UltraWinEditors.UltraTextEditor
    Friend WithEvents lblMsg As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblPrompt As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents dg As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents TagSerialPort As System.IO.Ports.SerialPort
    Friend WithEvents btnOpenGate As Infragistics.Win.Misc.UltraButton
    Friend WithEvents btnCloseGate As Infragistics.Win.Misc.UltraButton
    Friend WithEvents MenuStrip1 As System.Windows.Forms.MenuStrip
    Friend WithEvents FileToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ExitToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SetupToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DatabaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DelayTimerToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DisplayToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PollingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TimeoutToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AdamUnitConfigurationToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RFiDPortSettingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EntrySwitchChannelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StopperChannelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents WarningChannelToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ComportNameToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents lblIPAddress As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblComputerName As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblRFiDPort As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSensorPort As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents btnRestart As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblPollingTimer As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents lblSerialTimer As System.Windows.Forms.ToolStripStatusLabel

End Class
