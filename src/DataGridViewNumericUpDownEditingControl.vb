' Hosts a NumericUpDown as the in-cell editor of a DataGridView. The grid hands over itself, the
' row index and a formatted value through the interface properties, which only keep them in
' backing fields. Edits reach the grid in two ways: OnValueChanged writes each new Value straight
' into the grid's current cell, and GetEditingControlFormattedValue reports the value as text.
Imports System
Imports System.Windows.Forms

Public Class DataGridViewNumericUpDownEditingControl
    Inherits NumericUpDown
    Implements IDataGridViewEditingControl
    Private _EditingControlDataGridView As DataGridView
    Private _EditingControlFormattedValue As Object
    Private _EditingControlRowIndex As Integer
    Private _EditingControlValueChanged As Boolean
    Public Sub New()
        MyBase.New()
        ' Keeps the editor out of the form's tab order.
        Me.TabStop = False
    End Sub
#Region "Implementation of the IDataGridViewEditingControl interface"
    ''' <summary>
    ''' Cell font and colors are not copied onto the control, so it keeps its own appearance.
    ''' </summary>
    Public Sub ApplyCellStyleToEditingControl(ByVal dataGridViewCellStyle As DataGridViewCellStyle) Implements IDataGridViewEditingControl.ApplyCellStyleToEditingControl
        ' Do nothing
    End Sub
    Public Property EditingControlDataGridView() As DataGridView Implements IDataGridViewEditingControl.EditingControlDataGridView
        Get
            Return _EditingControlDataGridView
        End Get
        Set(ByVal value As DataGridView)
            _EditingControlDataGridView = value
        End Set
    End Property
    ''' <summary>
    ''' The getter returns whatever was last stored, not the current Value, which is reported
    ''' through GetEditingControlFormattedValue.
    ''' </summary>
    Public Property EditingControlFormattedValue() As Object Implements IDataGridViewEditingControl.EditingControlFormattedValue
        Get
            Return _EditingControlFormattedValue
        End Get
        Set(ByVal value As Object)
            _EditingControlFormattedValue = value
        End Set
    End Property
    Public Property EditingControlRowIndex() As Integer Implements IDataGridViewEditingControl.EditingControlRowIndex
        Get
            Return _EditingControlRowIndex
        End Get
        Set(ByVal value As Integer)
            _EditingControlRowIndex = value
        End Set
    End Property
    Public Property EditingControlValueChanged() As Boolean Implements IDataGridViewEditingControl.EditingControlValueChanged
        Get
            Return _EditingControlValueChanged
        End Get
        Set(ByVal value As Boolean)
            _EditingControlValueChanged = value
        End Set
    End Property
    ''' <summary>
    ''' Returning False for every key leaves all keys, including navigation keys such as the arrows,
    ''' for the grid to process itself.
    ''' </summary>
    Public Function EditingControlWantsInputKey(ByVal keyData As Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean Implements IDataGridViewEditingControl.EditingControlWantsInputKey
        Return False
    End Function
    Public ReadOnly Property EditingPanelCursor() As Cursor Implements IDataGridViewEditingControl.EditingPanelCursor
        Get
            Return Nothing
        End Get
    End Property
    ''' <summary>
    ''' The context is ignored. The Decimal Value is converted with the current culture, regardless
    ''' of the DecimalPlaces or ThousandsSeparator display settings.
    ''' </summary>
    Public Function GetEditingControlFormattedValue(ByVal context As DataGridViewDataErrorContexts) As Object Implements IDataGridViewEditingControl.GetEditingControlFormattedValue
        Return Me.Value.ToString()
    End Function
    Public Sub PrepareEditingControlForEdit(ByVal selectAll As Boolean) Implements IDataGridViewEditingControl.PrepareEditingControlForEdit
        ' No preparation needs to be done.
    End Sub
    Public ReadOnly Property RepositionEditingControlOnValueChange() As Boolean Implements IDataGridViewEditingControl.RepositionEditingControlOnValueChange
        Get
            Return False
        End Get
    End Property
#End Region
    Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
        MyBase.OnKeyPress(e)
    End Sub
    ''' <summary>
    ''' Stepping up from 3 with an Increment of 1 raises this and writes 4 into the cell at once,
    ''' before the edit is committed.
    ''' </summary>
    Protected Overrides Sub OnValueChanged(ByVal e As EventArgs)
        ' Notify the DataGridView that the contents of the cell
        ' have changed.
        MyBase.OnValueChanged(e)
        ' Skips the write until a grid is attached and in edit mode. The grid's current cell is
        ' taken to be the cell being edited.
        If Me.EditingControlDataGridView IsNot Nothing AndAlso Me.EditingControlDataGridView.EditingControl IsNot Nothing Then
            If Me.EditingControlDataGridView.EditingControl IsNot Nothing Then
                ' The cell receives the Decimal from Value itself, not its text.
                Me.EditingControlDataGridView.CurrentCell.Value = Me.Value
            End If
        End If
    End Sub
End Class
