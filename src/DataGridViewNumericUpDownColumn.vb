Imports System.Windows.Forms

''' <summary>
''' Grid column whose cells are edited with DataGridViewNumericUpDownEditingControl.
''' </summary>
Public Class DataGridViewNumericUpDownColumn
    Inherits DataGridViewColumn

    Public Sub New()
        MyBase.New(New DataGridViewNumericUpDownCell())
    End Sub

    Public Property Minimum As Decimal = 0
    Public Property Maximum As Decimal = 100
End Class

''' <summary>
''' Text cell that opens the numeric up/down editor, limited to its column's Minimum and Maximum.
''' </summary>
Public Class DataGridViewNumericUpDownCell
    Inherits DataGridViewTextBoxCell

    Public Overrides ReadOnly Property EditType As Type
        Get
            Return GetType(DataGridViewNumericUpDownEditingControl)
        End Get
    End Property

    Public Overrides Sub InitializeEditingControl(rowIndex As Integer, initialFormattedValue As Object, dataGridViewCellStyle As DataGridViewCellStyle)
        ' The text box cell's own initialisation is left out: it prepares a text box, and Mono's puts one in
        ' place of this editor.
        Dim column As DataGridViewNumericUpDownColumn = OwningColumn
        Dim editor As DataGridViewNumericUpDownEditingControl = DataGridView.EditingControl
        editor.Minimum = column.Minimum
        editor.Maximum = column.Maximum
        If Not IsDBNull(Value) AndAlso Value IsNot Nothing Then editor.Value = Math.Min(Math.Max(CDec(Value), column.Minimum), column.Maximum)
    End Sub
End Class
