Option Strict On
Option Explicit On

Imports TORTERIO
Imports TORTERIO.TORTERIO2DEngine.TORTERIODocuments
Imports TORTERIO.XMLStructure
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.TORTERIO2DEngine
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects
Imports System.IO
Imports System.Runtime.Serialization
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Edits one Legend object in place, and saves, loads and deletes named legend configurations as
''' binary files in the ColorTable folder under PlugInManager.AppDataPath. On load, the form fills
''' the position combo, hooks mouse actions of the current graph document, lists the saved
''' configurations and copies the legend's values into the controls through BindLegendProperties.
''' Each control handler writes its value straight into m_Legend and calls RefreshDWFView, but only
''' while m_EnableEvents is True; the flag is switched off whenever the code itself sets control
''' values. Choosing "Individual" as position arms m_ChoosePoint, so a mouse down in the graph view
''' sets the legend's point. Loading a configuration replaces m_Legend with a deserialized object,
''' read through the nested AssemblyBinder, which accepts only a fixed list of type names.
''' </summary>
Public Class FConfigLegend
    ''' <summary>
    ''' Changes are made directly on this object, so the caller sees them without an apply step,
    ''' until loading a configuration replaces it with a new object.
    ''' </summary>
    Private m_Legend As Legend
    Private m_PluginManager As TORTERIO.PlugInLib.PlugInManager
    ''' <summary>
    ''' Gate for the control handlers. It is False while code fills the controls, so that setting a
    ''' Value or SelectedIndex neither writes back into the legend nor reloads a configuration.
    ''' </summary>
    Private m_EnableEvents As Boolean
    ''' <summary>
    ''' Set after the user picks "Individual" as position. While it is True, each mouse down in the
    ''' graph view moves the legend point, and a mouse wheel turns it off.
    ''' </summary>
    Private m_ChoosePoint As Boolean

    ''' <summary>
    ''' Raised only after a saved configuration is loaded, because m_Legend then refers to a
    ''' different object than the one passed in; subscribers can read it through Legend.
    ''' </summary>
    Public Event LegendChanged As EventHandler

    Public Property Legend() As Legend
        Get
            Return m_Legend
        End Get
        Set(ByVal value As Legend)
            ' Only swaps the reference; the controls are not rebound here.
            m_Legend = value
        End Set
    End Property

    Public Sub New(ByVal legend As Legend, ByVal pman As TORTERIO.PlugInLib.PlugInManager)
        ' Dieser Aufruf ist für Windows Form-Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        m_Legend = legend
        m_PluginManager = pman

    End Sub

    Private Sub FConfigLegend_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The index of each entry is what PositionToCombo and PositionFromCombo map to
        ' ContentAlignment values, so the order of these five lines matters.
        cmbPosition.Items.Add("Links Oben")
        cmbPosition.Items.Add("Rechts Oben")
        cmbPosition.Items.Add("Links Unten")
        cmbPosition.Items.Add("Rechts Unten")
        cmbPosition.Items.Add("Individual")

        ' Registers the mouse handler again whenever a drawing is opened; the direct call below
        ' covers the document that is already open.
        AddHandler m_PluginManager.OpenDWF, AddressOf OnXMLDocChanged
        Call OnXMLDocChanged(Nothing, Nothing)

        m_ChoosePoint = False
        m_EnableEvents = False

        ' Runs with events off, so listing the configurations cannot trigger a load in
        ' cmbConfig_SelectedIndexChanged.
        FillLegendCombo()

        m_EnableEvents = True

        ' Runs last; it clears m_EnableEvents itself and sets it back to True at the end.
        BindLegendProperties()
    End Sub

    Private Sub FConfigLegend_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
        ' Both subscriptions are undone so a closed form no longer receives OpenDWF or mouse
        ' actions; the mouse handler is removed by the same "ConfigLegend" key under which
        ' OnXMLDocChanged added it.
        RemoveHandler m_PluginManager.OpenDWF, AddressOf OnXMLDocChanged
        If XMLDoc.CurrentXMLDoc IsNot Nothing AndAlso XMLDoc.CurrentXMLDoc.GraphDoc IsNot Nothing Then
            XMLDoc.CurrentXMLDoc.GraphDoc.RemoveEventHandler("ConfigLegend")
        End If
    End Sub

    Private Sub OnXMLDocChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' When no document or graph document is loaded, nothing is registered; the next OpenDWF
        ' call tries again.
        If XMLDoc.CurrentXMLDoc IsNot Nothing AndAlso XMLDoc.CurrentXMLDoc.GraphDoc IsNot Nothing Then
            XMLDoc.CurrentXMLDoc.GraphDoc.AddEventHandler("ConfigLegend", New ISHGDocument.MouseActionHandler(AddressOf Me.OnEngineMouseAction))
        End If
    End Sub

    Private Sub OnEngineMouseAction(ByVal sender As Object, ByVal e As EngineMouseEventArgs)
        If e.Action = EngineMouseEventArgs.MouseAction.MouseDown Then
            ' Acts only in "Individual" mode (Position -1) after the user chose that mode.
            ' TransformPointCAD converts the click from view coordinates into drawing coordinates.
            ' m_ChoosePoint stays True afterwards, so each further click moves the legend again.
            If m_Legend.Position = -1 AndAlso m_ChoosePoint = True Then
                m_Legend.PositionPoint = XMLDoc.CurrentXMLDoc.GraphDoc.TransformPointCAD(New PointF(e.X, e.Y))
                m_PluginManager.RefreshDWFView()
            End If
        ElseIf e.Action = EngineMouseEventArgs.MouseAction.MouseWheel Then
            ' Zooming with the wheel ends point picking, so later clicks while navigating leave
            ' the legend where it is; only cmbPosition_SelectedIndexChanged sets the flag again.
            m_ChoosePoint = False
        End If
    End Sub

    ''' <summary>
    ''' Copies every legend value into its control. Events are off throughout, so these assignments
    ''' neither echo back into the legend nor call RefreshDWFView.
    ''' </summary>
    Private Sub BindLegendProperties()
        m_EnableEvents = False

        numWidth.Value = m_Legend.Width
        numHeight.Value = m_Legend.Height

        ' A margin of 0 is replaced by 1 and written back into the legend itself, so merely
        ' opening the form changes such a legend; for example, MarginLeft 0 is both shown and
        ' stored as 1.
        If m_Legend.MarginLeft = 0 Then m_Legend.MarginLeft = 1
        If m_Legend.MarginTop = 0 Then m_Legend.MarginTop = 1

        numMarginLeft.Value = CDec(m_Legend.MarginLeft)
        numMarginTop.Value = CDec(m_Legend.MarginTop)
        numPadding.Value = m_Legend.Padding
        numColValCount.Value = m_Legend.ColumnValueCount
        ' A scale of 0 is treated the same way and becomes 1 in both the legend and numScale.
        If m_Legend.Scale = 0 Then
            m_Legend.Scale = 1
        End If
        numScale.Value = CDec(m_Legend.Scale)

        ' The font is kept in Tag as well as shown as text such as "Arial, 10, Fett".
        cmdFont.Tag = m_Legend.Font
        cmdFont.Text = FontInfoToText(m_Legend.Font)
        ' Position and TextAlign are stored as Integer and cast to ContentAlignment here; -1
        ' stands for a freely placed legend.
        PositionToCombo(CType(m_Legend.Position, ContentAlignment))
        ' Any LegendDir other than "V" selects index 1, which cmbAlign_SelectedIndexChanged stores
        ' as "H".
        If m_Legend.LegendDir = "V" Then
            cmbAlign.SelectedIndex = 0
        Else
            cmbAlign.SelectedIndex = 1
        End If

        ' BackColor is kept as an ARGB Integer; FromArgb here and ToArgb in cmdBackColor_Click
        ' convert between the two forms.
        cmdBackColor.BackColor = Color.FromArgb(m_Legend.BackColor)

        chkDrawBackground.Checked = m_Legend.DrawBackground
        TextAlignToCombo(CType(m_Legend.TextAlign, ContentAlignment))
        chkDrawAtViewport.Checked = m_Legend.DrawAtViewport
        chkDrawHeaders.Checked = m_Legend.DrawHeaders
        chkHTML.Checked = m_Legend.DrawHTML
        chkCount.Checked = m_Legend.DrawCount

        m_EnableEvents = True
    End Sub

    ''' <summary>
    ''' Any value other than the four corners and -1 matches no case and leaves the current
    ''' selection unchanged.
    ''' </summary>
    Private Sub PositionToCombo(ByVal position As ContentAlignment)
        Select Case position
            Case ContentAlignment.TopLeft
                cmbPosition.SelectedIndex = 0
            Case ContentAlignment.TopRight
                cmbPosition.SelectedIndex = 1
            Case ContentAlignment.BottomLeft
                cmbPosition.SelectedIndex = 2
            Case ContentAlignment.BottomRight
                cmbPosition.SelectedIndex = 3
            Case CType(-1, ContentAlignment)
                cmbPosition.SelectedIndex = 4
        End Select
    End Sub

    ''' <summary>
    ''' An index outside 0 to 4, such as -1 when nothing is selected, matches no case, so the
    ''' function returns the enum default 0.
    ''' </summary>
    Private Function PositionFromCombo() As ContentAlignment
        Select Case cmbPosition.SelectedIndex
            Case 0
                Return ContentAlignment.TopLeft
            Case 1
                Return ContentAlignment.TopRight
            Case 2
                Return ContentAlignment.BottomLeft
            Case 3
                Return ContentAlignment.BottomRight
            Case 4
                Return CType(-1, ContentAlignment)
        End Select
    End Function

    Private Function FontInfoToText(ByVal font As Font) As String
        ' The size is formatted in the current culture. With Bold only, "Arial, 10, Fett," loses
        ' its trailing comma, giving "Arial, 10, Fett". With no style, "Arial, 10, " loses the
        ' space and then the comma, giving "Arial, 10". With both styles, the result is "Arial,
        ' 10, Fett,Kursiv".
        Dim str As String = String.Format("{0}, {1}, {2}", font.FontFamily.Name, font.Size, _
            If(font.Bold, "Fett,", "") + If(font.Italic, "Kursiv", "")).TrimEnd(" "c).TrimEnd(","c)
        Return str
    End Function


    ''' <summary>
    ''' Only the two top alignments have entries; any other alignment leaves cmbFontAlign as it is.
    ''' </summary>
    Private Sub TextAlignToCombo(ByVal textAlign As ContentAlignment)
        Select Case textAlign
            Case ContentAlignment.TopLeft
                cmbFontAlign.SelectedIndex = 0
            Case ContentAlignment.TopRight
                cmbFontAlign.SelectedIndex = 1
        End Select
    End Sub

    ''' <summary>
    ''' As in PositionFromCombo, any other index returns 0.
    ''' </summary>
    Private Function TextAlignFromCombo() As ContentAlignment
        Select Case cmbFontAlign.SelectedIndex
            Case 0
                Return ContentAlignment.TopLeft
            Case 1
                Return ContentAlignment.TopRight
        End Select
    End Function

    ''' <summary>
    ''' All value handlers follow this pattern: write the control value into the legend, then
    ''' refresh. CInt rounds the Decimal to the nearest integer, with halves to even, so 10.5
    ''' becomes 10.
    ''' </summary>
    Private Sub numWidth_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numWidth.ValueChanged
        If m_EnableEvents Then
            m_Legend.Width = CInt(numWidth.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub numHeight_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numHeight.ValueChanged
        If m_EnableEvents Then
            m_Legend.Height = CInt(numHeight.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub numPadding_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numPadding.ValueChanged
        If m_EnableEvents Then
            m_Legend.Padding = CInt(numPadding.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub numMarginTop_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numMarginTop.ValueChanged
        If m_EnableEvents Then
            ' Margins are Single in the legend, so CSng keeps fractional values, unlike the
            ' Integer fields set by CInt.
            m_Legend.MarginTop = CSng(numMarginTop.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub numMarginLeft_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numMarginLeft.ValueChanged
        If m_EnableEvents Then
            m_Legend.MarginLeft = CSng(numMarginLeft.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub numColValCount_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numColValCount.ValueChanged
        If m_EnableEvents Then
            m_Legend.ColumnValueCount = CInt(numColValCount.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub cmdFont_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFont.Click
        If m_EnableEvents Then

            ' The dialog starts from the current legend font; cancelling leaves both the legend
            ' and the button text unchanged.
            dlgFont.Font = m_Legend.Font
            If dlgFont.ShowDialog() = Windows.Forms.DialogResult.OK Then
                m_Legend.Font = dlgFont.Font
                cmdFont.Text = FontInfoToText(m_Legend.Font)
                m_PluginManager.RefreshDWFView()
            End If

        End If
    End Sub

    Private Sub cmbPosition_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbPosition.SelectedIndexChanged
        If m_EnableEvents Then
            ' Index 4 ("Individual") yields -1 and arms point picking. Choosing a corner later
            ' does not clear m_ChoosePoint, but OnEngineMouseAction acts only while Position is
            ' -1.
            m_Legend.Position = CInt(PositionFromCombo())
            If m_Legend.Position = -1 Then
                m_ChoosePoint = True
            End If
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub cmbAlign_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbAlign.SelectedIndexChanged
        If m_EnableEvents Then
            ' Index 0 stores "V"; every other index stores "H", matching the mapping in
            ' BindLegendProperties.
            m_Legend.LegendDir = If(cmbAlign.SelectedIndex = 0, "V", "H")
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub cmdBackColor_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBackColor.Click
        If m_EnableEvents Then
            dlgColor.Color = Color.FromArgb(m_Legend.BackColor)
            If dlgColor.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' The dialog colour is stored as ARGB, and the button face shows it.
                m_Legend.BackColor = dlgColor.Color.ToArgb
                cmdBackColor.BackColor = dlgColor.Color
                m_PluginManager.RefreshDWFView()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reacts to SelectedValueChanged, unlike the other combos, which use SelectedIndexChanged.
    ''' </summary>
    Private Sub cmbFontAlign_SelectedValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbFontAlign.SelectedValueChanged
        If m_EnableEvents Then
            m_Legend.TextAlign = CInt(TextAlignFromCombo())
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    ''' <summary>
    ''' The checkboxes react on Click, which a user click raises but the Checked assignments in
    ''' BindLegendProperties do not.
    ''' </summary>
    Private Sub chkDrawBackground_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDrawBackground.Click
        If m_EnableEvents Then
            m_Legend.DrawBackground = chkDrawBackground.Checked
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub chkDrawAtViewport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDrawAtViewport.Click
        If m_EnableEvents Then
            m_Legend.DrawAtViewport = chkDrawAtViewport.Checked
            m_PluginManager.RefreshDWFView()
        End If
    End Sub
    Private Sub chkDrawHeaders_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDrawHeaders.Click
        If m_EnableEvents Then
            m_Legend.DrawHeaders = chkDrawHeaders.Checked
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub chkHTML_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHTML.Click
        If m_EnableEvents Then
            m_Legend.DrawHTML = chkHTML.Checked
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub chkCount_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCount.Click
        If m_EnableEvents Then
            m_Legend.DrawCount = chkCount.Checked
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    Private Sub numScale_ValueChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles numScale.ValueChanged
        If m_EnableEvents Then
            ' Scale is Single like the margins, so fractional values such as 0.5 are kept.
            m_Legend.Scale = CSng(numScale.Value)
            m_PluginManager.RefreshDWFView()
        End If
    End Sub

    ''' <summary>
    ''' Lists the saved configurations by file name without ".legend", sorted by name. When the
    ''' folder is missing, the list stays as it is; errors are logged instead of thrown.
    ''' </summary>
    Private Sub FillLegendCombo()
        Try
            Dim folderName As String
            folderName = Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataPath, "ColorTable")
            If Directory.Exists(folderName) Then
                Dim fileNames As String() = Directory.GetFiles(folderName, "*" + ".legend")
                Array.Sort(fileNames)

                ' Clearing first keeps repeated calls from listing names twice.
                cmbConfig.Items.Clear()

                'Liste aller Legenden auffüllen
                For Each strFullFileName As String In fileNames
                    cmbConfig.Items.Add(Path.GetFileNameWithoutExtension(strFullFileName))
                Next
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FConfigLegend), "Fehler beim laden der Legenden.", ex)
        End Try
    End Sub

    Private Sub cmbConfig_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbConfig.SelectedIndexChanged
        Try
            If m_EnableEvents Then
                Dim csrFolder As String = Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataPath, "ColorTable")
                ' cmbConfig.Text becomes the file name. LegendFilePath rejects names that resolve
                ' outside the ColorTable folder, and its ArgumentException goes to the Catch
                ' below.
                Dim strFileName As String = LegendFilePath(csrFolder, cmbConfig.Text)
                If File.Exists(strFileName) Then

                    Dim binaryFormat As New BinaryFormatter
                    ' The binder limits which types the file may name and maps older type names to
                    ' current ones.
                    binaryFormat.Binder = New AssemblyBinder()
                    Using fs As New FileStream(strFileName, FileMode.Open, FileAccess.Read)
                        ' The object passed to the constructor is no longer edited after this
                        ' line.
                        m_Legend = DirectCast(binaryFormat.Deserialize(fs), Legend)
                    End Using

                    ' Raised before rebinding, so subscribers can switch to the new legend through
                    ' Legend before the view is refreshed.
                    RaiseEvent LegendChanged(Me, EventArgs.Empty)

                    ' BindLegendProperties turns events off again, so filling the controls with
                    ' the loaded values does not write back.
                    BindLegendProperties()
                    m_PluginManager.RefreshDWFView()

                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(FConfigLegend), "Fehler beim laden der Legende.", ex)
        End Try
    End Sub

    Private Sub cmdSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSave.Click
        Try
            Dim append As Boolean = False

            ' The ColorTable folder is created on the first save.
            Dim csrFolder As String = Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataPath, "ColorTable")
            If Not Directory.Exists(csrFolder) Then
                Directory.CreateDirectory(csrFolder)
            End If

            Dim strFileName As String = LegendFilePath(csrFolder, cmbConfig.Text)
            ' When a file of that name already exists, the name is treated as already listed, so
            ' no combo item is added below.
            If File.Exists(strFileName) Then
                append = True
                File.Delete(strFileName)
            End If

            Dim formatter As New BinaryFormatter()
            Using fs As New FileStream(strFileName, FileMode.Create)
                ' No binder is set for writing; AssemblyBinder only matters when a file is read.
                formatter.Serialize(fs, m_Legend)
            End Using

            If Not append Then
                ' Events stay off while the new name is added and selected, so the selection does
                ' not reload the file just written.
                m_EnableEvents = False

                cmbConfig.Items.Add(cmbConfig.Text)
                cmbConfig.SelectedIndex = cmbConfig.Items.Count - 1

                m_EnableEvents = True
            End If
            MsgBox("Konfiguration erfolgreich gespeichert.", MsgBoxStyle.Information, "Speichern...")
        Catch ex As Exception
            LogHandler.ShowError(GetType(FConfigLegend), "Fehler beim laden der Legende.", ex)
        End Try
    End Sub

    Private Sub cmdSave_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdSave.MouseDown
        ' A right click on Save deletes the selected configuration after confirmation. The list
        ' entry is removed even when its file is already gone.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            If cmbConfig.SelectedIndex <> -1 Then
                If MsgBox("Wollen Sie diese Konfiguration wirklich löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Löschen...") = MsgBoxResult.Yes Then
                    Try
                        Dim csrFolder As String = Path.Combine(TORTERIO.PlugInLib.PlugInManager.AppDataPath, "ColorTable")
                        Dim strFileName As String = LegendFilePath(csrFolder, cmbConfig.Text)
                        If File.Exists(strFileName) Then
                            File.Delete(strFileName)
                        End If
                        cmbConfig.Items.RemoveAt(cmbConfig.SelectedIndex)
                        MsgBox("Konfiguration erfolgreich gelöscht.", MsgBoxStyle.Information, "Löschen...")
                    Catch ex As Exception
                        LogHandler.ShowError(GetType(FConfigLegend), "Fehler beim löschen der Legende.", ex)
                    End Try
                End If
            End If
        End If
    End Sub

    Private Shared Function LegendFilePath(ByVal folder As String, ByVal name As String) As String
        ' The trailing separator makes the prefix test exact, so "C:\Data\ColorTable2\x.legend"
        ' does not count as being inside "C:\Data\ColorTable\".
        Dim baseFolder As String = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar) + Path.DirectorySeparatorChar
        ' For example, name "Blue" gives "C:\Data\ColorTable\Blue.legend". Name "..\x" resolves to
        ' "C:\Data\x.legend" and is rejected, as is a rooted name such as "D:\x", which
        ' Path.Combine returns unchanged.
        Dim fullName As String = Path.GetFullPath(Path.Combine(folder, name) + ".legend")
        ' The comparison ignores case, in line with Windows paths.
        If Not fullName.StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase) Then
            Throw New ArgumentException("Ungültiger Konfigurationsname.")
        End If
        Return fullName
    End Function

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub chkOnTop_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkOnTop.Click
        ' Keeps the dialog above other windows while the box is checked.
        Me.TopMost = chkOnTop.Checked
    End Sub

    Private Class AssemblyBinder
        Inherits SerializationBinder

        Private Shared m_HitCount As Integer = 0
        ''' <summary>
        ''' Shared across all forms and loads. Each allowed name is resolved at most once, including
        ''' a cached Nothing for names that could not be found.
        ''' </summary>
        Private Shared m_TypeCache As New Dictionary(Of String, Type)
        ' The types a saved legend holds, and the older names aliased below; a file naming any
        ' other type is not read.
        Private Shared ReadOnly m_AllowedTypeNames As String() = {GetType(Legend).FullName, GetType(Font).FullName, GetType(FontStyle).FullName, GetType(GraphicsUnit).FullName, GetType(TORTERIO.TORTERIOGeometrics.TORTERIOPoint).FullName,
            "System.Drawing.ContentAlignment", "System.Collections.Specialized.NameValueCollection", "TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGPoint"}

        Public Sub New()
            MyBase.New()
        End Sub

        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            m_HitCount += 1
            ' The allow-list check comes before the cache, so no name outside m_AllowedTypeNames
            ' is ever looked up or cached.
            If Array.IndexOf(m_AllowedTypeNames, typeName) < 0 Then Throw New SerializationException("Typ in Legendendatei nicht erlaubt: " & typeName)

            'Dictionary Own Type.
            If m_TypeCache.ContainsKey(typeName) Then
                Return m_TypeCache.Item(typeName)
                'Find simple aliased type.
            ElseIf typeName = "System.Drawing.ContentAlignment" Then
                ' ContentAlignment values in older files are read as Integer, matching how Legend
                ' stores Position and TextAlign.
                m_TypeCache.Add(typeName, GetType(Integer))
                Return GetType(Integer)
            Else
                ' Looks the name up in the assembly the file states, ignoring case and without
                ' throwing; a type that is found is cached.
                Dim foundType As Type = Type.GetType(typeName & ", " & assemblyName, False, True)
                If foundType IsNot Nothing Then
                    m_TypeCache.Add(typeName, foundType)
                    Return foundType
                Else
                    ' These aliases apply when the stated assembly does not provide the type:
                    ' NameValueCollection becomes TORTERIONameValueCollection, and ISHGPoint
                    ' becomes the ISHGPoint known here.
                    Select Case typeName
                        Case "System.Collections.Specialized.NameValueCollection"
                            m_TypeCache.Add(typeName, GetType(TORTERIONameValueCollection))
                            Return GetType(TORTERIONameValueCollection)
                        Case "System.Drawing.ContentAlignment"
                            m_TypeCache.Add(typeName, GetType(Integer))
                            Return GetType(Integer)
                        Case "TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGPoint"
                            m_TypeCache.Add(typeName, GetType(ISHGPoint))
                            Return GetType(ISHGPoint)
                        Case Else
                            'https://stackoverflow.com/questions/4292227/cannot-deserialize-type-from-another-assembly
                            Try
                                ' As a last attempt, the assembly is loaded by partial name. Any
                                ' exception is ignored and falls through to caching Nothing.
                                Dim toDeserialize As Type = Reflection.Assembly.LoadWithPartialName(assemblyName).GetType(typeName)
                                If toDeserialize IsNot Nothing Then
                                    m_TypeCache.Add(typeName, toDeserialize)
                                    Return toDeserialize
                                End If
                            Catch ex As Exception
                            End Try

                            'Aliased Type not found at at this point.
                            m_TypeCache.Add(typeName, Nothing)
                            ' Because Nothing is cached, later calls for this name return Nothing
                            ' at once without retrying.
                            Return Nothing
                    End Select
                End If
            End If
        End Function

    End Class
 
End Class
