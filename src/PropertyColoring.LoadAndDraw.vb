' Fills category and property pickers from collected property data, builds the schema of the
' colour-rule table, and paints a colour overlay and legend on the current 2D drawing. The
' category list comes from PlugInManager.QueryInformation. Picking a category refills the property
' list, and picking a real property enables the add buttons. Turning the colour checkbox on
' registers ExtDraw and LegendExtDraw as external draw delegates on the current graph document,
' and turning it off registers Nothing under the same names. ExtDraw and GetFinalColor look up
' each drawing object by RKVId or Name in the shared m_CollectedData and take colours from
' m_SelectedProperties and m_SelectedCategories.
Imports TORTERIO
Imports TORTERIO.TORTERIO2DEngine
Imports TORTERIO.XMLStructure
Imports TORTERIO.FremdDaten
Imports System.Security.Cryptography
Imports System.Collections.Specialized
Imports TORTERIO.TORTERIO2DEngine.TORTERIODocuments.ISHGDocument
Imports TORTERIO.RKVView.ToolObjects
Imports TORTERIO.TORTERIOGeometrics



Partial Public Class PropertyColoring
    Inherits PlugInLib.AbstractPlugInUC


#Region "Rapid Application Interface"


#End Region
    ''' <summary>
    ''' Resets each grid or list view to its stored column widths and then refits the columns.
    ''' Controls of any other type, and controls with no stored widths, are skipped.
    ''' </summary>
    Private Sub SetAutoSizeForControls(ParamArray controls As Object())
        For Each ctrl In controls
            Select Case True
                Case TypeOf ctrl Is DataGridView
                    With CType(ctrl, DataGridView)
                        ' Only grids registered in m_DataGridViewsOriginalWidths are refitted. The
                        ' stored array needs at least one entry per column, or the loop below runs
                        ' past its end.
                        If Not m_DataGridViewsOriginalWidths.ContainsKey(CType(ctrl, DataGridView)) Then
                            Continue For
                        End If
                        Dim originalWidths() As Integer = m_DataGridViewsOriginalWidths(CType(ctrl, DataGridView))
                        For i As Integer = 0 To .Columns.Count - 1
                            .Columns(i).Width = originalWidths(i)
                        Next

                        ' Sizing by column header first gives the grid a natural total width, so
                        ' the horizontal scrollbar's visibility shows whether the columns
                        ' overflow.
                        .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.ColumnHeader

                        ' The grid's own horizontal scrollbar is one of its child controls, so it
                        ' is looked up there.
                        Dim hScrollBar As HScrollBar = .Controls.OfType(Of HScrollBar)().FirstOrDefault()

                        ' If a visible scrollbar exists, the columns overflow and keep fixed
                        ' widths. If the scrollbar exists but is hidden, the columns fit, and Fill
                        ' with an equal FillWeight of 1 spreads them evenly across the width. If
                        ' no scrollbar is found, the widths stay fixed.
                        Select Case (hScrollBar Is Nothing) OrElse hScrollBar.Visible
                            Case False
                                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                                For Each col In .Columns
                                    col.FillWeight = 1
                                Next
                            Case True
                                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.None
                            Case Else
                                ' vscrollbar nothing to do
                        End Select

                    End With

                Case TypeOf ctrl Is ListView
                    With CType(ctrl, ListView)

                        ' Same precondition as for grids: the list view must be registered, and
                        ' its stored width array must cover every column.
                        If Not m_listViewOriginalWidths.ContainsKey(CType(ctrl, ListView)) Then
                            Continue For
                        End If

                        Dim originalWidths() As Integer = m_listViewOriginalWidths(CType(ctrl, ListView))
                        For i As Integer = 0 To .Columns.Count - 1
                            .Columns(i).Width = originalWidths(i)
                        Next

                        ' ListView has no fill mode, so the sum of the restored widths decides
                        ' whether the columns must be stretched by hand.
                        Dim totalColumnsWidth As Integer = .Columns.Cast(Of ColumnHeader)().Sum(Function(col) col.Width)

                        Dim clientWidth As Integer = .ClientSize.Width

                        Dim columnCount As Integer = .Columns.Count

                        ' Columns that already fill or overflow the client area keep their
                        ' restored widths.
                        If totalColumnsWidth < clientWidth Then
                            ' The client width is split evenly and the leftover pixels go to the
                            ' last column. For example, 503 px over 4 columns gives 125, 125, 125
                            ' and 128.
                            Dim extraSpacePerColumn As Integer = clientWidth \ columnCount
                            Dim remainingSpace As Integer = clientWidth Mod columnCount

                            For i As Integer = 0 To columnCount - 1
                                .Columns(i).Width = extraSpacePerColumn + If(i = columnCount - 1, remainingSpace, 0)
                            Next
                        End If
                    End With
            End Select
        Next
    End Sub

    ''' <summary>
    ''' Defines the columns of m_ColorTable and then asks DBLayer to fill it from m_DataSource.
    ''' Without a data source the table stays empty but still has its columns.
    ''' </summary>
    Private Sub BuildColorTableSchema()

        m_ColorTable.Columns.Add("Category", GetType(String))
        m_ColorTable.Columns.Add("PropertyName", GetType(String))
        m_ColorTable.Columns.Add("PropertyValue", GetType(String))
        m_ColorTable.Columns.Add("PropertyValueGT", GetType(String))
        m_ColorTable.Columns.Add("PropertyValueLT", GetType(String))
        m_ColorTable.Columns.Add("PropertyValueNEqu", GetType(String))
        m_ColorTable.Columns.Add("PropertyValueLike", GetType(String))
        m_ColorTable.Columns.Add("OperatorSort", GetType(Integer))
        m_ColorTable.Columns.Add("Color", GetType(String))
        m_ColorTable.Columns.Add("Alpha", GetType(Byte))
        m_ColorTable.Columns.Add("Red", GetType(Byte))
        m_ColorTable.Columns.Add("Green", GetType(Byte))
        m_ColorTable.Columns.Add("Blue", GetType(Byte))
        m_ColorTable.Columns.Add("Hatch", GetType(Integer))
        ' Stores a CheckState rather than a Boolean, so this column can hold a third,
        ' indeterminate value.
        m_ColorTable.Columns.Add("fromDatabase", GetType(CheckState))
        ' Rows added without a value for Enabled start out enabled.
        m_ColorTable.Columns.Add("Enabled", GetType(Boolean)).DefaultValue = True

        m_ColorTable.TableName = "ColorTable"
        ' A load failure is only logged. The table keeps its schema and whatever rows were loaded
        ' before the error.
        Try
            If m_DataSource IsNot Nothing Then
                DBLayer.LoadColorTable(m_DataSource, m_ColorTable)
            End If

        Catch ex As Exception
            LogHandler.LogError(GetType(PropertyColoring), "Fehler beim laden der Farbtabelle.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Pulls the collected property data from the collector plug-in and rebuilds the category
    ''' combo. Any failure disables the combo and logs the error.
    ''' </summary>
    Private Sub cmdLoadCollectedValues_Click(sender As Object, e As EventArgs) Handles cmdLoadCollectedValues.Click
        Try
            ' Replaces m_CollectedData, which the property list, ExtDraw and GetFinalColor all
            ' read afterwards.
            m_CollectedData = PlugInManager.QueryInformation("CollectedData", "GarlaRen.DRARALIODataCollector", "color")
            ' Refreshes m_DifferentPropertyValues, which LoadPropertyFromCategory uses for the
            ' value counts it shows.
            GetDifferentPropertyValues()
            Dim categoryData As New DataTable()
            categoryData.Columns.Add("Category")
            categoryData.Columns.Add("CategoryDisplayName")
            categoryData.Columns.Add("CategorySort")
            ' Each outer entry holds a dictionary of PropertyValue objects. A category row is
            ' added once per distinct visible CategoryDisplayName, even when many entries share
            ' it.
            For Each Cat In m_CollectedData.Keys.ToList
                For Each Key In m_CollectedData(Cat).Keys.ToList
                    Dim pv As PropertyValue = m_CollectedData(Cat)(Key)
                    If pv.Visible Then
                        ' Single quotes are doubled so that a display name such as O'Neil stays a
                        ' valid DataTable filter literal.
                        Dim coll As DataRow() = categoryData.Select("CategoryDisplayName='" & Replace(pv.CategoryDisplayName, "'", "''") & "'")
                        If coll Is Nothing OrElse coll.Length = 0 Then
                            categoryData.Rows.Add(pv.Category, pv.CategoryDisplayName, pv.CategoryDisplayName)
                        End If
                    End If
                Next
            Next
            cmbCategory.Enabled = True
            ' The placeholder's value "___Choose" is what LoadPropertyFromCategory treats as no
            ' category chosen.
            categoryData.Rows.Add("___Choose", "Bitte wählen...", "___Choose")
            ' The view sorts on CategorySort, which holds the display name for real rows and the
            ' placeholder's own key for the placeholder row.
            Dim dv As New DataView(categoryData, "", "CategorySort", DataViewRowState.CurrentRows)
            cmbCategory.DisplayMember = "CategoryDisplayName"
            cmbCategory.ValueMember = "Category"
            ' Binding the view changes the selection, which runs cmbCategory_SelectedValueChanged
            ' and so rebuilds the property list.
            cmbCategory.DataSource = dv

        Catch ex As Exception
            cmbCategory.Enabled = False
            LogHandler.LogError(GetType(PropertyColoring), "Fehler beim laden der gesammelten Werte.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the property combo for the chosen category display name and tries to keep the
    ''' property that was selected before. An empty value, or the placeholder, clears and disables
    ''' the combo.
    ''' </summary>
    Private Sub LoadPropertyFromCategory()
        ' The Nothing test comes first so that the string comparisons that follow never see a
        ' missing value.
        If cmbCategory.SelectedValue IsNot Nothing AndAlso cmbCategory.SelectedValue <> String.Empty AndAlso cmbCategory.SelectedValue <> "___Choose" Then
            ' Saved before the data source is replaced, because rebinding loses the current
            ' selection.
            Dim propName As String = cmbProperties.SelectedValue


            ' The table and its key set are created on first use and then reused and cleared on
            ' every call.
            If m_Properties Is Nothing Then
                m_Properties = New DataTable
                m_Properties.Columns.Add("Category", GetType(String))
                m_Properties.Columns.Add("PropertyName", GetType(String))
                m_Properties.Columns.Add("PropertyDisplayName", GetType(String))
                m_Properties.Columns.Add("PropertySort", GetType(String))
                m_Properties.Columns.Add("Display", GetType(String))
                m_PropertiesKey = New Hashtable
            End If
            m_Properties.Clear()
            m_PropertiesKey.Clear()

            m_Properties.BeginLoadData()
            ' Matching is done on the display name, not the category key, so categories that share
            ' a display name are merged here just as in the category combo.
            Dim CategoryName As String = CType(cmbCategory.SelectedItem, DataRowView)("CategoryDisplayName")
            For Each catKey In m_CollectedData.Keys.ToList
                For Each propKey In m_CollectedData(catKey).Keys.ToList
                    Dim pv As PropertyValue = m_CollectedData(catKey)(propKey)
                    ' m_PropertiesKey stops duplicates: a property name met on several objects
                    ' gives one row. Hidden properties are left out.
                    If pv.CategoryDisplayName = CategoryName AndAlso Not m_PropertiesKey.Contains(pv.Name) AndAlso pv.Visible Then
                        Dim newRow As DataRow = m_Properties.NewRow
                        newRow("Category") = CategoryName
                        newRow("PropertyName") = pv.Name
                        newRow("PropertyDisplayName") = pv.DisplayName
                        newRow("PropertySort") = pv.DisplayName
                        Try
                            ' The count of distinct values is shown when known. For example, a
                            ' property with 3 distinct values displays as "Material (3)";
                            ' otherwise only the display name is shown. Lookup errors are ignored
                            ' so that the row is still added.
                            If Not (m_DifferentPropertyValues Is Nothing) AndAlso m_DifferentPropertyValues.ContainsKey(CategoryName) AndAlso m_DifferentPropertyValues(CategoryName).ContainsKey(pv.Name) Then
                                newRow("Display") = newRow("PropertyDisplayName") & " (" & m_DifferentPropertyValues(CategoryName)(pv.Name).Count & ")"
                            Else
                                newRow("Display") = newRow("PropertyDisplayName")
                            End If
                        Catch ex As Exception
                        End Try

                        m_Properties.Rows.Add(newRow)
                        ' The key is recorded only after the row is added, so the duplicate check
                        ' above sees it on later objects.
                        m_PropertiesKey.Add(pv.Name, Nothing)
                    End If
                Next
            Next
            m_Properties.EndLoadData()

            cmbProperties.Enabled = True
            ' The combo is unbound before the members and rows change, so it does not show a
            ' half-built list.
            cmbProperties.DataSource = Nothing
            cmbProperties.DisplayMember = "Display"
            cmbProperties.ValueMember = "PropertyName"


            ' Placeholder row. Its PropertyName "___Bitte wählen..." is the value that
            ' cmbProperties_SelectedValueChanged treats as no property chosen.
            Dim newEmptyRow As DataRow = m_Properties.NewRow
            newEmptyRow("PropertyDisplayName") = "Bitte wählen..."
            newEmptyRow("Display") = "Bitte wählen..."
            newEmptyRow("Category") = "Bitte wählen..."
            newEmptyRow("PropertyName") = "___Bitte wählen..."
            newEmptyRow("PropertySort") = "___Bitte wählen..."
            m_Properties.Rows.InsertAt(newEmptyRow, 0)

            ' Sorting on PropertySort, rather than on row order, decides the final order the combo
            ' shows.
            cmbProperties.DataSource = New DataView(m_Properties, "", "PropertySort", DataViewRowState.CurrentRows)

            cmbProperties.Enabled = True
            ' If the previous property is not in the new category, setting it fails or does
            ' nothing, and the error is ignored.
            Try
                If Not propName Is Nothing Then
                    cmbProperties.SelectedValue = propName
                End If
            Catch ex As Exception
            End Try
        Else
            ' With no real category chosen, the property combo is emptied and disabled.
            cmbProperties.DataSource = Nothing
            cmbProperties.Enabled = False
        End If

    End Sub


    ''' <summary>
    ''' Each category change rebuilds the property list.
    ''' </summary>
    Private Sub cmbCategory_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbCategory.SelectedValueChanged
        LoadPropertyFromCategory()
    End Sub

    ''' <summary>
    ''' The three add buttons are usable only while a real property, not the placeholder, is
    ''' selected.
    ''' </summary>
    Private Sub cmbProperties_SelectedValueChanged(sender As Object, e As EventArgs) Handles cmbProperties.SelectedValueChanged
        Try
            ' The Nothing test comes first so that the string comparisons that follow never see a
            ' missing value.
            If cmbProperties.SelectedValue IsNot Nothing AndAlso cmbProperties.SelectedValue <> String.Empty AndAlso cmbProperties.SelectedValue <> "___Bitte wählen..." Then
                cmdAddCond.Enabled = True
                spbAddCond.Enabled = True
                cmdAddSum.Enabled = True
            Else
                cmdAddCond.Enabled = False
                spbAddCond.Enabled = False
                cmdAddSum.Enabled = False
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub cmdRefresh_Click(sender As Object, e As EventArgs) Handles cmdRefresh.Click
        RefreshColors()
    End Sub

    ''' <summary>
    ''' Rebuilds the property colours and then clears m_UsedColors, so it is recomputed on its next
    ''' use.
    ''' </summary>
    Private Sub RefreshColors()
        BuildPropertyColors(True, -2, "")
        m_UsedColors = Nothing
    End Sub

    ''' <summary>
    ''' Switches the overlay on or off, repaints the view, and stores the state in the session under
    ''' this plug-in's name.
    ''' </summary>
    Private Sub chkColorUp_CheckedChanged(sender As Object, e As EventArgs) Handles chkColorUp.CheckedChanged
        If chkColorUp.Checked Then
            BuildPropertyColors(True, -2, "")
            chkColorUp.BackColor = Color.FromArgb(255, 192, 192)
            ' ExtDraw and LegendExtDraw are registered under fixed names. The same names with
            ' Nothing remove them, so these names must match the ones used in the Else branch.
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("PropertyColorHandler", AddressOf ExtDraw, 99)
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("PropertyColorLegend", AddressOf LegendExtDraw, 9999)
        Else
            chkColorUp.BackColor = Color.FromArgb(192, 255, 192)
            ' Passing Nothing under the same name unregisters the handler. Without this, the
            ' overlay would keep drawing after it is switched off.
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("PropertyColorHandler", Nothing, 99)
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.SetExternalDrawObjectsDelegate("PropertyColorLegend", Nothing, 9999)
        End If
        PlugInManager.RefreshDWFView()
        ' Saved after the delegates and view are updated, so the stored flag matches what is
        ' shown.
        SessionService.Set(ProvidedName, "PropertyColor_SetColoringOnOff", chkColorUp.Checked)
    End Sub

    ''' <summary>
    ''' Colours each drawing object that has collected data, using every selected property whose
    ''' category is selected and that is enabled. Polylines are filled or hatched, and symbols,
    ''' icons and group instances get a slightly enlarged filled box. Any error is shown to the user
    ''' rather than only logged.
    ''' </summary>
    Private Sub ExtDraw(sender As Object, e As TORTERIODocuments.ExternalDrawObjectsEventArgs)
        Try
            ' Outline-style hatches are collected here and drawn only after all fills, so the
            ' fills cannot cover them.
            Dim hatchTable As New DataTable
            hatchTable.Columns.Add("Points", GetType(PointF()))
            hatchTable.Columns.Add("Width", GetType(Single))
            hatchTable.Columns.Add("Color", GetType(Color))
            Dim isPrinting As Boolean = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.IsPrinting
            ' When printing, the overlay is drawn in exactly one pass. With "print full" checked
            ' it is drawn during PreparingData; otherwise it is drawn during Drawing.
            Dim printFullPass As Boolean = chkPrintFull.Checked And e.OverlayDrawMode = TORTERIODocuments.ISHGDocument.OverlayDrawModeEnum.PreparingData And isPrinting
            Dim printTransparentPass As Boolean = Not chkPrintFull.Checked And e.OverlayDrawMode = TORTERIODocuments.ISHGDocument.OverlayDrawModeEnum.Drawing And isPrinting
            ' On screen every call draws; when printing, only the pass chosen above draws.
            If Not isPrinting OrElse (printFullPass OrElse printTransparentPass) Then
                Dim torterio2DDoc As TORTERIO.TORTERIO2DEngine.TORTERIODocuments.ISHGDocument = sender
                For Each graphObj As TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGBase In torterio2DDoc.GraphObjects
                    ' Only objects whose RKVId or Name is a key in m_CollectedData are coloured.
                    ' The And operators bind tighter than OrElse, so each key is checked only when
                    ' it is non-empty.
                    If graphObj.RKVId <> String.Empty AndAlso m_CollectedData.ContainsKey(graphObj.RKVId) OrElse graphObj.Name <> String.Empty AndAlso m_CollectedData.ContainsKey(graphObj.Name) Then
                        ' Each selected property is drawn in turn, so several matching properties
                        ' paint on top of each other in list order.
                        For Each selectedProperty In m_SelectedProperties
                            Dim propertyDict As Dictionary(Of String, PropertyValue) = Nothing
                            ' Properties found by RKVId are copied into a new dictionary first.
                            ' Entries found by Name are then added only for names not already
                            ' present, so RKVId data wins on conflicts.
                            If graphObj.RKVId <> String.Empty AndAlso m_CollectedData.ContainsKey(graphObj.RKVId) Then
                                Dim objData As Dictionary(Of String, PropertyValue) = m_CollectedData(graphObj.RKVId)
                                propertyDict = New Dictionary(Of String, PropertyValue)
                                For Each propColl As PropertyValue In m_CollectedData(graphObj.RKVId).Values
                                    If Not propertyDict.ContainsKey(propColl.Name) Then
                                        propertyDict.Add(propColl.Name, propColl)
                                    End If
                                Next
                            End If
                            If m_CollectedData.ContainsKey(graphObj.Name) Then
                                If propertyDict IsNot Nothing Then
                                    Dim objData As Dictionary(Of String, PropertyValue) = m_CollectedData(graphObj.Name)
                                    For Each propColl As PropertyValue In objData.Values
                                        If Not propertyDict.ContainsKey(propColl.Name) Then
                                            propertyDict.Add(propColl.Name, propColl)
                                        End If
                                    Next
                                Else
                                    ' With no RKVId match, the dictionary stored under the name is
                                    ' used directly.
                                    propertyDict = m_CollectedData(graphObj.Name)
                                End If
                            End If


                            ' Objects that lack the selected property are skipped for that
                            ' property.
                            If Not (propertyDict Is Nothing) AndAlso propertyDict.ContainsKey(selectedProperty) Then
                                Dim prv As PropertyValue
                                prv = propertyDict(selectedProperty)
                                ' The property's category must be selected and the property
                                ' enabled. Otherwise it adds no colour.
                                If m_SelectedCategories.Contains(prv.Category) AndAlso prv.Enabled Then
                                    Dim finalColor As Color = prv.Color
                                    ' Full-colour printing forces alpha to 255, so translucent
                                    ' screen colours print opaque.
                                    If XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.IsPrinting AndAlso chkPrintFull.Checked Then
                                        finalColor = Color.FromArgb(255, finalColor.R, finalColor.G, finalColor.B)
                                    End If

                                    If graphObj.GraphObjectType = TORTERIO.TORTERIO2DEngine.GraphObjectType.ggtPolyLine Then
                                        Dim pLine As TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGPolyLine = graphObj
                                        Dim points() As PointF = torterio2DDoc.TransformPoints(pLine.Points)
                                        ' HatchStyle codes: -1 is a solid fill, 100 and above is
                                        ' an outline of width code minus 100, 0 is nothing, and
                                        ' any other value is a HatchStyle pattern with a fully
                                        ' transparent background.
                                        If prv.HatchStyle = -1 Then
                                            e.Graphics.FillPolygon(New SolidBrush(finalColor), points)
                                        ElseIf prv.HatchStyle >= 100 Then
                                            ' For example, a code of 103 queues a 3 px outline in
                                            ' the final colour.
                                            hatchTable.Rows.Add(points, prv.HatchStyle - 100, finalColor)
                                        ElseIf prv.HatchStyle <> 0 Then                                            ' 0 = no hatching
                                            ' The integer code is converted to the HatchStyle
                                            ' enumeration, so it must be a valid value of that
                                            ' enumeration.
                                            e.Graphics.FillPolygon(New Drawing2D.HatchBrush(prv.HatchStyle, finalColor, Color.FromArgb(0, 255, 255, 255)), points)
                                        End If

                                    ElseIf graphObj.GraphObjectType = TORTERIO.TORTERIO2DEngine.GraphObjectType.ggtGroupInstance OrElse graphObj.GraphObjectType = TORTERIO.TORTERIO2DEngine.GraphObjectType.ggtSymbol OrElse graphObj.GraphObjectType = TORTERIO.TORTERIO2DEngine.GraphObjectType.ggtIcon Then
                                        ' Symbols, icons and group instances each return their
                                        ' screen-space corner points from a different member.
                                        Dim points() As PointF = Nothing
                                        If graphObj.GraphObjectType = TORTERIO.TORTERIO2DEngine.GraphObjectType.ggtSymbol Then
                                            points = CType(graphObj, TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGScriptIcon).ExtendsScreen
                                        ElseIf graphObj.GraphObjectType = TORTERIO.TORTERIO2DEngine.GraphObjectType.ggtIcon Then
                                            points = CType(graphObj, TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGIcon).ExtendsScreen
                                        Else
                                            points = TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGGroupInstance.ExtendsScreen(CType(graphObj, TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGGroupInstance))
                                        End If
                                        If Not points Is Nothing Then
                                            ' The object's transformed position is the centre used
                                            ' for both rotations.
                                            Dim center As TORTERIOPoint = TORTERIOPoint.FromPointF(graphObj.Document.TransformPoint(graphObj))
                                            For i = 0 To points.Length - 1
                                                points(i) = TORTERIO.TORTERIO2DEngine.Math.Math.RotateVector(center, TORTERIOPoint.FromPointF(points(i)), TORTERIO.TORTERIO2DEngine.Math.Math.DegreeToRad(CType(graphObj, TORTERIOPoint).Rotation)).ToPointF
                                            Next
                                            Dim growpix As Single = 2
                                            ' Each corner is moved 2 px outward in the frame
                                            ' reached after the first rotation, then rotated back
                                            ' by the negative angle. This code needs exactly four
                                            ' corners in the order used here: fewer fails on
                                            ' points(3), more fails on grownPoints.
                                            Dim grownPoints() As PointF = {New PointF(points(0).X - growpix, points(0).Y + growpix), New PointF(points(1).X + growpix, points(1).Y + growpix), New PointF(points(2).X + growpix, points(2).Y - growpix), New PointF(points(3).X - growpix, points(3).Y - growpix)}
                                            For i = 0 To points.Length - 1
                                                grownPoints(i) = TORTERIO.TORTERIO2DEngine.Math.Math.RotateVector(center, TORTERIOPoint.FromPointF(grownPoints(i)), TORTERIO.TORTERIO2DEngine.Math.Math.DegreeToRad(-CType(graphObj, TORTERIOPoint).Rotation)).ToPointF
                                            Next

                                            ' The box is filled and also outlined with a 2 px pen
                                            ' in the same colour, which widens its edge further.
                                            e.Graphics.FillPolygon(New SolidBrush(finalColor), grownPoints)
                                            e.Graphics.DrawPolygon(New Pen(finalColor, 2), grownPoints)
                                        End If
                                    End If

                                End If
                            End If
                        Next
                    End If
                Next
                ' Widest outlines are drawn first, so narrower outlines on the same shape stay
                ' visible on top of them.
                For Each hatchRow As DataRow In hatchTable.Select("", "Width DESC")
                    e.Graphics.DrawPolygon(New Pen(CType(hatchRow("Color"), Color), hatchRow("Width")), hatchRow("Points"))
                Next
            End If
        Catch ex As Exception
            ' The error is shown to the user rather than only logged.
            LogHandler.ShowError(GetType(PropertyColoring), "Fehler beim färben nach Eigenschaften.", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the legend when chkLegend is checked. On screen every call draws it; when printing,
    ''' only the Drawing pass draws it, whatever the "print full" setting is.
    ''' </summary>
    Private Sub LegendExtDraw(sender As Object, e As TORTERIODocuments.ExternalDrawObjectsEventArgs)
        Dim isPrinting As Boolean = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.IsPrinting
        Dim printFullPass As Boolean = chkPrintFull.Checked And e.OverlayDrawMode = TORTERIODocuments.ISHGDocument.OverlayDrawModeEnum.PreparingData And isPrinting
        Dim printTransparentPass As Boolean = Not chkPrintFull.Checked And e.OverlayDrawMode = TORTERIODocuments.ISHGDocument.OverlayDrawModeEnum.Drawing And isPrinting
        ' While printing, only the Drawing pass reaches DrawLegend. PreparingData passes fall to
        ' the next branch, where the inner test stops them.
        If isPrinting AndAlso e.OverlayDrawMode = TORTERIODocuments.ISHGDocument.OverlayDrawModeEnum.Drawing Then
            If chkLegend.Checked Then
                DrawLegend(e.Graphics, isPrinting)
            End If
        ElseIf Not (isPrinting) OrElse (printFullPass OrElse printTransparentPass) Then
            ' This branch draws only on screen, so a printed page gets exactly one legend.
            If Not isPrinting Then
                If chkLegend.Checked Then
                    DrawLegend(e.Graphics, isPrinting)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Finds the colour an object would get from the first selected property that matches, using
    ''' the same lookup and alpha rule as ExtDraw. Returns Nothing when no selected property
    ''' applies.
    ''' </summary>
    Private Function GetFinalColor(base As TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects.ISHGBase, isPrinting As Boolean) As Color?
        If base.RKVId <> String.Empty AndAlso m_CollectedData.ContainsKey(base.RKVId) OrElse base.Name <> String.Empty AndAlso m_CollectedData.ContainsKey(base.Name) Then
            For Each selectedProperty In m_SelectedProperties
                Dim propertyDict As Dictionary(Of String, PropertyValue) = Nothing
                ' The dictionaries are merged as in ExtDraw: RKVId entries first, then Name
                ' entries only for names not already present.
                If base.RKVId <> String.Empty AndAlso m_CollectedData.ContainsKey(base.RKVId) Then
                    Dim objData As Dictionary(Of String, PropertyValue) = m_CollectedData(base.RKVId)
                    propertyDict = New Dictionary(Of String, PropertyValue)
                    For Each propColl As PropertyValue In m_CollectedData(base.RKVId).Values
                        If Not propertyDict.ContainsKey(propColl.Name) Then
                            propertyDict.Add(propColl.Name, propColl)
                        End If
                    Next
                End If
                ' With no RKVId match, the dictionary stored under the name is used directly.
                If m_CollectedData.ContainsKey(base.Name) Then
                    If propertyDict IsNot Nothing Then
                        Dim objData As Dictionary(Of String, PropertyValue) = m_CollectedData(base.Name)
                        For Each propColl As PropertyValue In objData.Values
                            If Not propertyDict.ContainsKey(propColl.Name) Then
                                propertyDict.Add(propColl.Name, propColl)
                            End If
                        Next
                    Else
                        propertyDict = m_CollectedData(base.Name)
                    End If
                End If


                ' Objects that lack this selected property are skipped for it, and the search
                ' moves on to the next one.
                If Not (propertyDict Is Nothing) AndAlso propertyDict.ContainsKey(selectedProperty) Then
                    Dim prv As PropertyValue
                    prv = propertyDict(selectedProperty)
                    If m_SelectedCategories.Contains(prv.Category) AndAlso prv.Enabled Then
                        Dim finalColor As Color = prv.Color
                        If isPrinting AndAlso chkPrintFull.Checked Then
                            finalColor = Color.FromArgb(255, finalColor.R, finalColor.G, finalColor.B)
                        End If
                        ' The first match ends the search, so the order of m_SelectedProperties
                        ' decides which colour wins.
                        Return finalColor
                    End If
                End If
            Next

        End If
        ' Nothing here gives an empty nullable Color, meaning the object is not coloured.
        Return Nothing
    End Function

#Region "Eigenschaftenfärbung"

#End Region


End Class
