' Contract for export plug-ins, run against the main form through PerformAction.
Imports System.Windows.Forms

Public Interface ICL4LibFileExportPlugIn

    Sub PerformAction(ByVal f As CL4Mainform)

End Interface
