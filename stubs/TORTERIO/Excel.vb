' Stand-in for Excel (ProgId "Excel.Application"): only the members that the legend export calls. It
' keeps the cells of one sheet with their values and fill colours and shows them in a window.
Imports System.Runtime.InteropServices

Namespace Excel

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly m_Sheet As New Worksheet
        Private m_Window As Form
        Private m_Grid As DataGridView

        Public ReadOnly Property Workbooks As New Workbooks
        ''' <summary>
        ''' The index is ignored and every index gives the one sheet, whereas Excel gives the sheet
        ''' at that index and fails for one it lacks.
        ''' </summary>
        Public ReadOnly Property Worksheets(index As Integer) As Worksheet
            Get
                Return m_Sheet
            End Get
        End Property

        Public Property Visible As Boolean
            Get
                Return m_Window IsNot Nothing AndAlso m_Window.Visible
            End Get
            Set(value As Boolean)
                If value AndAlso m_Window Is Nothing Then
                    m_Grid = New DataGridView With {.Dock = DockStyle.Fill, .ReadOnly = True, .AllowUserToAddRows = False}
                    m_Window = New Form With {.Text = "Excel", .Size = New Size(700, 400)}
                    m_Window.Controls.Add(m_Grid)
                    AddHandler m_Sheet.Changed, AddressOf ShowCells
                    ShowCells()
                End If
                If m_Window IsNot Nothing Then m_Window.Visible = value
            End Set
        End Property

        Private Sub ShowCells()
            Dim rows = If(m_Sheet.Cells.Count = 0, 0, m_Sheet.Cells.Keys.Max(Function(k) k.Item1))
            Dim cols = If(m_Sheet.Cells.Count = 0, 0, m_Sheet.Cells.Keys.Max(Function(k) k.Item2))
            m_Grid.ColumnCount = cols
            For c = 1 To cols
                m_Grid.Columns(c - 1).HeaderText = Worksheet.ColumnName(c)
            Next
            m_Grid.RowCount = rows
            For Each kv In m_Sheet.Cells
                Dim cell = m_Grid(kv.Key.Item2 - 1, kv.Key.Item1 - 1)
                cell.Value = kv.Value.Value
                If kv.Value.Color.HasValue Then
                    Dim bgr = kv.Value.Color.Value
                    cell.Style.BackColor = Color.FromArgb(bgr And &HFF, (bgr >> 8) And &HFF, (bgr >> 16) And &HFF)
                End If
            Next
            If m_Sheet.Fitted Then m_Grid.AutoResizeColumns()
        End Sub
    End Class

    Public Class Workbooks
        ''' <summary>
        ''' Returns a plain Object, not a workbook as Excel does.
        ''' </summary>
        Public Function Add() As Object
            Return New Object
        End Function
    End Class

    Public Class CellData
        Public Property Value As Object
        Public Property Color As Integer?
    End Class

    Public Class Worksheet
        Public ReadOnly Property Cells As New Dictionary(Of Tuple(Of Integer, Integer), CellData)
        Public Property Fitted As Boolean
        Public Event Changed()

        Friend Sub OnChanged()
            RaiseEvent Changed()
        End Sub

        Public Shared Function ColumnName(col As Integer) As String
            Return If(col > 26, ColumnName((col - 1) \ 26), "") & ChrW(AscW("A"c) + (col - 1) Mod 26)
        End Function

        Private Shared Function ColumnNumber(letters As String) As Integer
            Dim n = 0
            For Each ch In letters.ToUpper()
                n = n * 26 + (AscW(ch) - AscW("A"c) + 1)
            Next
            Return n
        End Function

        ''' <summary>"A1", "A1:AZ30" or whole columns "A:AZ".</summary>
        Public Function Range(address As String) As Range
            Dim parts = address.Split(":"c).Select(Function(p) Text.RegularExpressions.Regex.Match(p, "^([A-Za-z]+)(\d*)$")).ToArray()
            Dim last = parts(parts.Length - 1)
            Dim row1 = If(parts(0).Groups(2).Value = "", 1, CInt(parts(0).Groups(2).Value))
            Dim row2 = If(last.Groups(2).Value = "", 1048576, CInt(last.Groups(2).Value))
            Return New Range(Me, row1, ColumnNumber(parts(0).Groups(1).Value), row2, ColumnNumber(last.Groups(1).Value))
        End Function

        Public Function Columns(address As String) As Range
            Return Range(address)
        End Function

        Public ReadOnly Property UsedRange As Range
            Get
                If Cells.Count = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, Cells.Keys.Min(Function(k) k.Item1), Cells.Keys.Min(Function(k) k.Item2), Cells.Keys.Max(Function(k) k.Item1), Cells.Keys.Max(Function(k) k.Item2))
            End Get
        End Property

        Friend Function Cell(row As Integer, col As Integer) As CellData
            Dim key = Tuple.Create(row, col)
            If Not Cells.ContainsKey(key) Then Cells(key) = New CellData
            Return Cells(key)
        End Function
    End Class

    Public Class Interior
        Private ReadOnly m_Range As Range
        Friend Sub New(range As Range)
            m_Range = range
        End Sub
        ''' <summary>A colour as RGB() gives it: red in the low byte.</summary>
        Public Property Color As Object
            Get
                Return m_Range.Sheet.Cell(m_Range.Row1, m_Range.Col1).Color
            End Get
            Set(value As Object)
                For r = m_Range.Row1 To m_Range.Row2
                    For c = m_Range.Col1 To m_Range.Col2
                        m_Range.Sheet.Cell(r, c).Color = CInt(value)
                    Next
                Next
                m_Range.Sheet.OnChanged()
            End Set
        End Property
    End Class

    Public Class Range
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly Row1, Col1, Row2, Col2 As Integer

        Friend Sub New(sheet As Worksheet, row1 As Integer, col1 As Integer, row2 As Integer, col2 As Integer)
            Me.Sheet = sheet
            Me.Row1 = row1
            Me.Col1 = col1
            Me.Row2 = row2
            Me.Col2 = col2
        End Sub

        ''' <summary>The cell at row, col counted from this range's top left cell, 1-based.</summary>
        Default Public ReadOnly Property Item(row As Integer, col As Integer) As Range
            Get
                Return New Range(Sheet, Row1 + row - 1, Col1 + col - 1, Row1 + row - 1, Col1 + col - 1)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        ''' <summary>
        ''' Returns this same range, whereas Excel widens it to whole columns, rows 1 to 1048576.
        ''' </summary>
        Public ReadOnly Property EntireColumn As Range
            Get
                Return Me
            End Get
        End Property

        ''' <summary>
        ''' Only flags the whole sheet for column fitting on the next redraw, whereas Excel fits
        ''' just this range's columns.
        ''' </summary>
        Public Sub AutoFit()
            Sheet.Fitted = True
            Sheet.OnChanged()
        End Sub

        ''' <summary>One cell: its value; more: a 1-based 2-D array of the values.</summary>
        Public Property Value2 As Object
            Get
                If Row1 = Row2 AndAlso Col1 = Col2 Then Return Sheet.Cell(Row1, Col1).Value
                Dim values = Array.CreateInstance(GetType(Object), {Row2 - Row1 + 1, Col2 - Col1 + 1}, {1, 1})
                For Each kv In Sheet.Cells.Where(Function(c) c.Key.Item1 >= Row1 AndAlso c.Key.Item1 <= Row2 AndAlso c.Key.Item2 >= Col1 AndAlso c.Key.Item2 <= Col2)
                    values.SetValue(kv.Value.Value, kv.Key.Item1 - Row1 + 1, kv.Key.Item2 - Col1 + 1)
                Next
                Return values
            End Get
            Set(value As Object)
                Dim values = TryCast(value, Array)
                If values Is Nothing Then
                    ' A single value goes only into the top left cell, whereas Excel writes it
                    ' into every cell of the range.
                    Sheet.Cell(Row1, Col1).Value = value
                Else
                    ' An array is written at its own size, even past the range's bottom right,
                    ' whereas Excel cuts it to the range.
                    For r = 0 To values.GetLength(0) - 1
                        For c = 0 To values.GetLength(1) - 1
                            Dim v = values.GetValue(r + values.GetLowerBound(0), c + values.GetLowerBound(1))
                            If v IsNot Nothing Then
                                Sheet.Cell(Row1 + r, Col1 + c).Value = v
                            ElseIf Sheet.Cells.ContainsKey(Tuple.Create(Row1 + r, Col1 + c)) Then
                                Sheet.Cells(Tuple.Create(Row1 + r, Col1 + c)).Value = Nothing
                            End If
                        Next
                    Next
                End If
                Sheet.OnChanged()
            End Set
        End Property
    End Class
End Namespace
