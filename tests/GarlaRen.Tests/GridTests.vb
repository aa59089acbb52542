Imports TORTERIO.XMLStructure

''' <summary>The colour-table grid, its filters and options, the database save and reload.</summary>
Public Class GridTests

    ''' <summary>
    ''' Finds the index of the one grid row whose PropertyValue cell shows the text. Single throws
    ''' when no row or several rows match. Rows are found by value because sorting and filtering
    ''' change their order.
    ''' </summary>
    Private Shared Function GridRow(host As HostFixture, value As String) As Integer
        Dim grid = host.Plugin.dgColor
        Return Enumerable.Range(0, grid.RowCount).Single(Function(r) CStr(grid(host.Plugin.colPropertyValue.Index, r).Value) = value)
    End Function

    ''' <summary>
    ''' Clears the selection first so the context-menu commands act on this row only.
    ''' </summary>
    Private Shared Sub SelectRow(host As HostFixture, value As String)
        Dim grid = host.Plugin.dgColor
        grid.ClearSelection()
        grid.Rows(GridRow(host, value)).Selected = True
    End Sub

    <Fact>
    Public Sub ColourCellsShowTheRowsColourAndSortByIt()
        Using host = HostFixture.Coloured()
            Dim grid = host.Plugin.dgColor
            Dim bmp As New Bitmap(grid.Width, grid.Height)
            ' The first paint formats the cells; Mono shows a cell's new style from the next paint on.
            grid.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            grid.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
            ' The colour cell of the Lager row is sampled 3 pixels inside its left edge and
            ' halfway down, where its green back colour shows.
            Dim cell = grid.GetCellDisplayRectangle(host.Plugin.colColor.Index, GridRow(host, "Lager"), False)
            Assert.Equal(Color.FromArgb(0, 128, 0).ToArgb(), bmp.GetPixel(cell.Left + 3, cell.Top + cell.Height \ 2).ToArgb())

            ' A header click is raised through the grid's protected handler; row index -1 marks
            ' the header. The colour column holds hex text, so the order is text order: "#0000FF"
            ' comes before "#008000" because '0' sorts before '8' at the fourth character.
            HostFixture.Invoke(grid, "OnColumnHeaderMouseClick", New DataGridViewCellMouseEventArgs(host.Plugin.colColor.Index, -1, 1, 1, New MouseEventArgs(MouseButtons.Left, 1, 1, 1, 0)))
            Dim colours = Enumerable.Range(0, grid.RowCount).Select(Function(r) CStr(grid(host.Plugin.colColor.Index, r).Value)).ToArray()
            Assert.Equal({"#0000FF", "#008000", "#FF0000", "#FFFF00"}, colours)
        End Using
    End Sub

    <Fact>
    Public Sub TheContextMenuSetsActiveSaturationAndPatternAndAsksBeforeDeleting()
        Using host = HostFixture.Coloured()
            ' The data row is held so that later assertions see what each menu command wrote into
            ' the bound table.
            Dim office = host.ColorTable().Select("PropertyValue = 'Büro'").Single()
            SelectRow(host, "Büro")
            host.Plugin.mnuSetInactive.PerformClick()
            Assert.False(CBool(office("Enabled")))
            host.Plugin.mnuSetActive.PerformClick()
            Assert.True(CBool(office("Enabled")))

            ' The fixture's timer runs this on the modal value dialog before answering it OK, so
            ' 200 ends up in the row's Alpha.
            host.OnDialog = Sub(f) HostFixture.AllControls(f).OfType(Of NumericUpDown).Single().Value = 200
            host.Answer = DialogResult.OK
            host.Plugin.mnuSetTransparency.PerformClick()
            Assert.Equal(CByte(200), office("Alpha"))
            ' Limits outside the track bar's first range 0..10 are taken as well.
            For Each limits In {({20, 300}), ({-20, -5})}
                ' The start value lies five above the lower limit, 25 within 20..300 and -15
                ' within -20..-5, and must come through unchanged.
                Using dialog As New FSetNumericValue("Wert:", "Wert...", limits(0) + 5, limits(0), limits(1))
                    Assert.Equal(CDec(limits(0) + 5), HostFixture.AllControls(dialog).OfType(Of NumericUpDown).Single().Value)
                End Using
            Next

            ' The value 102 chosen in the combo box is expected back in the row's Hatch column.
            host.OnDialog = Sub(f) HostFixture.AllControls(f).OfType(Of ComboBox).Single().SelectedValue = 102
            host.Plugin.mnuSetHatchStyle.PerformClick()
            Assert.Equal(102, office("Hatch"))

            ' Without the callback, the delete question only gets the Yes answer.
            host.OnDialog = Nothing
            host.Answer = DialogResult.Yes
            host.Plugin.mnuDeleteRows.PerformClick()
            ' The question is asked; Mono's grid then removes the row from the grid only, not from the
            ' bound table, so the row comes back with the next refresh (README: known limits).
            Assert.Equal("Zeilen löschen...", host.Dialogs.Last())
        End Using
    End Sub

    <Fact>
    Public Sub TheNumericEditorWritesTheCell()
        Using host = HostFixture.Coloured()
            Dim grid = host.Plugin.dgColor
            ' Editing starts on the Alpha cell of the Flur row. The editing control is a numeric
            ' up-down bounded at 255, the byte maximum, and it opens on the row's 160.
            grid.CurrentCell = grid(host.Plugin.colAlpha1.Index, GridRow(host, "Flur"))
            Assert.True(grid.BeginEdit(True))
            Dim editor = Assert.IsType(Of DataGridViewNumericUpDownEditingControl)(grid.EditingControl)
            Assert.Equal(255D, editor.Maximum)
            Assert.Equal(160D, editor.Value)
            editor.Value = 99
            ' EndEdit commits the editor's 99 into the bound table, which is checked through the
            ' data row.
            Assert.True(grid.EndEdit())
            Assert.False(grid.IsCurrentCellInEditMode)
            Assert.Equal(CByte(99), host.ColorTable().Select("PropertyValue = 'Flur'").Single()("Alpha"))
        End Using
    End Sub

    <Fact>
    Public Sub FiltersShowUsedCurrentEmptyAndOptionalAsChecked()
        Using host = HostFixture.Coloured()
            Dim p = host.Plugin
            ' Fourteen values fill the table up to Hatch and leave fromDatabase and Enabled at
            ' their defaults. One row is of another category; the other is a Raum/Nutzung value no
            ' object uses. Both stay hidden while only used colours of the current category show.
            host.ColorTable().Rows.Add("Ausstattung", "Typ", "Pulver", Nothing, Nothing, Nothing, Nothing, 1, Nothing, 160, 1, 2, 3, -1)
            host.ColorTable().Rows.Add("Raum", "Nutzung", "Keller", Nothing, Nothing, Nothing, Nothing, 1, Nothing, 160, 1, 2, 3, -1)
            p.cmdRefresh.PerformClick()
            Assert.Equal(4, p.dgColor.RowCount)

            ' Turning off the used-colour filter shows the Keller row at once. The Category column
            ' stays hidden while only one category is shown.
            p.chkUsedColor.Checked = False
            Assert.Equal(5, p.dgColor.RowCount)
            Assert.False(p.colCategory.Visible)
            ' The current-category filter needs a refresh before the other category's row and the
            ' Category column appear.
            p.chkCurrCat.Checked = False
            p.cmdRefresh.PerformClick()
            Assert.Equal(6, p.dgColor.RowCount)
            Assert.True(p.colCategory.Visible)

            ' R106 loses its usage value. Showing empties must then add exactly one row with an
            ' empty PropertyValue, and hiding empties removes it again.
            host.CollectedData()("R106")("Nutzung").Value = Nothing
            p.chkShowEmpties.Checked = True
            Assert.Single(host.ColorTable().Select("PropertyValue = ''"))
            p.chkShowEmpties.Checked = False
            Assert.Empty(host.ColorTable().Select("PropertyValue = ''"))

            ' Showing the remaining fields makes the Like, colour-component and OperatorSort
            ' columns visible.
            p.chkRemFields.Checked = True
            Assert.True(p.colPropLike.Visible AndAlso p.colRed1.Visible AndAlso p.colOperatorSort.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub UsedColoursFillAnEmptyValueUnderTheNameFromTheId()
        Using host = HostFixture.Coloured()
            ' An object whose id holds a space gets an empty Nutzung value. After a refresh the
            ' grid keeps its four rows, and no modal dialog has come up.
            host.CollectedData()("Raum 101") = New Dictionary(Of String, TORTERIO.PropertyValue) From {{"Nutzung", New TORTERIO.PropertyValue("Nutzung", "", "Nutzung", "Raum", "Raum", "System.String")}}
            host.Plugin.cmdRefresh.PerformClick()
            Assert.Equal(4, host.Plugin.dgColor.RowCount)
            Assert.Empty(host.Dialogs)
        End Using
    End Sub

    <Fact>
    Public Sub SaveWritesTheDatabaseAndReloadClearAndRefreshFollowIt()
        Using host = HostFixture.Coloured()
            ' The save writes all four rows and marks each row in memory as coming from the
            ' database.
            host.Plugin.cmdSave.PerformClick()
            Assert.Equal(4, host.DataSource.RunQuery("SELECT * FROM T_FM_PROPERTYCOLOR").Rows.Count)
            Assert.All(host.ColorTable().Rows.Cast(Of DataRow), Sub(r) Assert.Equal(CheckState.Checked, CType(r("fromDatabase"), CheckState)))

            ' Clearing empties the table, and reloading reads the four saved rows back.
            host.Plugin.cmdClearColorTable.PerformClick()
            Assert.Equal(0, host.ColorTable().Rows.Count)
            host.Plugin.cmdReload.PerformClick()
            Assert.Equal(4, host.ColorTable().Rows.Count)

            ' One stored row is deleted, and the reload is answered No, so the table keeps its
            ' four rows instead of the database's three.
            host.DataSource.ExcecuteNonQuery("DELETE FROM T_FM_PROPERTYCOLOR WHERE PropertyValue = 'Flur'")
            host.Answer = DialogResult.No
            host.Plugin.cmdReload.PerformClick()
            Assert.Equal(4, host.ColorTable().Rows.Count)

            ' Without a project database nothing is saved and the table keeps its rows.
            GetType(PropertyColoring).GetField("m_DataSource", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).SetValue(host.Plugin, Nothing)
            host.Plugin.cmdSave.PerformClick()
            Assert.Equal(4, host.ColorTable().Rows.Count)
        End Using
    End Sub
End Class

''' <summary>The colour table exported to XML and imported again.</summary>
Public Class DefinitionFileTests

    ''' <summary>Types the file name into the file dialog and confirms it.</summary>
    Private Shared Sub ChooseFile(f As Form, file As String)
        ' Forms without a control of type name DirComboBox are left for the fixture to answer with
        ' its Answer.
        If Not HostFixture.AllControls(f).Any(Function(c) c.GetType().Name = "DirComboBox") Then Return
        ' The file name goes into the first combo box of exactly type ComboBox with editable text.
        ' The exact type check skips subclasses such as the directory combo.
        HostFixture.AllControls(f).OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = file
        ' The first visible button that is not the cancel button confirms the choice.
        HostFixture.AllControls(f).OfType(Of Button).First(Function(b) b.Visible AndAlso b IsNot f.CancelButton).PerformClick()
    End Sub

    <Fact>
    Public Sub ExportWritesTheTableAndImportReadsItIntoTheDatabase()
        Using host = HostFixture.Coloured()
            Dim file = IO.Path.Combine(host.Folder, "farben.xml")
            ' The callback runs on every modal form the fixture answers; ChooseFile returns at
            ' once on forms that are not the file dialog.
            host.OnDialog = Sub(f) ChooseFile(f, file)
            host.Plugin.cmdExportDefinition.PerformClick()
            Assert.Contains("<PropertyValue>Lager</PropertyValue>", IO.File.ReadAllText(file))

            ' Clearing the table also empties the database table, so the import that follows must
            ' refill both.
            host.Plugin.cmdClearColorTable.PerformClick()
            Assert.Equal(0, host.DataSource.RunQuery("SELECT * FROM T_FM_PROPERTYCOLOR").Rows.Count)
            host.Answer = DialogResult.Yes
            ' The import's file dialog gets the same path written above, and its question is
            ' answered Yes. The caption assertion checks that this question was asked.
            host.Plugin.cmdImportOldDefinition.PerformClick()
            Assert.Equal(4, host.ColorTable().Rows.Count)
            Assert.Equal(4, host.DataSource.RunQuery("SELECT * FROM T_FM_PROPERTYCOLOR").Rows.Count)
            Assert.Contains("Definitionen laden...", host.Dialogs)
        End Using
    End Sub
End Class
