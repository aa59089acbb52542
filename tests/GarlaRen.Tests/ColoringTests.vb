Imports TORTERIO.XMLStructure

''' <summary>Choosing a property, colouring by it, by a pattern, removing it, switching it off and on.</summary>
Public Class ColoringTests

    Private Shared ReadOnly White As Color = Color.FromArgb(255, 255, 255)

    ''' <summary>
    ''' Composites c over white by its alpha, channel by channel: (channel * a + 255 * (255 - a)) \
    ''' 255. For example, red at alpha 160 gives (255, 95, 95), because 255 * 95 \ 255 = 95.
    ''' </summary>
    Private Shared Function Blend(c As Color) As Color
        Dim a As Integer = c.A
        Return Color.FromArgb((c.R * a + 255 * (255 - a)) \ 255, (c.G * a + 255 * (255 - a)) \ 255, (c.B * a + 255 * (255 - a)) \ 255)
    End Function

    ''' <summary>
    ''' Allows up to 3 per channel so that rounding in the drawn blend still passes. Alpha is not
    ''' compared, since screenshot pixels are opaque blends.
    ''' </summary>
    Private Shared Sub AssertNear(expected As Color, actual As Color)
        Assert.True(Math.Abs(CInt(expected.R) - actual.R) <= 3 AndAlso Math.Abs(CInt(expected.G) - actual.G) <= 3 AndAlso Math.Abs(CInt(expected.B) - actual.B) <= 3, $"expected {expected}, got {actual}")
    End Sub

    ''' <summary>
    ''' Takes a fresh screenshot on each call and reads the pixel at the point the fixture gives for
    ''' that object id.
    ''' </summary>
    Private Shared Function Pixel(host As HostFixture, id As String) As Color
        Dim p = host.PointIn(id)
        Return host.Screenshot().GetPixel(p.X, p.Y)
    End Function

    <Fact>
    Public Sub LoadingCollectedValuesListsCategoriesThenPropertiesWithTheirValueCount()
        Using host As New HostFixture()
            host.Plugin.cmdLoadCollectedValues.PerformClick()
            Dim categories = host.Plugin.cmbCategory.Items.Cast(Of DataRowView).Select(Function(r) CStr(r("CategoryDisplayName"))).ToList()
            ' Both lists are sorted before comparing, so the order of the combo box items does not
            ' matter. The list includes the placeholder entry.
            Assert.Equal({"Ausstattung", "Bitte wählen...", "Raum", "Thema RAUM_NTTO_FLAECHE"}, categories.OrderBy(Function(c) c).ToArray())
            host.Plugin.cmbCategory.SelectedValue = "Raum"
            Dim props = host.Plugin.cmbProperties.Items.Cast(Of DataRowView).Select(Function(r) r("Display").ToString()).ToList()
            ' The display text carries a count in parentheses. For Nutzung it is 4, matching the
            ' four values the colour table gets in the next test.
            Assert.Contains("Nutzung (4)", props)
            Assert.Contains("Beheizt (2)", props)
            ' The add button stays disabled until a property is chosen.
            Assert.False(host.Plugin.spbAddCond.Enabled)
            host.Plugin.cmbProperties.SelectedValue = "Nutzung"
            Assert.True(host.Plugin.spbAddCond.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub AddingAPropertyMakesARowPerValueAndFillsTheRooms()
        Using host = HostFixture.Coloured()
            ' The condition's tag joins category and property with ";".
            Assert.Equal("Raum;Nutzung", host.Plugin.lstCond.Items.Cast(Of ListViewItem).Single().Tag)
            Assert.True(host.Plugin.chkColorUp.Checked)
            ' ToDictionary throws on a repeated PropertyValue, so this also checks that each value
            ' has exactly one row.
            Dim rows = host.ColorTable().Rows.Cast(Of DataRow).ToDictionary(Function(r) CStr(r("PropertyValue")), Function(r) Color.FromArgb(r("Alpha"), r("Red"), r("Green"), r("Blue")))
            Assert.Equal({"Besprechung", "Büro", "Flur", "Lager"}, rows.Keys.OrderBy(Function(k) k).ToArray())
            Assert.Equal(Color.FromArgb(160, Color.Red).ToArgb(), rows("Büro").ToArgb())
            Assert.Equal(Color.FromArgb(160, Color.Green).ToArgb(), rows("Lager").ToArgb())
            AssertNear(Blend(rows("Büro")), Pixel(host, "R101"))
            AssertNear(Blend(rows("Lager")), Pixel(host, "R103"))
            ' R106 is expected to keep no fill.
            AssertNear(White, Pixel(host, "R106"))
        End Using
    End Sub

    <Fact>
    Public Sub ExistingRulesKeepTheirColourAndNewValuesTakeUnusedDefaults()
        ' The prepared rule colours every Nutzung matching "B*" in green (0, 128, 0) at alpha 160.
        Using host As New HostFixture(prepare:=Sub(ds) ds.ExcecuteNonQuery("INSERT INTO T_FM_PROPERTYCOLOR (Category, PropertyName, PropertyValueLike, OperatorSort, Alpha, Red, Green, Blue, Hatch) VALUES ('Raum', 'Nutzung', 'B*', 1, 160, 0, 128, 0, -1)"))
            host.Choose("Raum", "Nutzung")
            host.Plugin.spbAddCond.PerformClick()
            Dim table = host.ColorTable()
            ' The two values starting with B fall under the existing rule, so only Flur and Lager
            ' are added: 1 + 2 = 3 rows.
            Assert.Equal(3, table.Rows.Count)
            Dim storage = table.Select("PropertyValue = 'Lager'").Single()
            ' Lager gets red here, although it got green in the test above where red went to Büro.
            ' In this case Büro is covered by the green rule.
            Assert.Equal({255, 0, 0}, {CInt(storage("Red")), CInt(storage("Green")), CInt(storage("Blue"))})
            AssertNear(Blend(Color.FromArgb(160, 0, 128, 0)), Pixel(host, "R105"))
        End Using
    End Sub

    <Fact>
    Public Sub APatternColoursWithItAndAsksBeforeAPatternInUseIsReplaced()
        Using host As New HostFixture()
            ' Single throws if the context menu lacks a "Gitter" item or has two of them.
            Dim grid = host.Plugin.cmnuAddCond.Items.Cast(Of ToolStripItem).Single(Function(i) i.Text = "Gitter")
            host.Choose("Raum", "Nutzung")
            HostFixture.ClickMenuItem(grid)
            ' Each of the four value rows carries hatch 4.
            Assert.Equal({4, 4, 4, 4}, host.ColorTable().Rows.Cast(Of DataRow).Select(Function(r) CInt(r("Hatch"))).ToArray())
            Dim shot = host.Screenshot()
            Dim p = host.PointIn("R102")
            ' Samples a 10 x 10 block whose bottom row lies 5 pixels above the point. For example,
            ' i = 23 reads (p.X + 3, p.Y - 7). More than one distinct colour means a pattern
            ' rather than a flat fill.
            Dim colours = Enumerable.Range(0, 100).Select(Function(i) shot.GetPixel(p.X + i Mod 10, p.Y - 5 - i \ 10).ToArgb()).Distinct().Count()
            Assert.True(colours > 1, "a hatched room shows the pattern")
            Assert.Empty(host.Dialogs)

            host.Choose("Raum", "Beheizt")
            HostFixture.ClickMenuItem(grid)
            ' Using the pattern again for another property opens exactly one dialog, titled
            ' "Färben...".
            Assert.Equal({"Färben..."}, host.Dialogs.ToArray())
            ' Afterwards only the Beheizt condition is listed, so the Nutzung condition has been
            ' replaced.
            Assert.Equal({"Raum;Beheizt"}, host.Plugin.lstCond.Items.Cast(Of ListViewItem).Select(Function(i) CStr(i.Tag)).ToArray())
        End Using
    End Sub

    <Fact>
    Public Sub RemovingTheConditionClearsTheRooms()
        Using host = HostFixture.Coloured()
            host.Plugin.lstCond.Items(0).Selected = True
            host.Plugin.cmdClearCond.PerformClick()
            Assert.Empty(host.Plugin.lstCond.Items)
            AssertNear(White, Pixel(host, "R101"))
            ' The session keeps an empty text rather than losing the key.
            Assert.Equal("", SessionValue("PropertyColor_SetColorProperty"))
        End Using
    End Sub

    <Fact>
    Public Sub ColouringOffRemovesTheOverlaysAndOnBringsThemBack()
        Using host = HostFixture.Coloured()
            Dim doc = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
            host.Plugin.chkColorUp.Checked = False
            ' Switching off removes every overlay from the drawing, not just the fills.
            Assert.Empty(doc.OverlayNames)
            AssertNear(White, Pixel(host, "R101"))
            host.Plugin.chkColorUp.Checked = True
            ' Both overlays come back in this order, and the fill reappears with its colour.
            Assert.Equal({"PropertyColorHandler", "PropertyColorLegend"}, doc.OverlayNames.ToArray())
            AssertNear(Blend(Color.FromArgb(160, Color.Red)), Pixel(host, "R101"))
        End Using
    End Sub

    ''' <summary>
    ''' Reads the shared session dictionary, which throws KeyNotFoundException if the key was never
    ''' set.
    ''' </summary>
    Private Shared Function SessionValue(key As String) As Object
        Return TORTERIO.SessionService.Values(key)
    End Function
End Class
