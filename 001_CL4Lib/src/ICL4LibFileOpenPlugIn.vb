' Contract for open plug-ins: PerformAction works on the main form, and GetDocument returns a
' ClDocument.
Imports System.Windows.Forms

Public Interface ICL4LibFileOpenPlugIn

    Sub PerformAction(ByVal f As CL4Mainform)


    Function GetDocument() As ClDocument

End Interface
