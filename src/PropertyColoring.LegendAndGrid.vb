' Partial class code for the property colouring plug-in that finds which colour-table rows the
' current drawing actually uses, draws the legend from them, and handles the colour grid's context
' menu, checkboxes and mouse input. GetUsedColors merges each graph object's collected property
' values, keeps only the selected categories and properties, and looks each value up in the colour
' table. GetUsedColorsTable and DrawLegend consume that result, and DrawLegend caches it in
' m_UsedColors. The checkbox and legend-config handlers store their state through SessionService
' under ProvidedName. MyVal and ComparePropSumValues are standalone value helpers.
Imports System.Collections.Specialized
Imports TORTERIO
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure.XMLDocument

Partial Public Class PropertyColoring
    Inherits AbstractPlugInUC


    ''' <summary>
    ''' Returns a dictionary keyed "Category-Name-Value" holding the colour-table row for each
    ''' distinct selected property value found on any graph object. It returns Nothing when there is
    ''' no data or document, or when no object has a selected property.
    ''' </summary>
    Private Function GetUsedColors() As Dictionary(Of String, DataRow)

        Try

            Dim UsedColors As Dictionary(Of String, DataRow) = Nothing

            ' Both m_CollectedData and the current document must exist. Otherwise the result stays
            ' Nothing rather than an empty dictionary.
            If Not m_CollectedData Is Nothing AndAlso Not XMLDoc.CurrentXMLDoc Is Nothing Then
                For Each grObj As ISHGBase In XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects
                    Dim recentProps As Dictionary(Of String, PropertyValue) = Nothing
                    Dim newList As New Dictionary(Of String, PropertyValue)

                    ' Values collected under the object's name are taken first, re-keyed by
                    ' property name.
                    If grObj.Name <> String.Empty AndAlso m_CollectedData.ContainsKey(grObj.Name) Then
                        recentProps = m_CollectedData(grObj.Name)
                        For Each pValue As PropertyValue In recentProps.Values
                            newList.Add(pValue.Name, pValue)
                        Next
                    End If

                    ' Values collected under the RKVId are added too. When name-based values
                    ' exist, an RKVId value only fills a property that is missing or whose
                    ' name-based value is empty, so the name-based value wins.
                    If grObj.RKVId <> String.Empty AndAlso m_CollectedData.ContainsKey(grObj.RKVId) Then
                        If recentProps Is Nothing Then
                            recentProps = m_CollectedData(grObj.RKVId)
                            For Each pValue As PropertyValue In recentProps.Values
                                newList.Add(pValue.Name, pValue)
                            Next
                        Else
                            For Each pValue As PropertyValue In m_CollectedData(grObj.RKVId).Values
                                If Not recentProps.ContainsKey(pValue.Name) OrElse recentProps(pValue.Name).Value = String.Empty Then
                                    newList(pValue.Name) = pValue
                                End If
                            Next
                        End If
                    End If


                    If newList.Count > 0 Then
                        ' Walks backwards because entries are removed during the loop. A property
                        ' survives only if both its category and its name are selected.
                        For i As Integer = newList.Count - 1 To 0 Step -1
                            If m_SelectedCategories.Contains(newList.ElementAt(i).Value.Category) AndAlso m_SelectedProperties.Contains(newList.ElementAt(i).Value.Name) Then
                                Continue For
                            End If
                            newList.Remove(newList.ElementAt(i).Key)
                        Next
                        ' The dictionary is created lazily, only once some object has a non-empty
                        ' merged list.
                        If UsedColors Is Nothing Then
                            UsedColors = New Dictionary(Of String, DataRow)
                        End If

                        For Each pValue As PropertyValue In newList.Values
                            ' Identical category/name/value combinations on several objects share
                            ' one key, so each colour row is looked up and added once. Values with
                            ' no matching colour row are skipped.
                            Dim key As String = pValue.Category & "-" & pValue.Name & "-" & pValue.Value
                            If Not UsedColors.ContainsKey(key) Then
                                Dim aRow As DataRow = GetColorFromColorTable(pValue.Category, pValue.Name, CStr(pValue.Value), pValue.DataType)
                                If Not aRow Is Nothing Then
                                    UsedColors.Add(key, aRow)
                                End If
                            End If
                        Next
                    End If
                Next
            End If

            Return UsedColors
        Catch ex As Exception
            Throw ex
        End Try
    End Function

    ''' <summary>
    ''' Turns the used colours into a DataRow array sorted by PropertyName, restricted to the
    ''' selected categories and properties. It returns Nothing when nothing is used or either
    ''' selection is empty.
    ''' </summary>
    Private Function GetUsedColorsTable() As DataRow()
        Try
            Dim usedColors As Dictionary(Of String, DataRow) = GetUsedColors()

            If Not usedColors Is Nothing Then
                ' Clone copies only the colour table's schema. Rows are added from ItemArray
                ' because a DataRow already belonging to m_ColorTable cannot be added to another
                ' table.
                Dim dt As DataTable = m_ColorTable.Clone()
                For Each dRow As DataRow In usedColors.Values
                    dt.Rows.Add(dRow.ItemArray)
                Next
                Dim filter As String = ""
                For Each category As String In m_SelectedCategories
                    ' Single quotes are doubled so a name containing a quote stays a valid
                    ' RowFilter string literal.
                    filter = filter & "Category='" & Replace(category, "'", "''") & "' OR "
                Next

                ' Cutting the last three characters removes the trailing "OR ". For example,
                ' categories A and B give "Category='A' OR Category='B' OR ", which becomes
                ' "Category='A' OR Category='B' ", leaving a harmless trailing space.
                If filter <> String.Empty Then filter = filter.Substring(0, filter.Length - 3)

                Dim filterProp As String = ""
                For Each prop As String In m_SelectedProperties
                    filterProp = filterProp & "PropertyName='" & Replace(prop, "'", "''") & "' OR "
                Next
                If filterProp <> String.Empty Then filterProp = filterProp.Substring(0, filterProp.Length - 3)
                If filterProp <> String.Empty AndAlso filter <> String.Empty Then

                    Dim dv As DataView = New DataView(dt, "(" & filter & ") AND (" & filterProp & ")", _
                                                      "PropertyName", DataViewRowState.CurrentRows)
                    ' The array is sized to all used colours. Slots past the number of rows the
                    ' view passes remain Nothing.
                    Dim dvRows() As DataRow = New DataRow(usedColors.Count - 1) {}

                    Dim i As Integer = 0
                    For Each dRowV As DataRowView In dv
                        dvRows(i) = dRowV.Row
                        i += 1
                    Next

                    Return dvRows
                End If
            End If
            Return Nothing
        Catch ex As Exception
            MsgBox("Fehler beim Auswerten der benutzten Farben!" & vbNewLine & ex.ToString(), MsgBoxStyle.Critical, "")
            Return Nothing
        End Try
    End Function


    ''' <summary>
    ''' Draws the legend only when lstCond has conditions, delegating the layout and painting to
    ''' m_Legend.
    ''' </summary>
    Private Sub DrawLegend(ByVal g As Graphics, ByVal printPreview As Boolean)

        If lstCond.Items.Count > 0 Then
            ' The cached used colours are rebuilt when empty, or when the "used colours only"
            ' option is on and their count no longer matches the grid's row count.
            If m_UsedColors Is Nothing OrElse m_UsedColors.Count = 0 OrElse (m_UsedColors.Count <> dgColor.RowCount AndAlso chkUsedColor.Checked) Then
                m_UsedColors = GetUsedColors()
            End If

            Dim legendTable As DataTable = New DataTable()
            legendTable.Columns.Add("Category", GetType(System.String))
            legendTable.Columns.Add("PropertyName", GetType(System.String))
            legendTable.Columns.Add("PropertyDisplayName", GetType(System.String))
            legendTable.Columns.Add("PropertySort", GetType(System.String))
            legendTable.Columns.Add("Display", GetType(System.String))
            Dim allSelectedCategories As StringCollection = GetAllSelectedCategories()
            Dim allSelectedProps As StringCollection = GetAllSelectedProperties()

            Dim propertyTable As DataTable = GetFullPropertyTable()
            ' The combined selections include the sum lists, and the property table is built from
            ' all collected data rather than only the used colours.
            m_Legend.DrawLegend(g, m_UsedColors, m_ColorTable, propertyTable, allSelectedCategories, allSelectedProps, printPreview, (chkPrintFull.Checked), m_Legend.DrawHTML, chkShowCount.Checked)
        End If
    End Sub

    ''' <summary>
    ''' Builds one row per collected property value per graph object, using m_Properties' schema.
    ''' Properties shared by several objects therefore appear several times.
    ''' </summary>
    Private Function GetFullPropertyTable() As DataTable
        Dim dt As DataTable = m_Properties.Clone()
        For Each graphObjName As String In m_CollectedData.Keys
            For Each propName As String In m_CollectedData(graphObjName).Keys
                Dim propV As PropertyValue = m_CollectedData(graphObjName)(propName)
                Dim dr As DataRow = dt.NewRow()
                dr("Category") = propV.Category
                dr("PropertyName") = propV.Name
                dr("PropertyDisplayName") = propV.DisplayName
                ' PropertySort receives the display name, so sorting on it orders by display name.
                dr("PropertySort") = propV.DisplayName
                dt.Rows.Add(dr)
            Next
        Next

        Return dt
    End Function

    ''' <summary>
    ''' Concatenates the selected categories and the selected sum categories. A category present in
    ''' both appears twice.
    ''' </summary>
    Private Function GetAllSelectedCategories() As StringCollection
        Dim allSelectedCategories As New StringCollection()
        For Each categorie As String In m_SelectedCategories
            allSelectedCategories.Add(categorie)
        Next
        For Each categorie As String In m_SelectedCategoriesSum
            allSelectedCategories.Add(categorie)
        Next
        Return allSelectedCategories
    End Function

    ''' <summary>
    ''' Concatenates the selected properties and the selected sum properties in the same way,
    ''' without removing duplicates.
    ''' </summary>
    Private Function GetAllSelectedProperties() As StringCollection
        Dim propertyCollection As New StringCollection()
        For Each Prop As String In m_SelectedProperties
            propertyCollection.Add(Prop)
        Next
        For Each Prop As String In m_SelectedPropertiesSum
            propertyCollection.Add(Prop)
        Next
        Return propertyCollection
    End Function

