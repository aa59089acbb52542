' Draws a color legend over the current document view or print preview and holds the layout
' settings it uses. DrawLegend is the entry point: it keeps the enabled rows of the used colors
' and filters them by the selected categories and properties into a sorted DataView. It maps
' property names to display names and then hands off to one of two renderers. DoDrawHTML builds an
' HTML table, renders it through the HTML renderer into a cached metafile and places it, with
' swatch images produced by GetHatchImage from the table's img sources. The GDI+ path sizes the
' legend with MeasureLegend and draws boxes and text directly. Both paths read bounds, transforms
' and rotation from the current document's GraphDoc and draw with the graphics transform reset.
Imports System.Drawing.Font
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.IO
Imports System.Windows.Forms
Imports TORTERIO.XMLStructure
Imports TORTERIO.TORTERIO2DEngine.TORTERIODocuments
Imports TORTERIO.TORTERIOGeometrics
''' <summary>
''' Only the two cache fields are NonSerialized, so a deserialized legend has no cached HTML or
''' metafile and rebuilds them on its first HTML draw.
''' </summary>
<Serializable()> Public Class Legend
    Public Property Width As Int32
    Public Property Height As Int32
    Public Property Padding As Int32
    Public Property MarginLeft As Single
    Public Property MarginTop As Single
    ''' <summary>
    ''' In the vertical HTML layout, values below 2 give one swatch/value pair per table row; 2 or
    ''' more place that many pairs side by side in each row.
    ''' </summary>
    Public Property ColumnValueCount As Int32
    Public Property Font As System.Drawing.Font
    ''' <summary>
    ''' Holds a ContentAlignment value or -1. TopLeft, TopRight, BottomLeft and BottomRight place
    ''' the legend at a corner, -1 places it at PositionPoint, and the default 1 equals TopLeft.
    ''' </summary>
    Public Property Position As Int32 'Integer,um das Constructorüberladung durchzuführen
    ''' <summary>
    ''' "V" stacks groups vertically and "H" lays them out as columns. In the HTML renderer any
    ''' other value yields an empty table, while the GDI+ path treats every value but "H" as
    ''' vertical.
    ''' </summary>
    Public Property LegendDir As String
    ''' <summary>
    ''' Given in document coordinates and only used when Position is -1, after mapping through the
    ''' current GraphDoc's TransformPoint.
    ''' </summary>
    Public Property PositionPoint As TORTERIOPoint
    ''' <summary>
    ''' Stored as a packed ARGB integer; the HTML renderer writes only its last six hex digits into
    ''' bgcolor.
    ''' </summary>
    Public Property BackColor As Int32
    Public Property DrawBackground As Boolean
    ''' <summary>
    ''' Only ContentAlignment.TopRight changes the drawing: it right-aligns headers and puts the
    ''' value text before the swatch. Every other value draws left-aligned with the value after the
    ''' swatch.
    ''' </summary>
    Public Property TextAlign As Int32
    ''' <summary>
    ''' When False, DrawLegend draws nothing unless it is called for a print preview.
    ''' </summary>
    Public Property DrawAtViewport As Boolean
    Public Property DrawHeaders As Boolean
    Public Property DrawHTML As Boolean = True
    Public Property DrawCount As Boolean = False

    ''' <summary>
    ''' Skalierung der Legende
    ''' </summary>
    Public Property Scale As Single

    ''' <summary>
    ''' Last generated HTML; DoDrawHTML compares against it so the metafile is rebuilt only when the
    ''' markup changes.
    ''' </summary>
    <NonSerialized()> Dim m_HTML As String = ""
    ''' <summary>
    ''' Recorded rendering of m_HTML, reused for drawing and for the width and height used in corner
    ''' placement.
    ''' </summary>
    <NonSerialized()> Dim m_MetaImage As Metafile
    Public Sub New()
        FillDefaultValues()
    End Sub
    ''' <summary>
    ''' Sets only these six properties and does not call FillDefaultValues. The rest keep their type
    ''' defaults (0, Nothing, False), except DrawHTML True and DrawCount False. The ContentAlignment
    ''' argument is stored as its Int32 value.
    ''' </summary>
    Public Sub New(width As Int32, height As Int32, padding As Int32, font As Font, position As ContentAlignment, ByVal legendDir As String)
        Me.Width = width
        Me.Height = height
        Me.Padding = padding
        Me.Font = font
        Me.Position = position
        Me.LegendDir = legendDir
    End Sub
    ''' <summary>
    ''' Defaults are a 20x10 swatch, padding 3, Arial 7.5 pt, top-left corner, vertical layout, an
    ''' opaque white background, left-aligned text and scale 1. Both the default constructor and
    ''' SetDefaultLegendValues use it, so a reset instance matches a new one.
    ''' </summary>
    Private Sub FillDefaultValues()
        Width = 20
        Height = 10
        Padding = 3
        ColumnValueCount = 0
        Font = New Font("Arial", 7.5, FontStyle.Regular, GraphicsUnit.Point)
        Position = 1
        LegendDir = "V"
        PositionPoint = New TORTERIOPoint(0.0, 0.0)
        BackColor = Color.White.ToArgb()
        DrawBackground = True
        TextAlign = 1
        DrawAtViewport = True
        DrawHeaders = True
        Scale = 1.0!
        MarginLeft = 1.0!
        MarginTop = 1.0!
    End Sub

    Public Shared Function GetDefaultLegend() As Legend
        Return New Legend()
    End Function
    ''' <summary>
    ''' Resets an existing instance in place, so holders of the reference see the defaults.
    ''' </summary>
    Public Shared Sub SetDefaultLegendValues(legend As Legend)
        legend.FillDefaultValues()
    End Sub
    ''' <summary>
    ''' Builds one swatch image from string arguments, each parsed with CInt, except Fullcolors,
    ''' which is compared case-insensitively with "true". The img sources written in DoDrawHTML pass
    ''' the values in this parameter order: hatch, alpha, red, green, blue, height, width,
    ''' full-colors flag.
    ''' </summary>
    Public Shared Function GetHatchImage(Hatch As String, A As String, R As String, G As String, B As String, Height As String, Width As String, Fullcolors As String) As [Image]

        ' The bitmap is one pixel larger than the swatch because DrawRectangle strokes the right
        ' and bottom edges at x = Width and y = Height, which must still fall inside the image.
        Dim tBitmap As Bitmap = New Bitmap(CInt(Width) + 1, CInt(Height) + 1)
        Dim tGraphics As Graphics = Graphics.FromImage(tBitmap)
        Dim SBrush As Brush = New SolidBrush(Color.Transparent)
        ' Hatch -1 or above 100 gives a solid brush; any other value below 100 is cast to a
        ' HatchStyle over a fully transparent background. Exactly 100 keeps the transparent brush.
        ' A "true" Fullcolors forces alpha to 255 whatever A holds.
        If CInt(Hatch) = -1 OrElse CInt(Hatch) > 100 Then
            SBrush = New SolidBrush(Color.FromArgb(If(Fullcolors.ToLower() = "true", 255, CInt(A)), CInt(R), CInt(G), CInt(B)))
        ElseIf CInt(Hatch) < 100 Then
            SBrush = New HatchBrush(CType(CInt(Hatch), HatchStyle), Color.FromArgb(If(Fullcolors.ToLower() = "true", 255, CInt(A)), CInt(R), CInt(G), CInt(B)), Color.FromArgb(0, 255, 255, 255))
        End If
        ' Values below 100 (including -1) are filled and given a black border. Values of 100 and
        ' above only get an outline drawn with a pen made from the brush. For example, Hatch 150
        ' with red yields a red frame around a transparent interior.
        If CInt(Hatch) < 100 Then
            tGraphics.FillRectangle(SBrush, 0, 0, CInt(Width), CInt(Height))
            tGraphics.DrawRectangle(System.Drawing.Pens.Black, 0, 0, CInt(Width), CInt(Height))
        Else
            tGraphics.DrawRectangle(New System.Drawing.Pen(SBrush), 0, 0, CInt(Width), CInt(Height))
        End If
        Return tBitmap
    End Function
    ''' <summary>
    ''' Draws nothing unless usedColors holds rows and either DrawAtViewport or printPreview is set.
    ''' It also needs at least one selected category and one selected property. Color rows are read
    ''' by the columns Enabled, Category, PropertyName, PropertyValue, Hatch, Alpha, Red, Green and
    ''' Blue, and the properties table by Category, PropertyName and PropertyDisplayName.
    ''' </summary>
    Public Sub DrawLegend(ByVal g As Graphics,
                          ByVal usedColors As Dictionary(Of String, DataRow),
                          ByVal colorTable As DataTable,
                          ByVal properties As DataTable,
                          ByVal selectedCategories As Specialized.StringCollection,
                          ByVal selectedProperties As Specialized.StringCollection,
                          ByVal printPreview As Boolean,
                          Optional ByVal FullColors As Boolean = False,
                          Optional ByVal UseHTML As Boolean = True, Optional showCount As Boolean = False)
        If (DrawAtViewport Or printPreview) AndAlso ((Not usedColors Is Nothing) AndAlso (usedColors.Count > 0)) Then
            Dim tBoundsWidth As Double = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.PrintRectWidth
            Dim tBoundsHeight As Double = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.PrintRectHeight

            Dim tPRECTPointsCAD() As TORTERIOPoint = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.GetViewPortCad()
            Dim tPRECT = New System.Drawing.Rectangle(
                CInt((tPRECTPointsCAD(1).X + tPRECTPointsCAD(0).X) / 2 - (tBoundsWidth / 2)),
                CInt((tPRECTPointsCAD(1).Y + tPRECTPointsCAD(0).Y) / 2 - (tBoundsHeight / 2)),
                CInt(tBoundsWidth),
                CInt(tBoundsHeight))

            Dim tPrintBorderEdgeTopLeft As New Drawing.PointF(0, 0)
            Dim tPrintBorderEdgeBottomRight As New Drawing.PointF(0, 0)

            ' These two edges are what the corner placements inset from. A preview uses the page
            ' margin bounds; on screen the viewport rectangle is used, with the top-left edge
            ' taking the viewport's Bottom as Y and the bottom-right edge taking its Top.
            If printPreview = True Then
                tPrintBorderEdgeTopLeft.X = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.Marginbounds.Left
                tPrintBorderEdgeTopLeft.Y = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.Marginbounds.Top
                tPrintBorderEdgeBottomRight.X = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.Marginbounds.Right
                tPrintBorderEdgeBottomRight.Y = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.Marginbounds.Bottom
            Else
                tPrintBorderEdgeTopLeft.X = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.ViewPortScreen.Left
                tPrintBorderEdgeTopLeft.Y = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.ViewPortScreen.Bottom
                tPrintBorderEdgeBottomRight.X = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.ViewPortScreen.Right
                tPrintBorderEdgeBottomRight.Y = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc.ViewPortScreen.Top
            End If

            Dim x As Int32
            Dim y As Int32

            ' The transform is copied and reset so the legend is laid out in device coordinates
            ' independent of the view's zoom and pan; the copy is put back after both renderers
            ' have run.
            Dim tMatrix As Matrix = g.Transform.Clone()
            g.ResetTransform()

            Dim dt As DataTable
            ' Clone copies only the schema. Each row of usedColors is then added by its item
            ' values, with a DBNull Enabled counting as enabled and only an explicit False
            ' dropped.
            dt = colorTable.Clone
            For Each r As DataRow In usedColors.Values
                If IsDBNull(r.Item("Enabled")) OrElse r.Item("Enabled") = True Then
                    dt.Rows.Add(r.ItemArray)
                End If
            Next

            ' Builds an OR filter with single quotes doubled as DataView expressions require.
            ' Trimming three characters removes the trailing "OR " and leaves one space; for
            ' example, the selection O'Neil gives "Category='O''Neil' ".
            Dim selC As String = ""
            For Each s As String In selectedCategories
                selC += "Category='" & Replace(s, "'", "''") & "' OR "
            Next
            If selC <> String.Empty Then
                selC = selC.Substring(0, selC.Length - 3)
            End If

            Dim selP As String = ""
            For Each s As String In selectedProperties
                selP += "PropertyName='" & Replace(s, "'", "''") & "' OR "
            Next
            If selP <> String.Empty Then
                selP = selP.Substring(0, selP.Length - 3)
            End If

            ' Both filters must be non-empty; with either selection empty nothing is drawn, but
            ' the saved transform is still restored.
            If selP <> String.Empty AndAlso selC <> String.Empty Then

                Dim usedColorsView As DataView
                ' Sorting by Category, PropertyName, PropertyValue keeps each header group
                ' contiguous. Both renderers detect a new header by comparing with the previous
                ' row, so they rely on this order.
                usedColorsView = New DataView(dt, "(" & selC & ") AND (" & selP & ")", "Category,PropertyName,PropertyValue", DataViewRowState.CurrentRows)

                'PropertyDisplayName aus PropertyDefinition lesen
                Dim propView As DataView
                ' Uses the same category and property filter as the color view, so only properties
                ' that appear in the legend are looked up.
                propView = New DataView(properties, "(" & selC & ") AND (" & selP & ")", "Category,PropertyName", DataViewRowState.CurrentRows)

                Dim tHeader = String.Empty
                Dim tOffsetY = 0
                Dim tx As Int32
                Dim tColumnWidths As New List(Of Int32)
                Dim tColumnNumber = 0

                ' Keyed by PropertyName alone: for each name, the first row with that name in the
                ' whole properties table supplies the display name, whatever its category. Names
                ' without a row keep their raw PropertyName in headers.
                Dim tPropDisplayName As New Dictionary(Of String, String)
                For Each tRowView As DataRowView In propView
                    Dim r As DataRow = tRowView.Row
                    If Not tPropDisplayName.ContainsKey(r.Item("PropertyName")) Then
                        Dim tView As New DataView(properties, "PropertyName='" & Replace(r.Item("PropertyName").ToString(), "'", "''") & "'", "", DataViewRowState.CurrentRows)
                        If tView.Count > 0 Then
                            tPropDisplayName.Add(r.Item("PropertyName"), tView.Item(0).Item("PropertyDisplayName"))
                        End If
                    End If
                Next

                ' x and y go by reference, so DoDrawHTML writes the chosen placement back into
                ' them.
                If UseHTML Then
                    '--------------------------------------
                    'HTML ---------------------------------
                    '--------------------------------------
                    DoDrawHTML(g,
                                usedColors,
                                colorTable,
                                 FullColors,
                                 showCount,
                                 tPrintBorderEdgeTopLeft,
                                 tPrintBorderEdgeBottomRight,
                                 usedColorsView,
                                 x,
                                 y,
                                 tPropDisplayName)

                Else
                    '--------------------------------------
                    'GDI+ FALLBACK-ad-hoc ------------------------------
                    '--------------------------------------

                    'Groesse ermitteln
                    Dim tSize As Size = MeasureLegend(g, tPropDisplayName, tColumnWidths, usedColorsView)

                    ' Corners are inset by 10 plus the margins; Position -1 uses PositionPoint.
                    ' Any other value leaves x and y at 0.
                    Select Case Me.Position
                        Case ContentAlignment.TopLeft
                            x = CInt(10 + tPrintBorderEdgeTopLeft.X)
                            y = CInt(10 + tPrintBorderEdgeTopLeft.Y)
                            x += Me.MarginLeft
                            y += Me.MarginTop
                        Case ContentAlignment.TopRight
                            ' Right-side corners subtract the measured width so the legend's right
                            ' edge sits 10 plus MarginLeft inside the border. For example, a
                            ' border at 800 and a width of 135 give x = -10 + 800 - 135 = 655,
                            ' then 654 with MarginLeft 1.
                            x = CInt(-10 + tPrintBorderEdgeBottomRight.X - tSize.Width)
                            y = CInt(10 + tPrintBorderEdgeTopLeft.Y)
                            x -= Me.MarginLeft
                            y += Me.MarginTop
                        Case ContentAlignment.BottomLeft
                            x = CInt(10 + tPrintBorderEdgeTopLeft.X)
                            y = CInt(-10 + tPrintBorderEdgeBottomRight.Y - tSize.Height)
                            x += Me.MarginLeft
                            y -= Me.MarginTop

                        Case ContentAlignment.BottomRight
                            x = CInt(-10 + tPrintBorderEdgeBottomRight.X - tSize.Width)
                            y = CInt(-10 + tPrintBorderEdgeBottomRight.Y - tSize.Height)
                            x -= Me.MarginLeft
                            y -= Me.MarginTop
                        ' PositionPoint is mapped to the view with TransformPoint. When the
                        ' document is rotated, the point is rotated back by -Rotation about
                        ' RotationNullPoint before use.
                        Case -1
                            Dim tDocument = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
                            Dim tPosition = tDocument.TransformPoint(PositionPoint)
                            If tDocument.Rotation <> 0 Then
                                tPosition = tDocument.RotatePoint(tDocument.RotationNullPoint, TORTERIOPoint.FromPointF(tPosition), -tDocument.Rotation).ToPointF()
                            End If
                            x = CInt(tPosition.X)
                            y = CInt(tPosition.Y)
                    End Select

                    'Background zeichnen
                    If Me.DrawBackground Then
                        ' The background is taller than the measured height by two swatch heights
                        ' plus one padding.
                        g.FillRectangle(New SolidBrush(Color.FromArgb(Me.BackColor)), x, y, tSize.Width, tSize.Height + (Me.Height * 2) + Me.Padding)
                    End If

                    ' Without headers the values stay in the first column; right alignment needs its edge.
                    tx = x + tColumnWidths.Max()
                    'Legende zeichnen
                    For Each tRowView As DataRowView In usedColorsView
                        Dim r As DataRow = tRowView.Row
                        Dim tCurrentHeader As String = r.Item("Category") & " - " & r.Item("PropertyName")
                        If tPropDisplayName.ContainsKey(r.Item("PropertyName")) Then tCurrentHeader = r.Item("Category") & " - " & tPropDisplayName(r.Item("PropertyName"))
                        ' A header is drawn only when the sorted view reaches a new group. In "H"
                        ' mode each group also starts a new column: the row offset resets and x
                        ' moves right by the previous column's width plus 15. Because
                        ' MeasureLegend's first width is 0, the first column starts 15 right of x;
                        ' with widths [0, 50, 40], the second starts another 65 further.
                        If DrawHeaders AndAlso tCurrentHeader <> tHeader Then
                            If LegendDir = "H" Then
                                tOffsetY = 0
                                x += tColumnWidths(tColumnNumber) + 15
                                tColumnNumber += 1
                            End If

                            'TextAlign 
                            If tColumnWidths.Count > tColumnNumber Then
                                tx = x + tColumnWidths(tColumnNumber)
                            Else
                                tx = x + tColumnWidths(tColumnWidths.Count - 1)
                            End If

                            ' Right alignment ends the bold header at tx, measured with the same
                            ' bold font it is drawn with.
                            If Me.TextAlign = ContentAlignment.TopRight Then
                                Dim tWidth As Int32 = MeasureString(g, tCurrentHeader, True).Width
                                g.DrawString(tCurrentHeader, New Drawing.Font(Me.Font, FontStyle.Bold), Drawing.Brushes.Black, tx - tWidth, y + tOffsetY)
                            Else
                                g.DrawString(tCurrentHeader, New Drawing.Font(Me.Font, FontStyle.Bold), Drawing.Brushes.Black, x, y + tOffsetY)
                            End If
                            ' A header takes 20 plus Padding vertically before its first entry.
                            tOffsetY += 20 + Me.Padding
                            tHeader = tCurrentHeader
                        End If

                        ' FullColors forces an opaque swatch regardless of the row's Alpha.
                        Dim tColor = Color.FromArgb(If(FullColors, 255, r.Item("Alpha")), r.Item("Red"), r.Item("Green"), r.Item("Blue"))
                        Dim SBrush As Brush = New SolidBrush(Color.Transparent)

                        ' Uses the same hatch rules as GetHatchImage: solid for -1 or above 100, a
                        ' hatch pattern below 100, and an outline only from 100 up.
                        If r.Item("Hatch") = -1 OrElse r.Item("Hatch") > 100 Then
                            SBrush = New SolidBrush(tColor)
                        ElseIf r.Item("Hatch") < 100 Then
                            SBrush = New HatchBrush(CType(r.Item("Hatch"), HatchStyle), tColor, Color.FromArgb(0, 255, 255, 255))
                        End If

                        ' Right alignment puts the swatch's right edge at tx and ends the value
                        ' text Padding pixels to the left of the swatch.
                        If Me.TextAlign = ContentAlignment.TopRight Then
                            If r.Item("Hatch") < 100 Then
                                g.FillRectangle(SBrush, tx - Me.Width, y + tOffsetY, Me.Width, Me.Height)
                                g.DrawRectangle(Pens.Black, tx - Me.Width, y + tOffsetY, Me.Width, Me.Height)
                            Else
                                g.DrawRectangle(New System.Drawing.Pen(SBrush), tx - Me.Width, y + tOffsetY, Me.Width, Me.Height)
                            End If

                            Dim tWidth As Int32 = MeasureString(g, r.Item("PropertyValue")).Width
                            g.DrawString(r.Item("PropertyValue"), Me.Font, Brushes.Black, tx - Me.Width - Me.Padding - tWidth, y + tOffsetY)
                        Else
                            If r.Item("Hatch") < 100 Then
                                g.FillRectangle(SBrush, x, y + tOffsetY, Me.Width, Me.Height)
                                g.DrawRectangle(Pens.Black, x, y + tOffsetY, Me.Width, Me.Height)
                            Else
                                g.DrawRectangle(New System.Drawing.Pen(SBrush), x, y + tOffsetY, Me.Width, Me.Height)
                            End If

                            g.DrawString(r.Item("PropertyValue"), Me.Font, Brushes.Black, x + Me.Width + Me.Padding, y + tOffsetY)
                        End If

                        ' Each entry advances by the swatch height plus Padding, matching the step
                        ' MeasureLegend adds per entry.
                        tOffsetY += Me.Height + Me.Padding
                    Next
                End If
            End If

            ' Restores the view's transform saved before drawing, so later drawing on g keeps the
            ' document's zoom and pan.
            g.Transform = tMatrix
        End If
    End Sub

    ''' <summary>
    ''' Builds an HTML table string for the legend, re-renders it into m_MetaImage only if it
    ''' differs from the last one, and then places and draws the metafile. The view dv must be
    ''' sorted by group, as DrawLegend's is. sx and sy return the drawn position to the caller.
    ''' </summary>
    Private Sub DoDrawHTML(g As Graphics,
                           usedColors As Dictionary(Of String, DataRow),
                           colorTable As DataTable,
                           FullColors As Boolean,
                           showCount As Boolean,
                           tPrintBorderEdgeTopLeft As System.Drawing.PointF,
                           tPrintBorderEdgeBottomRight As System.Drawing.PointF,
                           dv As DataView,
                           ByRef sx As Integer,
                           ByRef sy As Integer,
                           tPropDisplayName As Dictionary(Of String, String))

        'AREAS HINZUFÜGEN
        '----------------

        If Not TORTERIO.HTML.HtmlRenderer.References.Contains(Reflection.Assembly.GetExecutingAssembly()) Then
            ' The img sources below name GarlaRen.Legend.GetHatchImage. This assembly is added to
            ' the renderer's References only once.
            TORTERIO.HTML.HtmlRenderer.References.Add(Reflection.Assembly.GetExecutingAssembly())
        End If

        'HTML ERSTELLEN
        '--------------

        'Erforderliche formatierbare Spaltennamen extrahieren
        Dim tsumColNames As New List(Of String)
        ' Columns named like "SUM;*" become per-entry sum cells. Their caption is the third ';'
        ' segment, so "SUM;a;b" is shown as "b", and each such name needs at least three segments.
        For Each tDataCol As DataColumn In colorTable.Columns
            If tDataCol.ColumnName Like "SUM;*" Then
                If Not tsumColNames.Contains(tDataCol.ColumnName) Then tsumColNames.Add(tDataCol.ColumnName)
            End If
        Next

        ' Count columns are collected only when showCount is set; otherwise the list stays empty
        ' and adds no cells or colspan.
        Dim tcountColNames As New List(Of String)
        If showCount Then
            For Each tDataCol As DataColumn In colorTable.Columns
                If tDataCol.ColumnName Like "COUNT;*" Then
                    If Not tcountColNames.Contains(tDataCol.ColumnName) Then tcountColNames.Add(tDataCol.ColumnName)
                End If
            Next
        End If

        'Bei Skalierung kann das bis zu 2-fache erreicht werden.
        Dim tScaleNumber As Single = 1.0!
        ' Spacer rows before each header use this value as their font size in points, so they grow
        ' with the scale.
        Dim tMaxScaleNumber As Single = 2.0!

        'Schriftart und Groessen wie in Legende vorgegeben
        Dim tFontArial As System.Drawing.Font = Me.Font
        Dim tPaddingFont As Integer = Me.Padding
        Dim tWidth As Integer = Me.Width
        Dim tHeight As Integer = Me.Height

        ' Sizes grow with the square root of Scale. Scale 4 gives factor 2, so Arial 7.5 pt
        ' becomes 15 pt, a 20x10 swatch becomes 40x20, and the header spacer grows to 4 pt; Scale
        ' 0.25 gives factor 0.5 and leaves the spacer at 2 pt.
        If Me.Scale <> 1.0! Then
            tScaleNumber = Math.Sqrt(CType(Me.Scale, Double))

            tMaxScaleNumber = Math.Max(tMaxScaleNumber, tMaxScaleNumber * tScaleNumber)

            tFontArial = New System.Drawing.Font(Me.Font.Name, (Me.Font.Size * tScaleNumber), FontStyle.Regular, GraphicsUnit.Point)
            tPaddingFont = CType(tPaddingFont * tScaleNumber, Integer)
            tWidth = CType(tWidth * tScaleNumber, Integer)
            tHeight = CType(tHeight * tScaleNumber, Integer)
        End If

        Dim tHtml As String = "<body>" & vbCrLf
        ' Hex of the packed ARGB value keeps only its last six digits; for white, ToArgb is -1,
        ' Hex gives FFFFFFFF and the bgcolor becomes #FFFFFF.
        tHtml += "<table border=""0"" " & If(Me.DrawBackground, "bgcolor=""#" & Right(Hex(Me.BackColor), 6) & """", "") & ">" & vbCrLf

        ' Holds the headers already written. In the horizontal layout it also becomes the ordered
        ' list of columns used to build the value rows.
        Dim printedHeader As New List(Of String)


        'FACTOR Schriftgroesse (Header) in Relation zu Schriftgroesse
        Const tFactorHeader As Double = 1.5
        'VERTIKAL
        If Me.LegendDir = "V" Then
            ' Spalten neu anlegen nach Vorgabe in Legende-Editor
            Dim tColumnCount As Integer = 0
            ' One swatch/value pair per table row; header groups follow the view's sort order.
            If Me.ColumnValueCount < 2 Then
                For Each r As DataRowView In dv
                    Dim currentHeader As String = r.Row.Item("Category") & " - " & r.Row.Item("PropertyName")
                    If tPropDisplayName.ContainsKey(r.Row.Item("PropertyName")) Then currentHeader = r.Row.Item("Category") & " - " & tPropDisplayName(r.Row.Item("PropertyName"))

                    ' Each new group emits a spacer row, then a bold header row spanning the
                    ' swatch and value columns, followed by one summary cell per sum or count
                    ' column.
                    If Me.DrawHeaders AndAlso Not printedHeader.Contains(currentHeader) Then
                        printedHeader.Add(currentHeader)
                        tHtml += "<tr>" & vbCrLf
                        ' Number formatting is culture dependent; replacing commas with points
                        ' keeps CSS sizes like 7.5pt valid where the decimal separator is a comma.
                        tHtml += "<td style=""font:" & tMaxScaleNumber.ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                        tHtml += "</tr>" & vbCrLf

                        tHtml += "<tr><td "
                        If Me.TextAlign = ContentAlignment.TopRight Then
                            tHtml += "align=""right"""
                        End If

                        tHtml += " colspan=""2"" style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                        tHtml += currentHeader & vbCrLf
                        tHtml += "</td>" & vbCrLf

                        'Summenspalten
                        For Each tcolSums As String In tsumColNames
                            With usedColors
                                tHtml += "<td "
                                tHtml += "align=""right"""
                                tHtml += " style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                                Dim tcolNamePropActual = tcolSums.Split(";")(2)
                                If tPropDisplayName.ContainsKey(tcolNamePropActual) Then
                                    tcolNamePropActual = tPropDisplayName.Item(tcolNamePropActual)
                                End If
                                ' The summary sums the column over usedColors entries whose key
                                ' matches the Like pattern Category-PropertyName* and whose
                                ' Enabled is True. For example, matching entries with values 2 and
                                ' 3 under caption b produce "b: 5".
                                tHtml += tcolNamePropActual & ": " & .Keys.Where(Function(key) key Like (r.Row.Item("Category") & "-" & r.Row.Item("PropertyName") & "*") And .Item(key).Item("Enabled") = True).Sum(Function(key) CDbl(.Item(key).Item(tcolSums)))
                                tHtml += vbCrLf & "</td>" & vbCrLf
                            End With
                        Next

                        'Anzahlspalten
                        If showCount Then
                            For Each tcolCounts As String In tcountColNames
                                With usedColors
                                    tHtml += "<td "
                                    tHtml += "align=""right"""
                                    tHtml += " style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                                    Dim tcolNamePropActual = tcolCounts.Split(";")(2)
                                    If tPropDisplayName.ContainsKey(tcolNamePropActual) Then
                                        tcolNamePropActual = tPropDisplayName.Item(tcolNamePropActual)
                                    End If
                                    ' Count summaries are built the same way as the sums, adding
                                    ' up the COUNT column of the matching enabled entries.
                                    tHtml += tcolNamePropActual & " Anzahl: " & .Keys.Where(Function(key) key Like (r.Row.Item("Category") & "-" & r.Row.Item("PropertyName") & "*") And .Item(key).Item("Enabled") = True).Sum(Function(key) CDbl(.Item(key).Item(tcolCounts)))
                                    tHtml += vbCrLf & "</td>" & vbCrLf
                                End With
                            Next
                        End If

                        tHtml += "</tr>" & vbCrLf

                        ' Padding above 1 adds a thin spacer row whose font size is (padding + 1)
                        ' / 1.5; Padding 3 at scale 1 gives about 2.67 pt.
                        If Me.Padding > 1 Then
                            tHtml += "<tr>" & vbCrLf
                            tHtml += "<td style=""font:" & ((tPaddingFont + 1) / tFactorHeader).ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                            tHtml += "</tr>" & vbCrLf
                        End If
                    End If

                    tHtml += "<tr>" & vbCrLf

                    ' Right alignment writes the value cell before the swatch cell; otherwise the
                    ' value follows the swatch (see the check after the image).
                    If Me.TextAlign = ContentAlignment.TopRight Then
                        tHtml += "<td align=""right"" style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf
                        tHtml &= r.Row.Item("PropertyValue") & vbCrLf
                        tHtml += "</td>" & vbCrLf
                    End If

                    ' The swatch cell is the scaled swatch width plus 11 scaled pixels, so 31 px
                    ' at scale 1 for width 20.
                    tHtml += "<td style=""width: " & (tWidth + (11 * tScaleNumber)).ToString.Replace(",", ".") & "px"">" & vbCrLf
                    ' The "method:" source names GetHatchImage with arguments in its parameter
                    ' order. Height comes before width, and the full-colors flag is written as
                    ' True or False, which GetHatchImage compares case-insensitively.
                    tHtml &= "<img src=""method:GarlaRen.Legend.GetHatchImage(" & r.Row.Item("Hatch") & "," & r.Row.Item("Alpha") & "," & r.Row.Item("Red") & "," & r.Row.Item("Green") & "," & r.Row.Item("Blue")
                    tHtml += "," & tHeight.ToString.Replace(",", ".") & "," & tWidth.ToString.Replace(",", ".") & "," & If(FullColors, "True", "False") & ")"" />" & vbCrLf
                    tHtml += "</td>" & vbCrLf

                    If Not Me.TextAlign = ContentAlignment.TopRight Then
                        tHtml += "<td style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf
                        tHtml &= r.Row.Item("PropertyValue") & vbCrLf
                        tHtml += "</td>" & vbCrLf
                    End If

                    'Summenspalten
                    For Each tcolSums As String In tsumColNames
                        tHtml += "<td "
                        tHtml += "align=""right"""
                        tHtml += " style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                        ' Per-entry sum and count cells show the row's own value for that column,
                        ' unlike the group totals in the header row.
                        tHtml &= r.Row.Item(tcolSums)
                        tHtml += vbCrLf & "</td>" & vbCrLf
                    Next

                    'Anzahlspalten
                    If showCount Then
                        For Each tcolCounts As String In tcountColNames
                            tHtml += "<td "
                            tHtml += "align=""right"""
                            tHtml += " style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                            tHtml &= r.Row.Item(tcolCounts)
                            tHtml += vbCrLf & "</td>" & vbCrLf
                        Next
                    End If

                    tHtml += "</tr>" & vbCrLf

                    If Me.Padding > 1 Then
                        tHtml += "<tr>" & vbCrLf
                        tHtml += "<td style=""font:" & ((tPaddingFont + 1) / tFactorHeader).ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                        tHtml += "</tr>" & vbCrLf
                    End If
                Next

                'n Spalten Anlegen
                'r wie viele Zeilen (Kategorie , PropName)
                'Anzahl der Zeilen   roundup( Anzzeilen / columnValueCount)
                'mat ( spalte,zeile)-> Wert oder NUll
            Else
                ' The loop counter is used as a 0-based row index: it is decremented here,
                ' incremented once per rendered cell, and Next adds the 1 back. With 5 rows and
                ' ColumnValueCount 2, table rows start at entries 0, 2 and 4. After entry 4 the
                ' index is 5, Next makes it 6 and the loop ends.
                For r As Integer = 1 To dv.Count
                    r -= 1
                    Dim row As System.Data.DataRow = dv.Item(r).Row
                    ' This layout builds headers from the raw PropertyName. It checks for a new
                    ' header only at the first entry of each table row and emits no sum or count
                    ' cells.
                    Dim currentHeader As String = row.Item("Category") & " - " & row.Item("PropertyName")

                    If Me.DrawHeaders AndAlso Not printedHeader.Contains(currentHeader) Then
                        printedHeader.Add(currentHeader)
                        tHtml += "<tr>" & vbCrLf
                        tHtml += "<td style=""font:" & tMaxScaleNumber.ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                        tHtml += "</tr>" & vbCrLf

                        tHtml += "<tr><td "
                        If Me.TextAlign = ContentAlignment.TopRight Then
                            tHtml += "align=""right"""
                        End If

                        tHtml += " colspan=""2"" style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                        tHtml += currentHeader & vbCrLf
                        tHtml += "</td>" & vbCrLf

                        tHtml += "</tr>" & vbCrLf

                        If Me.Padding > 1 Then
                            tHtml += "<tr>" & vbCrLf
                            tHtml += "<td style=""font:" & ((tPaddingFont + 1) / tFactorHeader).ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                            tHtml += "</tr>" & vbCrLf
                        End If
                    End If

                    tHtml += "<tr>"
                    ' Once the entries run out, the last table row holds fewer pairs than
                    ' ColumnValueCount.
                    For i As Integer = 0 To Me.ColumnValueCount - 1
                        If r < dv.Count Then
                            Dim row2 As System.Data.DataRowView = dv.Item(r)

                            tHtml += "<td style=""width: " & (tWidth + (11 * tScaleNumber)).ToString.Replace(",", ".") & "px"">" & vbCrLf
                            tHtml &= "<img src=""method:GarlaRen.Legend.GetHatchImage(" & row2.Item("Hatch") & "," & row2.Item("Alpha") & "," & row2.Item("Red") & "," & row2.Item("Green") & "," & row2.Item("Blue")
                            tHtml += "," & tHeight.ToString.Replace(",", ".") & "," & tWidth.ToString.Replace(",", ".") & "," & If(FullColors, "True", "False") & ")"" />" & vbCrLf
                            tHtml += "</td>" & vbCrLf

                            tHtml += "<td style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf
                            tHtml &= row2.Item("PropertyValue") & vbCrLf
                            tHtml += "</td>" & vbCrLf

                            r += 1
                        End If
                    Next
                    tHtml += "</tr>"

                    If Me.Padding > 1 Then
                        tHtml += "<tr>" & vbCrLf
                        tHtml += "<td style=""font:" & ((tPaddingFont + 1) / tFactorHeader).ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                        tHtml += "</tr>" & vbCrLf
                    End If
                Next
            End If

            'HORIZONTAL	
        ElseIf (Me.LegendDir = "H") Then
            'header erstellen
            If Me.DrawHeaders Then
                ' Opens the single header row that the first pass over the view fills with one
                ' cell per group.
                tHtml += "<tr>" & vbCrLf
                tHtml += "<td style=""font:" & tMaxScaleNumber.ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                tHtml += "</tr>" & vbCrLf
                tHtml += "<tr>" & vbCrLf
            End If

            ' The first pass emits one header cell per group and records every group in
            ' printedHeader, even without headers, because that list defines the value columns.
            For Each r As DataRowView In dv
                Dim currentHeader As String = r.Row.Item("Category") & " - " & r.Row.Item("PropertyName")
                If tPropDisplayName.ContainsKey(r.Row.Item("PropertyName")) Then currentHeader = r.Row.Item("Category") & " - " & tPropDisplayName(r.Row.Item("PropertyName"))

                ' Groups are tracked by raw Category - PropertyName text, while the visible
                ' caption may use the display name.
                If Me.DrawHeaders AndAlso Not printedHeader.Contains(r.Row.Item("Category") & " - " & r.Row.Item("PropertyName")) Then
                    tHtml += "<td "
                    If Me.TextAlign = ContentAlignment.TopRight Then
                        tHtml += "align=""right"""
                    End If
                    tHtml += " colspan=""2"" style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                    tHtml += currentHeader & vbCrLf
                    tHtml += "</td>" & vbCrLf

                    'Summenspalten
                    For Each tcolSums As String In tsumColNames
                        With usedColors
                            tHtml += "<td "
                            tHtml += "align=""right"""
                            tHtml += " style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                            ' In this layout the summary caption is the raw third segment of the
                            ' column name, not mapped through display names.
                            Dim tcolNamePropActual = tcolSums.Split(";")(2)
                            tHtml += tcolNamePropActual & ": " & .Keys.Where(Function(key) key Like (r.Row.Item("Category") & "-" & r.Row.Item("PropertyName") & "*") And .Item(key).Item("Enabled") = True).Sum(Function(key) CDbl(.Item(key).Item(tcolSums)))
                            tHtml += vbCrLf & "</td>" & vbCrLf
                        End With
                    Next

                    'Anzahlspalten
                    If showCount Then
                        For Each tcolCounts As String In tcountColNames
                            With usedColors
                                tHtml += "<td "
                                tHtml += "align=""right"""
                                tHtml += " style=""font:bold " & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                                Dim tcolNamePropActual = tcolCounts.Split(";")(2)
                                tHtml += tcolNamePropActual & " Anzahl: " & .Keys.Where(Function(key) key Like (r.Row.Item("Category") & "-" & r.Row.Item("PropertyName") & "*") And .Item(key).Item("Enabled") = True).Sum(Function(key) CDbl(.Item(key).Item(tcolCounts)))
                                tHtml += vbCrLf & "</td>" & vbCrLf
                            End With
                        Next
                    End If

                End If

                If Not printedHeader.Contains(r.Row.Item("Category") & " - " & r.Row.Item("PropertyName")) Then
                    printedHeader.Add("" & r.Row.Item("Category") & " - " & r.Row.Item("PropertyName"))
                End If
            Next

            'IN HTML, zeilenweise abarbeiten (fuer horizontal gegeneben-->Spalten erstellen) 
            tHtml += "</tr>" & vbCrLf
            ' The spacer below the header row appears only when headers are drawn and Padding is
            ' above 1.
            If Me.DrawHeaders AndAlso Me.Padding > 1 Then
                tHtml += "<tr>" & vbCrLf
                tHtml += "<td style=""font:" & ((tPaddingFont + 1) / tFactorHeader).ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                tHtml += "</tr>" & vbCrLf
            End If

            ' Index of the value row being built; the cr-th entry of every group goes into the
            ' same table row.
            Dim cr As Integer = 0

            ' Rows are built until one has no entry in any group. For example, a group with 3
            ' values and one with 1 yield rows 0 to 2, with the second group padded from row 1 on.
            ' Row 3 is empty and is discarded.
            Do
                Dim loopnewRow As Boolean = True
                Dim newrow As String = "<tr>" & vbCrLf
                For Each hdr As String In printedHeader

                    ' Rows are picked from the view's underlying table by comparing the
                    ' concatenated header text with hdr, quotes doubled, and sorted by
                    ' PropertyValue.
                    Dim tActiveRows = dv.Table.Select("Category + ' - ' + PropertyName = '" & hdr.Replace("'", "''") & "'", "PropertyValue")

                    If cr < tActiveRows.Length Then
                        loopnewRow = False

                        Dim r = tActiveRows(cr)

                        If Me.TextAlign = ContentAlignment.TopRight Then
                            newrow += "<td align=""right"" style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf
                            newrow &= r.Item("PropertyValue") & vbCrLf
                            newrow += "</td>" & vbCrLf
                        End If

                        newrow += "<td style=""width: " & (tWidth + (11 * tScaleNumber)).ToString.Replace(",", ".") & "px"">" & vbCrLf
                        newrow &= "<img src=""method:GarlaRen.Legend.GetHatchImage(" & r.Item("Hatch") & "," & r.Item("Alpha") & "," & r.Item("Red") & "," & r.Item("Green") & "," & r.Item("Blue")
                        newrow += "," & tHeight.ToString.Replace(",", ".") & "," & tWidth.ToString.Replace(",", ".") & "," & If(FullColors, "True", "False") & ")"" />" & vbCrLf
                        newrow += "</td>" & vbCrLf

                        If Not Me.TextAlign = ContentAlignment.TopRight Then
                            newrow += "<td style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf
                            newrow &= r.Item("PropertyValue") & vbCrLf
                            newrow += "</td>" & vbCrLf

                        End If

                        'Summenspalten
                        For Each tcolSums As String In tsumColNames

                            newrow += "<td "
                            newrow += "align=""right"""
                            newrow += " style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                            newrow &= r.Item(tcolSums)
                            newrow += vbCrLf & "</td>" & vbCrLf
                        Next

                        'Anzahlspalten
                        If showCount Then
                            For Each tcolCounts As String In tcountColNames

                                newrow += "<td "
                                newrow += "align=""right"""
                                newrow += " style=""font:" & tFontArial.Size.ToString.Replace(",", ".") & "pt " & tFontArial.Name & """>" & vbCrLf

                                newrow &= r.Item(tcolCounts)
                                newrow += vbCrLf & "</td>" & vbCrLf
                            Next
                        End If
                    Else
                        ' A filler cell spans the swatch and value columns plus every sum and
                        ' count column, keeping later groups aligned; one sum column and no counts
                        ' give colspan 3.
                        Dim tcounter As Integer = 2 + tsumColNames.Count + tcountColNames.Count

                        newrow += "<td colspan=""" & CStr(tcounter) & """ />" & vbCrLf

                        newrow += "</td>" & vbCrLf
                    End If

                Next
                newrow += "</tr>" & vbCrLf
                If Me.Padding > 1 Then
                    newrow += "<tr>" & vbCrLf
                    newrow += "<td style=""font:" & ((tPaddingFont + 1) / tFactorHeader).ToString.Replace(",", ".") & "pt Arial""" & "/>" & vbCrLf
                    newrow += "</tr>" & vbCrLf
                End If
                cr += 1
                ' loopnewRow stays True only when no group had a cr-th entry; that row is thrown
                ' away and the loop stops.
                If loopnewRow Then
                    Exit Do
                Else
                    tHtml += newrow
                End If
            Loop
        End If
        tHtml += "</table>" & vbCrLf
        tHtml += "</body>"

        ' The renderer runs only when the markup differs from the last draw; otherwise the cached
        ' metafile is reused as is.
        If (m_HTML <> tHtml) Then
            m_HTML = tHtml

            '* parses html
            'Groesse nun korrekt ermitteln, da vorher MAN. skaliert wurde
            TORTERIO.HTML.HtmlRenderer.Measure(g, m_HTML)

            ' The metafile records into a memory stream using g's device context as reference.
            ' GetHdc must be paired with ReleaseHdc, and g cannot draw in between, which is why
            ' the release comes only after recording ends.
            Dim Strm As New MemoryStream
            Dim hdc As IntPtr = g.GetHdc
            m_MetaImage = New Metafile(Strm, hdc)
            Dim gr As Graphics = Graphics.FromImage(m_MetaImage)
            ' Rendering with an empty rectangle leaves the layout to the renderer's measured size.
            TORTERIO.HTML.HtmlRenderer.Render(gr,
                                     m_HTML,
                                     RectangleF.Empty,
                                     False)
            ' Disposing the recording graphics and metafile completes the recording into the
            ' stream. Reloading from position 0 gives a playable metafile whose size reflects what
            ' was recorded, which the placement below depends on.
            gr.Flush()
            gr.Dispose()
            m_MetaImage.Dispose()
            m_MetaImage = Nothing
            g.ReleaseHdc(hdc)
            Strm.Position = 0
            m_MetaImage = Metafile.FromStream(Strm)
            Strm.Dispose()

        End If

        ' Placement follows the GDI+ branch but uses the metafile's size. Position values other
        ' than the four corners and -1 leave sx and sy as passed in.
        Select Case Me.Position
            Case ContentAlignment.TopLeft
                sx = CInt(10 + tPrintBorderEdgeTopLeft.X)
                sy = CInt(10 + tPrintBorderEdgeTopLeft.Y)
                sx += Me.MarginLeft
                sy += Me.MarginTop
            Case ContentAlignment.TopRight
                sx = CInt(-10 + tPrintBorderEdgeBottomRight.X - m_MetaImage.Size.Width)
                sy = CInt(10 + tPrintBorderEdgeTopLeft.Y)
                sx -= Me.MarginLeft
                sy += Me.MarginTop
            Case ContentAlignment.BottomLeft
                sx = CInt(10 + tPrintBorderEdgeTopLeft.X)
                sy = CInt(-10 + tPrintBorderEdgeBottomRight.Y - m_MetaImage.Size.Height)
                sx += Me.MarginLeft
                sy -= Me.MarginTop

            Case ContentAlignment.BottomRight
                sx = CInt(-10 + tPrintBorderEdgeBottomRight.X - m_MetaImage.Size.Width)
                sy = CInt(-10 + tPrintBorderEdgeBottomRight.Y - m_MetaImage.Size.Height)
                sx -= Me.MarginLeft
                sy -= Me.MarginTop
            Case -1
                Dim tDocument = XMLDocument.XMLDoc.CurrentXMLDoc.GraphDoc
                Dim tPosition = tDocument.TransformPoint(PositionPoint)
                If tDocument.Rotation <> 0 Then
                    tPosition = tDocument.RotatePoint(tDocument.RotationNullPoint, TORTERIOPoint.FromPointF(tPosition), -tDocument.Rotation).ToPointF()
                End If
                sx = CInt(tPosition.X)
                sy = CInt(tPosition.Y)
        End Select

        ' The legend is drawn at its recorded size, so scaling comes only from the sizes written
        ' into the HTML.
        g.DrawImage(m_MetaImage, sx, sy, m_MetaImage.Width, m_MetaImage.Height)

    End Sub

    ''' <summary>
    ''' Bold measurement derives a bold font from Me.Font, so header widths match the bold text
    ''' drawn in DrawLegend.
    ''' </summary>
    Private Function MeasureString(ByVal g As Graphics, ByVal text As String, Optional ByVal bold As Boolean = False) As Drawing.SizeF
        Dim fnt = Me.Font
        If bold Then
            fnt = New Drawing.Font(Me.Font, FontStyle.Bold)
        End If
        Return g.MeasureString(text, fnt)
    End Function
    ''' <summary>
    ''' Draws text in black with Me.Font, or a bold copy of it, at integer coordinates.
    ''' </summary>
    Private Sub DrawString(ByVal g As Graphics, ByVal text As String, ByVal x As Int32, ByVal y As Int32, Optional ByVal bold As Boolean = False)
        Dim fnt = Me.Font
        If bold Then
            fnt = New Drawing.Font(Me.Font, FontStyle.Bold)
        End If
        g.DrawString(text, fnt, Brushes.Black, CType(x, Single), CType(y, Single))
    End Sub
    ''' <summary>
    ''' Returns the legend's total width and height and appends column widths to the caller's list,
    ''' which DrawLegend then indexes. tMaxHeaderHeight tracks the widest header or value in the
    ''' current column, tMaxYPos the running height, and tMaxXPos the largest height reached. It
    ''' must walk the same sorted view that is drawn.
    ''' </summary>
    Private Function MeasureLegend(ByVal g As Graphics, ByVal propDisplayName As Dictionary(Of String, String), ByVal columnWidths As List(Of Int32), ByVal dvProperties As DataView) As Drawing.Size
        Dim tHeader = String.Empty
        Dim tMaxYPos = 0
        Dim tMaxXPos = 0
        Dim tMaxHeaderHeight = 0

        For Each tRowView As DataRowView In dvProperties
            Dim r As DataRow = tRowView.Row
            'tcurrentHeader wurde um PropertyName ergänzt
            Dim tCurrentHeader As String = r.Item("Category") & " - " & r.Item("PropertyName")
            If propDisplayName.ContainsKey(r.Item("PropertyName")) Then tCurrentHeader = r.Item("Category") & " - " & propDisplayName(r.Item("PropertyName"))

            ' The first row always counts as a new header because tHeader starts empty.
            If tCurrentHeader <> tHeader Then
                If LegendDir = "H" Then
                    ' In "H" mode each new group closes the previous column, so the first push is
                    ' always 0. That leading entry is what DrawLegend's column offsets start from.
                    columnWidths.Add(tMaxHeaderHeight)
                    tMaxHeaderHeight = 0
                End If
                Dim m = MeasureString(g, tCurrentHeader, True)
                Dim w = m.Width
                If w > tMaxHeaderHeight Then tMaxHeaderHeight = w

                ' A header adds 20 to the height. In "H" mode the height restarts at 0 so each
                ' column is measured from the top, and the tallest column wins through tMaxXPos.
                If Me.DrawHeaders Then
                    tMaxYPos += 20
                    If LegendDir = "H" Then tMaxYPos = 0
                End If
                tHeader = tCurrentHeader
            End If
            Dim t = MeasureString(g, r.Item("PropertyValue"))
            Dim vw = t.Width
            If vw > tMaxHeaderHeight Then tMaxHeaderHeight = vw
            ' Each entry adds the swatch height plus Padding, the same step DrawLegend uses.
            tMaxYPos += Me.Height + Me.Padding
            If tMaxYPos > tMaxXPos Then tMaxXPos = tMaxYPos 'tMaxYPos wird erst am Ende erhoeht.
        Next
        ' Closes the last column, so the list always has at least one width for DrawLegend's Max.
        ' Total width is the sum of each width plus 15: vertical with widest text 50 gives 65, and
        ' horizontal [0, 50, 40] gives 15 + 65 + 55 = 135.
        columnWidths.Add(tMaxHeaderHeight)
        tMaxHeaderHeight = 0
        For Each w As Int32 In columnWidths
            tMaxHeaderHeight += w + 15
        Next
        ' In "V" mode with headers, groups of 3 and 2 entries at height 10 and padding 3 give 20 +
        ' 39 + 20 + 26 = 105 as height.
        Return New Drawing.Size(tMaxHeaderHeight, tMaxXPos)
    End Function

    ''' <summary>
    ''' One entry of the legend.
    ''' </summary>
    Public Class Eintrag
    End Class

End Class
