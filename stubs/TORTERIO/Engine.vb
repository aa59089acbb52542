' Stand-in for the host program's 2D engine: points, graph objects, the drawing document with its
' screen transform and overlays. It draws plain outlines; the real renderer is not rebuilt.
Imports System.Drawing.Drawing2D
Imports TORTERIO.TORTERIOCollections
Imports TORTERIO.TORTERIOGeometrics
Imports TORTERIO.TORTERIO2DEngine.TORTERIOGraphObjects

Namespace TORTERIO.TORTERIOGeometrics
    <Serializable()>
    Public Class TORTERIOPoint
        Public Property X As Double
        Public Property Y As Double
        Public Property Rotation As Double
        Public Sub New()
        End Sub
        Public Sub New(x As Double, y As Double)
            Me.X = x
            Me.Y = y
        End Sub
        Public Shared Function FromPointF(p As PointF) As TORTERIOPoint
            Return New TORTERIOPoint(p.X, p.Y)
        End Function
        Public Function ToPointF() As PointF
            Return New PointF(CSng(X), CSng(Y))
        End Function
    End Class
End Namespace

Namespace TORTERIO.TORTERIOCollections
    ''' <summary>Objects kept in insertion order and found by key; enumerates the objects.</summary>
    Public Class ISHHashArrayList
        Implements IEnumerable
        Private ReadOnly m_Keys As New Dictionary(Of String, Object)
        Private ReadOnly m_List As New ArrayList

        Public Sub Add(key As String, value As Object)
            m_Keys.Add(key, value)
            m_List.Add(value)
        End Sub
        Public Function ContainsKey(key As String) As Boolean
            Return m_Keys.ContainsKey(key)
        End Function
        Default Public ReadOnly Property Item(key As String) As Object
            Get
                Return m_Keys(key)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return m_List.Count
            End Get
        End Property
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_List.GetEnumerator()
        End Function
    End Class

    Public Class TORTERIONameValueCollection
        Inherits Specialized.NameValueCollection
    End Class
End Namespace

Namespace TORTERIO.TORTERIO2DEngine

    Public Enum GraphObjectType
        ggtPoint
        ggtPolyLine
        ggtIcon
        ggtSymbol
        ggtGroupInstance
    End Enum

    Public Class EngineMouseEventArgs
        Inherits EventArgs
        Public Enum MouseAction
            MouseDown
            MouseWheel
        End Enum
        Public Property Action As MouseAction
        Public Property X As Single
        Public Property Y As Single
    End Class

    Namespace Math
        Public Class Math
            Public Shared Function DegreeToRad(degree As Double) As Double
                Return degree * System.Math.PI / 180
            End Function
            ''' <summary>Turns p around center by angle (radians).</summary>
            Public Shared Function RotateVector(center As TORTERIOPoint, p As TORTERIOPoint, angle As Double) As TORTERIOPoint
                Dim dx = p.X - center.X, dy = p.Y - center.Y
                Return New TORTERIOPoint(center.X + dx * System.Math.Cos(angle) - dy * System.Math.Sin(angle), center.Y + dx * System.Math.Sin(angle) + dy * System.Math.Cos(angle))
            End Function
        End Class
    End Namespace

    Namespace TORTERIOGraphObjects
        ''' <summary>A drawing object; its own point is its position.</summary>
        Public Class ISHGBase
            Inherits TORTERIOPoint
            Public Property RKVId As String = ""
            Public Property Name As String = ""
            Public Property GewerkID As Integer
            Public Property Document As TORTERIODocuments.ISHGDocument
            Public Overridable ReadOnly Property GraphObjectType As GraphObjectType
                Get
                    Return GraphObjectType.ggtPoint
                End Get
            End Property
        End Class

        Public Class ISHGPoint
            Inherits ISHGBase
        End Class

        Public Class ISHGPolyLine
            Inherits ISHGBase
            Public Property Points As TORTERIOPoint()
            Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
                Get
                    Return GraphObjectType.ggtPolyLine
                End Get
            End Property
            ''' <summary>Area of the closed outline (shoelace formula).</summary>
            Public ReadOnly Property Area As Double
                Get
                    Dim sum As Double = 0
                    For i = 0 To Points.Length - 1
                        Dim a = Points(i), b = Points((i + 1) Mod Points.Length)
                        sum += a.X * b.Y - b.X * a.Y
                    Next
                    Return System.Math.Abs(sum) / 2
                End Get
            End Property
        End Class

        ''' <summary>A symbol of Width x Height drawing units centred on its position.</summary>
        Public Class ISHGIcon
            Inherits ISHGBase
            Public Property Width As Double = 1
            Public Property Height As Double = 1
            Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
                Get
                    Return GraphObjectType.ggtIcon
                End Get
            End Property
            ''' <summary>Screen corners: bottom left, bottom right, top right, top left.</summary>
            Public ReadOnly Property ExtendsScreen As PointF()
                Get
                    Return Document.TransformPoints({New TORTERIOPoint(X - Width / 2, Y - Height / 2), New TORTERIOPoint(X + Width / 2, Y - Height / 2), New TORTERIOPoint(X + Width / 2, Y + Height / 2), New TORTERIOPoint(X - Width / 2, Y + Height / 2)})
                End Get
            End Property
        End Class

        Public Class ISHGScriptIcon
            Inherits ISHGIcon
            Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
                Get
                    Return GraphObjectType.ggtSymbol
                End Get
            End Property
        End Class

        Public Class ISHGGroupInstance
            Inherits ISHGIcon
            Public Overrides ReadOnly Property GraphObjectType As GraphObjectType
                Get
                    Return GraphObjectType.ggtGroupInstance
                End Get
            End Property
            Public Overloads Shared Function ExtendsScreen(gi As ISHGGroupInstance) As PointF()
                Return DirectCast(gi, ISHGIcon).ExtendsScreen
            End Function
        End Class
    End Namespace

    Namespace TORTERIODocuments
        Public Class ExternalDrawObjectsEventArgs
            Inherits EventArgs
            Public Sub New(g As Graphics, mode As ISHGDocument.OverlayDrawModeEnum)
                Graphics = g
                OverlayDrawMode = mode
            End Sub
            Public ReadOnly Property Graphics As Graphics
            Public ReadOnly Property OverlayDrawMode As ISHGDocument.OverlayDrawModeEnum
        End Class

        ''' <summary>
        ''' The drawing: its objects in drawing units (y up), the transform onto the area it is drawn
        ''' in (y down), and the overlays that plug-ins register.
        ''' </summary>
        Public Class ISHGDocument
            Public Enum OverlayDrawModeEnum
                PreparingData
                Drawing
            End Enum
            Public Delegate Sub ExternalDrawObjects(sender As Object, e As ExternalDrawObjectsEventArgs)
            Public Delegate Sub MouseActionHandler(sender As Object, e As EngineMouseEventArgs)

            Public ReadOnly Property GraphObjects As New ISHHashArrayList
            Public Property IsPrinting As Boolean
            Public Property Rotation As Double
            Public Property RotationNullPoint As New TORTERIOPoint
            Public Property Marginbounds As Rectangle
            Private m_Bounds As Rectangle = New Rectangle(0, 0, 800, 600)
            Private m_Scale As Double = 1, m_MinX As Double, m_MinY As Double
            Private ReadOnly m_Overlays As New Dictionary(Of String, KeyValuePair(Of Integer, ExternalDrawObjects))
            Private ReadOnly m_MouseHandlers As New Dictionary(Of String, MouseActionHandler)

            Public Sub Add(obj As ISHGBase, key As String)
                obj.Document = Me
                GraphObjects.Add(key, obj)
            End Sub

            ''' <summary>Fits the drawing's extent (plus 5%) into bounds.</summary>
            Public Sub SetBounds(bounds As Rectangle)
                m_Bounds = bounds
                Dim pts = GraphObjects.Cast(Of ISHGBase).SelectMany(Function(o) If(TypeOf o Is ISHGPolyLine, DirectCast(o, ISHGPolyLine).Points, {o})).ToList()
                If pts.Count = 0 Then Return
                Dim minX = pts.Min(Function(p) p.X), maxX = pts.Max(Function(p) p.X), minY = pts.Min(Function(p) p.Y), maxY = pts.Max(Function(p) p.Y)
                Dim w = System.Math.Max(maxX - minX, 1) * 1.1, h = System.Math.Max(maxY - minY, 1) * 1.1
                m_Scale = System.Math.Min(bounds.Width / w, bounds.Height / h)
                m_MinX = (minX + maxX) / 2 - bounds.Width / m_Scale / 2
                m_MinY = (minY + maxY) / 2 - bounds.Height / m_Scale / 2
            End Sub

            Public Function TransformPoint(p As TORTERIOPoint) As PointF
                Return New PointF(CSng(m_Bounds.Left + (p.X - m_MinX) * m_Scale), CSng(m_Bounds.Bottom - (p.Y - m_MinY) * m_Scale))
            End Function
            Public Function TransformPoints(points As TORTERIOPoint()) As PointF()
                Return points.Select(Function(p) TransformPoint(p)).ToArray()
            End Function
            Public Function TransformPointCAD(p As PointF) As TORTERIOPoint
                Return New TORTERIOPoint(m_MinX + (p.X - m_Bounds.Left) / m_Scale, m_MinY + (m_Bounds.Bottom - p.Y) / m_Scale)
            End Function
            ''' <summary>Lower left and upper right corner of the visible area in drawing units.</summary>
            Public Function GetViewPortCad() As TORTERIOPoint()
                Return {TransformPointCAD(New PointF(m_Bounds.Left, m_Bounds.Bottom)), TransformPointCAD(New PointF(m_Bounds.Right, m_Bounds.Top))}
            End Function
            ''' <summary>The visible area mapped from drawing units (y up): Top is the lower edge on screen, Bottom the upper.</summary>
            Public ReadOnly Property ViewPortScreen As RectangleF
                Get
                    Return New RectangleF(m_Bounds.Left, m_Bounds.Bottom, m_Bounds.Width, -m_Bounds.Height)
                End Get
            End Property
            Public ReadOnly Property PrintRectWidth As Double
                Get
                    Return m_Bounds.Width / m_Scale
                End Get
            End Property
            Public ReadOnly Property PrintRectHeight As Double
                Get
                    Return m_Bounds.Height / m_Scale
                End Get
            End Property
            ''' <summary>Turns p around center by angle (degrees).</summary>
            Public Function RotatePoint(center As TORTERIOPoint, p As TORTERIOPoint, angle As Double) As TORTERIOPoint
                Return TORTERIO2DEngine.Math.Math.RotateVector(center, p, TORTERIO2DEngine.Math.Math.DegreeToRad(angle))
            End Function

            ''' <summary>Registers an overlay under name, drawn by rising order; Nothing removes it.</summary>
            Public Sub SetExternalDrawObjectsDelegate(name As String, handler As ExternalDrawObjects, order As Integer)
                If handler Is Nothing Then
                    m_Overlays.Remove(name)
                Else
                    m_Overlays(name) = New KeyValuePair(Of Integer, ExternalDrawObjects)(order, handler)
                End If
            End Sub
            Public ReadOnly Property OverlayNames As List(Of String)
                Get
                    Return m_Overlays.OrderBy(Function(kv) kv.Value.Key).Select(Function(kv) kv.Key).ToList()
                End Get
            End Property

            Public Sub AddEventHandler(name As String, handler As MouseActionHandler)
                m_MouseHandlers(name) = handler
            End Sub
            Public Sub RemoveEventHandler(name As String)
                m_MouseHandlers.Remove(name)
            End Sub
            Public Sub RaiseMouseAction(action As EngineMouseEventArgs.MouseAction, x As Single, y As Single)
                For Each h In m_MouseHandlers.Values.ToList()
                    h(Me, New EngineMouseEventArgs With {.Action = action, .X = x, .Y = y})
                Next
            End Sub

            ''' <summary>Draws each overlay in order for the PreparingData pass, then the objects into bounds, then the overlays for
            ''' the Drawing pass; an overlay's exception is logged.</summary>
            Public Sub Draw(g As Graphics, bounds As Rectangle, ParamArray passes As OverlayDrawModeEnum())
                SetBounds(bounds)
                g.SmoothingMode = SmoothingMode.AntiAlias
                DrawOverlays(g, passes.Where(Function(p) p = OverlayDrawModeEnum.PreparingData))
                For Each o As ISHGBase In GraphObjects
                    If TypeOf o Is ISHGPolyLine Then
                        g.DrawPolygon(Pens.Black, TransformPoints(DirectCast(o, ISHGPolyLine).Points))
                    ElseIf TypeOf o Is ISHGIcon Then
                        Dim c = DirectCast(o, ISHGIcon).ExtendsScreen
                        g.DrawPolygon(Pens.DarkBlue, c)
                    Else
                        Dim p = TransformPoint(o)
                        g.DrawEllipse(Pens.Black, p.X - 2, p.Y - 2, 4, 4)
                    End If
                    Dim center = If(TypeOf o Is ISHGPolyLine, New TORTERIOPoint(DirectCast(o, ISHGPolyLine).Points.Average(Function(p) p.X), DirectCast(o, ISHGPolyLine).Points.Average(Function(p) p.Y)), o)
                    Dim pos = TransformPoint(center)
                    g.DrawString(o.Name, SystemFonts.DefaultFont, Brushes.Black, pos.X - 20, pos.Y + 4)
                Next
                DrawOverlays(g, passes.Where(Function(p) p = OverlayDrawModeEnum.Drawing))
            End Sub
            Private Sub DrawOverlays(g As Graphics, passes As IEnumerable(Of OverlayDrawModeEnum))
                For Each name In OverlayNames
                    For Each pass In passes
                        Try
                            m_Overlays(name).Value.Invoke(Me, New ExternalDrawObjectsEventArgs(g, pass))
                        Catch ex As Exception
                            LogHandler.LogError(GetType(ISHGDocument), "Overlay " & name & " failed.", ex)
                        End Try
                    Next
                Next
            End Sub
        End Class
    End Namespace
End Namespace