#Region "Legende"

    Private Sub cmdConfigLegend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConfigLegend.Click
        cmsLegende.Show(cmdConfigLegend, 10, 10)
    End Sub

    ''' <summary>
    ''' Runs when the legend configuration window closes. It drops the reference to that window and
    ''' stores every legend setting in the session, so the layout can be restored later.
    ''' </summary>
    Private Sub OnLegendConfigClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs)
        m_LegendConfig = Nothing
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Width", m_Legend.Width)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Height", m_Legend.Height)

        SessionService.Set(ProvidedName, "PropertyColor_Legend_Distance", m_Legend.Padding)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Distance_LR", m_Legend.MarginLeft)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Distance_TB", m_Legend.MarginTop)

        SessionService.Set(ProvidedName, "PropertyColor_Legend_ColumnValueCount", m_Legend.ColumnValueCount)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Position", m_Legend.Position)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Orientation", m_Legend.LegendDir)


        SessionService.Set(ProvidedName, "PropertyColor_Legend_Background_Color", m_Legend.BackColor)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Background_Show", m_Legend.DrawBackground)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_TextAlign", m_Legend.TextAlign)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_ViewWindow", m_Legend.DrawAtViewport)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_ShowTitle", m_Legend.DrawHeaders)
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Scale", m_Legend.Scale)

        Dim fConverter As New FontConverter
        ' The font is stored as the FontConverter string form rather than as a Font object.
        SessionService.Set(ProvidedName, "PropertyColor_Legend_Font", fConverter.ConvertToString(m_Legend.Font))
    End Sub

    ''' <summary>
    ''' Adopts the legend instance held by the configuration window, so later drawing uses the
    ''' edited settings.
    ''' </summary>
    Private Sub OnLegendChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        m_Legend = m_LegendConfig.Legend
    End Sub

