Imports System.IO
Imports TORTERIO
Imports TORTERIO.XMLStructure

''' <summary>Sums and counts, the legend on the drawing, the legend dialog, the export to Excel.</summary>
Public Class LegendTests

    ''' <summary>
    ''' Sum and count columns are named by function, category and property, joined with semicolons.
    ''' </summary>
    Private Const AreaSum As String = "SUM;Thema RAUM_NTTO_FLAECHE;FLAECHE"
    Private Const AreaCount As String = "COUNT;Thema RAUM_NTTO_FLAECHE;FLAECHE"

    ''' <summary>Colours by Raum/Nutzung and sums Thema RAUM_NTTO_FLAECHE/FLAECHE.</summary>
    Private Shared Function ColouredAndSummed(Optional prepare As Action(Of HostFixture) = Nothing) As HostFixture
        Dim host = HostFixture.Coloured()
        prepare?.Invoke(host)
        host.Choose("Thema RAUM_NTTO_FLAECHE", "FLAECHE")
        host.Plugin.cmdAddSum.PerformClick()
        Return host
    End Function

    Private Shared Function Row(host As HostFixture, value As String) As DataRow
        Return host.ColorTable().Select("PropertyValue = '" & value & "'").Single()
    End Function

    ''' <summary>
    ''' The dialog is opened from the legend context menu. DoEvents lets it show, and the instance
    ''' is then read from the plug-in's private field.
    ''' </summary>
    Private Shared Function OpenLegendDialog(host As HostFixture) As FConfigLegend
        host.Plugin.cmnuLegendeBearbeiten.PerformClick()
        Application.DoEvents()
        Return HostFixture.Field(Of FConfigLegend)(host.Plugin, "m_LegendConfig")
    End Function

    ''' <summary>A user's click on a check box of the dialog.</summary>
    Private Shared Sub Click(box As CheckBox)
        HostFixture.Invoke(box, "OnClick", EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Counts the pixels in the area that are not near white. A pixel counts when any channel is
    ''' below 250, so (255, 0, 0) counts and (252, 252, 252) does not.
    ''' </summary>
    Private Shared Function Drawn(shot As Bitmap, area As Rectangle) As Integer
        Dim count = 0
        For x = area.Left To area.Right - 1
            For y = area.Top To area.Bottom - 1
                Dim c = shot.GetPixel(x, y)
                If c.R < 250 OrElse c.G < 250 OrElse c.B < 250 Then count += 1
            Next
        Next
        Return count
    End Function

    <Fact>
    Public Sub SumsAndCountsPerColourRowAndRemovingTheSumDropsTheColumns()
        Using host = ColouredAndSummed()
            ' Büro's two rooms sum to 176. The sum and the count are stored as text in the colour
            ' row.
            Assert.Equal("176", Row(host, "Büro")(AreaSum))
            Assert.Equal("2", Row(host, "Büro")(AreaCount))
            Assert.Equal("30", Row(host, "Flur")(AreaSum))
            Assert.True(host.Plugin.chkLegend.Checked)
            ' Removing the selected sum drops both its SUM column and its COUNT column and empties
            ' the list.
            host.Plugin.lstSum.Items(0).Selected = True
            host.Plugin.cmdClearSum.PerformClick()
            Assert.False(host.ColorTable().Columns.Contains(AreaSum))
            Assert.False(host.ColorTable().Columns.Contains(AreaCount))
            Assert.Empty(host.Plugin.lstSum.Items)
        End Using
    End Sub

    <Fact>
    Public Sub OnlyFilledDoubleValuesAreSummed()
        Dim emptyArea = Sub(h As HostFixture)
                            ' Emptying R102's area leaves Büro with one room. The sum falls from
                            ' 176 to 80, so R102 held 96, and the count falls to 1.
                            h.CollectedData()("R102")("FLAECHE").Value = Nothing
                        End Sub
        Using host = ColouredAndSummed(emptyArea)
            Assert.Equal("80", Row(host, "Büro")(AreaSum))
            Assert.Equal("1", Row(host, "Büro")(AreaCount))
            host.Choose("Raum", "Plaetze")
            host.Plugin.cmdAddSum.PerformClick()
            ' Summing Plaetze gives "0" for both the sum and the count in the Büro row.
            Assert.Equal("0", Row(host, "Büro")("SUM;Raum;Plaetze"))
            Assert.Equal("0", Row(host, "Büro")("COUNT;Raum;Plaetze"))
        End Using
    End Sub

    <Fact>
    Public Sub StandardSumTakesTheAreaWhateverIsChosen()
        Using host = HostFixture.Coloured()
            ' With the standard sum on, the sum takes the area property even though Raum/Nutzung
            ' is still chosen, as the item's Tag shows.
            host.Plugin.chkStandardSum.Checked = True
            host.Plugin.cmdAddSum.PerformClick()
            Assert.Equal("Thema RAUM_NTTO_FLAECHE;FLAECHE", host.Plugin.lstSum.Items(0).Tag)
            Assert.Equal("96", Row(host, "Besprechung")(AreaSum))
        End Using
    End Sub

    <Fact>
    Public Sub TheGdiLegendIsDrawnWherePositionSays()
        Using host = ColouredAndSummed()
            Dim dialog = OpenLegendDialog(host)
            ' One click on the HTML box, as a user makes it. The legend must then draw more than
            ' 100 non-white pixels in the top-left 150 by 120 area.
            Click(dialog.chkHTML)
            Dim shot = host.Screenshot()
            Dim topLeft As New Rectangle(0, 0, 150, 120)
            Assert.True(Drawn(shot, topLeft) > 100, "legend top left")
            ' The first entry (Besprechung, yellow, in full colours) sits below the header.
            Assert.Equal(Color.FromArgb(255, 255, 0).ToArgb(), shot.GetPixel(21, 39).ToArgb())

            ' Without headers, right aligned: the swatches stay inside the legend.
            Click(dialog.chkDrawHeaders)
            dialog.cmbFontAlign.SelectedIndex = 1
            shot = host.Screenshot()
            ' Each index i stands for one pixel of the 150 by 120 corner, with x = i Mod 150 and y
            ' = i \ 150, so i = 151 is (1, 1). More than 50 pure yellow pixels show the swatch.
            Dim yellow = Enumerable.Range(0, 150 * 120).Count(Function(i) shot.GetPixel(i Mod 150, i \ 150).ToArgb() = Color.FromArgb(255, 255, 0).ToArgb())
            Assert.True(yellow > 50, "swatch drawn")

            ' Position index 3 moves the legend out of the top left and into the bottom-right 200
            ' by 150 corner.
            dialog.cmbPosition.SelectedIndex = 3
            shot = host.Screenshot()
            Assert.Equal(0, Drawn(shot, topLeft))
            Assert.True(Drawn(shot, New Rectangle(shot.Width - 200, shot.Height - 150, 200, 150)) > 100, "legend bottom right")
            dialog.Close()
        End Using
    End Sub

    <Fact>
    Public Sub TheHtmlLegendRendersUpToTheMetafileAndTheViewKeepsPainting()
        Using host = ColouredAndSummed()
            ' The log is cleared so that the entry checked below comes from this paint.
            LogHandler.Entries.Clear()
            Dim shot = host.Screenshot()
            ' After a paint, the HTML renderer holds the legend's assembly among its references,
            ' the log names PropertyColorLegend, and R101 is still coloured.
            Assert.Contains(GetType(Legend).Assembly, HTML.HtmlRenderer.References)
            Assert.Contains(LogHandler.Entries, Function(e) e.Contains("PropertyColorLegend"))
            Dim p = host.PointIn("R101")
            Assert.NotEqual(Color.White.ToArgb(), shot.GetPixel(p.X, p.Y).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub TheLegendDialogChangesLiveMovesTheLegendAndKeepsNamedConfigurations()
        Using host = ColouredAndSummed()
            Dim dialog = OpenLegendDialog(host)
            Click(dialog.chkHTML)
            ' A width change in the dialog reaches the plug-in's legend at once.
            dialog.numWidth.Value = 40
            Dim legend = HostFixture.Field(Of Legend)(host.Plugin, "m_Legend")
            Assert.Equal(40, legend.Width)

            ' Position index 4 places the legend where the view is next clicked, here at 400, 300.
            dialog.cmbPosition.SelectedIndex = 4
            HostFixture.Invoke(host.Window.View, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 400, 300, 0))
            Dim shot = host.Screenshot()
            Assert.True(Drawn(shot, New Rectangle(400, 300, 60, 60)) > 100, "legend at the clicked point")

            ' Saving under a name writes a .legend file into the ColorTable folder of the
            ' fixture's app-data folder.
            dialog.cmbConfig.Text = "Breit"
            dialog.cmdSave.PerformClick()
            Dim file = Path.Combine(host.Folder, "ColorTable", "Breit.legend")
            Assert.True(IO.File.Exists(file))
            dialog.numWidth.Value = 25
            ' Selecting -1 first makes the selection of 0 a real change. The saved configuration
            ' is then loaded and sets the width back to 40 over the 25.
            dialog.cmbConfig.SelectedIndex = -1
            dialog.cmbConfig.SelectedIndex = 0
            legend = HostFixture.Field(Of Legend)(host.Plugin, "m_Legend")
            Assert.Equal(40, legend.Width)
            Assert.Equal(-1, legend.Position)

            ' A right mouse press on the save button deletes the selected configuration's file.
            HostFixture.Invoke(dialog.cmdSave, "OnMouseDown", New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0))
            Assert.False(IO.File.Exists(file))

            dialog.Close()
            ' Once the dialog is closed, a click on the view no longer moves the legend: its
            ' position point stays the same object.
            Dim point = legend.PositionPoint
            HostFixture.Invoke(host.Window.View, "OnMouseDown", New MouseEventArgs(MouseButtons.Left, 1, 100, 100, 0))
            Assert.Same(point, legend.PositionPoint)
            ' Width and position are kept in the session values.
            Assert.Equal(40, SessionService.Values("PropertyColor_Legend_Width"))
            Assert.Equal(-1, SessionService.Values("PropertyColor_Legend_Position"))
        End Using
    End Sub

    <Fact>
    Public Sub ALegendFileHoldingOtherTypesIsNotRead()
        Using host As New HostFixture()
            ' A .legend file holding a binary-formatted DataTable is written where configurations
            ' are read from.
            Directory.CreateDirectory(Path.Combine(host.Folder, "ColorTable"))
            Using fs As New FileStream(Path.Combine(host.Folder, "ColorTable", "Tabelle.legend"), FileMode.Create)
                Dim formatter As New Runtime.Serialization.Formatters.Binary.BinaryFormatter()
                formatter.Serialize(fs, New DataTable("Farben"))
            End Using
            LogHandler.Entries.Clear()
            Dim dialog = OpenLegendDialog(host)
            dialog.cmbConfig.SelectedIndex = 0
            ' Selecting it logs the DataTable type as not allowed instead of reading it.
            Assert.Contains(LogHandler.Entries, Function(e) e.Contains("nicht erlaubt: System.Data.DataTable"))
            dialog.Close()
        End Using
    End Sub

    <Fact>
    Public Sub ALegendWithNothingSelectedLeavesTheDrawingsTransform()
        Using host = HostFixture.Coloured()
            ' One used row and empty selection collections give a legend with nothing selected.
            Dim used As New Dictionary(Of String, DataRow) From {{"Raum-Nutzung-Büro", host.ColorTable().Rows(0)}}
            Using bmp As New Bitmap(10, 10), g = Graphics.FromImage(bmp)
                ' The graphics is offset by 5, 7 before drawing, and the same offset must still be
                ' in place afterwards.
                g.TranslateTransform(5, 7)
                Legend.GetDefaultLegend().DrawLegend(g, used, host.ColorTable(), New DataTable(), New Specialized.StringCollection(), New Specialized.StringCollection(), True)
                Assert.Equal({5.0F, 7.0F}, {g.Transform.OffsetX, g.Transform.OffsetY})
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub ExportFillsAnExcelSheetWithTheLegendAndItsColours()
        Using host = ColouredAndSummed()
            host.Plugin.cmnuLegendeExport.PerformClick()
            ' The export opens a form captioned Excel. Its grid has a header row and four value
            ' rows, 5 rows in all.
            Dim sheet = Application.OpenForms.Cast(Of Form).Single(Function(f) f.Text = "Excel")
            Dim grid = HostFixture.AllControls(sheet).OfType(Of DataGridView).Single()
            Assert.Equal({"Kategorie", "Property Name", "Property Value", "Farbe", "Rot", "Grün", "Blau"}, Enumerable.Range(0, 7).Select(Function(c) grid(c, 0).Value).ToArray())
            Assert.Equal(5, grid.RowCount)
            ' Rows are searched by value because the test does not fix their order; adding 1 skips
            ' the header row.
            Dim values = Enumerable.Range(1, 4).Select(Function(r) CStr(grid(2, r).Value)).ToList()
            Dim office = values.IndexOf("Büro") + 1
            ' The Büro row's colour cell has a full red back colour, and its Rot cell shows 255.
            Assert.Equal(Color.Red.ToArgb(), grid(3, office).Style.BackColor.ToArgb())
            Assert.Equal(255, CInt(grid(4, office).Value))
            sheet.Close()
        End Using
    End Sub

    <Fact>
    Public Sub HatchImagesFillFrameOrOutlineByHatch()
        ' Draws a hatch image for alpha 160 and pure red, with the further arguments "10" and
        ' "20", and reads one pixel of it.
        Dim px = Function(hatch As String, full As String, x As Integer, y As Integer) CType(Legend.GetHatchImage(hatch, "160", "255", "0", "0", "10", "20", full), Bitmap).GetPixel(x, y)
        ' Hatch -1 fills the inside with the colour at alpha 160 and frames it in black. The full
        ' flag, written "TRUE" in capitals here, raises the alpha to 255.
        Assert.Equal(Color.FromArgb(160, 255, 0, 0).ToArgb(), px("-1", "False", 10, 5).ToArgb())
        Assert.Equal(Color.Black.ToArgb(), px("-1", "False", 0, 0).ToArgb())
        Assert.Equal(255, px("-1", "TRUE", 10, 5).A)
        ' Hatch 4 gives more than one alpha along the diagonal from 1 to 9, so a pattern shows.
        Dim hatched = Enumerable.Range(1, 9).Select(Function(i) px("4", "False", i, i).A).Distinct().Count()
        Assert.True(hatched > 1, "a hatch shows its pattern")
        ' Hatch 100 leaves both the corner and the inside transparent. Hatch 102 draws the colour
        ' at the corner and leaves the inside transparent.
        Assert.Equal(0, px("100", "False", 0, 0).A)
        Assert.Equal(0, px("100", "False", 10, 5).A)
        Assert.Equal(Color.FromArgb(160, 255, 0, 0).ToArgb(), px("102", "False", 0, 0).ToArgb())
        Assert.Equal(0, px("102", "False", 10, 5).A)
    End Sub
End Class
