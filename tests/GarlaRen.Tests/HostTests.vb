Imports TORTERIO.XMLStructure

''' <summary>The host loads the plug-in.</summary>
Public Class HostTests

    <Fact>
    Public Sub PlugInLoadsInTheHostWithTheDatabaseColourTable()
        ' The row is inserted before the plug-in loads, so the colour table shown at start must
        ' come from the database.
        Using host As New HostFixture(prepare:=Sub(ds) ds.ExcecuteNonQuery("INSERT INTO T_FM_PROPERTYCOLOR (Category, PropertyName, PropertyValue, OperatorSort, Alpha, Red, Green, Blue, Hatch) VALUES ('Raum', 'Nutzung', 'Lager', 1, 160, 1, 2, 3, -1)"))
            Assert.Equal("Eigenschaftenfärbung", host.Window.PlugInTabs.TabPages(0).Text)
            Assert.NotNull(host.Window.Icon)
            Dim table = host.ColorTable()
            ' Besides the stored columns, the plug-in's table puts Color after OperatorSort and
            ' Enabled at the end.
            Assert.Equal({"Category", "PropertyName", "PropertyValue", "PropertyValueGT", "PropertyValueLT", "PropertyValueNEqu", "PropertyValueLike", "OperatorSort", "Color", "Alpha", "Red", "Green", "Blue", "Hatch", "fromDatabase", "Enabled"},
                         table.Columns.Cast(Of DataColumn).Select(Function(c) c.ColumnName).ToArray())
            Dim row = table.Rows.Cast(Of DataRow).Single()
            Assert.Equal("Lager", row("PropertyValue"))
            Assert.Equal(CByte(3), row("Blue"))
            ' At the fixture's default group level of 100, saving and importing are offered.
            Assert.True(host.Plugin.cmdSave.Visible)
            Assert.True(host.Plugin.cmdImportOldDefinition.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub SaveAndImportAreHiddenAboveGroupLevel100()
        ' One level above 100 is enough to hide both buttons.
        Using host As New HostFixture(groupLevel:=101)
            Assert.False(host.Plugin.cmdSave.Visible)
            Assert.False(host.Plugin.cmdImportOldDefinition.Visible)
        End Using
    End Sub
End Class
