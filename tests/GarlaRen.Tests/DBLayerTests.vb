Imports System.IO
Imports TORTERIO.XMLStructure

Public Class DBLayerTests

    ''' <summary>
    ''' Builds an empty table with the stored colour-table columns: seven string condition columns,
    ''' OperatorSort, the four colour bytes, Hatch and fromDatabase. Each call gives a fresh table,
    ''' so the saved table and the loaded table share no rows.
    ''' </summary>
    Private Shared Function NewTable() As DataTable
        Dim t As New DataTable("ColorTable")
        For Each name In {"Category", "PropertyName", "PropertyValue", "PropertyValueGT", "PropertyValueLT", "PropertyValueNEqu", "PropertyValueLike"}
            t.Columns.Add(name, GetType(String))
        Next
        t.Columns.Add("OperatorSort", GetType(Integer))
        For Each name In {"Alpha", "Red", "Green", "Blue"}
            t.Columns.Add(name, GetType(Byte))
        Next
        t.Columns.Add("Hatch", GetType(Integer))
        t.Columns.Add("fromDatabase", GetType(CheckState))
        Return t
    End Function

    <Fact>
    Public Sub SaveThenLoadGivesTheRowsBackAndAnEmptyTableEmptiesTheDatabase()
        Dim folder = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim ds = HostFixture.CreateDatabase(folder)
        Dim t = NewTable()
        ' Thirteen values fill the columns in order and leave fromDatabase as DBNull. The
        ' apostrophe in the value checks that a single quote survives the round trip through the
        ' database.
        t.Rows.Add("Raum", "Nutzung", "Büro's", DBNull.Value, DBNull.Value, DBNull.Value, DBNull.Value, 1, 160, 255, 0, 0, -1)
        ' This row has no PropertyValue but has GT and Like conditions, so the load must give
        ' DBNull back rather than an empty string.
        t.Rows.Add("Raum", "Plaetze", DBNull.Value, "10", DBNull.Value, DBNull.Value, "1*", 2, 200, 0, 128, 255, 4)
        DBLayer.SaveColorTable(ds, t)
        ' The same table is saved twice, and two rows come back, so a save replaces the stored
        ' rows instead of adding to them.
        DBLayer.SaveColorTable(ds, t)

        Dim loaded = NewTable()
        DBLayer.LoadColorTable(ds, loaded)
        Assert.Equal(2, loaded.Rows.Count)
        Dim office = loaded.Select("PropertyName = 'Nutzung'").Single()
        Assert.Equal("Büro's", office("PropertyValue"))
        Assert.Equal(CByte(160), office("Alpha"))
        Assert.Equal(-1, office("Hatch"))
        Dim seats = loaded.Select("PropertyName = 'Plaetze'").Single()
        Assert.True(IsDBNull(seats("PropertyValue")))
        Assert.Equal("10", seats("PropertyValueGT"))
        Assert.Equal("1*", seats("PropertyValueLike"))
        Assert.Equal(CByte(128), seats("Green"))
        ' Every loaded row is marked as coming from the database, and its changes are accepted.
        Assert.All(loaded.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(CheckState.Checked, CType(r("fromDatabase"), CheckState)))
        Assert.All(loaded.Rows.Cast(Of DataRow), Sub(r) Assert.Equal(DataRowState.Unchanged, r.RowState))

        ' A save of an empty table must leave T_FM_PROPERTYCOLOR with no rows.
        DBLayer.SaveColorTable(ds, NewTable())
        Assert.Equal(0, ds.RunQuery("SELECT * FROM T_FM_PROPERTYCOLOR").Rows.Count)
    End Sub
End Class
