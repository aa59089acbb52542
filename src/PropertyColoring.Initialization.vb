Partial Class PropertyColoring
    Inherits TORTERIO.PlugInLib.AbstractPlugInUC

    Friend WithEvents DataGridViewTextBoxColumn12 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn13 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn14 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents spbAddCond As TORTERIO.SplitButton
    Friend WithEvents cmnuAddCond As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mnuSetHatchStyle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents cmdReload As System.Windows.Forms.Button
    Friend WithEvents cmdImportOldDefinition As System.Windows.Forms.Button
    Friend WithEvents cmdAddSum As System.Windows.Forms.Button
    Friend WithEvents DataGridViewNumericUpDownColumn1 As DataGridViewNumericUpDownColumn
    Friend WithEvents DataGridViewNumericUpDownColumn2 As DataGridViewNumericUpDownColumn
    Friend WithEvents DataGridViewNumericUpDownColumn3 As DataGridViewNumericUpDownColumn
    Friend WithEvents DataGridViewNumericUpDownColumn4 As DataGridViewNumericUpDownColumn
    Friend WithEvents lstSum As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents cmdClearSum As System.Windows.Forms.Button
    Friend WithEvents lblColor As System.Windows.Forms.Label
    Friend WithEvents lblSum As System.Windows.Forms.Label
    Friend WithEvents cmdExportDefinition As System.Windows.Forms.Button
    Friend WithEvents chkStandardSum As System.Windows.Forms.CheckBox
    Friend WithEvents chkShowCount As CheckBox
    Friend WithEvents cmsLegende As ContextMenuStrip
    Friend WithEvents cmnuLegendeBearbeiten As ToolStripMenuItem
    Friend WithEvents cmnuLegendeExport As ToolStripMenuItem
    Friend WithEvents flpButtons As FlowLayoutPanel
    Friend WithEvents colCategory As DataGridViewTextBoxColumn
    Friend WithEvents colProperty As DataGridViewTextBoxColumn
    Friend WithEvents colPropertyValue As DataGridViewTextBoxColumn
    Friend WithEvents colPropNEqu As DataGridViewTextBoxColumn
    Friend WithEvents colPropGT As DataGridViewTextBoxColumn
    Friend WithEvents colPropLT As DataGridViewTextBoxColumn
    Friend WithEvents colPropLike As DataGridViewTextBoxColumn
    Friend WithEvents colOperatorSort As DataGridViewTextBoxColumn
    Friend WithEvents colColor As DataGridViewTextBoxColumn
    Friend WithEvents colAlpha As DataGridViewTextBoxColumn
    Friend WithEvents colAlpha1 As DataGridViewNumericUpDownColumn
    Friend WithEvents colRed As DataGridViewTextBoxColumn
    Friend WithEvents colGreen As DataGridViewTextBoxColumn
    Friend WithEvents colBlue As DataGridViewTextBoxColumn
    Friend WithEvents colRed1 As DataGridViewNumericUpDownColumn
    Friend WithEvents colGreen1 As DataGridViewNumericUpDownColumn
    Friend WithEvents colBlue1 As DataGridViewNumericUpDownColumn
    Friend WithEvents colHatchStyle As DataGridViewComboBoxColumn
    Friend WithEvents colEnabled As DataGridViewCheckBoxColumn
    Friend WithEvents colFromDatabase As DataGridViewCheckBoxColumn

#Region "Fields"
    Private m_SelectedCategories As New Collections.Specialized.StringCollection
    Private m_SelectedProperties As New Collections.Specialized.StringCollection
    Private m_SelectedCategoriesSum As New Collections.Specialized.StringCollection
    Private m_SelectedPropertiesSum As New Collections.Specialized.StringCollection
    Private m_ColorCache As New Dictionary(Of String, Drawing.Color)
    Private m_ColorsDef As New ArrayList
    ''' <summary>
    ''' Rows carry Red, Green and Blue columns, and FixColorSortValue rewrites each row's Color text
    ''' from them before the grid is sorted by colour.
    ''' </summary>
    Private m_ColorTable As New DataTable
    ''' <summary>
    ''' Passed to the legend editor, which is created once and reused.
    ''' </summary>
    Private m_Legend As New Legend
    ''' <summary>
    ''' The constructor argument is the interval in milliseconds, so it ticks every 0.9 seconds when
    ''' enabled; System.Timers.Timer raises Elapsed on a thread-pool thread unless a
    ''' SynchronizingObject is set.
    ''' </summary>
    Private WithEvents timPropRefresh As New Timers.Timer(900)

    ''' <summary>
    ''' Keyed by control, with one stored width per column; Load fills these before any resizing
    ''' happens.
    ''' </summary>
    Private m_DataGridViewsOriginalWidths As New Dictionary(Of DataGridView, Integer())
    Private m_listViewOriginalWidths As New Dictionary(Of ListView, Integer())
    Private m_CurrentColor As Legend.Eintrag
    Public FarbenLoeschenVorFaerben As Boolean = True

    Private m_DefaultLegend As Legend = Legend.GetDefaultLegend()
    Private m_DoubleClicked As Boolean = False
    Private m_UIThreadctx As System.Threading.SynchronizationContext
