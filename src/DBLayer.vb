' Moves color rules between the database table T_FM_PROPERTYCOLOR and a caller-supplied DataTable
' with the same thirteen value columns. SaveColorTable replaces the stored table wholesale. It
' deletes every row, then inserts one row per row of colorTable through a single insert manager.
' LoadColorTable reads all stored rows, appends copies flagged with fromDatabase, and accepts
' changes so those rows start out unchanged.
Imports TORTERIO.XMLStructure
Imports System.Data
Public Class DBLayer
    ''' <summary>
    ''' Sichert die Farbtabelle
    ''' </summary>
    ''' <param name="ds">Datasource für die Datenbankverbindung</param>
    ''' <param name="colorTable">Tabelle mit den Farbwerten</param>
    Public Shared Sub SaveColorTable(ByVal ds As TORTERIODataSource, ByVal colorTable As DataTable)
        'Tabelle leeren
        ds.ExcecuteNonQuery("DELETE FROM T_FM_PROPERTYCOLOR")

        ' One manager serves the whole loop. The columns are registered once with empty values,
        ' and only their values are overwritten for each row.
        Dim ium As New TORTERIO.BLL.InsertUpateManager(ds, "T_FM_PROPERTYCOLOR")
        ium.AddDataParameter("Category", Nothing)
        ium.AddDataParameter("PropertyName", Nothing)
        ium.AddDataParameter("PropertyValue", Nothing)
        ium.AddDataParameter("PropertyValueGT", Nothing)
        ium.AddDataParameter("PropertyValueLT", Nothing)
        ium.AddDataParameter("PropertyValueNEqu", Nothing)
        ium.AddDataParameter("PropertyValueLike", Nothing)
        ium.AddDataParameter("OperatorSort", Nothing)
        ium.AddDataParameter("Alpha", Nothing)
        ium.AddDataParameter("Red", Nothing)
        ium.AddDataParameter("Green", Nothing)
        ium.AddDataParameter("Blue", Nothing)
        ium.AddDataParameter("Hatch", Nothing)


        For Each row As DataRow In colorTable.Rows
            ' Parameters are fetched by the lowercased column name, while the row is read by the
            ' original name. A column missing from colorTable makes the DataRow indexer throw.
            ium.DataParameters("Category".ToLower).Value = row("Category")
            ium.DataParameters("PropertyName".ToLower).Value = row("PropertyName")
            ium.DataParameters("PropertyValue".ToLower).Value = row("PropertyValue")
            ium.DataParameters("PropertyValueGT".ToLower).Value = row("PropertyValueGT")
            ium.DataParameters("PropertyValueLT".ToLower).Value = row("PropertyValueLT")
            ium.DataParameters("PropertyValueNEqu".ToLower).Value = row("PropertyValueNEqu")
            ium.DataParameters("PropertyValueLike".ToLower).Value = row("PropertyValueLike")
            ium.DataParameters("OperatorSort".ToLower).Value = row("OperatorSort")
            ium.DataParameters("Alpha".ToLower).Value = row("Alpha")
            ium.DataParameters("Red".ToLower).Value = row("Red")
            ium.DataParameters("Green".ToLower).Value = row("Green")
            ium.DataParameters("Blue".ToLower).Value = row("Blue")
            ium.DataParameters("Hatch".ToLower).Value = row("Hatch")
            ' Each source row yields one insert, so an empty colorTable leaves the database table
            ' empty after the delete above.
            ium.PerformInsert()
        Next
    End Sub
    ''' <summary>
    ''' Rows are appended without clearing colorTable, so loading into a filled table adds
    ''' duplicates. colorTable must also have a fromDatabase column.
    ''' </summary>
    Public Shared Sub LoadColorTable(ByVal ds As TORTERIODataSource, ByVal colorTable As DataTable)
        Dim dt As DataTable
        dt = ds.RunQuery("SELECT * FROM T_FM_PROPERTYCOLOR")

        For Each row As DataRow In dt.Rows
            Dim newRow As DataRow = colorTable.NewRow
            newRow("Category") = row("Category")
            newRow("PropertyName") = row("PropertyName")
            newRow("PropertyValue") = row("PropertyValue")
            newRow("PropertyValueGT") = row("PropertyValueGT")
            newRow("PropertyValueLT") = row("PropertyValueLT")
            newRow("PropertyValueNEqu") = row("PropertyValueNEqu")
            newRow("PropertyValueLike") = row("PropertyValueLike")
            newRow("OperatorSort") = row("OperatorSort")
            newRow("Alpha") = row("Alpha")
            newRow("Red") = row("Red")
            newRow("Green") = row("Green")
            newRow("Blue") = row("Blue")
            newRow("Hatch") = row("Hatch")
            newRow("fromDatabase") = True
            colorTable.Rows.Add(newRow)
        Next
        ' Accepting changes marks every row of colorTable as unchanged, including rows present
        ' before the load, so the loaded rows do not show up as additions.
        colorTable.AcceptChanges()

    End Sub

End Class
