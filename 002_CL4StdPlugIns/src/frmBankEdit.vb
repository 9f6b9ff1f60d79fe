Imports CL4Lib

''' <summary>
''' Dialog that applies one bank angle to one section across a run of track segments in the document
''' from GetDocument, then reports the change through the main form.
''' </summary>
Public Class frmBankEdit

    Inherits CLTrkDocForm


    ''' <summary>
    ''' Filled from the controls in bnOK_Click; bnCancel_Click sets it to 0, and bnOK_Click changes
    ''' no segment when it is 0.
    ''' </summary>
    Private startseg As Integer
    Private endseg As Integer
    Private section As Integer
    Private angle As Integer
    Dim mainform As CL4Mainform

    Sub New()

        MyBase.New()

        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Must be called before OK is clicked, because bnOK_Click prints its message through mainform.
    ''' </summary>
    Public Sub SetProp(ByVal f As CL4Mainform)

        Me.mainform = f
        bPaint = False
    End Sub

    Private Sub PbAngle_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pbAngle.Paint

        Dim g As Graphics = e.Graphics

        Dim p As New Pen(Color.Black, 2.0F)
        Dim predBrush As New System.Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.SteelBlue, Color.SteelBlue, Drawing2D.LinearGradientMode.Horizontal)
        Dim prefFont As New Font("Times New Roman", 12.0F)

        ' The trackbar keeps the angle within 0..45, so the 100-pixel line stays inside the
        ' 105-pixel box. At 45°, x = y ≈ 70.7.
        Dim x As Single = Math.Cos(CenteLine.Radians(tbAngle.Value)) * 100
        ' The line ends at (2 + x, 102 - y); at 30°, x ≈ 86.6 and y = 50, so it ends near (88.6,
        ' 52).
        Dim y As Single = Math.Sin(CenteLine.Radians(tbAngle.Value)) * 100

        ' Y is subtracted because screen y grows downward.
        g.DrawLine(p, 2, 102.0F, 2 + x, 102 - y)
        g.DrawString(CType(tbAngle.Value, String) & "°", prefFont, predBrush, 25.0F, 25.0F)
        ' A new pen, brush and font are made on every paint, so each is disposed before the
        ' handler returns.
        p.Dispose()
        predBrush.Dispose()
        prefFont.Dispose()

    End Sub

    ''' <summary>
    ''' Call before the dialog is used, so both spinners accept only existing segment numbers.
    ''' </summary>
    Public Sub SetProperties(ByVal _segcount As Integer)

        ' Segment numbers are 1-based, from 1 to segcount.
        NumSegStart.Maximum = _segcount
        NumSegStart.Minimum = 1
        NumSegEnd.Maximum = _segcount
        NumSegEnd.Minimum = 1

    End Sub

    Private Sub tbAngle_ValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAngle.ValueChanged
        ' Repainting the picture box redraws the line and label for the new angle.
        pbAngle.Invalidate()
        Me.Invalidate()
    End Sub

    Private Sub bnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnOK.Click
        startseg = NumSegStart.Value
        endseg = NumSegEnd.Value
        ' Non-numeric section text makes CType throw here, before any segment changes.
        section = CType(tbSection.Text, Integer)
        angle = tbAngle.Value

        Dim TrkDoc As ClTrkDocument = Me.GetDocument

        ' After SetProperties the start spinner's minimum is 1, so a start of 0 is not expected
        ' from the controls.
        If startseg <> 0 Then
            Dim strMessage As String = "Banking set at " & CType(angle, String) & "°."
            ' With start 3 and end 5, segments 3, 4 and 5 are banked.
            If endseg > startseg Then
                For index As Integer = startseg To endseg
                    TrkDoc.segments(index).SetBank(section, angle)
                Next
            ElseIf startseg = endseg Then
                TrkDoc.segments(startseg).SetBank(section, angle)
            Else
                ' End before start wraps past the lap's end: with 10 segments, start 8 and end 2
                ' bank segments 8, 9, 10, 1, 2.
                For index As Integer = startseg To TrkDoc.segCount
                    TrkDoc.segments(index).SetBank(section, angle)
                Next
                For index As Integer = 1 To endseg
                    TrkDoc.segments(index).SetBank(section, angle)
                Next
            End If
            ' Marks the document as changed once any segment is banked.
            TrkDoc.bDirty = True
            mainform.OutputLine(strMessage)
        End If
        ' The dialog closes whether or not segments changed.
        Me.Close()
    End Sub


    Private Sub bnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles bnCancel.Click
        startseg = 0
        Me.Close()
    End Sub

End Class
