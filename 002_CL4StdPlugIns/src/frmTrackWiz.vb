''' <summary>
''' A step of the track wizard: each button closes it and leaves its number in btnPressed.
''' </summary>
Public Class TrackWizStep
    Inherits System.Windows.Forms.Form

    Public btnPressed As Integer

    Protected Sub New(ByVal title As String, ByVal ParamArray buttons() As String)
        For i As Integer = 0 To buttons.Length - 1
            Dim btn As New Button
            Dim pressed As Integer = i
            btn.Text = buttons(i)
            btn.SetBounds(344 - 72 * (buttons.Length - i), 80, 64, 24)
            AddHandler btn.Click, Sub(s As Object, e As EventArgs)
                                      btnPressed = pressed
                                      Me.Close()
                                  End Sub
            Me.Controls.Add(btn)
        Next
        Me.ClientSize = New Size(352, 112)
        Me.StartPosition = FormStartPosition.CenterScreen
        Me.Text = title
    End Sub
End Class

''' <summary>
''' First step of the track wizard: 0 is Cancel, 1 is Next.
''' </summary>
Public Class frmTrackWiz1
    Inherits TrackWizStep

    Public Sub New()
        MyBase.New("Track Wizard 1/3", "&Cancel", "&Next")
    End Sub
End Class

''' <summary>
''' Second step: the centre-line file and the template. 0 is Cancel, 1 is Previous, 2 is Next.
''' </summary>
Public Class frmTrackWiz2
    Inherits TrackWizStep

    Friend tbCenterLineFile As New TextBox
    Friend cbTemplates As New ComboBox

    Public Sub New()
        MyBase.New("Track Wizard 2/3", "&Cancel", "&Previous", "&Next")
        tbCenterLineFile.SetBounds(16, 16, 320, 20)
        cbTemplates.DropDownStyle = ComboBoxStyle.DropDownList
        cbTemplates.SetBounds(16, 48, 320, 20)
        Me.Controls.AddRange(New Control() {tbCenterLineFile, cbTemplates})
    End Sub
End Class
