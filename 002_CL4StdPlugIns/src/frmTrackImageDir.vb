Imports C4d = CL4Lib.CenteLine

''' <summary>
''' Only OK saves; Esc and Cancel close unsaved.
''' </summary>
Public Class frmTrackImageDir

    Private mainform As CL4Lib.CL4Mainform

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        Me.tbImageDir.Text = C4d.GetImageDir
        Me.tbUndoBuffer.Text = C4d.GetUndoBuffer
        Me.tbTrkDir.Text = C4d.getTrackDir
        Me.tbSharedDir.Text = C4d.getSharedDir

    End Sub

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        Me.mainform = f
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' The undo size is converted before anything is saved, so empty or non-numeric text
        ' throws (the editor reports it) with every setting unsaved and the form open.
        Dim undoSize As Integer = CInt(Me.tbUndoBuffer.Text)
        C4d.setImageDir(Me.tbImageDir.Text)
        C4d.setUndoBuffer(undoSize)
        C4d.setTrackDir(Me.tbTrkDir.Text)
        C4d.setSharedDir(Me.tbSharedDir.Text)
        Me.Close()
    End Sub


    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Me.Close()
    End Sub

End Class
