' Stand-in for the host program's HTML renderer (not rebuilt): it lays out the rows and cells of a
' table, draws each cell's text in the cell's font and each "method:" image, which it gets by calling
' the named Shared method of a type found in References.
Imports System.Globalization
Imports System.Reflection
Imports System.Text.RegularExpressions

Namespace TORTERIO.HTML
    Public Class HtmlRenderer
        Public Shared ReadOnly Property References As New List(Of Assembly)

        Private Class Cell
            Public Text As String = ""
            Public Image As Image
            Public Font As Font = SystemFonts.DefaultFont
            Public Size As SizeF
        End Class

        Private Shared Function Parse(g As Graphics, html As String) As List(Of List(Of Cell))
            Dim rows As New List(Of List(Of Cell))
            For Each tr As Match In Regex.Matches(html, "<tr>(.*?)</tr>", RegexOptions.Singleline)
                Dim row As New List(Of Cell)
                For Each td As Match In Regex.Matches(tr.Groups(1).Value, "<td([^>]*?)(/>|>(.*?)</td>)", RegexOptions.Singleline)
                    Dim c As New Cell
                    Dim font = Regex.Match(td.Groups(1).Value, "font:(bold )?([\d.]+)pt ([^""]+)")
                    If font.Success Then c.Font = New Font(font.Groups(3).Value, Single.Parse(font.Groups(2).Value, CultureInfo.InvariantCulture), If(font.Groups(1).Success, FontStyle.Bold, FontStyle.Regular))
                    Dim img = Regex.Match(td.Groups(3).Value, "src=""method:([\w.]+)\.(\w+)\(([^)]*)\)""")
                    If img.Success Then
                        c.Image = CallMethod(img.Groups(1).Value, img.Groups(2).Value, img.Groups(3).Value.Split(","c))
                        c.Size = c.Image.Size
                    Else
                        c.Text = Regex.Replace(td.Groups(3).Value, "<[^>]*>", "").Trim()
                        c.Size = If(c.Text = "", New SizeF(0, c.Font.GetHeight(g)), g.MeasureString(c.Text, c.Font))
                    End If
                    row.Add(c)
                Next
                rows.Add(row)
            Next
            Return rows
        End Function

        Private Shared Function CallMethod(typeName As String, methodName As String, args As String()) As Image
            For Each asm In References
                Dim t = asm.GetType(typeName)
                If t IsNot Nothing Then Return DirectCast(t.GetMethod(methodName, BindingFlags.Public Or BindingFlags.Static).Invoke(Nothing, args), Image)
            Next
            Throw New ArgumentException("method not found in References: " & typeName & "." & methodName)
        End Function

        Private Shared Function ColumnWidths(rows As List(Of List(Of Cell))) As List(Of Single)
            Dim widths As New List(Of Single)
            For Each row In rows
                For i = 0 To row.Count - 1
                    If widths.Count <= i Then widths.Add(0)
                    widths(i) = System.Math.Max(widths(i), row(i).Size.Width + 2)
                Next
            Next
            Return widths
        End Function

        Public Shared Function Measure(g As Graphics, html As String) As SizeF
            Dim rows = Parse(g, html)
            Return New SizeF(ColumnWidths(rows).Sum(), rows.Sum(Function(r) If(r.Count = 0, 0, r.Max(Function(c) c.Size.Height))))
        End Function

        Public Shared Sub Render(g As Graphics, html As String, rect As RectangleF, clip As Boolean)
            Dim rows = Parse(g, html)
            Dim widths = ColumnWidths(rows)
            Dim y = rect.Top
            For Each row In rows
                Dim x = rect.Left
                For i = 0 To row.Count - 1
                    If row(i).Image IsNot Nothing Then
                        g.DrawImage(row(i).Image, x, y, row(i).Size.Width, row(i).Size.Height)
                    ElseIf row(i).Text <> "" Then
                        g.DrawString(row(i).Text, row(i).Font, Brushes.Black, x, y)
                    End If
                    x += widths(i)
                Next
                y += If(row.Count = 0, 0, row.Max(Function(c) c.Size.Height))
            Next
        End Sub
    End Class
End Namespace
