''' <summary>
''' Contract for tools menu plugins; PerformAction receives the editor's main form.
''' </summary>
Public Interface ICL4LibToolsPlugIn

    ''' <summary>
    ''' Run this task.
    ''' </summary>
    ''' <param name="docWindow">Named object to be treated as 'document'.</param>
    Sub PerformAction(ByVal docWindow As CL4Mainform)
End Interface
