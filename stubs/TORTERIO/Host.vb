' Stand-in for the host program's document, its drawing view, its main window and the data-collector
' plug-in. The host (a CAD / facility program) is not rebuilt: a drawing is read from a plain text file
' of this stand-in's own, shown in a view, and the plug-ins sit in tabs beside it.
'
' Drawing file, one entry a line ('#' starts a comment):
'   polyline|<id>|<name>|x y;x y;...       an outline
'   icon|<id>|<name>|x y[|w h]             a symbol of w x h units (default 1 x 1)
'   prop|<category>|<name>|<type>|<value>  a property of the object above (type e.g. System.Double)
Imports System.Globalization
Imports TORTERIO.PlugInLib
Imports TORTERIO.TORTERIOGeometrics
Imports TORTERIO.TORTERIO2DEngine
Imports TORTERIO.TORTERIO2DEngine.TORTERIODocuments
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects

Namespace TORTERIO.XMLStructure
    Public Class XMLDocument
        Public Class XMLDoc
            Public Shared Property CurrentXMLDoc As XMLDoc
            Public Property GraphDoc As New ISHGDocument
            ''' <summary>The properties of each object, by the object's id, else its name.</summary>
            Public ReadOnly Property ObjectProperties As New Dictionary(Of String, List(Of PropertyValue))

            Public Shared Function Load(file As String) As XMLDoc
                Dim doc As New XMLDoc
                Dim key As String = Nothing
                For Each line In IO.File.ReadAllLines(file)
                    If line.Trim() = "" OrElse line.TrimStart().StartsWith("#") Then Continue For
                    Dim f = line.Split("|"c)
                    If f(0) = "prop" Then
                        ' An empty text stays "", an empty number or flag has no value.
                        Dim value As Object = If(f(4) = "" AndAlso f(3) <> "System.String", Nothing, Convert.ChangeType(f(4), Type.GetType(f(3)), CultureInfo.InvariantCulture))
                        doc.ObjectProperties(key).Add(New PropertyValue(f(2), value, f(2), f(1), f(1), f(3)))
                        Continue For
                    End If
                    Dim pts = f(3).Split(";"c).Select(Function(s) s.Trim().Split(" "c)).Select(Function(xy) New TORTERIOPoint(Double.Parse(xy(0), CultureInfo.InvariantCulture), Double.Parse(xy(1), CultureInfo.InvariantCulture))).ToArray()
                    Dim obj As ISHGBase
                    If f(0) = "polyline" Then
                        obj = New ISHGPolyLine With {.Points = pts}
                    Else
                        Dim icon As New ISHGIcon
                        If f.Length > 4 Then
                            Dim size = f(4).Split(" "c)
                            icon.Width = Double.Parse(size(0), CultureInfo.InvariantCulture)
                            icon.Height = Double.Parse(size(1), CultureInfo.InvariantCulture)
                        End If
                        obj = icon
                    End If
                    obj.X = pts(0).X
                    obj.Y = pts(0).Y
                    obj.RKVId = f(1)
                    obj.Name = f(2)
                    key = If(obj.RKVId <> "", obj.RKVId, obj.Name)
                    doc.GraphDoc.Add(obj, key)
                    doc.ObjectProperties(key) = New List(Of PropertyValue)
                Next
                Return doc
            End Function
        End Class
    End Class
End Namespace

Namespace TORTERIO

    ''' <summary>
    ''' Data-collector stand-in: gathers the current drawing's object properties once per drawing and
    ''' hands them out as key (object id, else name) -> property name -> PropertyValue.
    ''' </summary>
    Public Class DataCollector
        Inherits AbstractPlugInUC
        Private m_Doc As XMLStructure.XMLDocument.XMLDoc
        Private m_Data As Dictionary(Of String, Dictionary(Of String, PropertyValue))

        Public Overrides Function QueryInformation(Key As String, Queried As String, sender As String) As Object
            If Key <> "CollectedData" Then Return Nothing
            Dim doc = XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc
            If doc Is Nothing Then Return Nothing
            If doc IsNot m_Doc Then
                m_Doc = doc
                m_Data = doc.ObjectProperties.ToDictionary(Function(kv) kv.Key, Function(kv) kv.Value.GroupBy(Function(p) p.Name).ToDictionary(Function(g) g.Key, Function(g) g.First()))
            End If
            Return m_Data
        End Function
    End Class

    ''' <summary>Shows the current drawing and forwards mouse down and wheel to the engine's handlers.</summary>
    Public Class DrawingView
        Inherits Control

        Public Sub New()
            DoubleBuffered = True
            BackColor = Color.White
        End Sub

        Protected Overrides Sub OnPaint(e As PaintEventArgs)
            MyBase.OnPaint(e)
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc.Draw(e.Graphics, ClientRectangle, ISHGDocument.OverlayDrawModeEnum.Drawing)
        End Sub

        Protected Overrides Sub OnMouseDown(e As MouseEventArgs)
            MyBase.OnMouseDown(e)
            Focus()
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc.RaiseMouseAction(EngineMouseEventArgs.MouseAction.MouseDown, e.X, e.Y)
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            MyBase.OnMouseWheel(e)
            XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc.RaiseMouseAction(EngineMouseEventArgs.MouseAction.MouseWheel, e.X, e.Y)
        End Sub
    End Class

    ''' <summary>The host's main window: menu, drawing view, and a tab for each plug-in.</summary>
    Public Class HostWindow
        Inherits Form

        Public ReadOnly Property View As New DrawingView With {.Dock = DockStyle.Fill}
        Public ReadOnly Property PlugInTabs As New TabControl With {.Dock = DockStyle.Right, .Width = 380}
        Private ReadOnly m_Manager As PlugInManager

        Public Sub New(manager As PlugInManager)
            m_Manager = manager
            manager.View = View
            Text = "TORTERIO"
            Size = New Size(1200, 800)
            Dim menu As New MenuStrip
            Dim file = New ToolStripMenuItem("Datei")
            file.DropDownItems.Add("Zeichnung öffnen...", Nothing, AddressOf OnOpen)
            file.DropDownItems.Add("Druckvorschau...", Nothing, Sub() PrintPreview())
            menu.Items.Add(file)
            Controls.Add(View)
            Controls.Add(New Splitter With {.Dock = DockStyle.Right})
            Controls.Add(PlugInTabs)
            Controls.Add(menu)
            MainMenuStrip = menu
            AddHandler manager.HelpRequested, Sub(c, topic) MessageBox.Show(Me, topic, "Hilfe")
            AddHandler View.MouseClick, AddressOf OnSelect
        End Sub

        ''' <summary>A click selects the objects under it and tells every plug-in.</summary>
        Private Sub OnSelect(sender As Object, e As MouseEventArgs)
            Dim doc = XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc?.GraphDoc
            If doc Is Nothing Then Return
            Dim selected As New TORTERIOCollections.ISHHashArrayList
            For Each o As ISHGBase In doc.GraphObjects
                Dim outline = If(TypeOf o Is ISHGPolyLine, doc.TransformPoints(DirectCast(o, ISHGPolyLine).Points), If(TypeOf o Is ISHGIcon, DirectCast(o, ISHGIcon).ExtendsScreen, Nothing))
                If outline Is Nothing Then Continue For
                Using path As New Drawing2D.GraphicsPath
                    path.AddPolygon(outline)
                    If path.IsVisible(e.Location) Then selected.Add(If(o.RKVId <> "", o.RKVId, o.Name), o)
                End Using
            Next
            For Each plugIn In m_Manager.PlugIns.Values.Distinct().ToList()
                plugIn.SelectedGraphElementsChanged(selected)
            Next
        End Sub

        ''' <summary>Where the session is kept between starts; replayed when the window is shown.</summary>
        Public Property SessionFile As String

        Protected Overrides Sub OnShown(e As EventArgs)
            MyBase.OnShown(e)
            If SessionFile IsNot Nothing Then SessionService.Replay(SessionFile)
        End Sub

        Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
            If SessionFile IsNot Nothing Then SessionService.Save(SessionFile)
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>Shows a plug-in in a tab titled with its PlugInInfo name.</summary>
        Public Sub AddPlugIn(plugIn As AbstractPlugInUC)
            Dim info = DirectCast(Attribute.GetCustomAttribute(plugIn.GetType(), GetType(PlugInInfoAttribute)), PlugInInfoAttribute)
            Dim page As New TabPage(If(info?.Name, plugIn.GetType().Name)) With {.AutoScroll = True}
            plugIn.Dock = DockStyle.Fill
            page.Controls.Add(plugIn)
            PlugInTabs.TabPages.Add(page)
        End Sub

        Public Sub OpenDrawing(file As String)
            m_Manager.DocumentOpened(XMLStructure.XMLDocument.XMLDoc.Load(file))
            ' The data collector has gathered the new drawing's values: the plug-ins are told once the window runs.
            If IsHandleCreated Then
                For Each plugIn In m_Manager.PlugIns.Values.Distinct().ToList()
                    plugIn.CollectedDataChanged(Me)
                Next
            End If
            Text = "TORTERIO - " & IO.Path.GetFileName(file)
        End Sub

        Private Sub OnOpen(sender As Object, e As EventArgs)
            Using ofd As New OpenFileDialog With {.Filter = "Zeichnungen|*.drawing|Alle Dateien|*.*"}
                If ofd.ShowDialog(Me) = DialogResult.OK Then OpenDrawing(ofd.FileName)
            End Using
        End Sub

        ''' <summary>
        ''' Prints the drawing onto a white page (A4 at 100 dpi, 50 margin): the objects, then both overlay
        ''' passes with IsPrinting set. The page is drawn into a bitmap, as no printer is needed for a preview.
        ''' </summary>
        Public Function PrintPage() As Bitmap
            Dim page As New Bitmap(827, 1169)
            Dim doc = XMLStructure.XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
            Using g = Graphics.FromImage(page)
                g.Clear(Color.White)
                doc.IsPrinting = True
                doc.Marginbounds = New Rectangle(50, 50, page.Width - 100, page.Height - 100)
                Try
                    doc.Draw(g, doc.Marginbounds, ISHGDocument.OverlayDrawModeEnum.PreparingData, ISHGDocument.OverlayDrawModeEnum.Drawing)
                Finally
                    doc.IsPrinting = False
                End Try
            End Using
            Return page
        End Function

        Private Sub PrintPreview()
            Using dlg As New Form With {.Text = "Druckvorschau", .Size = New Size(700, 900), .AutoScroll = True}
                dlg.Controls.Add(New PictureBox With {.Image = PrintPage(), .SizeMode = PictureBoxSizeMode.AutoSize})
                dlg.ShowDialog(Me)
            End Using
            View.Invalidate()
        End Sub
    End Class
End Namespace
