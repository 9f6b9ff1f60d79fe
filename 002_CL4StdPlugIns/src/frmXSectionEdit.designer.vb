Partial Class frmXSectionEdit
    Inherits CL4Lib.CLTrkDocForm

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents tvX As System.Windows.Forms.TreeView
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents bnLinkAft As System.Windows.Forms.Button
    Friend WithEvents bnLnkPrev As System.Windows.Forms.Button
    Friend WithEvents btnDel As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents chProp As System.Windows.Forms.ColumnHeader
    Friend WithEvents bnAdd As System.Windows.Forms.Button
    Friend WithEvents chValue As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusBar1 As System.Windows.Forms.StatusBar
    Friend WithEvents sbEndBank As System.Windows.Forms.StatusBarPanel
    Friend WithEvents chPrev As System.Windows.Forms.ColumnHeader
    Friend WithEvents chAft As System.Windows.Forms.ColumnHeader
    Friend WithEvents SbStartBank As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents bnSegUp As System.Windows.Forms.Button
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents bnSegDn As System.Windows.Forms.Button
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents LVX As System.Windows.Forms.ListView
End Class
