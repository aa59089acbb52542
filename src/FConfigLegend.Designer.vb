<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FConfigLegend
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.numWidth = New System.Windows.Forms.NumericUpDown()
        Me.numHeight = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.dlgFont = New System.Windows.Forms.FontDialog()
        Me.cmdFont = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.cmdClose = New System.Windows.Forms.Button()
        Me.numPadding = New System.Windows.Forms.NumericUpDown()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.cmbPosition = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.cmbAlign = New System.Windows.Forms.ComboBox()
        Me.chkOnTop = New System.Windows.Forms.CheckBox()
        Me.numColValCount = New System.Windows.Forms.NumericUpDown()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.cmdBackColor = New System.Windows.Forms.Button()
        Me.cmdSave = New System.Windows.Forms.Button()
        Me.cmbConfig = New System.Windows.Forms.ComboBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.cmbFontAlign = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.dlgColor = New System.Windows.Forms.ColorDialog()
        Me.chkDrawBackground = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.chkDrawAtViewport = New System.Windows.Forms.CheckBox()
        Me.chkDrawHeaders = New System.Windows.Forms.CheckBox()
        Me.numMarginLeft = New System.Windows.Forms.NumericUpDown()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.numMarginTop = New System.Windows.Forms.NumericUpDown()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.chkHTML = New System.Windows.Forms.CheckBox()
        Me.chkCount = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.numScale = New System.Windows.Forms.NumericUpDown()
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numPadding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numColValCount, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMarginLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numMarginTop, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.numScale, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'numWidth
        '
        Me.numWidth.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numWidth.Location = New System.Drawing.Point(153, 55)
        Me.numWidth.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numWidth.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numWidth.Name = "numWidth"
        Me.numWidth.Size = New System.Drawing.Size(68, 20)
        Me.numWidth.TabIndex = 0
        Me.numWidth.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'numHeight
        '
        Me.numHeight.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numHeight.Location = New System.Drawing.Point(153, 81)
        Me.numHeight.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numHeight.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numHeight.Name = "numHeight"
        Me.numHeight.Size = New System.Drawing.Size(68, 20)
        Me.numHeight.TabIndex = 1
        Me.numHeight.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 57)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(34, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Breite"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 83)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(33, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "Höhe"
        '
        'cmdFont
        '
        Me.cmdFont.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdFont.Location = New System.Drawing.Point(153, 211)
        Me.cmdFont.Name = "cmdFont"
        Me.cmdFont.Size = New System.Drawing.Size(177, 23)
        Me.cmdFont.TabIndex = 4
        Me.cmdFont.Text = "Button1"
        Me.cmdFont.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 205)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(37, 13)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Schrift"
        '
        'cmdClose
        '
        Me.cmdClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdClose.Location = New System.Drawing.Point(243, 520)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.Size = New System.Drawing.Size(87, 23)
        Me.cmdClose.TabIndex = 5
        Me.cmdClose.Text = "Schließen"
        Me.cmdClose.UseVisualStyleBackColor = True
        '
        'numPadding
        '
        Me.numPadding.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numPadding.Location = New System.Drawing.Point(153, 107)
        Me.numPadding.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numPadding.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numPadding.Name = "numPadding"
        Me.numPadding.Size = New System.Drawing.Size(68, 20)
        Me.numPadding.TabIndex = 1
        Me.numPadding.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 109)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(46, 13)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Abstand"
        '
        'cmbPosition
        '
        Me.cmbPosition.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbPosition.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbPosition.FormattingEnabled = True
        Me.cmbPosition.Location = New System.Drawing.Point(153, 240)
        Me.cmbPosition.Name = "cmbPosition"
        Me.cmbPosition.Size = New System.Drawing.Size(177, 21)
        Me.cmbPosition.TabIndex = 6
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 243)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(44, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Position"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(12, 270)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(112, 31)
        Me.Label6.TabIndex = 3
        Me.Label6.Text = "Ausbreitung der Legenden Kategorien"
        '
        'cmbAlign
        '
        Me.cmbAlign.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbAlign.FormattingEnabled = True
        Me.cmbAlign.Items.AddRange(New Object() {"Vertikal", "Horizontal"})
        Me.cmbAlign.Location = New System.Drawing.Point(153, 270)
        Me.cmbAlign.Name = "cmbAlign"
        Me.cmbAlign.Size = New System.Drawing.Size(177, 21)
        Me.cmbAlign.TabIndex = 6
        '
        'chkOnTop
        '
        Me.chkOnTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOnTop.AutoSize = True
        Me.chkOnTop.Checked = True
        Me.chkOnTop.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkOnTop.Location = New System.Drawing.Point(17, 524)
        Me.chkOnTop.Name = "chkOnTop"
        Me.chkOnTop.Size = New System.Drawing.Size(128, 17)
        Me.chkOnTop.TabIndex = 7
        Me.chkOnTop.Text = "Immer im Vordergrund"
        Me.chkOnTop.UseVisualStyleBackColor = True
        Me.chkOnTop.Visible = False
        '
        'numColValCount
        '
        Me.numColValCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numColValCount.Location = New System.Drawing.Point(153, 185)
        Me.numColValCount.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        Me.numColValCount.Name = "numColValCount"
        Me.numColValCount.Size = New System.Drawing.Size(68, 20)
        Me.numColValCount.TabIndex = 1
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Location = New System.Drawing.Point(12, 187)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(130, 13)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Anzahl der Werte / Spalte"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(12, 305)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(86, 13)
        Me.Label8.TabIndex = 3
        Me.Label8.Text = "Hintergrundfarbe"
        '
        'cmdBackColor
        '
        Me.cmdBackColor.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdBackColor.FlatAppearance.BorderColor = System.Drawing.Color.Black
        Me.cmdBackColor.FlatAppearance.BorderSize = 2
        Me.cmdBackColor.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmdBackColor.Location = New System.Drawing.Point(153, 300)
        Me.cmdBackColor.Name = "cmdBackColor"
        Me.cmdBackColor.Size = New System.Drawing.Size(177, 23)
        Me.cmdBackColor.TabIndex = 4
        Me.cmdBackColor.Text = "Farbe wählen"
        Me.cmdBackColor.UseVisualStyleBackColor = True
        '
        'cmdSave
        '
        Me.cmdSave.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmdSave.Location = New System.Drawing.Point(243, 12)
        Me.cmdSave.Name = "cmdSave"
        Me.cmdSave.Size = New System.Drawing.Size(87, 21)
        Me.cmdSave.TabIndex = 5
        Me.cmdSave.Text = "Speichern"
        Me.ToolTip1.SetToolTip(Me.cmdSave, "Rechts klicken um gewählte Konfiguration zu löschen.")
        Me.cmdSave.UseVisualStyleBackColor = True
        '
        'cmbConfig
        '
        Me.cmbConfig.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbConfig.FormattingEnabled = True
        Me.cmbConfig.Location = New System.Drawing.Point(87, 12)
        Me.cmbConfig.Name = "cmbConfig"
        Me.cmbConfig.Size = New System.Drawing.Size(153, 21)
        Me.cmbConfig.TabIndex = 8
        '
        'Panel1
        '
        Me.Panel1.BackColor = TORTERIO.TORTERIO_Theming.Theming.CurrentTheme.AccentColor
        Me.Panel1.Location = New System.Drawing.Point(2, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(332, 3)
        Me.Panel1.TabIndex = 9
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(12, 15)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(69, 13)
        Me.Label9.TabIndex = 2
        Me.Label9.Text = "Konfiguration"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(12, 357)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(83, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Textausrichtung"
        '
        'cmbFontAlign
        '
        Me.cmbFontAlign.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cmbFontAlign.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbFontAlign.FormattingEnabled = True
        Me.cmbFontAlign.Items.AddRange(New Object() {"Links", "Rechts"})
        Me.cmbFontAlign.Location = New System.Drawing.Point(153, 354)
        Me.cmbFontAlign.Name = "cmbFontAlign"
        Me.cmbFontAlign.Size = New System.Drawing.Size(177, 21)
        Me.cmbFontAlign.TabIndex = 6
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(227, 187)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(83, 13)
        Me.Label11.TabIndex = 3
        Me.Label11.Text = "( 0 = unendlich )"
        '
        'chkDrawBackground
        '
        Me.chkDrawBackground.Location = New System.Drawing.Point(12, 329)
        Me.chkDrawBackground.Name = "chkDrawBackground"
        Me.chkDrawBackground.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDrawBackground.Size = New System.Drawing.Size(157, 19)
        Me.chkDrawBackground.TabIndex = 10
        Me.chkDrawBackground.Text = "Hintergrund Zeichnen"
        Me.chkDrawBackground.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDrawBackground.UseVisualStyleBackColor = True
        '
        'chkDrawAtViewport
        '
        Me.chkDrawAtViewport.Location = New System.Drawing.Point(12, 381)
        Me.chkDrawAtViewport.Name = "chkDrawAtViewport"
        Me.chkDrawAtViewport.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDrawAtViewport.Size = New System.Drawing.Size(157, 38)
        Me.chkDrawAtViewport.TabIndex = 10
        Me.chkDrawAtViewport.Text = "Im Ansichtsfenster zeichnen "
        Me.chkDrawAtViewport.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDrawAtViewport.UseVisualStyleBackColor = True
        '
        'chkDrawHeaders
        '
        Me.chkDrawHeaders.Location = New System.Drawing.Point(12, 425)
        Me.chkDrawHeaders.Name = "chkDrawHeaders"
        Me.chkDrawHeaders.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkDrawHeaders.Size = New System.Drawing.Size(157, 19)
        Me.chkDrawHeaders.TabIndex = 10
        Me.chkDrawHeaders.Text = "Überschriften anzeigen"
        Me.chkDrawHeaders.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkDrawHeaders.UseVisualStyleBackColor = True
        '
        'numMarginLeft
        '
        Me.numMarginLeft.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numMarginLeft.Location = New System.Drawing.Point(153, 133)
        Me.numMarginLeft.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.numMarginLeft.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMarginLeft.Name = "numMarginLeft"
        Me.numMarginLeft.Size = New System.Drawing.Size(68, 20)
        Me.numMarginLeft.TabIndex = 1
        Me.numMarginLeft.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(12, 135)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(111, 13)
        Me.Label12.TabIndex = 3
        Me.Label12.Text = "Abstand (links, rechts)"
        '
        'numMarginTop
        '
        Me.numMarginTop.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numMarginTop.Location = New System.Drawing.Point(153, 159)
        Me.numMarginTop.Maximum = New Decimal(New Integer() {800, 0, 0, 0})
        Me.numMarginTop.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.numMarginTop.Name = "numMarginTop"
        Me.numMarginTop.Size = New System.Drawing.Size(68, 20)
        Me.numMarginTop.TabIndex = 1
        Me.numMarginTop.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(12, 161)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(112, 13)
        Me.Label13.TabIndex = 3
        Me.Label13.Text = "Abstand (oben, unten)"
        '
        'chkHTML
        '
        Me.chkHTML.Checked = True
        Me.chkHTML.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkHTML.Location = New System.Drawing.Point(12, 499)
        Me.chkHTML.Name = "chkHTML"
        Me.chkHTML.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkHTML.Size = New System.Drawing.Size(157, 19)
        Me.chkHTML.TabIndex = 10
        Me.chkHTML.Text = "HTML zeichnen"
        Me.chkHTML.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkHTML.UseVisualStyleBackColor = True
        Me.chkHTML.Visible = False
        '
        'chkCount
        '
        Me.chkCount.Checked = True
        Me.chkCount.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkCount.Location = New System.Drawing.Point(12, 476)
        Me.chkCount.Name = "chkCount"
        Me.chkCount.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.chkCount.Size = New System.Drawing.Size(157, 19)
        Me.chkCount.TabIndex = 10
        Me.chkCount.Text = "Anzahl anzeigen"
        Me.chkCount.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.chkCount.UseVisualStyleBackColor = True
        Me.chkCount.Visible = False
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(12, 452)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(57, 13)
        Me.Label14.TabIndex = 2
        Me.Label14.Text = "Skalierung"
        '
        'numScale
        '
        Me.numScale.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.numScale.DecimalPlaces = 1
        Me.numScale.Increment = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numScale.Location = New System.Drawing.Point(153, 450)
        Me.numScale.Maximum = New Decimal(New Integer() {10, 0, 0, 0})
        Me.numScale.Minimum = New Decimal(New Integer() {1, 0, 0, 65536})
        Me.numScale.Name = "numScale"
        Me.numScale.Size = New System.Drawing.Size(68, 20)
        Me.numScale.TabIndex = 0
        Me.numScale.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'FConfigLegend
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(338, 552)
        Me.Controls.Add(Me.chkOnTop)
        Me.Controls.Add(Me.chkDrawAtViewport)
        Me.Controls.Add(Me.chkCount)
        Me.Controls.Add(Me.chkHTML)
        Me.Controls.Add(Me.chkDrawHeaders)
        Me.Controls.Add(Me.chkDrawBackground)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.cmbConfig)
        Me.Controls.Add(Me.cmbAlign)
        Me.Controls.Add(Me.cmbFontAlign)
        Me.Controls.Add(Me.cmbPosition)
        Me.Controls.Add(Me.cmdSave)
        Me.Controls.Add(Me.cmdClose)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.cmdBackColor)
        Me.Controls.Add(Me.cmdFont)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.numColValCount)
        Me.Controls.Add(Me.numMarginTop)
        Me.Controls.Add(Me.numMarginLeft)
        Me.Controls.Add(Me.numPadding)
        Me.Controls.Add(Me.numHeight)
        Me.Controls.Add(Me.numScale)
        Me.Controls.Add(Me.numWidth)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FConfigLegend"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Legende konfigurieren"
        CType(Me.numWidth, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numHeight, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numPadding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numColValCount, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMarginLeft, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numMarginTop, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.numScale, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents numWidth As System.Windows.Forms.NumericUpDown
    Friend WithEvents numHeight As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents dlgFont As System.Windows.Forms.FontDialog
    Friend WithEvents cmdFont As System.Windows.Forms.Button
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents numPadding As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents cmbPosition As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents cmbAlign As System.Windows.Forms.ComboBox
    Friend WithEvents chkOnTop As System.Windows.Forms.CheckBox
    Friend WithEvents numColValCount As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents cmdBackColor As System.Windows.Forms.Button
    Friend WithEvents cmdSave As System.Windows.Forms.Button
    Friend WithEvents cmbConfig As System.Windows.Forms.ComboBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents cmbFontAlign As System.Windows.Forms.ComboBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents dlgColor As System.Windows.Forms.ColorDialog
    Friend WithEvents chkDrawBackground As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents chkDrawAtViewport As System.Windows.Forms.CheckBox
    Friend WithEvents chkDrawHeaders As System.Windows.Forms.CheckBox
    Friend WithEvents numMarginLeft As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents numMarginTop As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents chkHTML As System.Windows.Forms.CheckBox
    Friend WithEvents chkCount As System.Windows.Forms.CheckBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents numScale As System.Windows.Forms.NumericUpDown
End Class
