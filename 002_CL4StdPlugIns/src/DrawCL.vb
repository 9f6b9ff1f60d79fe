' Opens frmDrawCL as a modeless window registered with the main form as Draw CL.
Imports CL4Lib

Public Class DrawCL : Inherits CL4LibToolsPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        Dim SomeForm As New frmDrawCL
        SomeForm.SetProp(f)
        f.AddForm(SomeForm, "Draw CL")
        SomeForm.Show()
    End Sub

End Class