#End Region

    ''' <summary>
    ''' Builds the fixed lookups before the control is shown: the colour table schema, a palette of
    ''' eleven default colours, the hatch style list for the grid column and the add-condition menu,
    ''' and the visibility of the admin-only buttons.
    ''' </summary>
    Public Sub New()
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Read after InitializeComponent, once controls exist on this thread, so Windows Forms has
        ' installed its context and the value is not Nothing when the control is built on the UI
        ' thread.
        m_UIThreadctx = System.Threading.SynchronizationContext.Current
        ' Copied only when a default source exists; otherwise m_DataSource keeps whatever value it
        ' already had.
        If TORTERIO.XMLStructure.XMLProject.ActiveProject.DefaultDataSource IsNot Nothing Then
            m_DataSource = TORTERIO.XMLStructure.XMLProject.ActiveProject.DefaultDataSource
        End If

        ' The schema must exist before rows are added to the table.
        BuildColorTableSchema()
        ' Only the designer columns appear; fields of the bound data without a matching column
        ' stay hidden.
        dgColor.AutoGenerateColumns = False
        ' 160 of 255 makes each default colour about 63% opaque, so shapes underneath stay partly
        ' visible.
        Dim alpha As Integer = 160
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Red))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Green))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Blue))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Yellow))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Violet))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Bisque))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Coral))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.DeepPink))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.LightGray))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.RoyalBlue))
        m_ColorsDef.Add(Color.FromArgb(alpha, Color.Turquoise))


        ' Both buttons share one rule: a GroupLevel of 100 or lower shows them, while 101 hides
        ' them.
        cmdSave.Visible = (TORTERIO.PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy(ProvidedName).GroupLevel <= 100)
        cmdImportOldDefinition.Visible = (TORTERIO.PlugInLib.PlugInManager.Instance.SecurityProvider.GetInheritedSecPolicy(ProvidedName).GroupLevel <= 100)
        hlp.InitializeHelpNamespaceFromType(GetType(PropertyColoring))

        ' Value is what colHatchStyle stores in a cell, and Name is the text the user sees.
        Dim tableHatchStyles As New DataTable
        tableHatchStyles.Columns.Add("Value", GetType(Integer))
        tableHatchStyles.Columns.Add("Name", GetType(String))

        tableHatchStyles.Rows.Add(-1, "Füllung")
        tableHatchStyles.Rows.Add(4, "Gitter")
        tableHatchStyles.Rows.Add(2, "Diagonal vorwärts")
        tableHatchStyles.Rows.Add(3, "Diagonal rückwärts")
        tableHatchStyles.Rows.Add(22, "Diagonal vorwärts breit")
        tableHatchStyles.Rows.Add(23, "Diagonal rückwärts breit")
        tableHatchStyles.Rows.Add(32, "Gestrichelt horizontal")
        tableHatchStyles.Rows.Add(33, "Gestrichelt vertikal")
        tableHatchStyles.Rows.Add(36, "Zick Zack")
        tableHatchStyles.Rows.Add(102, "Rahmen dünn")
        tableHatchStyles.Rows.Add(108, "Rahmen mittel")
        tableHatchStyles.Rows.Add(114, "Rahmen dick")

        ' The field and the grid column share this one table object, so a change to its rows shows
        ' in both.
        m_HatchStyles = tableHatchStyles
        colHatchStyle.DataSource = tableHatchStyles

        colHatchStyle.DisplayMember = "Name"
        colHatchStyle.ValueMember = "Value"

        ' Menu items follow the table's row order, and each Tag carries the row's Value, so a
        ' handler can read the style from the clicked item without looking up its name.
        For Each R As DataRow In tableHatchStyles.Rows
            Dim item As ToolStripMenuItem = cmnuAddCond.Items.Add(R.Item("Name"))
            item.Tag = R.Item("Value")
        Next

    End Sub


#Region "Initialization"
    Private Sub PropertyColoring_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Runs in Load rather than in the constructor, so the widths come from the designer layout
        ' before any later change.
        SaveOriginalWidthsForControls(New Object() {dgColor, lstCond, lstSum})
        ' Requires a parent form when Load runs; without one, ParentForm is Nothing and this line
        ' throws.
        ParentForm.Icon = Drawing.Icon.FromHandle(My.Resources.PlugInIcon.GetHicon())
        AddHandler TORTERIO.SessionService.SessionValueChanged, AddressOf OnSessionValueChanged
        ' Setting Checked raises CheckedChanged only if the box was unchecked before.
        chkUsedColor.Checked = True
        dgColor.Visible = True
    End Sub


#End Region

End Class
