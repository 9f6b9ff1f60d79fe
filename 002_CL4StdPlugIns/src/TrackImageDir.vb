' Shows the track image directory dialog modally over the main form; Using disposes it once it
' closes.
Imports CL4Lib
Imports System.Windows.Forms

Public Class TrackImageDir
    Inherits CL4LibToolsPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Using TIDDlg As New frmTrackImageDir
            TIDDlg.SetProp(f)
            TIDDlg.ShowDialog(f)
        End Using
    End Sub

End Class
