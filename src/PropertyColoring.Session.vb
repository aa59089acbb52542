' Applies shared session values to this plug-in control and records column widths for later
' resizing. OnSessionValueChanged routes each key to a checkbox, to the legend settings in
' m_Legend, or to SetProperties/SetSumProperties. Those two methods split a stored list of
' category;property entries and, for each entry, select it in cmbCategory and cmbProperties before
' calling cmdAddCond_Click or cmdAddSum_Click. The selection path depends on
' cmdLoadCollectedValues_Click having run first, because the lookup reads m_CollectedData and the
' combos.
Imports TORTERIO.PlugInLib
Imports GarlaRen.ColoringStructure
Imports TORTERIO.GlobalDefinitions
Imports TORTERIO

Partial Public Class PropertyColoring
    Inherits AbstractPlugInUC

#Region "Variables"
#End Region

#Region "Properties"

#End Region

#Region "EventHandlers"

#End Region


#Region "save last used property"

    Private Sub OnSessionValueChanged(ByVal sender As Object, ByVal e As SessionValueChangedEventArgs)
        ' Events whose Sender equals ProvidedName are skipped, so values published under this
        ' control's own name are not applied back to it.
        If e.Sender <> ProvidedName Then
            Select Case e.Key
                Case "PropertyColor_SetColoringOnOff"
                    ' Only a value equal to "True" checks the box; any other value clears it
                    ' rather than raising an error.
                    chkColorUp.Checked = If(e.NewValue = "True", True, False)
                Case "PropertyColor_ClearPropertyList"
                    ClearCond()
                    ClearSum()
                Case "PropertyColor_SetColorProperty"
                    If e.NewValue Is Nothing Then Exit Sub
                    Me.SetProperties(e.NewValue.ToString)
                Case "PropertyColor_SetSumProperty"
                    If e.NewValue Is Nothing Then Exit Sub
                    Me.SetSumProperties(e.NewValue.ToString)
                Case "PropertyColor_SetAktCategory"
                    ' Unlike the legend keys below, these CBool conversions have no fallback, so a
                    ' value that is not a Boolean raises an exception out of the handler.
                    chkCurrCat.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetAktProperty"
                    chkCurrProp.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetShowUsed"
                    chkUsedColor.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetShowEmpty"
                    chkShowEmpties.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetDefaultSum"
                    chkStandardSum.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetPrintFullColor"
                    chkPrintFull.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetShowOptionalFields"
                    chkRemFields.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetDrawLegend"
                    chkLegend.Checked = CBool(e.NewValue)
                Case "PropertyColor_SetShowCount"
                    chkShowCount.Checked = CBool(e.NewValue)
                Case "PropertyColor_Legend_Width"
                    ' Each legend key follows the same pattern: convert the value, and if the
                    ' conversion throws (for example CInt("abc")), use the matching field of
                    ' m_DefaultLegend. CInt rounds, so "12.6" becomes 13.
                    Try
                        m_Legend.Width = CInt(e.NewValue)
                    Catch ex As Exception
                        m_Legend.Width = m_DefaultLegend.Width
                    End Try
                Case "PropertyColor_Legend_Height"
                    Try
                        m_Legend.Height = CInt(e.NewValue)
                    Catch ex As Exception
                        m_Legend.Height = m_DefaultLegend.Height
                    End Try
                Case "PropertyColor_Legend_Distance"
                    Try
                        m_Legend.Padding = CInt(e.NewValue)
                    Catch ex As Exception
                        m_Legend.Padding = m_DefaultLegend.Padding
                    End Try
                Case "PropertyColor_Legend_Distance_LR"
                    Try
                        m_Legend.MarginLeft = CSng(e.NewValue)
                    Catch ex As Exception
                        m_Legend.MarginLeft = m_DefaultLegend.MarginLeft
                    End Try
                Case "PropertyColor_Legend_Distance_TB"
                    Try
                        m_Legend.MarginTop = CSng(e.NewValue)
                    Catch ex As Exception
                        m_Legend.MarginTop = m_DefaultLegend.MarginTop
                    End Try
                Case "PropertyColor_Legend_ColumnValueCount"
                    Try
                        m_Legend.ColumnValueCount = CInt(e.NewValue)
                    Catch ex As Exception
                        m_Legend.ColumnValueCount = m_DefaultLegend.ColumnValueCount
                    End Try
                Case "PropertyColor_Legend_Font"
                    Try
                        ' FontConverter parses strings in the form it writes itself, for example
                        ' "Arial, 9pt". A string it cannot parse falls back to the default legend
                        ' font.
                        Dim fc As New FontConverter
                        Me.m_Legend.Font = CType(fc.ConvertFromString(CStr(e.NewValue)), Drawing.Font)
                    Catch ex As Exception
                        Me.m_Legend.Font = m_DefaultLegend.Font
                    End Try
                Case "PropertyColor_Legend_Position"
                    Try
                        Me.m_Legend.Position = CInt(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.Position = m_DefaultLegend.Position
                    End Try
                Case "PropertyColor_Legend_Orientation"
                    Try
                        Me.m_Legend.LegendDir = CStr(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.LegendDir = m_DefaultLegend.LegendDir
                    End Try
                Case "PropertyColor_Legend_Background_Color"
                    Try
                        Me.m_Legend.BackColor = CInt(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.BackColor = m_DefaultLegend.BackColor
                    End Try
                Case "PropertyColor_Legend_Background_Show"
                    Try
                        Me.m_Legend.DrawBackground = CBool(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.DrawBackground = m_DefaultLegend.DrawBackground
                    End Try
                Case "PropertyColor_Legend_TextAlign"
                    Try
                        Me.m_Legend.TextAlign = CInt(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.TextAlign = m_DefaultLegend.TextAlign
                    End Try
                Case "PropertyColor_Legend_ViewWindow"
                    Try
                        Me.m_Legend.DrawAtViewport = CBool(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.DrawAtViewport = m_DefaultLegend.DrawAtViewport
                    End Try
                Case "PropertyColor_Legend_ShowTitle"
                    Try
                        Me.m_Legend.DrawHeaders = CBool(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.DrawHeaders = m_DefaultLegend.DrawHeaders
                    End Try
                Case "PropertyColor_Legend_Scale"
                    Try
                        Me.m_Legend.Scale = CSng(e.NewValue)
                    Catch ex As Exception
                        Me.m_Legend.Scale = m_DefaultLegend.Scale
                    End Try
                Case "PropertyColor_Legend_SetDefault"
                    ' This replaces the whole m_Legend object with Legend.GetDefaultLegend,
                    ' instead of copying fields from m_DefaultLegend.
                    Me.m_Legend = Legend.GetDefaultLegend
            End Select
        End If
    End Sub

    ''' <summary>
    ''' Accepts either one "category;property" entry or several joined by "||". For several entries
    ''' the collected values are loaded once here, and each entry passes loadData False so it does
    ''' not reload. For example, "A;x||B;y||" yields "A;x", "B;y" and an empty piece; the empty
    ''' piece is skipped.
    ''' </summary>
    Private Sub SetProperties(ByVal properties As String)
        Dim props As String
        If properties.Contains("||") Then
            Me.cmdLoadCollectedValues_Click(Me, EventArgs.Empty)
            Dim propArray As String() = properties.Split(New String() {"||"}, StringSplitOptions.None)
            For Each props In propArray
                If props = "" Then Continue For
                Me.SetProperty(props, False)
            Next
        Else
            Me.SetProperty(properties)
        End If
    End Sub

    ''' <summary>
    ''' Entries without ";" are ignored. Only the first two parts are used, so "A;x;z" selects
    ''' category A and property x.
    ''' </summary>
    Private Sub SetProperty(ByVal catProp As String, Optional loadData As Boolean = True)
        If catProp.Contains(";") Then
            Dim cata As String() = catProp.Split(";"c)
            If cata.Count > 1 Then
                Me.SetProperty(cata(0), cata(1), loadData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' The load runs before the lookup in m_CollectedData and before the combo selections, which
    ''' work on whatever it has filled in. For the category "themenfelder" (any letter case), the
    ''' category of the first collected PropertyValue whose PropertyName matches is used instead. If
    ''' none matches, "themenfelder" is kept.
    ''' </summary>
    Private Sub SetProperty(ByVal category As String, ByVal prop As String, Optional loadData As Boolean = True)
        If loadData Then
            Me.cmdLoadCollectedValues_Click(Me, EventArgs.Empty)
        End If
        If category.ToLower = "themenfelder" Then
            Dim theme As List(Of Dictionary(Of String, PropertyValue)) = Me.m_CollectedData.Values.ToList
            Dim propList As List(Of PropertyValue) = theme.SelectMany(Function(dict) dict.Values, Function(dict, pv) pv) _
                                                          .Where(Function(pv) pv.PropertyName = prop).ToList
            If Not propList Is Nothing AndAlso propList.Count > 0 Then
                category = propList.Item(0).Category
            End If
        End If
        ' If no combo item has this value, SelectedValue stays Nothing and the entry is skipped.
        ' The property is checked the same way just below.
        Me.cmbCategory.SelectedValue = category
        If Not Me.cmbCategory.SelectedValue Is Nothing Then
            Me.cmbProperties.SelectedValue = prop
            If Me.cmbProperties.SelectedValue Is Nothing Then
                Exit Sub
            End If
            ' FarbenLoeschenVorFaerben is set to True afterwards, not restored to its earlier
            ' value. If cmdAddCond_Click throws, the flag stays False.
            Me.FarbenLoeschenVorFaerben = False
            Me.cmdAddCond_Click(Me, EventArgs.Empty)
            Me.FarbenLoeschenVorFaerben = True

        End If
    End Sub

    ''' <summary>
    ''' Same "||" splitting and single-load rule as SetProperties, but each entry is added as a sum
    ''' through SetSumProperty.
    ''' </summary>
    Private Sub SetSumProperties(ByVal properties As String)
        Dim props As String
        If properties.Contains("||") Then
            Me.cmdLoadCollectedValues_Click(Me, EventArgs.Empty)
            Dim propArray As String() = properties.Split(New String() {"||"}, StringSplitOptions.None)
            For Each props In propArray
                If props = "" Then Continue For
                Me.SetSumProperty(props, False)
            Next
        Else
            Me.SetSumProperty(properties)
        End If
    End Sub

    ''' <summary>
    ''' As with SetProperty, only "category;property" entries are handled and any parts after the
    ''' second are ignored.
    ''' </summary>
    Private Sub SetSumProperty(ByVal catProp As String, Optional loadData As Boolean = True)
        If catProp.Contains(";") Then
            Dim cata As String() = catProp.Split(";"c)
            If cata.Count > 1 Then
                Me.SetSumProperty(cata(0), cata(1), loadData)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Mirrors the condition version step by step, including the "themenfelder" lookup and the flag
    ''' handling; the only difference is that cmdAddSum_Click is called instead of cmdAddCond_Click.
    ''' </summary>
    Private Sub SetSumProperty(ByVal category As String, ByVal prop As String, Optional loadData As Boolean = True)
        If loadData Then
            Me.cmdLoadCollectedValues_Click(Me, EventArgs.Empty)
        End If
        If category.ToLower = "themenfelder" Then
            Dim theme As List(Of Dictionary(Of String, PropertyValue)) = Me.m_CollectedData.Values.ToList
            Dim propList As List(Of PropertyValue) = theme.SelectMany(Function(dict) dict.Values, Function(dict, pv) pv) _
                                                          .Where(Function(pv) pv.PropertyName = prop).ToList
            If Not propList Is Nothing AndAlso propList.Count > 0 Then
                category = propList.Item(0).Category
            End If
        End If
        Me.cmbCategory.SelectedValue = category
        If Not Me.cmbCategory.SelectedValue Is Nothing Then
            Me.cmbProperties.SelectedValue = prop
            If Me.cmbProperties.SelectedValue Is Nothing Then
                Exit Sub
            End If
            Me.FarbenLoeschenVorFaerben = False
            Me.cmdAddSum_Click(Me, EventArgs.Empty)
            Me.FarbenLoeschenVorFaerben = True

        End If
    End Sub

#End Region

    Private Sub PropertyColoring_Resize(sender As Object, e As EventArgs) Handles Me.Resize
        Me.SetAutoSizeForControls(Me.dgColor, Me.lstCond, Me.lstSum)
        ' Stretches Panel1 down to 6 pixels above the button panel. For example, with
        ' flpButtons.Top 400 and Panel1.Top 50, the height becomes 344.
        Me.Panel1.Height = Me.flpButtons.Top - Panel1.Top - 6
    End Sub

    ''' <summary>
    ''' Records each control's column widths once, keyed by the control. Later calls for an already
    ''' recorded control keep the first widths. Select Case True takes the first matching type
    ''' check; controls that are neither DataGridView nor ListView are ignored.
    ''' </summary>
    Private Sub SaveOriginalWidthsForControls(ByVal ParamArray controls As [Object]())
        For Each ctrl As [Object] In controls
            Select Case True
                Case TypeOf ctrl Is DataGridView
                    Dim dgView As DataGridView = DirectCast(ctrl, DataGridView)
                    ' A grid is recorded even with no columns, which stores an empty array and
                    ' blocks any later recording for that grid.
                    If Not m_DataGridViewsOriginalWidths.ContainsKey(dgView) Then
                        m_DataGridViewsOriginalWidths.Add(dgView, dgView.Columns.Cast(Of DataGridViewColumn).Select(Function(col) col.Width).ToArray)
                    End If
                Case TypeOf ctrl Is ListView
                    Dim lstView As ListView = DirectCast(ctrl, ListView)
                    ' A list view with no columns is not recorded yet, so a later call made after
                    ' its columns exist can still capture them.
                    If lstView.Columns.Count > 0 AndAlso Not m_listViewOriginalWidths.ContainsKey(lstView) Then
                        m_listViewOriginalWidths.Add(lstView, lstView.Columns.Cast(Of ColumnHeader).Select(Function(col) col.Width).ToArray)
                    End If

            End Select
        Next
    End Sub
End Class
