' Rebuilds the table that assigns an ARGB color and hatch to each category, property and value
' combination, writes those settings back onto the collected property values, and binds a filtered
' view of the table to the color grid. Collected data comes from the plug-in manager, keyed by a
' graph object's RKVId, or by its Name when the RKVId is empty, and then by property name. A
' combination with no row yet gets a new one: it uses the property's own color, else the first
' default color not already in use by polyline areas or icon counts, else a color taken in turn
' from the defaults. Values outside the selected categories and properties are made fully
' transparent. Afterwards the grid binding depends on the category, property and used-color
' checkboxes, then property sums are rebuilt and the view is refreshed if asked.
Imports TORTERIO
Imports TORTERIO.PlugInLib
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects
Imports TORTERIO.XMLStructure

Partial Public Class PropertyColoring
    Inherits AbstractPlugInUC

    ''' <summary>
    ''' A Hatch of -2 or an empty PropertyName leaves every hatch as stored; otherwise rows whose
    ''' PropertyName matches get that hatch. RefreshView False skips only the final view refresh.
    ''' </summary>
    Private Sub BuildPropertyColors(Optional ByVal RefreshView As Boolean = True, Optional ByVal Hatch As Integer = -2, Optional ByVal PropertyName As String = "")

        Try
            m_ColorCache.Clear()

            ' Counts the rows added in this run and picks the fallback default color when no
            ' default is free; with 8 default colors, the tenth new row (idx 9) takes default
            ' color 9 Mod 8 = 1.
            Dim idx As Integer = 0

            ' The result is indexed first by object key, matched against RKVId or Name, and then
            ' by property name, giving a PropertyValue.
            m_CollectedData = PlugInManager.QueryInformation("CollectedData", "GarlaRen.LROOEDataCollector", "color")

            GetDifferentPropertyValues()

            LoadPropertyFromCategory()
            ' Without collected data or an open graph document, no rows are built or recolored,
            ' but the grid binding and sums below still run on the existing table.
            If m_CollectedData IsNot Nothing AndAlso XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc IsNot Nothing Then

                Try
                    Dim graphDocument = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc

                    'is Added to identify different property values
                    Dim PropertiesDictionary As Dictionary(Of PropertyValue, List(Of Integer))

                    ' Maps one representative PropertyValue for each selected property to the
                    ' distinct GewerkIDs of the objects that carry it.
                    PropertiesDictionary = New Dictionary(Of PropertyValue, List(Of Integer))

                    For Each str As String In m_SelectedProperties

                        ' Starts from the collected keys; each key is paired with the first graph
                        ' object whose RKVId equals it, or whose Name equals it when that object
                        ' has no RKVId. Keys with no such object, or lacking this property, are
                        ' dropped.
                        Dim GraphObjects = (From key In m_CollectedData.Keys.ToList()
                                            Let [base] = graphDocument.GraphObjects.Cast(Of ISHGBase).FirstOrDefault(Function([basetemp]) If(Not ([basetemp].RKVId = String.Empty), [basetemp].RKVId = CStr(key), [basetemp].Name = CStr(key)))
                                            Where [base] IsNot Nothing AndAlso m_CollectedData(key).ContainsKey(str)).ToList()

                        ' Works the other way round: each graph object builds its own key (RKVId,
                        ' or Name if RKVId is empty) and is kept when the collected data has that
                        ' key with this property.
                        Dim GraphObjectsLROOE = (From [base] As ISHGBase In graphDocument.GraphObjects
                                                 Let skey = If(Not ([base].RKVId = String.Empty), [base].RKVId, [base].Name)
                                                 Where m_CollectedData.ContainsKey(skey) AndAlso m_CollectedData(skey).ContainsKey(str)).ToList()

                        Dim GewerkIds As List(Of Integer) = (From elem In GraphObjects Select elem.base.GewerkID).Distinct.ToList
                        Dim GewerkIdsLROOE As List(Of Integer) = (From elem In GraphObjectsLROOE Select elem.base.GewerkID).Distinct.ToList
                        ' Merges both GewerkID sets without repeats; for example {3, 5} and {5, 7}
                        ' give {3, 5, 7}.
                        Dim AllGewerkIds As List(Of Integer) = GewerkIds.Concat(GewerkIdsLROOE).Distinct.ToList

                        Dim pv As PropertyValue
                        ' The first match from either query supplies the representative value;
                        ' with no match, a placeholder of type System.String with no value is
                        ' used.
                        If GraphObjects.Count > 0 AndAlso GraphObjects(0) IsNot Nothing Then
                            pv = m_CollectedData(GraphObjects(0).key).Item(str)
                        ElseIf GraphObjectsLROOE.Count > 0 AndAlso GraphObjectsLROOE(0) IsNot Nothing Then
                            pv = m_CollectedData(GraphObjectsLROOE(0).skey).Item(str)
                        Else
                            pv = New PropertyValue(str, Nothing, str, "", "", "System.String")

                        End If
                        PropertiesDictionary.Add(pv, AllGewerkIds)
                    Next

                    ' Second pass over a copy of the key list, handling every collected value,
                    ' selected or not.
                    For Each key In m_CollectedData.Keys.ToList

                        For Each propName In m_CollectedData(key).Keys.ToList
                            Dim propValue As PropertyValue = m_CollectedData(key).Item(propName)

                            ' Only values whose category and property are both selected get a
                            ' color; all others fall through to the transparent reset at the end
                            ' of the loop.
                            If m_SelectedCategories.Contains(propValue.Category) AndAlso m_SelectedProperties.Contains(propValue.Name) Then
                                ' Empty or missing values are colored only when chkShowEmpties is
                                ' checked.
                                If (propValue.Value IsNot Nothing AndAlso propValue.Value.ToString <> String.Empty) OrElse chkShowEmpties.Checked Then

                                    ' A returned row means this category, property and value
                                    ' already has a color definition, so no new row is built.
                                    Dim dr As DataRow = Me.GetColorFromColorTable(propValue.Category, propValue.Name, CStr(propValue.Value), propValue.DataType)

                                    If dr Is Nothing Then
                                        ' elems sums polyline area for each color and elemsz
                                        ' counts icons for each color. Both are seeded with zero
                                        ' for every default color, so unused defaults stay in the
                                        ' lists and are left free below.
                                        Dim elems As Dictionary(Of Color, Double) = New Dictionary(Of Color, Double)
                                        Dim elemsz As Dictionary(Of Color, Integer) = New Dictionary(Of Color, Integer)

                                        For Each col As Color In m_ColorsDef
                                            If Not elems.ContainsKey(col) Then
                                                elems.Add(col, 0)
                                            End If
                                            If Not elemsz.ContainsKey(col) Then
                                                elemsz.Add(col, 0)
                                            End If

                                        Next

                                        ' Color usage is gathered across all selected properties,
                                        ' not only the one being processed, so a new color avoids
                                        ' defaults taken by any of them.
                                        For Each str As String In m_SelectedProperties

                                            ' Pairs each key holding this property with its
                                            ' current color and its matching graph object, which
                                            ' is Nothing when none matches.
                                            Dim GraphObjects = (From elem In m_CollectedData.Keys.ToList()
                                                                Where m_CollectedData(elem).ContainsKey(str)
                                                                Select elem,
                                                                       Color = m_CollectedData(elem)(str).Color,
                                                                       [base] = graphDocument.GraphObjects.Cast(Of ISHGBase).FirstOrDefault(Function([basetemp]) If(Not ([basetemp].RKVId = String.Empty), [basetemp].RKVId = CStr(elem), [basetemp].Name = CStr(elem)))).ToList()

                                            Dim GraphObjectsLROOE = (From [base] As ISHGBase In graphDocument.GraphObjects
                                                                     Where m_CollectedData.ContainsKey(If(Not ([base].RKVId = String.Empty), [base].RKVId, [base].Name)) AndAlso
                                                                           m_CollectedData(If(Not ([base].RKVId = String.Empty), [base].RKVId, [base].Name)).ContainsKey(str)
                                                                     Select [base],
                                                                            elemId = If(Not ([base].RKVId = String.Empty), [base].RKVId, [base].Name),
                                                                            Color = m_CollectedData(If(Not ([base].RKVId = String.Empty), [base].RKVId, [base].Name))(str).Color).ToList()

                                            ' Entries whose object is Nothing pass neither TypeOf
                                            ' test and add nothing.
                                            If GraphObjects.Count > 0 Then
                                                For Each elem In GraphObjects

                                                    ' Transparent black is the reset color given to
                                                    ' uncolored values, so it never counts as used.
                                                    ' Example: two red polylines with areas 12.5 and 7.5
                                                    ' leave elems(red) = 20.
                                                    If TypeOf elem.base Is ISHGPolyLine AndAlso Not (elem.Color = System.Drawing.Color.FromArgb(0, 0, 0, 0)) Then
                                                        If elems.ContainsKey(elem.Color) Then
                                                            elems.Item(elem.Color) += CType(elem.base, ISHGPolyLine).Area
                                                        Else
                                                            elems.Add(elem.Color, CType(elem.base, ISHGPolyLine).Area)
                                                        End If
                                                    ElseIf TypeOf elem.base Is ISHGIcon OrElse TypeOf elem.base Is ISHGScriptIcon Then
                                                        ' Icons and script icons count one each per color
                                                        ' instead of adding an area.
                                                        If Not (elem.Color = System.Drawing.Color.FromArgb(0, 0, 0, 0)) Then
                                                            If elemsz.ContainsKey(elem.Color) Then
                                                                elemsz.Item(elem.Color) += 1
                                                            Else
                                                                elemsz.Add(elem.Color, 1)
                                                            End If
                                                        End If
                                                    End If

                                                Next
                                            End If

                                            ' Same accumulation for objects found by starting from
                                            ' the graph document.
                                            If GraphObjectsLROOE.Count > 0 Then
                                                For Each elem In GraphObjectsLROOE

                                                    If TypeOf elem.base Is ISHGPolyLine AndAlso Not (elem.Color = System.Drawing.Color.FromArgb(0, 0, 0, 0)) Then
                                                        If elems.ContainsKey(elem.Color) Then
                                                            elems.Item(elem.Color) += CType(elem.base, ISHGPolyLine).Area
                                                        Else
                                                            elems.Add(elem.Color, CType(elem.base, ISHGPolyLine).Area)
                                                        End If
                                                    ElseIf TypeOf elem.base Is ISHGIcon OrElse TypeOf elem.base Is ISHGScriptIcon Then
                                                        If Not (elem.Color = System.Drawing.Color.FromArgb(0, 0, 0, 0)) Then
                                                            If elemsz.ContainsKey(elem.Color) Then
                                                                elemsz.Item(elem.Color) += 1
                                                            Else
                                                                elemsz.Add(elem.Color, 1)
                                                            End If
                                                        End If

                                                    End If

                                                Next

                                            End If


                                        Next

                                        ' One entry for each color with its summed area, seeded
                                        ' zeros included.
                                        Dim arealist = (From clr In elems.Keys Select Color = clr, Area = elems.Item(clr)).ToList
                                        Dim minvalue As Double = 0.0
                                        Dim maxvalue As Double = 0.0
                                        ' Works on a clone so removing colors from it leaves
                                        ' m_ColorsDef intact.
                                        Dim FreeGewerkColors As ArrayList = CType(m_ColorsDef.Clone, ArrayList)



                                        If arealist.Count > 0 Then

                                            minvalue = Aggregate Color In arealist Into Min(Color.Area)
                                            maxvalue = Aggregate Color In arealist Into Max(Color.Area)

                                            ' Any color with a non-zero area is removed from the
                                            ' free list; ArrayList.Remove does nothing for colors
                                            ' that are not in it.
                                            For Each elem In (From Color In arealist Select Color Where Not Color.Area = 0).ToList
                                                FreeGewerkColors.Remove(elem.Color)
                                            Next

                                        End If


                                        Dim countlist = (From clr In elemsz.Keys Select Color = clr, Count = elemsz.Item(clr)).ToList
                                        Dim minvaluez As Integer = 0
                                        Dim maxvaluez As Integer = 0

                                        If countlist.Count > 0 Then

                                            minvaluez = Aggregate Color In countlist Into Min(Color.Count)
                                            maxvaluez = Aggregate Color In countlist Into Max(Color.Count)

                                            ' Likewise, any color used by at least one icon is no
                                            ' longer free.
                                            For Each elem In (From Color In countlist Select Color Where Not Color.Count = 0).ToList
                                                FreeGewerkColors.Remove(elem.Color)
                                            Next

                                        End If

                                        ' Geometry color
                                        Dim geometryColor As Color

                                        ' Apply defined property color or apply color from default gewerk color list if color of
                                        ' property is not set
                                        If (propValue.Color <> Color.Empty AndAlso propValue.Color.ToArgb() <> 0) Then
                                            ' The property's own color wins if it is neither
                                            ' Color.Empty nor ARGB zero, so a value reset to
                                            ' transparent black falls back to a default color.
                                            geometryColor = propValue.Color

                                        Else
                                            ' The first free default is taken; when all defaults
                                            ' are in use, defaults are reused in turn through idx.
                                            If (FreeGewerkColors.Count > 0) Then
                                                geometryColor = CType(FreeGewerkColors(0), Color)
                                            Else
                                                geometryColor = CType(m_ColorsDef(idx Mod m_ColorsDef.Count), Color)
                                            End If
                                        End If

                                        ' New rows start with hatch -1 and OperatorSort 1; the
                                        ' color is split into separate Alpha, Red, Green and Blue
                                        ' columns.
                                        dr = m_ColorTable.NewRow

                                        dr("Category") = propValue.Category
                                        dr("PropertyName") = propValue.Name
                                        ' A Nothing value is stored as an empty string, so such
                                        ' rows match the "PropertyValue=''" filter used for
                                        ' removal below.
                                        dr("PropertyValue") = If(propValue.Value, "")
                                        dr("Alpha") = (geometryColor).A
                                        dr("Red") = geometryColor.R
                                        dr("Green") = geometryColor.G
                                        dr("Blue") = geometryColor.B
                                        dr("OperatorSort") = 1

                                        dr("Hatch") = -1

                                        m_ColorTable.Rows.Add(dr)
                                        ' Accepting changes leaves the new row Unchanged; later
                                        ' writes to it, such as a new hatch or a default Enabled
                                        ' value, mark it Modified, which the row-state filters
                                        ' below rely on.
                                        m_ColorTable.AcceptChanges()

                                        idx += 1
                                    End If

                                    ' If Hatch > -2 And could be changed, and Property name is the same as the actual processed Property name
                                    ' then change the Hatch in the Table (not the property). The change will be referenced at the next property coloring apply
                                    If (Hatch > -2 AndAlso PropertyName <> String.Empty) AndAlso dr("PropertyName") = PropertyName Then dr("Hatch") = Hatch

                                    ' Apply color or color table to Property object
                                    propValue.Color = Color.FromArgb(CInt(dr("Alpha")), CInt(dr("Red")), CInt(dr("Green")),
                                                CInt(dr("Blue")))

                                    ' The row's hatch, not the property's, decides the hatch
                                    ' style, so a hatch set in the table above takes effect here.
                                    propValue.HatchStyle = CInt(dr("Hatch"))

                                    ' A row with no Enabled value defaults to enabled, and the
                                    ' table row is updated to match.
                                    If IsDBNull(dr("Enabled")) Then dr("Enabled") = True
                                    propValue.Enabled = CBool(dr("Enabled"))
                                End If

                                ' Values just colored skip the reset; selected but empty values,
                                ' with chkShowEmpties unchecked, still reach it.
                                If (propValue.Value IsNot Nothing AndAlso propValue.Value.ToString <> String.Empty) OrElse chkShowEmpties.Checked = True Then
                                    Continue For
                                End If
                            End If
                            ' Fully transparent marks the value as uncolored; the counting loops
                            ' above then treat its color as unused.
                            propValue.Color = Color.FromArgb(0, 0, 0, 0)
                        Next

                    Next

                    ' With empties hidden, rows holding an empty value are removed; Select returns
                    ' a separate array, so removing rows does not disturb the loop.
                    If chkShowEmpties.Checked = False Then
                        Dim emptyValueRows() As DataRow = m_ColorTable.Select("PropertyValue=''")

                        For Each removerow As DataRow In emptyValueRows
                            m_ColorTable.Rows.Remove(removerow)
                        Next
                        m_ColorTable.AcceptChanges()
                    End If

                Catch ex As Exception
                    ' Errors while enumerating are only logged; the grid binding, sums and refresh
                    ' still run.
                    LogHandler.LogError(GetType(PropertyColoring),
                        "Error while enumerate collected data.", ex
                    )
                End Try

            End If


            ' Three grid modes: current categories and properties, current categories only, or the
            ' whole table.
            If chkCurrCat.Checked Then
                If chkCurrProp.Checked Then
                    colCategory.Visible = False
                    colProperty.Visible = False
                    Dim srt As String = ""
                    For Each selectedCat In m_SelectedCategories
                        ' Builds an OR filter with single quotes doubled for the DataView
                        ' expression; categories A and B give "Category='A' OR Category='B' OR ",
                        ' and cutting three characters leaves "Category='A' OR Category='B' ".
                        srt &= "Category='" & Replace(selectedCat, "'", "''") & "' OR "
                    Next
                    If Not srt = String.Empty Then
                        srt = srt.Substring(0, srt.Length - 3)
                    End If
                    Dim prtname As String
                    prtname = ""
                    For Each selectedPrp In m_SelectedProperties
                        prtname &= "PropertyName='" & Replace(selectedPrp, "'", "''") & "' OR "
                    Next
                    If Not prtname = String.Empty Then
                        prtname = prtname.Substring(0, prtname.Length - 3)
                    End If

                    ' Used-color mode shows only values present in the used-colors rows of the
                    ' selected categories and properties.
                    If chkUsedColor.Checked Then
                        Dim Quelle() As DataRow = GetUsedColorsTable()
                        Dim newquelle As ArrayList = New ArrayList
                        Dim newprp As Dictionary(Of String, String) = New Dictionary(Of String, String)

                        ' An empty category or property filter, or no used-color rows, leaves the
                        ' grid empty.
                        If Not prtname = String.Empty AndAlso Not srt = String.Empty AndAlso Not Quelle Is Nothing Then
                            For Each elem As DataRow In Quelle
                                If m_SelectedCategories.Contains(CStr(elem.Item("Category"))) AndAlso
                                    (m_SelectedProperties.Contains(CStr(elem.Item("PropertyName")))) Then
                                    newquelle.Add(elem)
                                    ' newprp serves as a set of the used value strings; the
                                    ' dictionary values are never read.
                                    If Not newprp.ContainsKey(elem.Item("PropertyValue").ToString) Then
                                        newprp.Add(elem.Item("PropertyValue").ToString, Nothing)
                                    End If
                                End If
                            Next

                            If newprp.Count > 0 Then
                                ' Accepting changes makes every row Unchanged, which SetAdded
                                ' requires before it is called below.
                                m_ColorTable.AcceptChanges()
                                Dim dv As DataView = New DataView(m_ColorTable,
                                    "(" & srt & ")" &
                                    " AND " &
                                    "(" & prtname & ")", "PropertyValue", DataViewRowState.ModifiedCurrent
                                )
                                ' Loops over every table row, not only the filtered ones; rows
                                ' whose value is not in the used set are marked Added so the
                                ' row-state filter below hides them.
                                For i As Integer = dv.Table.Rows.Count - 1 To 0 Step -1
                                    If Not newprp.ContainsKey(dv.Table.Rows(i).Item("PropertyValue").ToString) Then
                                        dv.Table.Rows(i).SetAdded()
                                    End If
                                Next
                                ' The view keeps rows that pass both OR filters and are still
                                ' Unchanged or Modified, which leaves only the used values, sorted
                                ' by PropertyValue.
                                dv.RowStateFilter = DataViewRowState.Unchanged Or DataViewRowState.ModifiedCurrent
                                dgColor.DataSource = dv
                            Else
                                dgColor.DataSource = Nothing
                            End If

                        Else
                            dgColor.DataSource = Nothing
                        End If

                    Else
                        If Not prtname = String.Empty AndAlso Not srt = String.Empty Then
                            ' Without the used-color filter, all current rows passing both OR
                            ' filters are shown, sorted by value.
                            dgColor.DataSource = New DataView(m_ColorTable,
                                "(" & srt & ")" &
                                " AND " &
                                "(" & prtname & ")", "PropertyValue", DataViewRowState.CurrentRows
                            )
                        Else
                            dgColor.DataSource = Nothing

                        End If
                    End If


                Else
                    ' Category-only mode filters by category alone and shows the property column,
                    ' sorted by property name.
                    colCategory.Visible = False
                    colProperty.Visible = True
                    Dim srt As String = ""
                    For Each selectedCat In m_SelectedCategories
                        srt &= "Category='" & Replace(selectedCat, "'", "''") & "' OR "
                    Next
                    If Not srt = String.Empty Then
                        srt = srt.Substring(0, srt.Length - 3)
                    End If
                    If Not srt = String.Empty Then
                        dgColor.DataSource = New DataView(m_ColorTable, "(" & srt & ")", "PropertyName", DataViewRowState.CurrentRows)
                    Else
                        dgColor.DataSource = Nothing


                    End If
                End If
            Else
                colCategory.Visible = True
                colProperty.Visible = True
                ' With no current-category filter, the whole table is bound unsorted and both
                ' columns are shown.
                dgColor.DataSource = m_ColorTable

            End If

            ' Sums are rebuilt after every call, even when the color table was not rebuilt.
            BuildPropertySums()
            If RefreshView Then
                PlugInManager.RefreshDWFView()
            End If

        Catch ex As Exception
            ' Failures outside the enumeration step are shown to the user instead of only being
            ' logged.
            LogHandler.ShowError(GetType(PropertyColoring),
                "Fehler beim Erstellen der Farbdefinitionen.", ex
            )
        End Try

    End Sub
End Class
