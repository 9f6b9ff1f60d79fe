''' <summary>
''' Contract for track settings plugins; PerformAction receives the editor's main form.
''' </summary>
Public Interface ICL4LibTrkSettingsPlugIn

    ''' <summary>
    ''' Run this task.
    ''' </summary>
    ''' <param name="docWindow">The 'document' to be worked on.</param>
    Sub PerformAction(ByVal docWindow As CL4Mainform)

End Interface
