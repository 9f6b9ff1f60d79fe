' Dialog that reads two Single values from text boxes on OK, sets both to zero on Cancel, and
' returns them through getters afterward.
Option Explicit On 
Option Strict On
Public Class frmMipFactor

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private MipFactor As Single
    Private MipOffset As Single


    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        ' CSng throws if the text cannot be converted, which leaves the form open.
        MipFactor = CSng(tbValue.Text)
        MipOffset = CSng(tbMipOffset.Text)
        Close()
    End Sub

    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        ' After Cancel, both getters return 0.
        MipFactor = 0
        MipOffset = 0
        Close()
    End Sub

    ''' <summary>
    ''' Returns the Single boxed as Object, so callers must convert it back.
    ''' </summary>
    Public Function GetMipFactor() As Object
        Return MipFactor
    End Function

    Public Function GetMipOffset() As Object
        Return MipOffset
    End Function
End Class