#End Region

#Region "Verschiedene"
    ''' <summary>
    ''' Shared by both the used-colour and show-empties checkboxes. The current-category and
    ''' current-property options are locked while only used colours are shown, the view is
    ''' refreshed, and both states are saved.
    ''' </summary>
    Private Sub chkUsedColor_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkUsedColor.CheckedChanged, chkShowEmpties.CheckedChanged
        chkCurrCat.Enabled = Not chkUsedColor.Checked
        chkCurrProp.Enabled = Not chkUsedColor.Checked
        cmdRefresh_Click(Nothing, Nothing)
        SessionService.Set(ProvidedName, "PropertyColor_SetShowUsed", chkUsedColor.Checked)
        SessionService.Set(ProvidedName, "PropertyColor_SetShowEmpty", chkShowEmpties.Checked)
    End Sub

    Private Sub chkCurrCat_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCurrCat.CheckedChanged
        ' The used-colour option can only be switched while both current-category and
        ' current-property are checked. This pairs with the locking in
        ' chkUsedColor_CheckedChanged.
        chkUsedColor.Enabled = chkCurrProp.Checked And chkCurrCat.Checked
        SessionService.Set(ProvidedName, "PropertyColor_SetAktCategory", chkCurrCat.Checked)
    End Sub

    Private Sub chkCurrProp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkCurrProp.CheckedChanged
        chkUsedColor.Enabled = chkCurrProp.Checked And chkCurrCat.Checked
        SessionService.Set(ProvidedName, "PropertyColor_SetAktProperty", chkCurrProp.Checked)
    End Sub

#End Region

#Region "cmnuDG"

    Private Sub mnuSetActive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetActive.Click
        SetActiveStatus(True)
        ' Ending and refreshing the edit makes an open cell show the flag just written.
        dgColor.EndEdit()
        dgColor.RefreshEdit()
    End Sub

    Private Sub mnuSetInactive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetInactive.Click
        SetActiveStatus(False)
        dgColor.EndEdit()
        dgColor.RefreshEdit()
    End Sub

    ''' <summary>
    ''' Sets the enabled flag on the row of every selected cell. A row with several selected cells
    ''' is simply set several times.
    ''' </summary>
    Private Sub SetActiveStatus(ByVal Active As Boolean)
        For Each dgC As DataGridViewCell In dgColor.SelectedCells
            dgColor.Rows(dgC.RowIndex).Cells(colEnabled.Name).Value = Active
        Next
    End Sub


    Private Sub mnuSetColor_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetColor.Click
        ' Reduces the selected cells to their distinct row indices, so selecting several cells in
        ' one row still counts as one row.
        Dim cells As IEnumerable(Of Integer) = From tCell As DataGridViewCell In dgColor.SelectedCells
                                               Group By tCell.RowIndex Into Group
                                               Select RowIndex

        ' With exactly one row selected, the dialog opens preset to that row's current colour cell
        ' background.
        If cells.ToList().Count = 1 Then
            dlgColor.Color = dgColor.Item(colColor.DisplayIndex, dgColor.SelectedCells(0).RowIndex).Style.BackColor
        End If

        If dlgColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
            For Each tSelCell As DataGridViewCell In dgColor.SelectedCells
                Dim dRow As DataRow = CType(dgColor.Rows(tSelCell.RowIndex).DataBoundItem, DataRowView).Row
                ' Only the red, green and blue columns of the underlying data rows are written.
                ' Alpha is left as it was.
                dRow.Item("Red") = dlgColor.Color.R
                dRow.Item("Green") = dlgColor.Color.G
                dRow.Item("Blue") = dlgColor.Color.B
            Next
        End If

    End Sub

    Private Sub mnuSetTransparency_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetTransparency.Click

        Dim sal As New FSetNumericValue("Bitte Sättigung eingeben:", "Sättigung...", 160, 0, 255)

        ' No value is written when the dialog returns no value.
        Dim value As Nullable(Of Integer) = sal.AskForValue()

        If value.HasValue Then
            For Each tSelCell As DataGridViewCell In dgColor.SelectedCells
                Dim dRow As DataRow = CType(dgColor.Rows(tSelCell.RowIndex).DataBoundItem, DataRowView).Row
                dRow.Item("Alpha") = value
            Next
        End If
    End Sub


    Private Sub mnuSetHatchStyle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSetHatchStyle.Click

        ' The choices come from the hatch style column's own data source, showing "Name" and
        ' returning "Value".
        Dim hatchSelector As New FSelectComboBoxValue("Bitte Muster auswählen:", "Muster...", -1, colHatchStyle.DataSource, "Name", "Value")

        Dim value As Nullable(Of Integer) = hatchSelector.AskForValue()

        If value.HasValue Then
            For Each tSelCell As DataGridViewCell In dgColor.SelectedCells
                Dim dRow As DataRow = CType(dgColor.Rows(tSelCell.RowIndex).DataBoundItem, DataRowView).Row
                dRow.Item("Hatch") = value
            Next
        End If
    End Sub

    Private Sub mnuDeleteRows_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDeleteRows.Click
        If MsgBox("Wollen Sie die ausgewählten Zeilen wirklich löschen?", MsgBoxStyle.YesNo Or MsgBoxStyle.Question Or MsgBoxStyle.Critical, "Zeilen löschen...") = MsgBoxResult.Yes Then
            ' The selected rows are copied to an array first, because removing rows changes
            ' SelectedRows during the loop.
            Dim rows(dgColor.SelectedRows.Count - 1) As DataGridViewRow
            dgColor.SelectedRows.CopyTo(rows, 0)
            For Each row As DataGridViewRow In rows
                dgColor.Rows.Remove(row)
            Next
            ' Commits the deletions in the colour table.
            m_ColorTable.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Enables each menu entry only when there is a selection it can act on. Row deletion needs
    ''' whole selected rows, the others any selected cell.
    ''' </summary>
    Private Sub cmnuDG_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles cmnuDG.Opening
        mnuSetActive.Enabled = dgColor.SelectedCells.Count > 0
        mnuSetInactive.Enabled = dgColor.SelectedCells.Count > 0
        mnuDeleteRows.Enabled = dgColor.SelectedRows.Count > 0
        mnuSetColor.Enabled = dgColor.SelectedCells.Count > 0
        mnuSetTransparency.Enabled = dgColor.SelectedCells.Count > 0
    End Sub

#End Region

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        PlugInManager.ShowHelp(Me, "ms-its:hilfesystem.chm::/Eigenschaften_Faerbung.chm::/EigenschaftenFaerbung.htm#EigenschaftenfaerbungUeberschrift")
    End Sub

    Private Sub lstCond_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstCond.SelectedIndexChanged
        cmdClearCond.Enabled = (lstCond.SelectedItems.Count > 0)
    End Sub

    Private Sub lstSum_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstSum.SelectedIndexChanged
        cmdClearSum.Enabled = (lstSum.SelectedItems.Count > 0)
    End Sub


    Private Sub dgColor_CellMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgColor.CellMouseDown
        ' On a right-click on a cell outside the current selection, the current cell moves to the
        ' clicked spot so the context menu acts on it. A click on the column header (row -1) moves
        ' to the first row of that column. A click outside any column clears the current cell.
        If e.Button = Windows.Forms.MouseButtons.Right Then
            Dim info As DataGridView.HitTestInfo = dgColor.HitTest(dgColor.PointToClient(Control.MousePosition).X, dgColor.PointToClient(Control.MousePosition).Y)
            Dim selected As Boolean = False
            If info.ColumnIndex > -1 AndAlso info.RowIndex > -1 AndAlso dgColor.SelectedCells.Contains(dgColor(info.ColumnIndex, info.RowIndex)) Then
                selected = True
            End If
            If info.ColumnIndex > -1 AndAlso Not selected Then
                If info.RowIndex = -1 Then
                    If dgColor.Rows.Count > 0 Then
                        dgColor.CurrentCell = dgColor(info.ColumnIndex, 0)
                    End If
                Else
                    dgColor.CurrentCell = dgColor(info.ColumnIndex, info.RowIndex)
                End If
            ElseIf Not selected Then
                dgColor.CurrentCell = Nothing
            End If
        End If
        ' A single left click snapshots the current selection into m_PreviousSelected before the
        ' grid changes it, and m_DoubleClicked records whether this press was a double click.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.Clicks = 1 Then
                m_PreviousSelected = New List(Of DataGridViewCell)
                For Each cell As DataGridViewCell In dgColor.SelectedCells
                    m_PreviousSelected.Add(cell)
                Next
            End If
            m_DoubleClicked = (e.Clicks = 2)
        End If
    End Sub

    Private Sub dgColor_SelectionChanged(sender As Object, e As EventArgs) Handles dgColor.SelectionChanged

    End Sub

    ''' <summary>
    ''' Extracts the number with index Pos (0 = first) from free text, accepting "," or "." as
    ''' separators. It returns 0 when the string is Nothing or holds no such number.
    ''' </summary>
    Public Function MyVal(ByVal ValStr As String, Optional ByVal Pos As Integer = 0) As Double
        If IsDBNull(ValStr) OrElse ValStr Is Nothing Then Return 0.0#
        ' Position == 0 => Zahl vor Komma
        If ValStr.StartsWith(".") OrElse ValStr.StartsWith(",") Then ValStr = "0" & ValStr
        Dim i As Long = 0
        Dim Next0 As Long = 9999999L
        Dim Pa As Integer = 0
        Dim Pe As Integer = 1
        Dim dCal As Double = 0.0#
        For Pa = 0 To Pos
            Dim iFor As Long = 0L
            Do
                ' Finds the earliest occurrence of any digit 0-9 at or after the 1-based position
                ' Pe. Str pads non-negative numbers with a leading space, which Trim removes.
                i = InStr(Pe, ValStr, Str(iFor).Trim)
                If (i <> 0) AndAlso (i < Next0) Then Next0 = i
                iFor += 1L
            Loop Until iFor > 9L
            If Next0 <> 9999999L Then
                ' es wurde eine Zahl von 0-9 gefunden
                Next0 -= 1L
                If Next0 <> -1L Then
                    Dim jFor As Integer = 0
                    Dim flagOnlyDigits As Boolean = True
                    ' Extends over digits and separators. jFor also counts the first non-matching
                    ' character, so that character is part of ValTemp, and Val ignores it.
                    Do While flagOnlyDigits And (Next0 + jFor) < ValStr.Length
                        If Not "0123456789.,".Contains(ValStr.Substring(CInt(Next0 + jFor), 1)) Then
                            flagOnlyDigits = False
                        End If
                        jFor += 1
                    Loop
                    If Pa <> Pos Then
                        ' The next search starts behind this number.
                        Pe = CInt(Next0 + jFor + 1)
                        Next0 = 9999999L
                        Continue For
                    End If
                    Dim ValTemp As String = ValStr.Substring(CInt(Next0), jFor)
                    ' A comma marks the decimal separator, so dots are treated as thousands
                    ' separators. For example, "1.234,5" becomes "1234.5".
                    If ValTemp.Contains(",") Then
                        ValTemp = ValTemp.Replace(".", "")
                        ValTemp = ValTemp.Replace(",", ".")
                    End If
                    If ValTemp.StartsWith(".") Then ValTemp = "0" & ValTemp
                    ' For "ab12,5cm" with Pos 0, digits start at index 2 and the scan stops at
                    ' "c", so ValTemp is "12,5c". That becomes "12.5c", which Val reads as 12.5.
                    dCal = Val(ValTemp)
                Else : Continue For
                End If
                Exit For
            Else : Return 0.0#
            End If
        Next Pa

        Return dCal
    End Function


    ''' <summary>
    ''' Treats DBNull on either side as unequal and two Nothings as equal. Values of the same
    ''' runtime type are compared with late-bound "=". Values of different types reach the end of
    ''' the function, which returns the default False.
    ''' </summary>
    Private Function ComparePropSumValues(ByVal valueLeft As Object, ByVal valueRight As Object) As Boolean
        If (IsDBNull(valueLeft) AndAlso IsDBNull(valueRight)) OrElse (IsDBNull(valueLeft) OrElse IsDBNull(valueRight)) Then
            Return False
        End If

        If valueLeft Is Nothing AndAlso Not valueRight Is Nothing OrElse Not valueLeft Is Nothing AndAlso valueRight Is Nothing Then
            Return False
        End If

        If valueLeft Is Nothing AndAlso valueRight Is Nothing Then
            Return True
        End If

        If valueLeft.GetType() Is valueRight.GetType() Then
            Return (valueLeft = valueRight)
        End If
    End Function

End Class
