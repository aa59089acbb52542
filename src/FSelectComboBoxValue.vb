''' <summary>
''' Modal dialog that shows a prompt with a bound combo box, preselects a default value, and returns
''' the choice as an integer from AskForValue after OK.
''' </summary>
Public Class FSelectComboBoxValue

    Public Sub New(Prompt As String, Title As String, DefaultValue As Integer,
                   DataSource As Object, DisplayMember As String, ValueMember As String)

        ' Dieser Aufruf ist für Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        Me.Text = Title
        lblPrompt.Text = Prompt
        cmbValue.DisplayMember = DisplayMember
        cmbValue.ValueMember = ValueMember
        cmbValue.DataSource = DataSource
        ' Set after DataSource, because before binding there are no items whose value could match
        ' the default.
        cmbValue.SelectedValue = DefaultValue
    End Sub

    Public Function AskForValue() As Integer?
        If Me.ShowDialog() = Windows.Forms.DialogResult.OK AndAlso cmbValue.SelectedValue IsNot Nothing Then
            ' The value member's type must convert with Convert.ToInt32, or this throws.
            Return Convert.ToInt32(cmbValue.SelectedValue)
        End If
        ' Cancel, Escape or any close without OK yields Nothing.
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

End Class
