Imports TORTERIO
Imports TORTERIO.XMLStructure

''' <summary>Calls of the host, printing, help and layout.</summary>
Public Class HostCallTests

    ''' <summary>A data collector that counts how often the colouring asks for the values.</summary>
    Private Class CountingCollector
        Inherits DataCollector
        ''' <summary>
        ''' Number of queries counted so far; the test resets it between phases.
        ''' </summary>
        Public Count As Integer
        ''' <summary>
        ''' Each query is counted and then answered by the base collector, so the plug-in gets the
        ''' same data as without counting.
        ''' </summary>
        Public Overrides Function QueryInformation(Key As String, Queried As String, sender As String) As Object
            Count += 1
            Return MyBase.QueryInformation(Key, Queried, sender)
        End Function
    End Class

    ''' <summary>
    ''' Runs the message loop for the given time so that WinForms timers can fire. Sleeping 20 ms
    ''' between passes keeps the loop from spinning.
    ''' </summary>
    Private Shared Sub Pump(milliseconds As Integer)
        Dim until = Date.Now.AddMilliseconds(milliseconds)
        While Date.Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    <Fact>
    Public Sub AnotherDrawingIsColouredByTheSameCondition()
        Using host = HostFixture.Coloured()
            ' Opening a second drawing rebuilds the colouring for it with the same Raum/Nutzung
            ' condition.
            host.Window.OpenDrawing(HostFixture.DrawingFile("second.drawing"))
            Dim shot = host.Screenshot()
            Dim office = host.PointIn("R201")
            Dim archive = host.PointIn("R202")
            ' Red at alpha 160 over the white view gives green and blue of 255·(255−160)/255 = 95,
            ' so R201 shows (255, 95, 95).
            Assert.Equal(Color.FromArgb(255, 95, 95).ToArgb(), shot.GetPixel(office.X, office.Y).ToArgb())
            ' A usage value that is new in this drawing gets one row of its own and a colour, so
            ' its room is not white.
            Assert.Single(host.ColorTable().Select("PropertyValue = 'Archiv'"))
            Assert.NotEqual(Color.White.ToArgb(), shot.GetPixel(archive.X, archive.Y).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub OtherPlugInsAskAnObjectsColour()
        Using host = HostFixture.Coloured()
            Dim name = GetType(PropertyColoring).FullName
            ' The prefix getcolor: is matched whatever its case, and the answer is the row's
            ' colour with alpha 160. An unknown id or another prefix gives Nothing.
            Assert.Equal(Color.FromArgb(160, Color.Red).ToArgb(), CType(host.Manager.QueryInformation("getcolor:R101", name, "other"), Color).ToArgb())
            Assert.Equal(Color.FromArgb(160, Color.Green).ToArgb(), CType(host.Manager.QueryInformation("GetColor:R103", name, "other"), Color).ToArgb())
            Assert.Null(host.Manager.QueryInformation("getcolor:R999", name, "other"))
            Assert.Null(host.Manager.QueryInformation("color:R101", name, "other"))
        End Using
    End Sub

    <Fact>
    Public Sub PublishedChangesGiveOneRebuildAfterTheTimer()
        Using host = HostFixture.Coloured()
            Dim counter As New CountingCollector
            ' The counter is registered under the collector name the colouring queries, so each
            ' rebuild shows up in Count.
            host.Manager.RegisterPlugIn(counter, "GarlaRen.LROOEDataCollector")
            For i = 1 To 3
                host.Plugin.PublishInformation(PropertyColoring.ProvidedName, "other", "changed", Nothing)
                Pump(100)
            Next
            ' Three changes 100 ms apart have caused no query yet; 1.5 s later they have caused
            ' exactly one rebuild.
            Assert.Equal(0, counter.Count)
            Pump(1500)
            Assert.Equal(1, counter.Count)

            ' With automatic updating off, a published change gives no rebuild even after 3.5 s.
            host.Plugin.chkColorUp.Checked = False
            counter.Count = 0
            host.Plugin.PublishInformation(PropertyColoring.ProvidedName, "other", "changed", Nothing)
            Pump(3500)
            Assert.Equal(0, counter.Count)
        End Using
    End Sub

    ''' <summary>Prints the drawing into a preview page and returns the colour at the drawing's point x, y (1, 1: inside R101).</summary>
    Private Shared Function PrintedRoom(host As HostFixture, Optional x As Double = 1, Optional y As Double = 1) As Color
        ' The drawing point is mapped through the document's transform to pixels of the printed
        ' page.
        Dim page = host.Window.PrintPage()
        Dim doc = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
        Dim p = doc.TransformPoint(New TORTERIOGeometrics.TORTERIOPoint(x, y))
        Return page.GetPixel(CInt(p.X), CInt(p.Y))
    End Function

    <Fact>
    Public Sub PrintingDrawsTheOverlayOnceInFullOrScreenColours()
        Using host = HostFixture.Coloured()
            ' Full-colour printing is on by default and gives pure red, the fill without its
            ' alpha. Turned off, the print matches the screen blend of (255, 95, 95).
            Assert.True(host.Plugin.chkPrintFull.Checked)
            Assert.Equal(Color.Red.ToArgb(), PrintedRoom(host).ToArgb())
            ' The outline between R101 and R102 lies over the full-colour fill.
            Assert.InRange(PrintedRoom(host, 10, 4).R, 0, 100)
            host.Plugin.chkPrintFull.Checked = False
            Assert.Equal(Color.FromArgb(255, 95, 95).ToArgb(), PrintedRoom(host).ToArgb())
        End Using
    End Sub

    <Fact>
    Public Sub HelpGoesToTheHostAndResizingSpreadsTheLists()
        Using host = HostFixture.Coloured()
            ' Help goes through the host, which opens a single dialog captioned Hilfe.
            host.Plugin.cmdHelp.PerformClick()
            Assert.Equal({"Hilfe"}, host.Dialogs.ToArray())
            ' After the tab area is widened, the list's columns together must fill its client
            ' width.
            host.Window.PlugInTabs.Width = 600
            Application.DoEvents()
            Dim list = host.Plugin.lstCond
            Assert.Equal(list.ClientSize.Width, list.Columns.Cast(Of ColumnHeader).Sum(Function(c) c.Width))
        End Using
    End Sub
End Class
