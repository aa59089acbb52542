Imports System.IO
Imports System.Reflection
Imports TORTERIO
Imports TORTERIO.PlugInLib
Imports TORTERIO.XMLStructure

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Sets up the host stand-in as the example does (database from the schema file, data collector,
''' host window with the plug-in, a drawing), answers every modal dialog and tears it all down.
''' </summary>
Friend Class HostFixture
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "garlaren-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly DataSource As TORTERIODataSource
    Public ReadOnly Manager As New PlugInManager
    Public ReadOnly Window As HostWindow
    Public ReadOnly Plugin As PropertyColoring
    ''' <summary>The answer given to the next modal dialogs, and the captions of those answered.</summary>
    Public Answer As DialogResult = DialogResult.Yes
    Public ReadOnly Dialogs As New List(Of String)
    ''' <summary>Runs on a modal dialog before it is answered (to fill in a value).</summary>
    Public OnDialog As Action(Of Form)
    Private ReadOnly m_Timer As New Timer With {.Interval = 50}

    Public Sub New(Optional groupLevel As Integer = 100, Optional drawing As String = "sample.drawing", Optional prepare As Action(Of TORTERIODataSource) = Nothing, Optional sessionFile As String = Nothing)
        Directory.CreateDirectory(Folder)
        DataSource = CreateDatabase(Folder)
        If prepare IsNot Nothing Then prepare(DataSource)
        XMLProject.ActiveProject.DefaultDataSource = DataSource
        PlugInManager.Instance = Manager
        PlugInManager.AppDataPath = Folder
        Manager.SecurityProvider.GroupLevel = groupLevel
        Dim collector As New DataCollector
        Manager.RegisterPlugIn(collector, "GarlaRen.DRARALIODataCollector")
        Manager.RegisterPlugIn(collector, "GarlaRen.LROOEDataCollector")
        AddHandler m_Timer.Tick, AddressOf AnswerDialogs
        m_Timer.Start()
        Window = New HostWindow(Manager) With {.SessionFile = sessionFile}
        Plugin = DirectCast(Manager.LoadPlugIns(GetType(PropertyColoring).Assembly.Location).Single(), PropertyColoring)
        Window.AddPlugIn(Plugin)
        Window.OpenDrawing(DrawingFile(drawing))
        Window.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>A host whose rooms are coloured by Raum/Nutzung.</summary>
    Public Shared Function Coloured() As HostFixture
        Dim host As New HostFixture()
        host.Choose("Raum", "Nutzung")
        host.Plugin.spbAddCond.PerformClick()
        Return host
    End Function

    Public Shared Function DrawingFile(name As String) As String
        Return Path.Combine(AppDomain.CurrentDomain.BaseDirectory, name)
    End Function

    ''' <summary>A SQLite file with the table of src/T_FM_PROPERTYCOLOR.sql.</summary>
    Public Shared Function CreateDatabase(folder As String) As TORTERIODataSource
        Dim ds As New TORTERIODataSource(Path.Combine(folder, "db.sqlite"))
        ds.ExcecuteNonQuery(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "T_FM_PROPERTYCOLOR.sql")))
        Return ds
    End Function

    Private Sub AnswerDialogs(sender As Object, e As EventArgs)
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.Modal AndAlso f.Visible Then
                Dialogs.Add(f.Text)
                OnDialog?.Invoke(f)
                If f.DialogResult <> DialogResult.None Then Continue For
                Dim button = AllControls(f).OfType(Of Button).FirstOrDefault(Function(b) b.DialogResult = Answer)
                If button IsNot Nothing Then button.PerformClick() Else f.DialogResult = Answer
            End If
        Next
    End Sub

    Public Shared Function AllControls(c As Control) As IEnumerable(Of Control)
        Return c.Controls.Cast(Of Control).SelectMany(Function(child) {child}.Concat(AllControls(child)))
    End Function

    ''' <summary>Chooses a category and a property as the user does in the two lists.</summary>
    Public Sub Choose(category As String, prop As String)
        If Plugin.cmbCategory.DataSource Is Nothing Then Plugin.cmdLoadCollectedValues.PerformClick()
        Plugin.cmbCategory.SelectedValue = category
        Plugin.cmbProperties.SelectedValue = prop
    End Sub

    ''' <summary>A click on an item of an open menu: the menu raises ItemClicked, then the item's Click.</summary>
    Public Shared Sub ClickMenuItem(item As ToolStripItem)
        Invoke(item.Owner, "OnItemClicked", New ToolStripItemClickedEventArgs(item))
        item.PerformClick()
    End Sub

    ''' <summary>The drawing view as the user sees it.</summary>
    Public Function Screenshot() As Bitmap
        Application.DoEvents()
        Dim bmp As New Bitmap(Window.View.Width, Window.View.Height)
        Window.View.DrawToBitmap(bmp, New Rectangle(0, 0, bmp.Width, bmp.Height))
        Return bmp
    End Function

    ''' <summary>The screen point inside a drawing object (its first corner moved 1 unit inwards).</summary>
    Public Function PointIn(id As String) As Point
        Dim doc = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
        doc.SetBounds(Window.View.ClientRectangle)
        Dim o = DirectCast(doc.GraphObjects(id), TORTERIO2DEngine.TORTERIOGraphObjects.ISHGPolyLine)
        Dim p = doc.TransformPoint(New TORTERIOGeometrics.TORTERIOPoint(o.Points(0).X + 1, o.Points(0).Y + 1))
        Return Point.Round(p)
    End Function

    ''' <summary>The values the data collector gathered for the open drawing; the plug-in reads this same dictionary.</summary>
    Public Function CollectedData() As Dictionary(Of String, Dictionary(Of String, PropertyValue))
        Return DirectCast(Manager.QueryInformation("CollectedData", "GarlaRen.LROOEDataCollector", "test"), Dictionary(Of String, Dictionary(Of String, PropertyValue)))
    End Function

    Public Function ColorTable() As DataTable
        Return Field(Of DataTable)(Plugin, "m_ColorTable")
    End Function

    Public Shared Function Field(Of T)(obj As Object, name As String) As T
        Return DirectCast(obj.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj), T)
    End Function

    Public Shared Function Invoke(obj As Object, name As String, ParamArray args As Object()) As Object
        Return obj.GetType().GetMethods(BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).First(Function(m) m.Name = name AndAlso m.GetParameters().Length = args.Length).Invoke(obj, args)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The plug-in listens to the shared session event for good; a closed one must not hear later tests.
        GetType(SessionService).GetField("SessionValueChangedEvent", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, Nothing)
        Window.Close()
        Window.Dispose()
        SessionService.Values.Clear()
        m_Timer.Dispose()
        XMLDocument.XMLDoc.CurrentXMLDoc = Nothing
        Try
            Directory.Delete(Folder, True)
        Catch
        End Try
    End Sub
End Class
