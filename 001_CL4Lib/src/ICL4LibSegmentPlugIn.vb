''' <summary>
''' Contract for segment menu plugins; PerformAction receives the editor's main form.
''' </summary>
Public Interface ICL4LibSegmentPlugIn

    ''' <summary>
    ''' Run this task.
    ''' </summary>
    ''' <param name="f">Named object to be treated as 'document'.</param>
    Sub PerformAction(ByVal f As CL4Mainform)

End Interface
