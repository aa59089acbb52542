Partial Class PropertyColoring
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PropertyColoring))
        Me.cmdLoadCollectedValues = New System.Windows.Forms.Button
        Me.cmbCategory = New System.Windows.Forms.ComboBox
        Me.cmbProperties = New System.Windows.Forms.ComboBox
        Me.lblCategory = New System.Windows.Forms.Label
        Me.lblPropertyName = New System.Windows.Forms.Label
        Me.dgColor = New TORTERIO.TORTERIO_DataGridView
        Me.cmnuDG = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuSetActive = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSetInactive = New System.Windows.Forms.ToolStripMenuItem
        Me.mnusep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuSetColor = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSetTransparency = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuSetHatchStyle = New System.Windows.Forms.ToolStripMenuItem
        Me.mnusep3 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuDeleteRows = New System.Windows.Forms.ToolStripMenuItem
        Me.chkCurrCat = New System.Windows.Forms.CheckBox
        Me.cmdRefresh = New System.Windows.Forms.Button
        Me.chkCurrProp = New System.Windows.Forms.CheckBox
        Me.cmdClearColorTable = New System.Windows.Forms.Button
        Me.dlgColor = New System.Windows.Forms.ColorDialog
        Me.lstCond = New TORTERIO.TORTERIO_ListView
        Me.lstcolCat = New System.Windows.Forms.ColumnHeader
        Me.lstcolProp = New System.Windows.Forms.ColumnHeader
        Me.cmdClearCond = New System.Windows.Forms.Button
        Me.chkColorUp = New System.Windows.Forms.CheckBox
        Me.cmdAddCond = New System.Windows.Forms.Button
        Me.chkRemFields = New System.Windows.Forms.CheckBox
        Me.cmdSave = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.chkLegend = New System.Windows.Forms.CheckBox
        Me.chkUsedColor = New System.Windows.Forms.CheckBox
        Me.chkPrintFull = New System.Windows.Forms.CheckBox
        Me.toolTipMain = New System.Windows.Forms.ToolTip(Me.components)
        Me.cmdImportOldDefinition = New System.Windows.Forms.Button
        Me.cmdExportDefinition = New System.Windows.Forms.Button
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.hlp = New TORTERIO.BLL.TORTERIOHelpProvider
        Me.chkShowCount = New System.Windows.Forms.CheckBox
        Me.chkShowEmpties = New System.Windows.Forms.CheckBox
        Me.tabOptions = New System.Windows.Forms.TableLayoutPanel
        Me.Panel2 = New System.Windows.Forms.Panel
        Me.cmdConfigLegend = New System.Windows.Forms.Button
        Me.cmsLegende = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmnuLegendeBearbeiten = New System.Windows.Forms.ToolStripMenuItem
        Me.cmnuLegendeExport = New System.Windows.Forms.ToolStripMenuItem
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.chkStandardSum = New System.Windows.Forms.CheckBox
        Me.cmnuAddCond = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.cmdReload = New System.Windows.Forms.Button
        Me.cmdAddSum = New System.Windows.Forms.Button
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewNumericUpDownColumn1 = New DataGridViewNumericUpDownColumn
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewNumericUpDownColumn2 = New DataGridViewNumericUpDownColumn
        Me.DataGridViewNumericUpDownColumn3 = New DataGridViewNumericUpDownColumn
        Me.DataGridViewNumericUpDownColumn4 = New DataGridViewNumericUpDownColumn
        Me.spbAddCond = New TORTERIO.SplitButton
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.lstSum = New TORTERIO.TORTERIO_ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader
        Me.cmdClearSum = New System.Windows.Forms.Button
        Me.lblColor = New System.Windows.Forms.Label
        Me.lblSum = New System.Windows.Forms.Label
        Me.flpButtons = New System.Windows.Forms.FlowLayoutPanel
        Me.colCategory = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colProperty = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPropertyValue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPropNEqu = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPropGT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPropLT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colPropLike = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colOperatorSort = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colColor = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAlpha = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colAlpha1 = New DataGridViewNumericUpDownColumn
        Me.colRed = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colGreen = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colBlue = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.colRed1 = New DataGridViewNumericUpDownColumn
        Me.colGreen1 = New DataGridViewNumericUpDownColumn
        Me.colBlue1 = New DataGridViewNumericUpDownColumn
        Me.colHatchStyle = New System.Windows.Forms.DataGridViewComboBoxColumn
        Me.colEnabled = New System.Windows.Forms.DataGridViewCheckBoxColumn
        Me.colFromDatabase = New System.Windows.Forms.DataGridViewCheckBoxColumn
        CType(Me.dgColor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.cmnuDG.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.tabOptions.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.cmsLegende.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.flpButtons.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmdLoadCollectedValues
        '
        Me.hlp.SetHelpKeyword(Me.cmdLoadCollectedValues, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungBeschreibung")
        Me.hlp.SetHelpNavigator(Me.cmdLoadCollectedValues, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdLoadCollectedValues.Location = New System.Drawing.Point(3, 17)
        Me.cmdLoadCollectedValues.Name = "cmdLoadCollectedValues"
        Me.hlp.SetShowHelp(Me.cmdLoadCollectedValues, True)
        Me.cmdLoadCollectedValues.Size = New System.Drawing.Size(164, 24)
        Me.cmdLoadCollectedValues.TabIndex = 0
        Me.cmdLoadCollectedValues.Text = "Gesammelte Werte laden..."
        Me.cmdLoadCollectedValues.UseVisualStyleBackColor = True
        '
        'cmbCategory
        '
        Me.cmbCategory.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbCategory.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbCategory.Enabled = False
        Me.cmbCategory.FormattingEnabled = True
        Me.hlp.SetHelpKeyword(Me.cmbCategory, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungBeschreibung")
        Me.hlp.SetHelpNavigator(Me.cmbCategory, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbCategory.Location = New System.Drawing.Point(74, 53)
        Me.cmbCategory.Name = "cmbCategory"
        Me.hlp.SetShowHelp(Me.cmbCategory, True)
        Me.cmbCategory.Size = New System.Drawing.Size(264, 21)
        Me.cmbCategory.TabIndex = 2
        '
        'cmbProperties
        '
        Me.cmbProperties.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbProperties.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbProperties.Enabled = False
        Me.cmbProperties.FormattingEnabled = True
        Me.hlp.SetHelpKeyword(Me.cmbProperties, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungAdd")
        Me.hlp.SetHelpNavigator(Me.cmbProperties, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmbProperties.Location = New System.Drawing.Point(74, 80)
        Me.cmbProperties.Name = "cmbProperties"
        Me.hlp.SetShowHelp(Me.cmbProperties, True)
        Me.cmbProperties.Size = New System.Drawing.Size(188, 21)
        Me.cmbProperties.TabIndex = 3
        '
        'lblCategory
        '
        Me.lblCategory.AutoSize = True
        Me.lblCategory.Location = New System.Drawing.Point(0, 56)
        Me.lblCategory.Name = "lblCategory"
        Me.lblCategory.Size = New System.Drawing.Size(52, 13)
        Me.lblCategory.TabIndex = 5
        Me.lblCategory.Text = "Kategorie"
        '
        'lblPropertyName
        '
        Me.lblPropertyName.AutoSize = True
        Me.lblPropertyName.Location = New System.Drawing.Point(0, 83)
        Me.lblPropertyName.Name = "lblPropertyName"
        Me.lblPropertyName.Size = New System.Drawing.Size(63, 13)
        Me.lblPropertyName.TabIndex = 6
        Me.lblPropertyName.Text = "Eigenschaft"
        '
        'dgColor
        '
        Me.dgColor.AllowUserToAddRows = False
        Me.dgColor.AllowUserToResizeRows = False
        Me.dgColor.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.dgColor.BackgroundColor = System.Drawing.Color.White
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgColor.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.dgColor.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgColor.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colCategory, Me.colProperty, Me.colPropertyValue, Me.colPropNEqu, Me.colPropGT, Me.colPropLT, Me.colPropLike, Me.colOperatorSort, Me.colColor, Me.colAlpha, Me.colAlpha1, Me.colRed, Me.colGreen, Me.colBlue, Me.colRed1, Me.colGreen1, Me.colBlue1, Me.colHatchStyle, Me.colEnabled, Me.colFromDatabase})
        Me.dgColor.ContextMenuStrip = Me.cmnuDG
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Tahoma", 8.0!)
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.dgColor.DefaultCellStyle = DataGridViewCellStyle2
        Me.hlp.SetHelpKeyword(Me.dgColor, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungBeschreibung")
        Me.hlp.SetHelpNavigator(Me.dgColor, System.Windows.Forms.HelpNavigator.Topic)
        Me.dgColor.Location = New System.Drawing.Point(0, 0)
        Me.dgColor.Name = "dgColor"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgColor.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.dgColor.RowHeadersWidth = 20
        Me.hlp.SetShowHelp(Me.dgColor, True)
        Me.dgColor.Size = New System.Drawing.Size(335, 220)
        Me.dgColor.TabIndex = 0
        '
        'cmnuDG
        '
        Me.cmnuDG.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuSetActive, Me.mnuSetInactive, Me.mnusep2, Me.mnuSetColor, Me.mnuSetTransparency, Me.mnuSetHatchStyle, Me.mnusep3, Me.mnuDeleteRows})
        Me.cmnuDG.Name = "cmnuDG"
        Me.cmnuDG.Size = New System.Drawing.Size(210, 148)
        '
        'mnuSetActive
        '
        Me.mnuSetActive.Name = "mnuSetActive"
        Me.mnuSetActive.Size = New System.Drawing.Size(209, 22)
        Me.mnuSetActive.Text = "Aktiv setzen"
        '
        'mnuSetInactive
        '
        Me.mnuSetInactive.Name = "mnuSetInactive"
        Me.mnuSetInactive.Size = New System.Drawing.Size(209, 22)
        Me.mnuSetInactive.Text = "Inaktiv setzen"
        '
        'mnusep2
        '
        Me.mnusep2.Name = "mnusep2"
        Me.mnusep2.Size = New System.Drawing.Size(206, 6)
        '
        'mnuSetColor
        '
        Me.mnuSetColor.Name = "mnuSetColor"
        Me.mnuSetColor.Size = New System.Drawing.Size(209, 22)
        Me.mnuSetColor.Text = "Farbe setzen..."
        '
        'mnuSetTransparency
        '
        Me.mnuSetTransparency.Name = "mnuSetTransparency"
        Me.mnuSetTransparency.Size = New System.Drawing.Size(209, 22)
        Me.mnuSetTransparency.Text = "Sättigung setzen"
        '
        'mnuSetHatchStyle
        '
        Me.mnuSetHatchStyle.Name = "mnuSetHatchStyle"
        Me.mnuSetHatchStyle.Size = New System.Drawing.Size(209, 22)
        Me.mnuSetHatchStyle.Text = "Muster setzen..."
        '
        'mnusep3
        '
        Me.mnusep3.Name = "mnusep3"
        Me.mnusep3.Size = New System.Drawing.Size(206, 6)
        '
        'mnuDeleteRows
        '
        Me.mnuDeleteRows.Image = CType(resources.GetObject("mnuDeleteRows.Image"), System.Drawing.Image)
        Me.mnuDeleteRows.Name = "mnuDeleteRows"
        Me.mnuDeleteRows.Size = New System.Drawing.Size(209, 22)
        Me.mnuDeleteRows.Text = "Aktuelle Auswahl löschen"
        '
        'chkCurrCat
        '
        Me.chkCurrCat.AutoSize = True
        Me.chkCurrCat.Checked = True
        Me.chkCurrCat.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hlp.SetHelpKeyword(Me.chkCurrCat, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkCurrCat, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkCurrCat.Location = New System.Drawing.Point(3, 3)
        Me.chkCurrCat.Name = "chkCurrCat"
        Me.hlp.SetShowHelp(Me.chkCurrCat, True)
        Me.chkCurrCat.Size = New System.Drawing.Size(99, 17)
        Me.chkCurrCat.TabIndex = 8
        Me.chkCurrCat.Text = "Akt. Kategorien"
        Me.toolTipMain.SetToolTip(Me.chkCurrCat, "Nur aktuelle Kategorie(n)")
        Me.chkCurrCat.UseVisualStyleBackColor = True
        '
        'cmdRefresh
        '
        Me.cmdRefresh.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdRefresh, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungReload")
        Me.hlp.SetHelpNavigator(Me.cmdRefresh, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdRefresh.Location = New System.Drawing.Point(257, 3)
        Me.cmdRefresh.Name = "cmdRefresh"
        Me.hlp.SetShowHelp(Me.cmdRefresh, True)
        Me.cmdRefresh.Size = New System.Drawing.Size(80, 24)
        Me.cmdRefresh.TabIndex = 17
        Me.cmdRefresh.Text = "Aktualisieren"
        Me.cmdRefresh.UseVisualStyleBackColor = True
        '
        'chkCurrProp
        '
        Me.chkCurrProp.AutoSize = True
        Me.chkCurrProp.Checked = True
        Me.chkCurrProp.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hlp.SetHelpKeyword(Me.chkCurrProp, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkCurrProp, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkCurrProp.Location = New System.Drawing.Point(3, 26)
        Me.chkCurrProp.Name = "chkCurrProp"
        Me.hlp.SetShowHelp(Me.chkCurrProp, True)
        Me.chkCurrProp.Size = New System.Drawing.Size(116, 17)
        Me.chkCurrProp.TabIndex = 9
        Me.chkCurrProp.Text = "Akt. Eigenschaften"
        Me.toolTipMain.SetToolTip(Me.chkCurrProp, "Nur aktuelle Eigenschaft(en)")
        Me.chkCurrProp.UseVisualStyleBackColor = True
        '
        'cmdClearColorTable
        '
        Me.cmdClearColorTable.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdClearColorTable, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungLeeren")
        Me.hlp.SetHelpNavigator(Me.cmdClearColorTable, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdClearColorTable.Location = New System.Drawing.Point(159, 3)
        Me.cmdClearColorTable.Name = "cmdClearColorTable"
        Me.hlp.SetShowHelp(Me.cmdClearColorTable, True)
        Me.cmdClearColorTable.Size = New System.Drawing.Size(92, 24)
        Me.cmdClearColorTable.TabIndex = 16
        Me.cmdClearColorTable.Text = "Farbdef. leeren"
        Me.toolTipMain.SetToolTip(Me.cmdClearColorTable, "Farbdefinitionen leeren")
        Me.cmdClearColorTable.UseVisualStyleBackColor = True
        '
        'lstCond
        '
        Me.lstCond.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstCond.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.lstcolCat, Me.lstcolProp})
        Me.hlp.SetHelpKeyword(Me.lstCond, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungBeschreibung")
        Me.hlp.SetHelpNavigator(Me.lstCond, System.Windows.Forms.HelpNavigator.Topic)
        Me.lstCond.Location = New System.Drawing.Point(74, 107)
        Me.lstCond.Name = "lstCond"
        Me.hlp.SetShowHelp(Me.lstCond, True)
        Me.lstCond.Size = New System.Drawing.Size(264, 92)
        Me.lstCond.TabIndex = 6
        Me.lstCond.UseCompatibleStateImageBehavior = False
        Me.lstCond.View = System.Windows.Forms.View.Details
        '
        'lstcolCat
        '
        Me.lstcolCat.Text = "Kategorie"
        Me.lstcolCat.Width = 122
        '
        'lstcolProp
        '
        Me.lstcolProp.Text = "Eigenschaft"
        Me.lstcolProp.Width = 127
        '
        'cmdClearCond
        '
        Me.cmdClearCond.Enabled = False
        Me.hlp.SetHelpKeyword(Me.cmdClearCond, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungBeschreibung")
        Me.hlp.SetHelpNavigator(Me.cmdClearCond, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdClearCond.Image = CType(resources.GetObject("cmdClearCond.Image"), System.Drawing.Image)
        Me.cmdClearCond.Location = New System.Drawing.Point(37, 136)
        Me.cmdClearCond.Name = "cmdClearCond"
        Me.hlp.SetShowHelp(Me.cmdClearCond, True)
        Me.cmdClearCond.Size = New System.Drawing.Size(31, 25)
        Me.cmdClearCond.TabIndex = 5
        Me.cmdClearCond.UseVisualStyleBackColor = True
        '
        'chkColorUp
        '
        Me.chkColorUp.Appearance = System.Windows.Forms.Appearance.Button
        Me.chkColorUp.AutoSize = True
        Me.chkColorUp.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.hlp.SetHelpKeyword(Me.chkColorUp, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungAdd")
        Me.hlp.SetHelpNavigator(Me.chkColorUp, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkColorUp.Location = New System.Drawing.Point(18, 176)
        Me.chkColorUp.Name = "chkColorUp"
        Me.hlp.SetShowHelp(Me.chkColorUp, True)
        Me.chkColorUp.Size = New System.Drawing.Size(50, 23)
        Me.chkColorUp.TabIndex = 7
        Me.chkColorUp.Text = "Färben"
        Me.chkColorUp.UseVisualStyleBackColor = False
        '
        'cmdAddCond
        '
        Me.cmdAddCond.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddCond.Enabled = False
        Me.hlp.SetHelpKeyword(Me.cmdAddCond, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungAdd")
        Me.hlp.SetHelpNavigator(Me.cmdAddCond, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdAddCond.Image = CType(resources.GetObject("cmdAddCond.Image"), System.Drawing.Image)
        Me.cmdAddCond.Location = New System.Drawing.Point(265, 17)
        Me.cmdAddCond.Margin = New System.Windows.Forms.Padding(0)
        Me.cmdAddCond.Name = "cmdAddCond"
        Me.hlp.SetShowHelp(Me.cmdAddCond, True)
        Me.cmdAddCond.Size = New System.Drawing.Size(29, 24)
        Me.cmdAddCond.TabIndex = 4
        Me.cmdAddCond.UseVisualStyleBackColor = True
        Me.cmdAddCond.Visible = False
        '
        'chkRemFields
        '
        Me.chkRemFields.AutoSize = True
        Me.hlp.SetHelpKeyword(Me.chkRemFields, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkRemFields, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkRemFields.Location = New System.Drawing.Point(3, 26)
        Me.chkRemFields.Name = "chkRemFields"
        Me.hlp.SetShowHelp(Me.chkRemFields, True)
        Me.chkRemFields.Size = New System.Drawing.Size(127, 17)
        Me.chkRemFields.TabIndex = 14
        Me.chkRemFields.Text = "Opt.  Felder anzeigen"
        Me.toolTipMain.SetToolTip(Me.chkRemFields, "Optionale Felder anzeigen")
        Me.chkRemFields.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.hlp.SetHelpKeyword(Me.cmdSave, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungSave")
        Me.hlp.SetHelpNavigator(Me.cmdSave, System.Windows.Forms.HelpNavigator.Topic)
        Me.cmdSave.Image = CType(resources.GetObject("cmdSave.Image"), System.Drawing.Image)
        Me.cmdSave.Location = New System.Drawing.Point(3, 3)
        Me.cmdSave.Name = "cmdSave"
        Me.hlp.SetShowHelp(Me.cmdSave, True)
        Me.cmdSave.Size = New System.Drawing.Size(33, 24)
        Me.cmdSave.TabIndex = 15
        Me.toolTipMain.SetToolTip(Me.cmdSave, "Speichern der Farbtabelle.")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Panel1.Controls.Add(Me.dgColor)
        Me.Panel1.Location = New System.Drawing.Point(3, 428)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(335, 220)
        Me.Panel1.TabIndex = 17
        '
        'chkLegend
        '
        Me.chkLegend.AutoSize = True
        Me.chkLegend.Checked = True
        Me.chkLegend.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hlp.SetHelpKeyword(Me.chkLegend, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkLegend, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkLegend.Location = New System.Drawing.Point(3, 49)
        Me.chkLegend.Name = "chkLegend"
        Me.hlp.SetShowHelp(Me.chkLegend, True)
        Me.chkLegend.Size = New System.Drawing.Size(114, 17)
        Me.chkLegend.TabIndex = 11
        Me.chkLegend.Text = "Legende zeichnen"
        Me.chkLegend.UseVisualStyleBackColor = True
        '
        'chkUsedColor
        '
        Me.chkUsedColor.AutoSize = True
        Me.hlp.SetHelpKeyword(Me.chkUsedColor, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkUsedColor, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkUsedColor.Location = New System.Drawing.Point(3, 49)
        Me.chkUsedColor.Name = "chkUsedColor"
        Me.hlp.SetShowHelp(Me.chkUsedColor, True)
        Me.chkUsedColor.Size = New System.Drawing.Size(114, 17)
        Me.chkUsedColor.TabIndex = 10
        Me.chkUsedColor.Text = "Benutzte anzeigen"
        Me.chkUsedColor.UseVisualStyleBackColor = True
        '
        'chkPrintFull
        '
        Me.chkPrintFull.AutoSize = True
        Me.chkPrintFull.Checked = True
        Me.chkPrintFull.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hlp.SetHelpKeyword(Me.chkPrintFull, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkPrintFull, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkPrintFull.Location = New System.Drawing.Point(3, 3)
        Me.chkPrintFull.Name = "chkPrintFull"
        Me.hlp.SetShowHelp(Me.chkPrintFull, True)
        Me.chkPrintFull.Size = New System.Drawing.Size(128, 17)
        Me.chkPrintFull.TabIndex = 13
        Me.chkPrintFull.Text = "Drucken in Vollfarben"
        Me.chkPrintFull.UseVisualStyleBackColor = True
        '
        'cmdImportOldDefinition
        '
        Me.cmdImportOldDefinition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdImportOldDefinition.Image = CType(resources.GetObject("cmdImportOldDefinition.Image"), System.Drawing.Image)
        Me.cmdImportOldDefinition.Location = New System.Drawing.Point(81, 3)
        Me.cmdImportOldDefinition.Name = "cmdImportOldDefinition"
        Me.cmdImportOldDefinition.Size = New System.Drawing.Size(33, 24)
        Me.cmdImportOldDefinition.TabIndex = 15
        Me.toolTipMain.SetToolTip(Me.cmdImportOldDefinition, "Importieren einer Farbtabelle")
        Me.cmdImportOldDefinition.UseVisualStyleBackColor = True
        '
        'cmdExportDefinition
        '
        Me.cmdExportDefinition.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdExportDefinition.Image = CType(resources.GetObject("cmdExportDefinition.Image"), System.Drawing.Image)
        Me.cmdExportDefinition.Location = New System.Drawing.Point(120, 3)
        Me.cmdExportDefinition.Name = "cmdExportDefinition"
        Me.cmdExportDefinition.Size = New System.Drawing.Size(33, 24)
        Me.cmdExportDefinition.TabIndex = 15
        Me.toolTipMain.SetToolTip(Me.cmdExportDefinition, "Exportieren der Farbtabelle")
        Me.cmdExportDefinition.UseVisualStyleBackColor = True
        '
        'cmdHelp
        '
        Me.cmdHelp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdHelp.Image = CType(resources.GetObject("cmdHelp.Image"), System.Drawing.Image)
        Me.cmdHelp.Location = New System.Drawing.Point(307, 18)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.Size = New System.Drawing.Size(31, 23)
        Me.cmdHelp.TabIndex = 1
        Me.cmdHelp.UseVisualStyleBackColor = True
        '
        'chkShowCount
        '
        Me.chkShowCount.AutoSize = True
        Me.chkShowCount.Checked = True
        Me.chkShowCount.CheckState = System.Windows.Forms.CheckState.Checked
        Me.hlp.SetHelpKeyword(Me.chkShowCount, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungCheckbox")
        Me.hlp.SetHelpNavigator(Me.chkShowCount, System.Windows.Forms.HelpNavigator.Topic)
        Me.chkShowCount.Location = New System.Drawing.Point(3, 95)
        Me.chkShowCount.Name = "chkShowCount"
        Me.hlp.SetShowHelp(Me.chkShowCount, True)
        Me.chkShowCount.Size = New System.Drawing.Size(104, 17)
        Me.chkShowCount.TabIndex = 16
        Me.chkShowCount.Text = "Anzahl anzeigen"
        Me.chkShowCount.UseVisualStyleBackColor = True
        '
        'chkShowEmpties
        '
        Me.chkShowEmpties.AutoSize = True
        Me.chkShowEmpties.Location = New System.Drawing.Point(3, 72)
        Me.chkShowEmpties.Name = "chkShowEmpties"
        Me.chkShowEmpties.Size = New System.Drawing.Size(131, 17)
        Me.chkShowEmpties.TabIndex = 10
        Me.chkShowEmpties.Text = "Leere Werte anzeigen"
        Me.chkShowEmpties.UseVisualStyleBackColor = True
        '
        'tabOptions
        '
        Me.tabOptions.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tabOptions.ColumnCount = 2
        Me.tabOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 49.25373!))
        Me.tabOptions.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.74627!))
        Me.tabOptions.Controls.Add(Me.Panel2, 1, 0)
        Me.tabOptions.Controls.Add(Me.Panel3, 0, 0)
        Me.tabOptions.Location = New System.Drawing.Point(3, 303)
        Me.tabOptions.Name = "tabOptions"
        Me.tabOptions.RowCount = 1
        Me.tabOptions.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tabOptions.Size = New System.Drawing.Size(335, 122)
        Me.tabOptions.TabIndex = 18
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.chkShowCount)
        Me.Panel2.Controls.Add(Me.cmdConfigLegend)
        Me.Panel2.Controls.Add(Me.chkLegend)
        Me.Panel2.Controls.Add(Me.chkRemFields)
        Me.Panel2.Controls.Add(Me.chkPrintFull)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(167, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(165, 116)
        Me.Panel2.TabIndex = 0
        '
        'cmdConfigLegend
        '
        Me.cmdConfigLegend.ContextMenuStrip = Me.cmsLegende
        Me.cmdConfigLegend.Location = New System.Drawing.Point(3, 68)
        Me.cmdConfigLegend.Name = "cmdConfigLegend"
        Me.cmdConfigLegend.Size = New System.Drawing.Size(64, 21)
        Me.cmdConfigLegend.TabIndex = 15
        Me.cmdConfigLegend.Text = "Legende"
        Me.cmdConfigLegend.UseVisualStyleBackColor = True
        '
        'cmsLegende
        '
        Me.cmsLegende.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.cmnuLegendeBearbeiten, Me.cmnuLegendeExport})
        Me.cmsLegende.Name = "cmsLegende"
        Me.cmsLegende.Size = New System.Drawing.Size(219, 48)
        '
        'cmnuLegendeBearbeiten
        '
        Me.cmnuLegendeBearbeiten.Image = CType(resources.GetObject("cmnuLegendeBearbeiten.Image"), System.Drawing.Image)
        Me.cmnuLegendeBearbeiten.Name = "cmnuLegendeBearbeiten"
        Me.cmnuLegendeBearbeiten.Size = New System.Drawing.Size(218, 22)
        Me.cmnuLegendeBearbeiten.Text = "Legende bearbeiten"
        '
        'cmnuLegendeExport
        '
        Me.cmnuLegendeExport.Image = CType(resources.GetObject("cmnuLegendeExport.Image"), System.Drawing.Image)
        Me.cmnuLegendeExport.Name = "cmnuLegendeExport"
        Me.cmnuLegendeExport.Size = New System.Drawing.Size(218, 22)
        Me.cmnuLegendeExport.Text = "Legende exportieren (Excel)"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.chkStandardSum)
        Me.Panel3.Controls.Add(Me.chkCurrCat)
        Me.Panel3.Controls.Add(Me.chkCurrProp)
        Me.Panel3.Controls.Add(Me.chkShowEmpties)
        Me.Panel3.Controls.Add(Me.chkUsedColor)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(158, 116)
        Me.Panel3.TabIndex = 0
        '
        'chkStandardSum
        '
        Me.chkStandardSum.AutoSize = True
        Me.chkStandardSum.Location = New System.Drawing.Point(3, 95)
        Me.chkStandardSum.Name = "chkStandardSum"
        Me.chkStandardSum.Size = New System.Drawing.Size(125, 17)
        Me.chkStandardSum.TabIndex = 11
        Me.chkStandardSum.Text = "Standardsummierung"
        Me.chkStandardSum.UseVisualStyleBackColor = True
        '
        'cmnuAddCond
        '
        Me.cmnuAddCond.Name = "cmnuAddCond"
        Me.cmnuAddCond.Size = New System.Drawing.Size(61, 4)
        '
        'cmdReload
        '
        Me.cmdReload.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.cmdReload.Image = CType(resources.GetObject("cmdReload.Image"), System.Drawing.Image)
        Me.cmdReload.Location = New System.Drawing.Point(42, 3)
        Me.cmdReload.Name = "cmdReload"
        Me.cmdReload.Size = New System.Drawing.Size(33, 24)
        Me.cmdReload.TabIndex = 15
        Me.cmdReload.UseVisualStyleBackColor = True
        '
        'cmdAddSum
        '
        Me.cmdAddSum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdAddSum.Enabled = False
        Me.cmdAddSum.Font = New System.Drawing.Font("Microsoft Sans Serif", 11.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdAddSum.Location = New System.Drawing.Point(314, 79)
        Me.cmdAddSum.Name = "cmdAddSum"
        Me.cmdAddSum.Size = New System.Drawing.Size(24, 24)
        Me.cmdAddSum.TabIndex = 20
        Me.cmdAddSum.Text = "Σ"
        Me.cmdAddSum.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.DataPropertyName = "Category"
        Me.DataGridViewTextBoxColumn1.HeaderText = "Kategorie"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.DataPropertyName = "PropertyName"
        Me.DataGridViewTextBoxColumn2.HeaderText = "Eigenschaft"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.DataPropertyName = "PropertyValue"
        Me.DataGridViewTextBoxColumn3.HeaderText = "Wert"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.DataPropertyName = "PropertyValueNEqu"
        Me.DataGridViewTextBoxColumn4.HeaderText = "Ungleich"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.Visible = False
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.DataPropertyName = "PropertyValueGT"
        Me.DataGridViewTextBoxColumn5.HeaderText = "Grösser"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.Visible = False
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.DataPropertyName = "PropertyValueLT"
        Me.DataGridViewTextBoxColumn6.HeaderText = "Kleiner"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.Visible = False
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.DataPropertyName = "PropertyValueLike"
        Me.DataGridViewTextBoxColumn7.HeaderText = "Wie"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.Visible = False
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.DataPropertyName = "OperatorSort"
        Me.DataGridViewTextBoxColumn8.HeaderText = "Op. Sort"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.Visible = False
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.DataPropertyName = "Hatch"
        Me.DataGridViewTextBoxColumn9.HeaderText = "Muster"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.Visible = False
        Me.DataGridViewTextBoxColumn9.Width = 40
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.DataPropertyName = "Alpha"
        Me.DataGridViewTextBoxColumn10.HeaderText = "Farbe"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.Visible = False
        Me.DataGridViewTextBoxColumn10.Width = 40
        '
        'DataGridViewNumericUpDownColumn1
        '
        Me.DataGridViewNumericUpDownColumn1.DataPropertyName = "Alpha"
        Me.DataGridViewNumericUpDownColumn1.HeaderText = "Sättigung"
        Me.DataGridViewNumericUpDownColumn1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.DataGridViewNumericUpDownColumn1.Name = "DataGridViewNumericUpDownColumn1"
        Me.DataGridViewNumericUpDownColumn1.Readonly = False
        Me.DataGridViewNumericUpDownColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewNumericUpDownColumn1.Width = 60
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.DataPropertyName = "Alpha"
        Me.DataGridViewTextBoxColumn11.HeaderText = "Sättigung"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.Visible = False
        Me.DataGridViewTextBoxColumn11.Width = 60
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.DataPropertyName = "Red"
        Me.DataGridViewTextBoxColumn12.HeaderText = "Rot"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.Visible = False
        Me.DataGridViewTextBoxColumn12.Width = 40
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.DataPropertyName = "Green"
        Me.DataGridViewTextBoxColumn13.HeaderText = "Grün"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.Visible = False
        Me.DataGridViewTextBoxColumn13.Width = 40
        '
        'DataGridViewNumericUpDownColumn2
        '
        Me.DataGridViewNumericUpDownColumn2.DataPropertyName = "Red"
        Me.DataGridViewNumericUpDownColumn2.HeaderText = "Rot"
        Me.DataGridViewNumericUpDownColumn2.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.DataGridViewNumericUpDownColumn2.Name = "DataGridViewNumericUpDownColumn2"
        Me.DataGridViewNumericUpDownColumn2.Readonly = False
        Me.DataGridViewNumericUpDownColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewNumericUpDownColumn2.Visible = False
        Me.DataGridViewNumericUpDownColumn2.Width = 40
        '
        'DataGridViewNumericUpDownColumn3
        '
        Me.DataGridViewNumericUpDownColumn3.DataPropertyName = "Green"
        Me.DataGridViewNumericUpDownColumn3.HeaderText = "Grün"
        Me.DataGridViewNumericUpDownColumn3.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.DataGridViewNumericUpDownColumn3.Name = "DataGridViewNumericUpDownColumn3"
        Me.DataGridViewNumericUpDownColumn3.Readonly = False
        Me.DataGridViewNumericUpDownColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewNumericUpDownColumn3.Visible = False
        Me.DataGridViewNumericUpDownColumn3.Width = 40
        '
        'DataGridViewNumericUpDownColumn4
        '
        Me.DataGridViewNumericUpDownColumn4.DataPropertyName = "Blue"
        Me.DataGridViewNumericUpDownColumn4.HeaderText = "Blau"
        Me.DataGridViewNumericUpDownColumn4.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.DataGridViewNumericUpDownColumn4.Name = "DataGridViewNumericUpDownColumn4"
        Me.DataGridViewNumericUpDownColumn4.Readonly = False
        Me.DataGridViewNumericUpDownColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.DataGridViewNumericUpDownColumn4.Visible = False
        Me.DataGridViewNumericUpDownColumn4.Width = 40
        '
        'spbAddCond
        '
        Me.spbAddCond.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.spbAddCond.AutoSize = True
        Me.spbAddCond.ContextMenuStrip = Me.cmnuAddCond
        Me.spbAddCond.Enabled = False
        Me.spbAddCond.Image = CType(resources.GetObject("spbAddCond.Image"), System.Drawing.Image)
        Me.spbAddCond.Location = New System.Drawing.Point(268, 79)
        Me.spbAddCond.Name = "spbAddCond"
        Me.spbAddCond.Size = New System.Drawing.Size(40, 24)
        Me.spbAddCond.SplitMenu = Nothing
        Me.spbAddCond.SplitMenuStrip = Me.cmnuAddCond
        Me.spbAddCond.TabIndex = 19
        Me.spbAddCond.UseVisualStyleBackColor = True
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.DataPropertyName = "Blue"
        Me.DataGridViewTextBoxColumn14.HeaderText = "Blau"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.Visible = False
        Me.DataGridViewTextBoxColumn14.Width = 40
        '
        'lstSum
        '
        Me.lstSum.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstSum.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.lstSum.Location = New System.Drawing.Point(74, 205)
        Me.lstSum.Name = "lstSum"
        Me.lstSum.Size = New System.Drawing.Size(264, 92)
        Me.lstSum.TabIndex = 6
        Me.lstSum.UseCompatibleStateImageBehavior = False
        Me.lstSum.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Kategorie"
        Me.ColumnHeader1.Width = 122
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Eigenschaft"
        Me.ColumnHeader2.Width = 127
        '
        'cmdClearSum
        '
        Me.cmdClearSum.Enabled = False
        Me.cmdClearSum.Image = CType(resources.GetObject("cmdClearSum.Image"), System.Drawing.Image)
        Me.cmdClearSum.Location = New System.Drawing.Point(37, 234)
        Me.cmdClearSum.Name = "cmdClearSum"
        Me.cmdClearSum.Size = New System.Drawing.Size(31, 25)
        Me.cmdClearSum.TabIndex = 5
        Me.cmdClearSum.UseVisualStyleBackColor = True
        '
        'lblColor
        '
        Me.lblColor.AutoSize = True
        Me.lblColor.Location = New System.Drawing.Point(13, 107)
        Me.lblColor.Name = "lblColor"
        Me.lblColor.Size = New System.Drawing.Size(55, 26)
        Me.lblColor.TabIndex = 6
        Me.lblColor.Text = "Eingefärbt" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nach:"
        Me.lblColor.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'lblSum
        '
        Me.lblSum.AutoSize = True
        Me.lblSum.Location = New System.Drawing.Point(18, 205)
        Me.lblSum.Name = "lblSum"
        Me.lblSum.Size = New System.Drawing.Size(50, 26)
        Me.lblSum.TabIndex = 6
        Me.lblSum.Text = "Summiert" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "nach:"
        Me.lblSum.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'flpButtons
        '
        Me.flpButtons.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.flpButtons.AutoSize = True
        Me.flpButtons.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.flpButtons.BackColor = System.Drawing.Color.White
        Me.flpButtons.Controls.Add(Me.cmdSave)
        Me.flpButtons.Controls.Add(Me.cmdReload)
        Me.flpButtons.Controls.Add(Me.cmdImportOldDefinition)
        Me.flpButtons.Controls.Add(Me.cmdExportDefinition)
        Me.flpButtons.Controls.Add(Me.cmdClearColorTable)
        Me.flpButtons.Controls.Add(Me.cmdRefresh)
        Me.flpButtons.Location = New System.Drawing.Point(0, 651)
        Me.flpButtons.Margin = New System.Windows.Forms.Padding(0)
        Me.flpButtons.Name = "flpButtons"
        Me.flpButtons.Size = New System.Drawing.Size(340, 30)
        Me.flpButtons.TabIndex = 21
        '
        'colCategory
        '
        Me.colCategory.DataPropertyName = "Category"
        Me.colCategory.HeaderText = "Kategorie"
        Me.colCategory.Name = "colCategory"
        Me.colCategory.ReadOnly = True
        '
        'colProperty
        '
        Me.colProperty.DataPropertyName = "PropertyName"
        Me.colProperty.HeaderText = "Eigenschaft"
        Me.colProperty.Name = "colProperty"
        Me.colProperty.ReadOnly = True
        '
        'colPropertyValue
        '
        Me.colPropertyValue.DataPropertyName = "PropertyValue"
        Me.colPropertyValue.HeaderText = "Wert"
        Me.colPropertyValue.Name = "colPropertyValue"
        '
        'colPropNEqu
        '
        Me.colPropNEqu.DataPropertyName = "PropertyValueNEqu"
        Me.colPropNEqu.HeaderText = "Ungleich"
        Me.colPropNEqu.Name = "colPropNEqu"
        Me.colPropNEqu.Visible = False
        '
        'colPropGT
        '
        Me.colPropGT.DataPropertyName = "PropertyValueGT"
        Me.colPropGT.HeaderText = "Grösser"
        Me.colPropGT.Name = "colPropGT"
        Me.colPropGT.Visible = False
        '
        'colPropLT
        '
        Me.colPropLT.DataPropertyName = "PropertyValueLT"
        Me.colPropLT.HeaderText = "Kleiner"
        Me.colPropLT.Name = "colPropLT"
        Me.colPropLT.Visible = False
        '
        'colPropLike
        '
        Me.colPropLike.DataPropertyName = "PropertyValueLike"
        Me.colPropLike.HeaderText = "Wie"
        Me.colPropLike.Name = "colPropLike"
        Me.colPropLike.Visible = False
        '
        'colOperatorSort
        '
        Me.colOperatorSort.DataPropertyName = "OperatorSort"
        Me.colOperatorSort.HeaderText = "Op. Sort"
        Me.colOperatorSort.Name = "colOperatorSort"
        Me.colOperatorSort.Visible = False
        '
        'colColor
        '
        Me.colColor.DataPropertyName = "Color"
        Me.colColor.HeaderText = "Farbe"
        Me.colColor.Name = "colColor"
        Me.colColor.ReadOnly = True
        Me.colColor.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Programmatic
        Me.colColor.Width = 40
        '
        'colAlpha
        '
        Me.colAlpha.DataPropertyName = "Alpha"
        Me.colAlpha.HeaderText = "Sättigung"
        Me.colAlpha.Name = "colAlpha"
        Me.colAlpha.Visible = False
        Me.colAlpha.Width = 60
        '
        'colAlpha1
        '
        Me.colAlpha1.DataPropertyName = "Alpha"
        Me.colAlpha1.HeaderText = "Sättigung"
        Me.colAlpha1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.colAlpha1.Name = "colAlpha1"
        Me.colAlpha1.Readonly = False
        Me.colAlpha1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colAlpha1.Width = 60
        '
        'colRed
        '
        Me.colRed.DataPropertyName = "Red"
        Me.colRed.HeaderText = "Rot"
        Me.colRed.Name = "colRed"
        Me.colRed.Visible = False
        Me.colRed.Width = 40
        '
        'colGreen
        '
        Me.colGreen.DataPropertyName = "Green"
        Me.colGreen.HeaderText = "Grün"
        Me.colGreen.Name = "colGreen"
        Me.colGreen.Visible = False
        Me.colGreen.Width = 40
        '
        'colBlue
        '
        Me.colBlue.DataPropertyName = "Blue"
        Me.colBlue.HeaderText = "Blau"
        Me.colBlue.Name = "colBlue"
        Me.colBlue.Visible = False
        Me.colBlue.Width = 40
        '
        'colRed1
        '
        Me.colRed1.DataPropertyName = "Red"
        Me.colRed1.HeaderText = "Rot"
        Me.colRed1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.colRed1.Name = "colRed1"
        Me.colRed1.Readonly = False
        Me.colRed1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colRed1.Visible = False
        Me.colRed1.Width = 40
        '
        'colGreen1
        '
        Me.colGreen1.DataPropertyName = "Green"
        Me.colGreen1.HeaderText = "Grün"
        Me.colGreen1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.colGreen1.Name = "colGreen1"
        Me.colGreen1.Readonly = False
        Me.colGreen1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colGreen1.Visible = False
        Me.colGreen1.Width = 40
        '
        'colBlue1
        '
        Me.colBlue1.DataPropertyName = "Blue"
        Me.colBlue1.HeaderText = "Blau"
        Me.colBlue1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.colBlue1.Name = "colBlue1"
        Me.colBlue1.Readonly = False
        Me.colBlue1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colBlue1.Visible = False
        Me.colBlue1.Width = 40
        '
        'colHatchStyle
        '
        Me.colHatchStyle.DataPropertyName = "Hatch"
        Me.colHatchStyle.HeaderText = "Muster"
        Me.colHatchStyle.Name = "colHatchStyle"
        Me.colHatchStyle.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.colHatchStyle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        Me.colHatchStyle.Width = 135
        '
        'colEnabled
        '
        Me.colEnabled.DataPropertyName = "ENABLED"
        Me.colEnabled.HeaderText = "Aktiv"
        Me.colEnabled.Name = "colEnabled"
        Me.colEnabled.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.Automatic
        '
        'colFromDatabase
        '
        Me.colFromDatabase.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.colFromDatabase.DataPropertyName = "fromDatabase"
        Me.colFromDatabase.HeaderText = "Aus Datenbank"
        Me.colFromDatabase.Name = "colFromDatabase"
        Me.colFromDatabase.ReadOnly = True
        Me.colFromDatabase.TrueValue = ""
        '
        'PropertyColoring
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSize = True
        Me.BackColor = System.Drawing.Color.White
        Me.Controls.Add(Me.flpButtons)
        Me.Controls.Add(Me.cmdAddSum)
        Me.Controls.Add(Me.tabOptions)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.chkColorUp)
        Me.Controls.Add(Me.spbAddCond)
        Me.Controls.Add(Me.lstCond)
        Me.Controls.Add(Me.lstSum)
        Me.Controls.Add(Me.cmdClearCond)
        Me.Controls.Add(Me.lblPropertyName)
        Me.Controls.Add(Me.lblCategory)
        Me.Controls.Add(Me.cmbProperties)
        Me.Controls.Add(Me.cmbCategory)
        Me.Controls.Add(Me.cmdLoadCollectedValues)
        Me.Controls.Add(Me.cmdClearSum)
        Me.Controls.Add(Me.cmdAddCond)
        Me.Controls.Add(Me.lblColor)
        Me.Controls.Add(Me.lblSum)
        Me.hlp.SetHelpKeyword(Me, "ms-its:hilfesystem.chm::/Eigenschaften_Färbung.chm::/eigenschaftenfaerbung.htm#E" & _
        "igenschaftenfaerbungBeschreibung")
        Me.hlp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "PropertyColoring"
        Me.hlp.SetShowHelp(Me, True)
        Me.Size = New System.Drawing.Size(346, 681)
        CType(Me.dgColor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.cmnuDG.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.tabOptions.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.cmsLegende.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.flpButtons.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
