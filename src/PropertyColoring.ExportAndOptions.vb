' Handles the legend grid and display options of the property coloring control. Clicking the color
' column header rebuilds a hex text key from each row's Red, Green and Blue values, then toggles
' the grid's sort on that column. The legend export copies the grid rows into a new Excel workbook
' through late-bound COM. The edit command opens one shared legend configuration form, and each
' option checkbox stores its state in the session under the plug-in's provided name.
Imports System.ComponentModel

Imports TORTERIO
Imports TORTERIO.TORTERIO2DEngine.TORTERIODocuments
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects

Imports TORTERIO.PlugInLib

Partial Public Class PropertyColoring
    Inherits AbstractPlugInUC


#Region "Private Member"
#End Region


#Region "Eigenschaften färben"
    ''' <summary>
    ''' Reacts only to the color column. The hex keys are refreshed before sorting so the order
    ''' follows the current RGB values, and the glyph alone sets the direction: none or descending
    ''' becomes ascending, and ascending becomes descending.
    ''' </summary>
    Private Sub dgColor_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles dgColor.ColumnHeaderMouseClick
        If e.ColumnIndex = Me.colColor.Index Then
            FixColorSortValue()

            Select Case colColor.HeaderCell.SortGlyphDirection
                Case SortOrder.None, SortOrder.Descending
                    dgColor.Sort(colColor, System.ComponentModel.ListSortDirection.Ascending)
                    colColor.HeaderCell.SortGlyphDirection = SortOrder.Ascending
                Case SortOrder.Ascending
                    dgColor.Sort(colColor, System.ComponentModel.ListSortDirection.Descending)
                    colColor.HeaderCell.SortGlyphDirection = SortOrder.Descending
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Für Sortierung in Tabelle Spalte Colorkorrigieren!
    ''' </summary>
    Private Sub FixColorSortValue()
        ' A missing or empty table is left as it is.
        If m_ColorTable IsNot Nothing AndAlso m_ColorTable.Rows.Count > 0 Then
            For Each dr As DataRow In m_ColorTable.Rows
                Dim color As String
                ' Each channel is padded to two hex digits so the text sorts by red, then green,
                ' then blue; for example 10, 200, 3 gives #0AC803.
                color = "#" & Strings.Right("00" & Hex(dr("Red")), 2) & Strings.Right("00" & Hex(dr("Green")), 2) & Strings.Right("00" & Hex(dr("Blue")), 2)
                dr("Color") = color
            Next
        End If
    End Sub

    Private Sub cmnuLegendeExport_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuLegendeExport.Click
        Try
            If dgColor.RowCount > 0 Then
                Dim appExcel, wbBook, wsSheet, rgRange As Object
                Dim vtmp As Array
                Dim i As Integer
                Dim y, x As Integer

                ' Needs Excel installed; a failure here is caught and logged below.
                appExcel = CreateObject("Excel.Application")
                appExcel.Visible = True
                wbBook = appExcel.Workbooks.Add()
                wsSheet = appExcel.Worksheets(1)
                rgRange = wsSheet.Range("A1")
                y = 1
                i = 1
                x = i
                vtmp = wsSheet.UsedRange.Value2
                ' Reads columns A to AZ and RowCount plus 20 rows into a 1-based two-dimensional
                ' array, so cells are filled in memory and sent back in one assignment; with 3
                ' grid rows the block is A1:AZ23.
                vtmp = wsSheet.Range("A1:AZ" & dgColor.RowCount + 20).Value2

                vtmp(y, x) = "Kategorie" : x += 1
                vtmp(y, x) = "Property Name" : x += 1
                vtmp(y, x) = "Property Value" : x += 1
                vtmp(y, x) = "Farbe" : x += 1
                vtmp(y, x) = "Rot" : x += 1
                vtmp(y, x) = "Grün" : x += 1
                vtmp(y, x) = "Blau" : x += 1

                y += 1

                ' Data starts in row 2 under the header, with x reset to column 1 for each row.
                For Each dr As DataRowView In dgColor.DataSource
                    x = i
                    vtmp(y, x) = dr("Category") : x += 1
                    vtmp(y, x) = dr("PropertyName") : x += 1
                    vtmp(y, x) = dr("PropertyValue") : x += 1
                    ' The Farbe column gets no value; its sheet cell is filled directly with the
                    ' row's color, and the later array write-back sets values only, leaving that
                    ' fill in place.
                    rgRange(y, x).interior.color = RGB(CInt(dr("red")), CInt(dr("green")), CInt(dr("blue")))
                    x += 1
                    vtmp(y, x) = dr("Red") : x += 1
                    vtmp(y, x) = dr("Green") : x += 1
                    vtmp(y, x) = dr("Blue") : x += 1
                    y += 1
                Next
                wsSheet.Range("A1:AZ" & dgColor.RowCount + 20).Value2 = vtmp

                wsSheet.Columns("A:AZ").EntireColumn.AutoFit()

                MsgBox("Bericht erfolgreich.", MsgBoxStyle.Information)
            Else
                MsgBox("Es sind keine Werte geladen(Legende)" & vbNewLine & "Kein Export möglich.", MsgBoxStyle.Information)
            End If
        Catch ex As Exception
            LogHandler.ShowError(GetType(PropertyColoring), "Fehler beim Export " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub cmnuLegendeBearbeiten_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmnuLegendeBearbeiten.Click

        Try
            ' The form is created and its events subscribed only while the field is Nothing, so
            ' later clicks show the same instance without adding handlers again.
            If m_LegendConfig Is Nothing Then
                m_LegendConfig = New FConfigLegend(m_Legend, PlugInManager)

                AddHandler m_LegendConfig.FormClosed, AddressOf OnLegendConfigClosed
                AddHandler m_LegendConfig.LegendChanged, AddressOf OnLegendChanged
            End If

            m_LegendConfig.Show()
        Catch ex As Exception
            LogHandler.ShowError(GetType(PropertyColoring), "Fehler beim Bearbeiten " & vbNewLine & ex.Message, ex)
        End Try
    End Sub

    Private Sub chkStandardSum_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkStandardSum.CheckedChanged
        ' Each option writes its new state on every change, under a key scoped by ProvidedName.
        SessionService.[Set](ProvidedName, "PropertyColor_SetDefaultSum", chkStandardSum.Checked)
    End Sub

    Private Sub chkPrintFull_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkPrintFull.CheckedChanged
        SessionService.[Set](ProvidedName, "PropertyColor_SetPrintFullColor", chkPrintFull.Checked)
    End Sub

    Private Sub chkLegend_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkLegend.CheckedChanged
        SessionService.[Set](ProvidedName, "PropertyColor_SetDrawLegend", chkLegend.Checked)
    End Sub

    Private Sub chkShowCount_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkShowCount.CheckedChanged
        SessionService.[Set](ProvidedName, "PropertyColor_SetShowCount", chkShowCount.Checked)
    End Sub

#End Region

End Class
