''' <summary>
''' Track view of the current document that keeps the main form given by SetProp: the editor
''' windows opened by the TSOEdit, TSDEdit and WSectionEdit plug-ins.
''' </summary>
Public Class TrackViewForm
    Inherits CL4Lib.CLTrkDocForm

    Protected mainform As CL4Lib.CL4Mainform

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        Me.mainform = f
    End Sub
End Class

Public Class frmTSOEdit
    Inherits TrackViewForm
End Class

Public Class frmTSDEdit
    Inherits TrackViewForm
End Class

Public Class frmWSectionEdit
    Inherits TrackViewForm
End Class
