' Lets the user pick category and property pairs that color drawing objects (the condition list)
' or are summed in a legend (the sum list), and keeps the shared state in step: the selected
' category and property collections, the color table columns, and the session values. Each add or
' remove handler updates that state, calls BuildPropertyColors and refreshes the view. Other
' handlers save, reload, import and export the color table. Plug-in notifications from other
' threads are marshalled onto the UI thread, and a restartable timer holds back rebuilds until
' notifications stop arriving.
Imports TORTERIO
Imports TORTERIO.XMLStructure.XMLDocument
Imports TORTERIO.XMLStructure
Imports TORTERIO.Interop.Secure.Interface
Imports System.Drawing.Drawing2D
Imports TORTERIO.TORTERIO2DEngine
Imports System.Timers
Imports TORTERIO.PlugInLib

Partial Public Class PropertyColoring
    Inherits AbstractPlugInUC
#Region "Fields"

#End Region
    ''' <summary>
    ''' Removes the selected condition, or the first one if none is selected. The tag has the form
    ''' "Category;Property", so "Rooms;Area" gives Category "Rooms" and Prop "Area". If the list is
    ''' empty, SelectedItems(0) throws and the Catch shows the message box.
    ''' </summary>
    Private Sub cmdClearCond_Click(sender As System.Object, e As System.EventArgs) Handles cmdClearCond.Click
        Try
            If lstCond.SelectedItems.Count = 0 AndAlso lstCond.Items.Count > 0 Then
                lstCond.Items(0).Selected = True
            End If
            Dim Category As String = lstCond.SelectedItems(0).Tag.ToString.Split(";")(0)
            Dim Prop As String = lstCond.SelectedItems(0).Tag.ToString.Split(";")(1)
            Dim EraseCategory As Boolean = True
            lstCond.Items.Remove(lstCond.SelectedItems(0))
            ' The category stays selected while any remaining tag still contains "Category;". Only
            ' the last property of a category removes the category as well.
            For Each itm As ListViewItem In lstCond.Items
                If itm.Tag.ToString.Contains(Category & ";") Then
                    EraseCategory = False
                    Exit For
                End If
            Next
            m_SelectedProperties.Remove(Prop)
            If EraseCategory Then
                m_SelectedCategories.Remove(Category)
            End If
            BuildPropertyColors(True, -2, "")
            ' Resets m_UsedColors after every rebuild, the same way the sum removal and the timer
            ' rebuild do.
            m_UsedColors = Nothing
            PlugInManager.RefreshDWFView()
            ' Selects the first remaining item so the next click on the remove button has a
            ' target.
            If lstCond.Items.Count > 0 Then
                lstCond.Items(0).Selected = True
            End If

            SetColorPropertySessionValue()
        Catch ex As Exception
            MsgBox("Fehler beim Entfernen der Eigenschaft!" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Eigenschaft entfernen...")
        End Try
    End Sub

    ''' <summary>
    ''' Mirrors cmdClearCond_Click for the sum list. It also drops the two columns that
    ''' cmdAddSum_Click created under the same names.
    ''' </summary>
    Private Sub cmdClearSum_Click(sender As System.Object, e As System.EventArgs) Handles cmdClearSum.Click
        Try
            If lstSum.SelectedItems.Count = 0 AndAlso lstSum.Items.Count > 0 Then
                lstSum.Items(0).Selected = True
            End If
            Dim Category As String = lstSum.SelectedItems(0).Tag.ToString.Split(";")(0)
            Dim Prop As String = lstSum.SelectedItems(0).Tag.ToString.Split(";")(1)
            Dim EraseCategory As Boolean = True
            lstSum.Items.Remove(lstSum.SelectedItems(0))
            For Each itm As ListViewItem In lstSum.Items
                If itm.Tag.ToString.Contains(Category & ";") Then
                    EraseCategory = False
                    Exit For
                End If
            Next
            m_SelectedPropertiesSum.Remove(Prop)
            If EraseCategory Then
                m_SelectedCategoriesSum.Remove(Category)
            End If

            ' The names must match the ones built in cmdAddSum_Click: "SUM;" or "COUNT;" followed
            ' by the item tag, for example "SUM;Rooms;Area".
            m_ColorTable.Columns.Remove("SUM;" & Category & ";" & Prop)
            m_ColorTable.Columns.Remove("COUNT;" & Category & ";" & Prop)

            BuildPropertyColors(True, -2, "")
            m_UsedColors = Nothing
            PlugInManager.RefreshDWFView()
            If lstSum.Items.Count > 0 Then
                lstSum.Items(0).Selected = True
            End If

            SetColorSumPropertySessionValue()

        Catch ex As Exception
            MsgBox("Fehler beim Entfernen der Eigenschaft!" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Eigenschaft entfernen...")
        End Try
    End Sub

    ''' <summary>
    ''' Stores every condition tag in list order, joined by "||". Two tags "A;X" and "B;Y" give
    ''' "A;X||B;Y||", and the trim turns that into "A;X||B;Y". An empty list stores an empty string.
    ''' </summary>
    Private Sub SetColorPropertySessionValue()
        SessionService.Set(ProvidedName, "PropertyColor_SetColorProperty", Nothing)
        Dim sColorProperty = ""
        For Each itemTag In lstCond.Items
            sColorProperty = sColorProperty & itemTag.tag & "||"
        Next
        sColorProperty = sColorProperty.TrimEnd("|")
        SessionService.Set(ProvidedName, "PropertyColor_SetColorProperty", sColorProperty)
    End Sub

    ''' <summary>
    ''' Same scheme as SetColorPropertySessionValue, but it stores the sum list under its own
    ''' session key.
    ''' </summary>
    Private Sub SetColorSumPropertySessionValue()
        SessionService.Set(ProvidedName, "PropertyColor_SetSumProperty", Nothing)
        Dim sColorProperty = ""
        For Each itemTag In lstSum.Items
            sColorProperty = sColorProperty & itemTag.tag & "||"
        Next
        sColorProperty = sColorProperty.TrimEnd("|")
        SessionService.Set(ProvidedName, "PropertyColor_SetSumProperty", sColorProperty)
    End Sub

    ''' <summary>
    ''' Adds the chosen property as a condition. The prompt only appears for a property that is not
    ''' selected yet, when IsHatchExisting finds a used row for the default hatch value and
    ''' FarbenLoeschenVorFaerben is set.
    ''' </summary>
    Private Sub cmdAddCond_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddCond.Click, spbAddCond.Click
        If Not m_SelectedProperties.Contains(cmbProperties.SelectedValue) Then
            If IsHatchExisting(-1) Then
                Dim ExHatchName As String = "", ExPropList As New List(Of String)
                GetExistingHatch(-1, ExHatchName, ExPropList)
                If FarbenLoeschenVorFaerben Then
                    If MsgBox("Folgende Eigenschaften werden bereits mit dem Muster """ & ExHatchName & """ gefärbt." & vbCrLf & Join(ExPropList.ToArray, vbCrLf) & vbCrLf & "Möchten Sie die vorhandenen Färbungen löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Färben...") = MsgBoxResult.Yes Then
                        ClearPropertyColors()
                    End If
                End If
            End If
        End If
        ' The category is added even if the property is already selected. Its guard only stops
        ' duplicate entries.
        If Not m_SelectedCategories.Contains(cmbCategory.SelectedValue) Then
            m_SelectedCategories.Add(cmbCategory.SelectedValue)
        End If
        ' Duplicates are checked by property name alone, so one property name is listed once,
        ' whatever its category.
        If Not m_SelectedProperties.Contains(cmbProperties.SelectedValue) Then
            m_SelectedProperties.Add(cmbProperties.SelectedValue)
            With lstCond.Items.Add(cmbCategory.Text)
                .SubItems.Add(DirectCast(cmbProperties.SelectedItem, DataRowView)("PropertyDisplayName"))
                .Tag = cmbCategory.SelectedValue & ";" & cmbProperties.SelectedValue
            End With
            SetColorPropertySessionValue()
        End If
        ' BuildPropertyColors runs even when nothing new was added, so a second click on a
        ' selected property still rebuilds the colors for it.
        BuildPropertyColors(True, -2, cmbProperties.SelectedValue)
        chkColorUp.Checked = True
        PlugInManager.RefreshDWFView()
    End Sub

    ''' <summary>
    ''' Context-menu version of cmdAddCond_Click. The clicked menu item's Tag is the hatch value,
    ''' used both for the clash check and for BuildPropertyColors.
    ''' </summary>
    Private Sub cmnuAddCond_ItemClicked(sender As Object, e As ToolStripItemClickedEventArgs) Handles cmnuAddCond.ItemClicked
        If Not m_SelectedProperties.Contains(cmbProperties.SelectedValue) Then
            If IsHatchExisting(e.ClickedItem.Tag) Then
                Dim ExHatchName As String = "", ExPropList As New List(Of String)
                GetExistingHatch(e.ClickedItem.Tag, ExHatchName, ExPropList)
                If FarbenLoeschenVorFaerben Then
                    If MsgBox("Folgende Eigenschaften werden bereits mit dem Muster """ & ExHatchName & """ gefärbt:" & vbCrLf & Join(ExPropList.ToArray, vbCrLf) & vbCrLf & "Möchten Sie die vorhandenen Färbungen löschen?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Färben...") = MsgBoxResult.Yes Then
                        ClearPropertyColors()
                    End If
                End If
            End If
        End If
        If Not m_SelectedCategories.Contains(cmbCategory.SelectedValue) Then
            m_SelectedCategories.Add(cmbCategory.SelectedValue)
        End If
        If Not m_SelectedProperties.Contains(cmbProperties.SelectedValue) Then
            m_SelectedProperties.Add(cmbProperties.SelectedValue)
            With lstCond.Items.Add(cmbCategory.Text)
                ' The display text comes from cmbProperties.Text here, where the button handler
                ' reads the PropertyDisplayName column instead.
                .SubItems.Add(cmbProperties.Text)
                .Tag = cmbCategory.SelectedValue & ";" & cmbProperties.SelectedValue
            End With
        End If
        BuildPropertyColors(True, e.ClickedItem.Tag, cmbProperties.SelectedValue)
        chkColorUp.Checked = True
        PlugInManager.RefreshDWFView()
        ' The session value is written after every click, including clicks that added no new item.
        SetColorPropertySessionValue()
    End Sub

    ''' <summary>
    ''' Adds a property to the sum list. Each new tag gets a SUM and a COUNT column in m_ColorTable,
    ''' which cmdClearSum_Click removes again.
    ''' </summary>
    Private Sub cmdAddSum_Click(sender As System.Object, e As System.EventArgs) Handles cmdAddSum.Click
        Dim Category As String = cmbCategory.SelectedValue
        Dim Prop As String = cmbProperties.SelectedValue
        Dim CatText As String = cmbCategory.Text
        Dim PropText As String = DirectCast(cmbProperties.SelectedItem, DataRowView)("PropertyDisplayName")
        ' With the standard-sum box checked, the combo box selections are ignored and one fixed
        ' category and property is used.
        If chkStandardSum.Checked Then
            Category = "Thema RAUM_NTTO_FLAECHE"
            CatText = "Thema RAUM_NTTO_FLAECHE"
            Prop = "FLAECHE"
            PropText = "FLAECHE"
        End If
        If Not m_SelectedCategoriesSum.Contains(Category) Then
            m_SelectedCategoriesSum.Add(Category)
        End If
        ' As with conditions, only the property name is checked, so the same name under a second
        ' category adds no columns.
        If Not m_SelectedPropertiesSum.Contains(Prop) Then
            m_SelectedPropertiesSum.Add(Prop)
            Dim itm = lstSum.Items.Add(CatText)
            itm.SubItems.Add(PropText)
            itm.Tag = Category & ";" & Prop
            m_ColorTable.Columns.Add("SUM;" & itm.Tag)
            m_ColorTable.Columns.Add("COUNT;" & itm.Tag)
        End If
        BuildPropertyColors(True, -2, "")
        chkLegend.Checked = True
        PlugInManager.RefreshDWFView()
        SetColorSumPropertySessionValue()
    End Sub

    ''' <summary>
    ''' Returns True as soon as one color table row with this hatch value belongs to a category and
    ''' a property that are both selected. That means the hatch is already in use.
    ''' </summary>
    Private Function IsHatchExisting(ByVal HatchStyle As Integer) As Boolean
        Dim HatchRows = m_ColorTable.Select("Hatch=" & HatchStyle)
        If HatchRows.Count > 0 Then
            For Each HatchRow In HatchRows
                If m_SelectedCategories.Contains(HatchRow("Category")) AndAlso m_SelectedProperties.Contains(HatchRow("PropertyName")) Then
                    Return True
                End If
            Next
        End If
        Return False
    End Function
    ''' <summary>
    ''' Looks up the hatch's display name and collects the distinct "Category - PropertyName" texts
    ''' of selected rows that use it. Indexing (0) throws if m_HatchStyles has no row with this
    ''' value.
    ''' </summary>
    Private Sub GetExistingHatch(ByVal Hatch As Integer, ByRef HatchName As String, ByRef Properties As List(Of String))
        HatchName = m_HatchStyles.Select("Value=" & Hatch)(0)("Name")
        Dim HatchRows = m_ColorTable.Select("Hatch=" & Hatch)
        If HatchRows.Count > 0 Then
            For Each HatchRow In HatchRows
                If m_SelectedCategories.Contains(HatchRow("Category")) AndAlso m_SelectedProperties.Contains(HatchRow("PropertyName")) _
                    AndAlso Not Properties.Contains(HatchRow("Category") & " - " & HatchRow("PropertyName")) Then
                    Properties.Add(HatchRow("Category") & " - " & HatchRow("PropertyName"))
                End If
            Next
        End If
    End Sub

    ''' <summary>
    ''' One checkbox shows or hides all the optional grid columns together, and its state goes into
    ''' the session.
    ''' </summary>
    Private Sub chkRemFields_CheckedChanged(sender As Object, e As EventArgs) Handles chkRemFields.CheckedChanged
        colRed1.Visible = chkRemFields.Checked
        colGreen1.Visible = chkRemFields.Checked
        colBlue1.Visible = chkRemFields.Checked
        colOperatorSort.Visible = chkRemFields.Checked
        colPropGT.Visible = chkRemFields.Checked
        colPropLT.Visible = chkRemFields.Checked
        colPropNEqu.Visible = chkRemFields.Checked
        colPropLike.Visible = chkRemFields.Checked
        SessionService.Set(ProvidedName, "PropertyColor_SetShowOptionalFields", chkRemFields.Checked)
    End Sub

    Private Sub cmdSave_Click(sender As System.Object, e As System.EventArgs) Handles cmdSave.Click
        Try
            If m_DataSource IsNot Nothing Then
                DBLayer.SaveColorTable(m_DataSource, m_ColorTable)
                ' The table is reloaded after saving so it holds what the database returns.
                ' Without a data source nothing is saved and the table keeps its rows.
                m_ColorTable.Rows.Clear()
                ' Accepting after Clear commits the removals, so the cleared rows no longer count
                ' as pending deletions before the reload.
                m_ColorTable.AcceptChanges()
                DBLayer.LoadColorTable(m_DataSource, m_ColorTable)
                ' Marks the loaded rows as unchanged, so later edits are the only pending changes.
                m_ColorTable.AcceptChanges()
                MsgBox("Farbtabelle erfolgreich gespeichert!", MsgBoxStyle.Information, "")
                ' PerformClick runs the refresh handler as if the user had clicked it.
                cmdRefresh.PerformClick()
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Speichern der Farbtabelle!" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "")
        End Try
    End Sub

    ''' <summary>
    ''' Replaces all table contents with the database state after the user confirms, and throws away
    ''' any unsaved edits. Nothing is checked for m_DataSource here.
    ''' </summary>
    Private Sub cmdReload_Click(sender As System.Object, e As System.EventArgs) Handles cmdReload.Click
        If MsgBox("Achtung, aktuelle Änderungen gehen verloren. Wollen Sie die Farbtabelle wirklich neu laden?", MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Neu laden...") = MsgBoxResult.Yes Then
            m_ColorTable.Rows.Clear()
            m_ColorTable.AcceptChanges()
            DBLayer.LoadColorTable(m_DataSource, m_ColorTable)
            m_ColorTable.AcceptChanges()
            MsgBox("Farbtabelle wurde erfolgreich geladen.", MsgBoxStyle.Information)
            cmdRefresh.PerformClick()
        End If
    End Sub

    ''' <summary>
    ''' Replaces the table rows with the contents of an XML file, commits them, then writes them to
    ''' the data source with DBLayer.SaveColorTable. Any failure is reported through LogHandler.
    ''' </summary>
    Private Sub cmdImportOldDefinition_Click(sender As System.Object, e As System.EventArgs) Handles cmdImportOldDefinition.Click
        Try
            Dim ofd As New OpenFileDialog
            ofd.Filter = "Farbdefinitionen|*.xml"
            If ofd.ShowDialog = DialogResult.OK Then
                If MsgBox("Achtung, der Datenbankinhalt wir mit diesen Definition überschrieben! Wollen Sie die Definitionen wirlich laden?", MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.YesNo, "Definitionen laden...") = MsgBoxResult.Yes Then
                    m_ColorTable.Rows.Clear()
                    m_ColorTable.ReadXml(ofd.FileName)
                    m_ColorTable.AcceptChanges()
                    DBLayer.SaveColorTable(m_DataSource, m_ColorTable)
                    MsgBox("Daten erfolgreich geladen.", MsgBoxStyle.Information)
                    cmdRefresh.PerformClick()
                End If
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(PropertyColoring), "Fehler beim laden der Definitionen.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Exports the table as XML. The existing file is deleted first, and pending changes are
    ''' accepted before the write.
    ''' </summary>
    Private Sub cmdExportDefinition_Click(sender As System.Object, e As System.EventArgs) Handles cmdExportDefinition.Click
        Try
            Dim sfd As New SaveFileDialog()
            sfd.Filter = "Farbdefinitionen|*.xml"
            sfd.OverwritePrompt = True
            If sfd.ShowDialog = DialogResult.OK Then
                If IO.File.Exists(sfd.FileName) Then
                    IO.File.Delete(sfd.FileName)
                End If
                m_ColorTable.AcceptChanges()
                ' WriteXml uses the table name for the row elements, so setting it here gives a
                ' fixed element name in every export.
                m_ColorTable.TableName = "ColorTable"
                m_ColorTable.WriteXml(sfd.FileName)
                MsgBox("Farbtabelle erfolgreich gespeichert!", MsgBoxStyle.Information, "")
            End If
        Catch ex As Exception
            MsgBox("Fehler beim Speichern der Farbtabelle!" & vbCrLf & ex.Message, MsgBoxStyle.Exclamation, "")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the refresh handler directly, then registers the coloring and legend draw callbacks
    ''' with the new document's graphics, but only while coloring is switched on. The two callbacks
    ''' get different order values, 99 and 9999.
    ''' </summary>
    Public Overrides Sub XMLDocChanged(CurrXMLDoc As XMLDocument.XMLDoc)
        cmdRefresh_Click(Nothing, Nothing)
        If chkColorUp.Checked Then
            XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("PropertyColorHandler", New TORTERIODocuments.ISHGDocument.ExternalDrawObjects(AddressOf ExtDraw), 99)
            XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("PropertyColorLegend", New TORTERIODocuments.ISHGDocument.ExternalDrawObjects(AddressOf LegendExtDraw), 9999)
        End If
    End Sub
    Public Overrides Sub SelectedGraphElementsChanged(Elements As TORTERIOCollections.ISHHashArrayList)
    End Sub
    ''' <summary>
    ''' Copies cached colors onto the collected values. Cache keys are the plain concatenation of
    ''' category and name, so "Rooms" and "Area" give "RoomsArea". Values whose category or property
    ''' is not selected are left unchanged.
    ''' </summary>
    Public Sub UpdateColors()
        If chkColorUp.Checked AndAlso Not m_CollectedData Is Nothing Then
            ' The loops iterate over ToList snapshots of the keys, not over the live key
            ' collections.
            For Each Key In m_CollectedData.Keys.ToList
                For Each Subkey In m_CollectedData(Key).Keys.ToList
                    Dim Value As PropertyValue = m_CollectedData(Key)(Subkey)
                    If m_SelectedCategories.Contains(Value.Category) AndAlso m_SelectedProperties.Contains(Value.Name) AndAlso m_ColorCache.ContainsKey(Value.Category & Value.Name) Then
                        Value.Color = m_ColorCache(Value.Category & Value.Name)
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Answers keys such as "GetColor:A12". The prefix test is case-insensitive because of ToLower,
    ''' but the object id is cut from the original key after the first colon, so its case is kept.
    ''' Unknown objects and other keys return Nothing.
    ''' </summary>
    Public Overrides Function QueryInformation(Key As String, Queried As String, sender As String) As Object
        If Key.ToLower Like "getcolor:*" Then
            Dim Obj As String = Key.Substring(Key.IndexOf(":") + 1)
            If XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects.ContainsKey(Obj) Then
                Return GetFinalColor(DirectCast(XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects(Obj), TORTERIOGraphObjects.ISHGBase), False)
            End If
        End If
        Return Nothing
    End Function
    ''' <summary>
    ''' Every published message restarts the refresh timer on the UI thread. While messages keep
    ''' arriving, the rebuild is pushed back.
    ''' </summary>
    Public Overrides Sub PublishInformation(Receiver As String, Sender As String, Key As String, Data As Object)
        m_UIThreadctx.Post(Sub() Me.StartStopTimer(), Nothing)
    End Sub

    ''' <summary>
    ''' System.Timers raises Elapsed on a worker thread, so the rebuild is posted to the UI context.
    ''' The timer is stopped first so it fires once per restart, and from then on the interval is
    ''' 3000 ms.
    ''' </summary>
    Private Sub timPropRefresh_Elapsed(sender As Object, e As ElapsedEventArgs) Handles timPropRefresh.Elapsed
        Try
            timPropRefresh.Stop()
            timPropRefresh.Interval = 3000
            m_UIThreadctx.Post(Sub() Me.OnTimerElapsedSync(), Nothing)
        Catch ex As Exception

        End Try
    End Sub
    Private Sub OnTimerElapsedSync()
        BuildPropertyColors(True, -2, "")
        m_UsedColors = Nothing
    End Sub
    ''' <summary>
    ''' Restarting only while coloring is on means notifications cause no rebuild when coloring is
    ''' switched off.
    ''' </summary>
    Private Sub StartStopTimer()
        If chkColorUp.Checked Then
            timPropRefresh.Stop()
            timPropRefresh.Start()
        End If
    End Sub

    ''' <summary>
    ''' Control.Invoke runs InternalDataChanged on the UI thread. The collected data from the
    ''' plug-in manager is passed in as the sender argument.
    ''' </summary>
    Public Overrides Sub CollectedDataChanged(sender As Object)
        CollectedDataChangedEvent = New EventHandler(AddressOf InternalDataChanged)
        MyBase.Invoke(CollectedDataChangedEvent, PlugInManager.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", ProvidedName), Nothing)
    End Sub
    ''' <summary>
    ''' Expects the sender to be the nested dictionary of PropertyValue entries. DirectCast throws
    ''' for any other type. Here the rebuild is called with False, unlike the user actions, which
    ''' pass True.
    ''' </summary>
    Private Sub InternalDataChanged(sender As Object, e As EventArgs)
        m_CollectedData = DirectCast(sender, Dictionary(Of String, Dictionary(Of String, PropertyValue)))
        BuildPropertyColors(False, -2, "")
    End Sub
End Class
