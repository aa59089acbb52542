' Works out, for each colour rule row, the sum and count of numeric property values over the
' drawing objects that the rule colours, and picks the rule row for a given property value. The
' sum columns are keyed by the tags of lstSum. The rule lookup filters m_ColorTable by category
' and property name, sorts by OperatorSort and takes the first row whose comparer matches.
' BuildPropertySums reuses that same lookup, so each object counts only toward the rule that would
' colour it. The rest handles the colour grid (painting, double-click editing) and clears the rule
' and sum lists, then redraws and stores the session value.
Imports TORTERIO.XMLStructure
Imports TORTERIO.TORTERIO2DEngine
Imports TORTERIO.Secure
Imports TORTERIO.PlugInLib
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects
Imports System.ComponentModel
Imports System.Data.SqlClient
Imports System.Drawing.Imaging
Imports System.Data.OleDb

Partial Public Class PropertyColoring
	Inherits AbstractPlugInUC

#Region "Internal Variables"
#End Region

#Region "Private Methods"

	''' <summary>
	''' Builds PropertySums
	''' </summary>
	Private Sub BuildPropertySums()
		' Without any sum properties chosen nothing is written, so SUM/COUNT cells keep their
		' previous values.
		If m_SelectedPropertiesSum.Count > 0 Then
			'Alle Daten anhand der Categorien, Propertiesnamen und PropertyValues einlesen
			Dim AllDocs = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc

			'Alle Farben durchgehen
			For Each dr As DataRow In m_ColorTable.Rows
				'Get all Categories and Properties and get the Graphobjects
				Dim GPs = (From tName In m_CollectedData.Keys.ToList
						   Where GetCategoryAndPropertyName(tName, dr) = True
						   Select GetGPFromKey(tName)).ToList
				' Objects are collected twice, from collected keys and from the document's
				' objects. Both sets go through the same row test, and Distinct removes objects
				' found both ways.
				Dim GPs2 = (From tGP As ISHGBase In AllDocs.GraphObjects
							Select tGP
							Where GetGPCategoryAndPropertyName(tGP, dr) = True).ToList

				' An object counts toward this row only if GetColorFromColorTable returns this
				' exact row for its value. When several rules would match, only the first in
				' OperatorSort order gets the object.
				Dim GPList = GPs.Concat(GPs2).Distinct.ToList

				'Jede Kategorie und Eigenschaft durchgehen
				For Each tItem As ListViewItem In lstSum.Items
					' The tag must hold at least two ';'-separated parts; the second is the
					' property name to total.
					Dim tagInfo = tItem.Tag.ToString.Split(New Char() {";"c})
					Dim PropName = tagInfo(1)
					' Pairs every collected key with every selected object, keeping only Double
					' values that are neither Nothing nor DBNull. Non-numeric or empty values add
					' to neither sum nor count.
					Dim TmpList = (From tKey In m_CollectedData.Keys.ToList
								   From tGP In GPList
								   Where GetGPFromKey(tKey) Is tGP AndAlso
										m_CollectedData(tKey).ContainsKey(PropName) AndAlso
										m_CollectedData(tKey)(PropName).PropertyType Is GetType(Double) AndAlso
										m_CollectedData(tKey)(PropName).Value IsNot Nothing AndAlso
										m_CollectedData(tKey)(PropName).Value IsNot DBNull.Value
								   Select CDbl(m_CollectedData(tKey)(PropName).Value)).ToList
					' An empty list gives a sum of 0 and a count of 0 rather than failing.
					Dim tSum = Aggregate value In TmpList Into Sum(value)
					Dim iSum = TmpList.Count
					'Die neue Col ist der Name des Colors
					dr("SUM;" & tItem.Tag.ToString) = Fix(tSum).ToString("0")
					dr("COUNT;" & tItem.Tag.ToString) = iSum
				Next
			Next
		End If
	End Sub

	''' <summary>
	''' The drawing object whose key (RKVId, else Name) is the collected key, or Nothing.
	''' </summary>
	Private Function GetGPFromKey(ByVal Key As String) As ISHGBase
		' An object is keyed by RKVId when that is non-empty, else by Name. With duplicate keys
		' the first object in document order wins.
		Return XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.GraphObjects.Cast(Of ISHGBase).FirstOrDefault(Function(tGP) If(tGP.RKVId <> String.Empty, tGP.RKVId, tGP.Name) = Key)
	End Function

	''' <summary>
	''' Whether the values collected under Key hold the row's category and property with a value that
	''' this colour row stands for.
	''' </summary>
	Private Function GetCategoryAndPropertyName(ByVal Key As String, ByVal dr As DataRow) As Boolean
		' Missing key or missing property yields False instead of an exception.
		If Not m_CollectedData.ContainsKey(Key) OrElse Not m_CollectedData(Key).ContainsKey(dr("PropertyName").ToString) Then Return False
		Dim pv As TORTERIO.PropertyValue = m_CollectedData(Key)(dr("PropertyName").ToString)
		' The comparison is by reference (Is), so a row that matches the same value but was not
		' the first hit in the lookup does not count.
		Return pv.Category = dr("Category").ToString AndAlso GetColorFromColorTable(pv.Category, pv.Name, CStr(pv.Value), pv.DataType) Is dr
	End Function

	''' <summary>
	''' Same test for a drawing object, through its key.
	''' </summary>
	Private Function GetGPCategoryAndPropertyName(ByVal GP As ISHGBase, ByVal dr As DataRow) As Boolean
		Return GetCategoryAndPropertyName(If(GP.RKVId <> String.Empty, GP.RKVId, GP.Name), dr)
	End Function

	''' <summary>
	''' Entfernt alle Farbenregeln für die Eigenschaftenfärbung.
	''' </summary>
	Private Sub ClearPropertyColors()
		' The loop ends only because the clear handler removes the selected first item each time.
		' If it removed nothing, this would never finish.
		While lstCond.Items.Count > 0
			lstCond.Items(0).Selected = True
			cmdClearCond_Click(Me, EventArgs.Empty)
		End While
	End Sub

	''' <summary>
	''' Holt die passende Farbe aus der ColorTable
	''' </summary>
	Private Function GetColorFromColorTable(ByVal Category As String, ByVal PropertyName As String, ByVal PropertyValue As String, ByVal PropertyType As Type) As DataRow
		Try
			' Single quotes are doubled so names containing ' still form a valid filter
			' expression; the view is ordered by OperatorSort, which sets rule priority.
			Dim FoundRows = New DataView(m_ColorTable, "Category='" & Replace(Category, "'", "''") & "' AND PropertyName='" & Replace(PropertyName, "'", "''") & "'", "OperatorSort", DataViewRowState.CurrentRows)

			If FoundRows.Count > 0 Then
				Dim tDR As DataRow = Nothing

				For Each tDRV As DataRowView In FoundRows
					tDR = tDRV.Row
					' Types other than String, Double, Integer and Boolean match no row, so the
					' lookup returns Nothing. The numeric and Boolean comparers take the string
					' through implicit conversion.
					Select Case PropertyType.FullName
						Case GetType(String).FullName
							If CompareString(tDR, PropertyValue) = True Then Exit For
						Case GetType(Double).FullName
							' An empty value never matches a numeric or Boolean rule, which avoids
							' converting "" to a number.
							If Not (PropertyValue = String.Empty OrElse CompareDouble(tDR, PropertyValue) = False) Then Exit For
						Case GetType(Integer).FullName
							If Not (PropertyValue = String.Empty OrElse CompareInteger(tDR, PropertyValue) = False) Then Exit For
						Case GetType(Boolean).FullName
							If Not (PropertyValue = String.Empty OrElse CompareBoolean(tDR, PropertyValue) = False) Then Exit For
					End Select
					' Reset after each non-matching row, so when the loop runs out the function
					' returns Nothing rather than the last row tried.
					tDR = Nothing
				Next

				Return tDR
			Else
				Return Nothing
			End If
		Catch ex As Exception
			' Any failure, such as a value that will not convert or a missing column, is treated
			' as no matching rule.
			Return Nothing
		End Try
	End Function

	''' <summary>
	''' The rule columns are tried in a fixed order: equal, GT, LT, not-equal, Like. The first
	''' column that is set and satisfied gives True; unset (DBNull) columns are skipped.
	''' </summary>
	Public Function CompareString(ByVal dr As DataRow, ByVal PropertyValue As String) As Boolean
		Dim ret As Boolean = False

		' Nothing is treated as an empty string, so it can match an "<empty>" Like rule.
		PropertyValue = If(PropertyValue Is Nothing, "", PropertyValue)

		If Not IsDBNull(dr("PropertyValue")) AndAlso dr("PropertyValue").ToString = PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueGT")) AndAlso dr("PropertyValueGT").ToString >= PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLT")) AndAlso dr("PropertyValueLT").ToString <= PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueNEqu")) AndAlso Not dr("PropertyValueNEqu").ToString = PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLike")) Then
			' "<empty>" is a marker that matches only an empty value; any other text is used as a
			' VB Like pattern (*, ?, #, [..]).
			If dr("PropertyValueLike") = "<empty>" Then
				If PropertyValue = String.Empty Then ret = True
			Else
				If PropertyValue Like dr("PropertyValueLike").ToString Then ret = True
			End If
		End If

		Return ret
	End Function

	''' <summary>
	''' Same column order as CompareString, with numeric comparisons after converting each rule cell
	''' to Double.
	''' </summary>
	Public Function CompareDouble(ByVal dr As DataRow, ByVal PropertyValue As Double) As Boolean
		Dim ret As Boolean = False

		If Not IsDBNull(dr("PropertyValue")) AndAlso CDbl(dr("PropertyValue")) = PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueGT")) AndAlso CDbl(dr("PropertyValueGT")) >= PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLT")) AndAlso CDbl(dr("PropertyValueLT")) <= PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueNEqu")) AndAlso CDbl(dr("PropertyValueNEqu")) <> PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLike")) AndAlso CStr(PropertyValue) Like dr("PropertyValueLike").ToString Then
			ret = True
		End If

		Return ret
	End Function

	Public Function CompareInteger(ByVal dr As DataRow, ByVal PropertyValue As Integer) As Boolean
		Dim ret As Boolean = False

		If Not IsDBNull(dr("PropertyValue")) AndAlso CInt(dr("PropertyValue")) = PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueGT")) AndAlso CInt(dr("PropertyValueGT")) >= PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLT")) AndAlso CInt(dr("PropertyValueLT")) <= PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueNEqu")) AndAlso CInt(dr("PropertyValueNEqu")) <> PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLike")) AndAlso CStr(PropertyValue) Like dr("PropertyValueLike").ToString Then
			ret = True
		End If

		Return ret
	End Function

	''' <summary>
	''' Same column order again; for GT and LT the Booleans become integers, where True is -1 and
	''' False is 0. A GT rule of True (-1) with value False (0) matches because -1 &lt;= 0.
	''' </summary>
	Public Function CompareBoolean(ByVal dr As DataRow, ByVal PropertyValue As Boolean) As Boolean
		Dim ret As Boolean = False

		If Not IsDBNull(dr("PropertyValue")) AndAlso CBool(dr("PropertyValue")) = PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueGT")) AndAlso CInt(CBool(dr("PropertyValueGT"))) <= CInt(PropertyValue) Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLT")) AndAlso CInt(CBool(dr("PropertyValueLT"))) >= CInt(PropertyValue) Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueNEqu")) AndAlso CBool(dr("PropertyValueNEqu")) <> PropertyValue Then
			ret = True
		ElseIf Not IsDBNull(dr("PropertyValueLike")) AndAlso CStr(PropertyValue) Like dr("PropertyValueLike").ToString Then
			ret = True
		End If

		Return ret
	End Function
#End Region

	''' <summary>
	''' Paints the colour column with the row's RGB; FromArgb with three values gives full opacity
	''' and needs each value in 0–255.
	''' </summary>
	Private Sub dgColor_CellFormatting(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellFormattingEventArgs) Handles dgColor.CellFormatting
		Dim xColumn As System.Windows.Forms.DataGridViewColumn
		xColumn = dgColor.Columns(e.ColumnIndex)

		If xColumn.Name = Me.colColor.Name Then
			Dim oCell As System.Windows.Forms.DataGridViewTextBoxCell

			oCell = dgColor.Rows(e.RowIndex).Cells(e.ColumnIndex)

			Dim dr As DataRow

			' The bound item may be a DataRowView (bound through a view) or a plain DataRow.
			If oCell.OwningRow.DataBoundItem.GetType.Name = GetType(DataRowView).Name Then
				dr = CType(oCell.OwningRow.DataBoundItem, DataRowView).Row
			Else
				dr = CType(oCell.OwningRow.DataBoundItem, DataRow)
			End If

			Dim oColor As System.Drawing.Color
			oColor = System.Drawing.Color.FromArgb(CInt(dr("Red")), CInt(dr("Green")), CInt(dr("Blue")))
			'normaler Style

			oCell.Style.BackColor = oColor

			'ausgewaehlter Style
			oCell.Style.ForeColor = System.Drawing.Color.DarkGray
			' Setting the selection background to the same colour keeps the colour visible while
			' the cell is selected.
			oCell.Style.SelectionBackColor = oCell.Style.BackColor
		End If
	End Sub

	Private Sub cmdClearColorTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClearColorTable.Click
		' Only rows are removed; columns, including SUM;/COUNT; columns, stay.
		m_ColorTable.Clear()
	End Sub

	''' <summary>
	''' Behandelt den Doppelklick auf die Farbtabelle
	''' Damit kann man die Farbe oder Transparenz ändern.
	''' </summary>
	Private Sub dgColor_CellDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgColor.CellDoubleClick
		If e.RowIndex >= 0 Then
			' A prior selection is kept only when the m_DoubleClicked flag is set; otherwise it is
			' dropped and only the clicked cell applies.
			If m_DoubleClicked = False Then m_PreviousSelected.Clear()
			Try
				' The double-click changes the selection, so the earlier one is restored first.
				' Several rows restore all stored cells, while a single row selects just the
				' clicked cell. This lets the menu handlers act on the intended selection.
				If m_PreviousSelected.Count > 0 Then
					Dim tmpSelectedRows = From tCell In m_PreviousSelected
										  Group By tCell.RowIndex Into Group
										  Select RowIndex

					' Assumes at least one cell is selected, which a double-click on a row
					' normally provides.
					dgColor.SelectedCells(0).Selected = False
					If tmpSelectedRows.Count > 1 Then
						For Each tCell In m_PreviousSelected
							tCell.Selected = True
						Next
					Else
						dgColor(e.ColumnIndex, e.RowIndex).Selected = True
					End If

					' The column decides which menu handler runs; other columns do nothing.
					If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso
							dgColor.Columns(e.ColumnIndex).Name = colColor.Name Then
						mnuSetColor_Click(sender, e)
					ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso
							dgColor.Columns(e.ColumnIndex).Name = colAlpha1.Name Then
						mnuSetTransparency_Click(sender, e)
					ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso
							dgColor.Columns(e.ColumnIndex).Name = colHatchStyle.Name Then
						mnuSetHatchStyle_Click(sender, e)
					End If
				ElseIf e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso
						dgColor.Columns(e.ColumnIndex).Name = colColor.Name Then
					' Without a stored selection, only the colour column opens the dialog
					' directly, starting from the cell's current colour.
					Dim dgCell As DataGridViewCell = dgColor.Rows(e.RowIndex).Cells(e.ColumnIndex)

					dlgColor.Color = dgCell.Style.BackColor

					If dlgColor.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
						Dim dr As DataRow = CType(dgCell.OwningRow.DataBoundItem, DataRowView).Row
						' Writing the components back to the row makes the grid repaint through
						' CellFormatting.
						dr("Red") = dlgColor.Color.R
						dr("Green") = dlgColor.Color.G
						dr("Blue") = dlgColor.Color.B
					End If
				End If
			Catch ex As Exception
				MsgBox("Fehler beim Öffnen der Farbauswahl!" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Farbauswahl...")
			End Try
		End If
	End Sub

	''' <summary>
	''' Empties the rule list and both selection sets, then rebuilds colouring, forgets used
	''' colours, refreshes the view and stores the session value. Errors are reported, not thrown.
	''' </summary>
	Private Sub ClearCond()
		Try
			lstCond.Items.Clear()
			m_SelectedProperties.Clear()
			m_SelectedCategories.Clear()

			BuildPropertyColors(True, -2, "")
			m_UsedColors = Nothing

			PlugInManager.RefreshDWFView()

			SetColorPropertySessionValue()
		Catch ex As Exception
			MsgBox("Fehler beim Entfernen der Eigenschaft!" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Eigenschaft entfernen...")
		End Try
	End Sub

	''' <summary>
	''' Clears the sum selection and drops every SUM;/COUNT; column, matching prefixes without
	''' regard to case.
	''' </summary>
	Private Sub ClearSum()
		Try
			lstSum.Items.Clear()
			m_SelectedPropertiesSum.Clear()
			m_SelectedCategoriesSum.Clear()

			'Remove the columns
			Dim tColNames As New List(Of String)
			' Names are gathered first because removing columns while enumerating the collection
			' would throw.
			For Each tCol As DataColumn In m_ColorTable.Columns
				If tCol.ColumnName.ToLower.StartsWith("sum;") OrElse tCol.ColumnName.ToLower.StartsWith("count;") Then
					tColNames.Add(tCol.ColumnName)
				End If
			Next

			For Each colName In tColNames
				m_ColorTable.Columns.Remove(colName)
			Next

			BuildPropertyColors(True, -2, "")
			m_UsedColors = Nothing

			PlugInManager.RefreshDWFView()

			SetColorSumPropertySessionValue()
		Catch ex As Exception
			MsgBox("Fehler beim Entfernen der Eigenschaft!" & vbCrLf & ex.Message, MsgBoxStyle.Critical, "Eigenschaft entfernen...")
		End Try

	End Sub
End Class
