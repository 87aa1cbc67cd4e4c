<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSendSO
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
        Dim Appearance25 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance27 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance9 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance5 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance6 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance7 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance8 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance14 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance15 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance16 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance17 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance18 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance19 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance20 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance10 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance13 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance11 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance12 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance29 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance34 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance35 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance21 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance22 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance23 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim UltraCalendarDateButton1 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Dim UltraCalendarDateButton2 As Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton = New Infragistics.Win.UltraWinSchedule.CalendarCombo.DateButton
        Dim Appearance4 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim Appearance26 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSendSO))
        Me.dgQuickBookSO = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.groupbox2 = New Infragistics.Win.Misc.UltraGroupBox
        Me.lblDeviceStatus = New Infragistics.Win.Misc.UltraLabel
        Me.dgQuickBookSODetails = New Infragistics.Win.UltraWinGrid.UltraGrid
        Me.UltraGroupBox2 = New Infragistics.Win.Misc.UltraGroupBox
        Me.btnExit = New Infragistics.Win.Misc.UltraButton
        Me.UltraGroupBox1 = New Infragistics.Win.Misc.UltraGroupBox
        Me.chkEnableFilter = New Infragistics.Win.UltraWinEditors.UltraCheckEditor
        Me.dtpkEndDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.dtpkStartDate = New Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
        Me.lblEndDate = New Infragistics.Win.Misc.UltraLabel
        Me.lblStartDate = New Infragistics.Win.Misc.UltraLabel
        Me.btnGetSOFromQuickBook = New Infragistics.Win.Misc.UltraButton
        Me.lblProgressStatus = New Infragistics.Win.Misc.UltraLabel
        Me.UltraProgressBar1 = New Infragistics.Win.UltraWinProgressBar.UltraProgressBar
        Me.btnSendSOToDevice = New Infragistics.Win.Misc.UltraButton
        Me.checkSyncTimer = New System.Windows.Forms.Timer(Me.components)
        Me.progressBarTimer = New System.Windows.Forms.Timer(Me.components)
        Me.lblStatusGetSO1 = New System.Windows.Forms.Label
        Me.lblStatusGetSO2 = New System.Windows.Forms.Label
        Me.gridNav2 = New OrderPickingManager.ucGridNavigation
        Me.gridNav1 = New OrderPickingManager.ucGridNavigation
        CType(Me.dgQuickBookSO, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.groupbox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.groupbox2.SuspendLayout()
        CType(Me.dgQuickBookSODetails, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox2.SuspendLayout()
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.UltraGroupBox1.SuspendLayout()
        CType(Me.chkEnableFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpkEndDate, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.dtpkStartDate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'dgQuickBookSO
        '
        Me.dgQuickBookSO.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance25.BackColor = System.Drawing.SystemColors.Window
        Appearance25.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.dgQuickBookSO.DisplayLayout.Appearance = Appearance25
        Me.dgQuickBookSO.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.dgQuickBookSO.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.dgQuickBookSO.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance27.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance27.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance27.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance27.BorderColor = System.Drawing.SystemColors.Window
        Me.dgQuickBookSO.DisplayLayout.GroupByBox.Appearance = Appearance27
        Appearance9.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dgQuickBookSO.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance9
        Me.dgQuickBookSO.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.dgQuickBookSO.DisplayLayout.GroupByBox.Hidden = True
        Appearance5.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance5.BackColor2 = System.Drawing.SystemColors.Control
        Appearance5.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance5.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dgQuickBookSO.DisplayLayout.GroupByBox.PromptAppearance = Appearance5
        Me.dgQuickBookSO.DisplayLayout.MaxColScrollRegions = 1
        Me.dgQuickBookSO.DisplayLayout.MaxRowScrollRegions = 1
        Appearance6.BackColor = System.Drawing.SystemColors.Window
        Appearance6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dgQuickBookSO.DisplayLayout.Override.ActiveCellAppearance = Appearance6
        Appearance7.BackColor = System.Drawing.SystemColors.Highlight
        Appearance7.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgQuickBookSO.DisplayLayout.Override.ActiveRowAppearance = Appearance7
        Me.dgQuickBookSO.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.dgQuickBookSO.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance8.BackColor = System.Drawing.SystemColors.Window
        Me.dgQuickBookSO.DisplayLayout.Override.CardAreaAppearance = Appearance8
        Appearance1.BorderColor = System.Drawing.Color.Silver
        Appearance1.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.dgQuickBookSO.DisplayLayout.Override.CellAppearance = Appearance1
        Me.dgQuickBookSO.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.dgQuickBookSO.DisplayLayout.Override.CellPadding = 0
        Appearance14.BackColor = System.Drawing.SystemColors.Control
        Appearance14.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance14.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance14.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance14.BorderColor = System.Drawing.SystemColors.Window
        Me.dgQuickBookSO.DisplayLayout.Override.GroupByRowAppearance = Appearance14
        Appearance15.TextHAlignAsString = "Left"
        Me.dgQuickBookSO.DisplayLayout.Override.HeaderAppearance = Appearance15
        Me.dgQuickBookSO.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.dgQuickBookSO.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance16.BackColor = System.Drawing.SystemColors.Window
        Appearance16.BorderColor = System.Drawing.Color.Silver
        Me.dgQuickBookSO.DisplayLayout.Override.RowAppearance = Appearance16
        Me.dgQuickBookSO.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[True]
        Appearance17.BackColor = System.Drawing.SystemColors.ControlLight
        Me.dgQuickBookSO.DisplayLayout.Override.TemplateAddRowAppearance = Appearance17
        Me.dgQuickBookSO.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.dgQuickBookSO.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.dgQuickBookSO.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.dgQuickBookSO.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgQuickBookSO.Location = New System.Drawing.Point(5, 20)
        Me.dgQuickBookSO.Name = "dgQuickBookSO"
        Me.dgQuickBookSO.Size = New System.Drawing.Size(948, 181)
        Me.dgQuickBookSO.TabIndex = 3
        Me.dgQuickBookSO.Text = "UltraGrid1"
        '
        'groupbox2
        '
        Me.groupbox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.groupbox2.Controls.Add(Me.lblDeviceStatus)
        Me.groupbox2.Controls.Add(Me.gridNav2)
        Me.groupbox2.Controls.Add(Me.dgQuickBookSODetails)
        Appearance3.FontData.BoldAsString = "True"
        Me.groupbox2.HeaderAppearance = Appearance3
        Me.groupbox2.Location = New System.Drawing.Point(12, 346)
        Me.groupbox2.Name = "groupbox2"
        Me.groupbox2.Size = New System.Drawing.Size(958, 263)
        Me.groupbox2.TabIndex = 9
        Me.groupbox2.Text = "Details"
        '
        'lblDeviceStatus
        '
        Me.lblDeviceStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance21.FontData.BoldAsString = "True"
        Appearance21.FontData.SizeInPoints = 12.0!
        Appearance21.ForeColor = System.Drawing.Color.Red
        Appearance21.TextHAlignAsString = "Right"
        Me.lblDeviceStatus.Appearance = Appearance21
        Me.lblDeviceStatus.Location = New System.Drawing.Point(670, 226)
        Me.lblDeviceStatus.Name = "lblDeviceStatus"
        Me.lblDeviceStatus.Size = New System.Drawing.Size(282, 31)
        Me.lblDeviceStatus.TabIndex = 5
        Me.lblDeviceStatus.Text = "Device Disconnected"
        '
        'dgQuickBookSODetails
        '
        Me.dgQuickBookSODetails.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Appearance22.BackColor = System.Drawing.SystemColors.Window
        Appearance22.BorderColor = System.Drawing.SystemColors.InactiveCaption
        Me.dgQuickBookSODetails.DisplayLayout.Appearance = Appearance22
        Me.dgQuickBookSODetails.DisplayLayout.AutoFitStyle = Infragistics.Win.UltraWinGrid.AutoFitStyle.ResizeAllColumns
        Me.dgQuickBookSODetails.DisplayLayout.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.dgQuickBookSODetails.DisplayLayout.CaptionVisible = Infragistics.Win.DefaultableBoolean.[False]
        Appearance23.BackColor = System.Drawing.SystemColors.ActiveBorder
        Appearance23.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance23.BackGradientStyle = Infragistics.Win.GradientStyle.Vertical
        Appearance23.BorderColor = System.Drawing.SystemColors.Window
        Me.dgQuickBookSODetails.DisplayLayout.GroupByBox.Appearance = Appearance23
        Appearance12.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dgQuickBookSODetails.DisplayLayout.GroupByBox.BandLabelAppearance = Appearance12
        Me.dgQuickBookSODetails.DisplayLayout.GroupByBox.BorderStyle = Infragistics.Win.UIElementBorderStyle.Solid
        Me.dgQuickBookSODetails.DisplayLayout.GroupByBox.Hidden = True
        Appearance13.BackColor = System.Drawing.SystemColors.ControlLightLight
        Appearance13.BackColor2 = System.Drawing.SystemColors.Control
        Appearance13.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance13.ForeColor = System.Drawing.SystemColors.GrayText
        Me.dgQuickBookSODetails.DisplayLayout.GroupByBox.PromptAppearance = Appearance13
        Me.dgQuickBookSODetails.DisplayLayout.MaxColScrollRegions = 1
        Me.dgQuickBookSODetails.DisplayLayout.MaxRowScrollRegions = 1
        Appearance11.BackColor = System.Drawing.SystemColors.Window
        Appearance11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.dgQuickBookSODetails.DisplayLayout.Override.ActiveCellAppearance = Appearance11
        Appearance34.BackColor = System.Drawing.SystemColors.Highlight
        Appearance34.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.dgQuickBookSODetails.DisplayLayout.Override.ActiveRowAppearance = Appearance34
        Me.dgQuickBookSODetails.DisplayLayout.Override.BorderStyleCell = Infragistics.Win.UIElementBorderStyle.Dotted
        Me.dgQuickBookSODetails.DisplayLayout.Override.BorderStyleRow = Infragistics.Win.UIElementBorderStyle.Dotted
        Appearance35.BackColor = System.Drawing.SystemColors.Window
        Me.dgQuickBookSODetails.DisplayLayout.Override.CardAreaAppearance = Appearance35
        Appearance29.BorderColor = System.Drawing.Color.Silver
        Appearance29.TextTrimming = Infragistics.Win.TextTrimming.EllipsisCharacter
        Me.dgQuickBookSODetails.DisplayLayout.Override.CellAppearance = Appearance29
        Me.dgQuickBookSODetails.DisplayLayout.Override.CellClickAction = Infragistics.Win.UltraWinGrid.CellClickAction.RowSelect
        Me.dgQuickBookSODetails.DisplayLayout.Override.CellPadding = 0
        Appearance2.BackColor = System.Drawing.SystemColors.Control
        Appearance2.BackColor2 = System.Drawing.SystemColors.ControlDark
        Appearance2.BackGradientAlignment = Infragistics.Win.GradientAlignment.Element
        Appearance2.BackGradientStyle = Infragistics.Win.GradientStyle.Horizontal
        Appearance2.BorderColor = System.Drawing.SystemColors.Window
        Me.dgQuickBookSODetails.DisplayLayout.Override.GroupByRowAppearance = Appearance2
        Appearance10.TextHAlignAsString = "Left"
        Me.dgQuickBookSODetails.DisplayLayout.Override.HeaderAppearance = Appearance10
        Me.dgQuickBookSODetails.DisplayLayout.Override.HeaderClickAction = Infragistics.Win.UltraWinGrid.HeaderClickAction.SortSingle
        Me.dgQuickBookSODetails.DisplayLayout.Override.HeaderStyle = Infragistics.Win.HeaderStyle.WindowsXPCommand
        Appearance4.BackColor = System.Drawing.SystemColors.Window
        Appearance4.BorderColor = System.Drawing.Color.Silver
        Me.dgQuickBookSODetails.DisplayLayout.Override.RowAppearance = Appearance4
        Me.dgQuickBookSODetails.DisplayLayout.Override.RowSelectors = Infragistics.Win.DefaultableBoolean.[True]
        Appearance26.BackColor = System.Drawing.SystemColors.ControlLight
        Me.dgQuickBookSODetails.DisplayLayout.Override.TemplateAddRowAppearance = Appearance26
        Me.dgQuickBookSODetails.DisplayLayout.ScrollBounds = Infragistics.Win.UltraWinGrid.ScrollBounds.ScrollToFill
        Me.dgQuickBookSODetails.DisplayLayout.ScrollStyle = Infragistics.Win.UltraWinGrid.ScrollStyle.Immediate
        Me.dgQuickBookSODetails.DisplayLayout.ViewStyleBand = Infragistics.Win.UltraWinGrid.ViewStyleBand.OutlookGroupBy
        Me.dgQuickBookSODetails.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.dgQuickBookSODetails.Location = New System.Drawing.Point(5, 20)
        Me.dgQuickBookSODetails.Name = "dgQuickBookSODetails"
        Me.dgQuickBookSODetails.Size = New System.Drawing.Size(947, 197)
        Me.dgQuickBookSODetails.TabIndex = 3
        Me.dgQuickBookSODetails.Text = "UltraGrid2"
        '
        'UltraGroupBox2
        '
        Me.UltraGroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraGroupBox2.Controls.Add(Me.gridNav1)
        Me.UltraGroupBox2.Controls.Add(Me.dgQuickBookSO)
        Appearance19.FontData.BoldAsString = "True"
        Me.UltraGroupBox2.HeaderAppearance = Appearance19
        Me.UltraGroupBox2.Location = New System.Drawing.Point(12, 92)
        Me.UltraGroupBox2.Name = "UltraGroupBox2"
        Me.UltraGroupBox2.Size = New System.Drawing.Size(959, 248)
        Me.UltraGroupBox2.TabIndex = 8
        Me.UltraGroupBox2.Text = "Sales Orders From QuickBook"
        '
        'btnExit
        '
        Me.btnExit.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnExit.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnExit.Location = New System.Drawing.Point(837, 620)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(133, 40)
        Me.btnExit.TabIndex = 2
        Me.btnExit.Text = "Exit"
        '
        'UltraGroupBox1
        '
        Me.UltraGroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.UltraGroupBox1.Controls.Add(Me.lblStatusGetSO2)
        Me.UltraGroupBox1.Controls.Add(Me.lblStatusGetSO1)
        Me.UltraGroupBox1.Controls.Add(Me.chkEnableFilter)
        Me.UltraGroupBox1.Controls.Add(Me.dtpkEndDate)
        Me.UltraGroupBox1.Controls.Add(Me.dtpkStartDate)
        Me.UltraGroupBox1.Controls.Add(Me.lblEndDate)
        Me.UltraGroupBox1.Controls.Add(Me.lblStartDate)
        Me.UltraGroupBox1.Controls.Add(Me.btnGetSOFromQuickBook)
        Me.UltraGroupBox1.Location = New System.Drawing.Point(12, 4)
        Me.UltraGroupBox1.Name = "UltraGroupBox1"
        Me.UltraGroupBox1.Size = New System.Drawing.Size(958, 82)
        Me.UltraGroupBox1.TabIndex = 7
        '
        'chkEnableFilter
        '
        Me.chkEnableFilter.Location = New System.Drawing.Point(10, 6)
        Me.chkEnableFilter.Name = "chkEnableFilter"
        Me.chkEnableFilter.Size = New System.Drawing.Size(109, 14)
        Me.chkEnableFilter.TabIndex = 6
        Me.chkEnableFilter.Text = "Enable Filter"
        '
        'dtpkEndDate
        '
        Me.dtpkEndDate.DateButtons.Add(UltraCalendarDateButton1)
        Me.dtpkEndDate.Enabled = False
        Me.dtpkEndDate.Location = New System.Drawing.Point(89, 51)
        Me.dtpkEndDate.Name = "dtpkEndDate"
        Me.dtpkEndDate.NonAutoSizeHeight = 21
        Me.dtpkEndDate.Size = New System.Drawing.Size(183, 21)
        Me.dtpkEndDate.TabIndex = 5
        Me.dtpkEndDate.Value = New Date(2010, 12, 2, 0, 0, 0, 0)
        '
        'dtpkStartDate
        '
        Me.dtpkStartDate.DateButtons.Add(UltraCalendarDateButton2)
        Me.dtpkStartDate.Enabled = False
        Me.dtpkStartDate.Location = New System.Drawing.Point(89, 26)
        Me.dtpkStartDate.Name = "dtpkStartDate"
        Me.dtpkStartDate.NonAutoSizeHeight = 21
        Me.dtpkStartDate.Size = New System.Drawing.Size(183, 21)
        Me.dtpkStartDate.TabIndex = 4
        Me.dtpkStartDate.Value = New Date(2010, 12, 2, 0, 0, 0, 0)
        '
        'lblEndDate
        '
        Me.lblEndDate.Enabled = False
        Me.lblEndDate.Location = New System.Drawing.Point(10, 51)
        Me.lblEndDate.Name = "lblEndDate"
        Me.lblEndDate.Size = New System.Drawing.Size(73, 25)
        Me.lblEndDate.TabIndex = 3
        Me.lblEndDate.Text = "End Date:"
        '
        'lblStartDate
        '
        Me.lblStartDate.Enabled = False
        Me.lblStartDate.Location = New System.Drawing.Point(10, 28)
        Me.lblStartDate.Name = "lblStartDate"
        Me.lblStartDate.Size = New System.Drawing.Size(73, 25)
        Me.lblStartDate.TabIndex = 1
        Me.lblStartDate.Text = "Start Date:"
        '
        'btnGetSOFromQuickBook
        '
        Me.btnGetSOFromQuickBook.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnGetSOFromQuickBook.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnGetSOFromQuickBook.Location = New System.Drawing.Point(790, 20)
        Me.btnGetSOFromQuickBook.Name = "btnGetSOFromQuickBook"
        Me.btnGetSOFromQuickBook.Size = New System.Drawing.Size(162, 52)
        Me.btnGetSOFromQuickBook.TabIndex = 0
        Me.btnGetSOFromQuickBook.Text = "Get S.0 From QuickBook"
        '
        'lblProgressStatus
        '
        Me.lblProgressStatus.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance20.FontData.BoldAsString = "True"
        Appearance20.FontData.SizeInPoints = 10.0!
        Appearance20.ForeColor = System.Drawing.Color.Red
        Appearance20.TextHAlignAsString = "Left"
        Appearance20.TextVAlignAsString = "Middle"
        Me.lblProgressStatus.Appearance = Appearance20
        Me.lblProgressStatus.Location = New System.Drawing.Point(501, 620)
        Me.lblProgressStatus.Name = "lblProgressStatus"
        Me.lblProgressStatus.Size = New System.Drawing.Size(132, 35)
        Me.lblProgressStatus.TabIndex = 12
        Me.lblProgressStatus.Text = "Please Wait ..."
        Me.lblProgressStatus.Visible = False
        '
        'UltraProgressBar1
        '
        Me.UltraProgressBar1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Appearance18.BackColor = System.Drawing.Color.Transparent
        Appearance18.FontData.BoldAsString = "True"
        Me.UltraProgressBar1.Appearance = Appearance18
        Me.UltraProgressBar1.Location = New System.Drawing.Point(14, 620)
        Me.UltraProgressBar1.Name = "UltraProgressBar1"
        Me.UltraProgressBar1.Size = New System.Drawing.Size(481, 35)
        Me.UltraProgressBar1.TabIndex = 11
        Me.UltraProgressBar1.Text = "[Formatted]"
        Me.UltraProgressBar1.Visible = False
        '
        'btnSendSOToDevice
        '
        Me.btnSendSOToDevice.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSendSOToDevice.Enabled = False
        Me.btnSendSOToDevice.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Bold)
        Me.btnSendSOToDevice.Location = New System.Drawing.Point(698, 620)
        Me.btnSendSOToDevice.Name = "btnSendSOToDevice"
        Me.btnSendSOToDevice.Size = New System.Drawing.Size(133, 40)
        Me.btnSendSOToDevice.TabIndex = 10
        Me.btnSendSOToDevice.Text = "Send S.O To Device"
        '
        'checkSyncTimer
        '
        Me.checkSyncTimer.Enabled = True
        Me.checkSyncTimer.Interval = 1000
        '
        'progressBarTimer
        '
        Me.progressBarTimer.Interval = 1000
        '
        'lblStatusGetSO1
        '
        Me.lblStatusGetSO1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusGetSO1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusGetSO1.ForeColor = System.Drawing.Color.Red
        Me.lblStatusGetSO1.Location = New System.Drawing.Point(454, 19)
        Me.lblStatusGetSO1.Name = "lblStatusGetSO1"
        Me.lblStatusGetSO1.Size = New System.Drawing.Size(330, 17)
        Me.lblStatusGetSO1.TabIndex = 7
        Me.lblStatusGetSO1.Text = "Please wait while getting data from QuickBook ..."
        Me.lblStatusGetSO1.Visible = False
        '
        'lblStatusGetSO2
        '
        Me.lblStatusGetSO2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblStatusGetSO2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblStatusGetSO2.ForeColor = System.Drawing.Color.Red
        Me.lblStatusGetSO2.Location = New System.Drawing.Point(454, 38)
        Me.lblStatusGetSO2.Name = "lblStatusGetSO2"
        Me.lblStatusGetSO2.Size = New System.Drawing.Size(330, 17)
        Me.lblStatusGetSO2.TabIndex = 8
        Me.lblStatusGetSO2.Text = "It may take a few minutes..."
        Me.lblStatusGetSO2.Visible = False
        '
        'gridNav2
        '
        Me.gridNav2.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridNav2.Location = New System.Drawing.Point(2, 220)
        Me.gridNav2.MyGrid = Nothing
        Me.gridNav2.Name = "gridNav2"
        Me.gridNav2.Size = New System.Drawing.Size(240, 35)
        Me.gridNav2.TabIndex = 4
        '
        'gridNav1
        '
        Me.gridNav1.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.gridNav1.Location = New System.Drawing.Point(2, 207)
        Me.gridNav1.MyGrid = Nothing
        Me.gridNav1.Name = "gridNav1"
        Me.gridNav1.Size = New System.Drawing.Size(240, 35)
        Me.gridNav1.TabIndex = 4
        '
        'frmSendSO
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(983, 677)
        Me.Controls.Add(Me.btnExit)
        Me.Controls.Add(Me.lblProgressStatus)
        Me.Controls.Add(Me.UltraProgressBar1)
        Me.Controls.Add(Me.btnSendSOToDevice)
        Me.Controls.Add(Me.groupbox2)
        Me.Controls.Add(Me.UltraGroupBox2)
        Me.Controls.Add(Me.UltraGroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmSendSO"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Send Sales Orders To Device"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.dgQuickBookSO, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.groupbox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.groupbox2.ResumeLayout(False)
        CType(Me.dgQuickBookSODetails, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.UltraGroupBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox2.ResumeLayout(False)
        CType(Me.UltraGroupBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.UltraGroupBox1.ResumeLayout(False)
        Me.UltraGroupBox1.PerformLayout()
        CType(Me.chkEnableFilter, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpkEndDate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.dtpkStartDate, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents dgQuickBookSO As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents gridNav2 As ucGridNavigation
    Friend WithEvents gridNav1 As ucGridNavigation
    Friend WithEvents groupbox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents dgQuickBookSODetails As Infragistics.Win.UltraWinGrid.UltraGrid
    Friend WithEvents UltraGroupBox2 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents btnExit As Infragistics.Win.Misc.UltraButton
    Friend WithEvents UltraGroupBox1 As Infragistics.Win.Misc.UltraGroupBox
    Friend WithEvents btnGetSOFromQuickBook As Infragistics.Win.Misc.UltraButton
    Friend WithEvents lblDeviceStatus As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblProgressStatus As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents UltraProgressBar1 As Infragistics.Win.UltraWinProgressBar.UltraProgressBar
    Friend WithEvents btnSendSOToDevice As Infragistics.Win.Misc.UltraButton
    Friend WithEvents dtpkStartDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents lblEndDate As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents lblStartDate As Infragistics.Win.Misc.UltraLabel
    Friend WithEvents chkEnableFilter As Infragistics.Win.UltraWinEditors.UltraCheckEditor
    Friend WithEvents dtpkEndDate As Infragistics.Win.UltraWinSchedule.UltraCalendarCombo
    Friend WithEvents checkSyncTimer As System.Windows.Forms.Timer
    Friend WithEvents progressBarTimer As System.Windows.Forms.Timer
    Friend WithEvents lblStatusGetSO2 As System.Windows.Forms.Label
    Friend WithEvents lblStatusGetSO1 As System.Windows.Forms.Label
End Class
