''' <summary>
''' Contract for F-Section menu plugins; PerformAction receives the editor's main form.
''' </summary>
Public Interface ICL4LibFSectionPlugIn

    ''' <summary>
    ''' Run this task.
    ''' </summary>
    ''' <param name="docWindow">The 'document' to be worked on.</param>
    Sub PerformAction(ByVal docWindow As CL4Mainform)

End Interface
