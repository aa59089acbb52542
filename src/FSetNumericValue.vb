''' <summary>
''' Modal dialog that asks for an integer within a caller-given range, edited through a track bar
''' and an up-down box kept equal to each other. AskForValue shows it and returns the box's value on
''' OK, or Nothing on Cancel or close.
''' </summary>
Public Class FSetNumericValue

    Public Sub New(Prompt As String, Title As String, DefaultValue As Integer,
                   MinValue As Integer,
                   MaxValue As Integer)

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = Title
        lblPrompt.Text = Prompt
        ' Bounds are set before the values, so the default must lie within them; both controls
        ' reject an out-of-range value.
        tbValue.Minimum = MinValue
        tbValue.Maximum = MaxValue
        nudValue.Minimum = MinValue
        nudValue.Maximum = MaxValue
        nudValue.Value = DefaultValue
        tbValue.Value = DefaultValue
    End Sub

    Public Function AskForValue() As Integer?
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK Then
            Return Convert.ToInt32(nudValue.Value)
        End If
        Return Nothing
    End Function

    Private Sub cmdOK_Click(sender As Object, e As EventArgs) Handles cmdOK.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(sender As Object, e As EventArgs) Handles cmdCancel.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub nudValue_ValueChanged(sender As Object, e As EventArgs) Handles nudValue.ValueChanged
        ' Copying only when the values differ ends the back-and-forth between the two handlers
        ' after one step.
        If nudValue.Value <> tbValue.Value Then
            tbValue.Value = Convert.ToInt32(nudValue.Value)
        End If
    End Sub

    Private Sub tbValue_ValueChanged(sender As Object, e As EventArgs) Handles tbValue.ValueChanged
        If tbValue.Value <> nudValue.Value Then
            nudValue.Value = tbValue.Value
        End If
    End Sub

End Class
