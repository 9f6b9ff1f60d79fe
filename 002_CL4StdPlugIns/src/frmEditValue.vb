''' <summary>
''' Shows a label and a prefilled text box, and keeps the edited text only when OK is clicked, for
''' the caller to read back afterwards.
''' </summary>
Public Class frmEditValue

    Public Sub New()
        MyBase.New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.

    End Sub

    ''' <summary>
    ''' Stays Nothing unless OK was clicked, so a cancelled edit differs from an empty one.
    ''' </summary>
    Dim value As String

    Public Sub setProperties(ByVal _label As String, ByVal _value As String)
        Me.lbValue.Text = _label
        Me.tbValue.Text = _value
    End Sub

    Public Function getProperites() As Object
        Return value
    End Function

    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        ' Copied before closing so the text survives the form's close.
        value = tbValue.Text
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
