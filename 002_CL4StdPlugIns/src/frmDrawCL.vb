' Previews a line or a quarter-ellipse arc while the mouse is dragged across the form. A toolbar
' click picks the mode, mouse down fixes the start point, and moves with a button held, as well as
' the release, update the current point and request a repaint. OnPaint draws only the shape from
' the start point to the current point plus a small red square at the start, so each repaint shows
' just the latest drag.
Partial Public Class frmDrawCL

    Private mainform As CL4Lib.CL4Mainform
    ''' <summary>
    ''' 0 until a tool is chosen (nothing drawn), 1 arc, 2 line, 3 select (draws nothing).
    ''' </summary>
    Private mode As Integer
    Private startx As Integer
    Private starty As Integer
    Private endx As Integer
    Private endy As Integer
    Private curx As Integer
    Private cury As Integer

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

#Region " Public Interface Methods "

    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        mainform = f

        mode = 0
        startx = 0
        starty = 0
        curx = 0
        cury = 0


    End Sub



#End Region

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Button position plus one, so the first button gives 1.
        mode = ToolBar1.Buttons.IndexOf(e.Button) + 1

    End Sub

    Private Sub frmDrawCL_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown

        startx = e.X
        starty = e.Y

    End Sub

    Private Sub frmDrawCL_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        ' This updates on every move, whether or not a button is held; only a drag repaints.
        curx = e.X
        cury = e.Y
        If e.Button <> MouseButtons.None Then
            Me.Invalidate()
        End If

    End Sub

    Private Sub frmDrawCL_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp

        endx = e.X
        endy = e.Y
        ' Ensures the final repaint ends the shape exactly at the release point.
        curx = e.X
        cury = e.Y
        Me.Invalidate()

    End Sub

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim gcon As Drawing.Drawing2D.GraphicsContainer
        Dim penBlue As New Pen(Color.Blue, 1)
        Dim penVertLine As Pen
        Dim placeLine As Integer
        Dim pen2 As New Pen(Color.Black, 1)
        Dim pen3 As New Pen(Color.DarkSlateGray, 1)
        Dim g As Drawing.Graphics
        Dim i, j As Integer
        Dim xpoint, ypoint As Integer
        Dim trans, preTrans As Drawing.Drawing2D.Matrix
        Dim oBrush, brush2 As Drawing.Drawing2D.LinearGradientBrush
        Dim drawFont As Drawing.Font
        g = e.Graphics

        'articulate drawing space for window
        oBrush = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.SteelBlue, Color.SteelBlue, Drawing.Drawing2D.LinearGradientMode.Horizontal)
        brush2 = New Drawing.Drawing2D.LinearGradientBrush(Me.ClientRectangle, Color.Red, Color.Red, Drawing.Drawing2D.LinearGradientMode.Horizontal)
        drawFont = New Font("Times New Roman", 8)

        Select Case mode

            Case 1 'Draw Arc

                ' Skipped when the pointer is level with or straight above or below the start,
                ' where the ellipse would have zero width or height.
                If curx <> startx And cury <> starty Then
                    ' A quarter ellipse about (startx, cury): from the press point, straight up or
                    ' down from the centre, round to the pointer, straight left or right of it.
                    Dim startAngle, sweep As Single
                    startAngle = IIf(starty < cury, 270, 90)
                    ' Example: start (100,50), pointer (160,90) gives the rectangle at (40,50),
                    ' 120 by 80, startAngle 270 and sweep 90 clockwise. With the start below and
                    ' the pointer to the right, (360 - 90) Mod 360 = 270.
                    sweep = (IIf(curx > startx, 360, 180) - startAngle) Mod 360
                    ' A sweep of 270 would take three quarters of a turn, so it becomes -90. With
                    ' the pointer to the left of a start above, 180 - 270 gives -90 directly,
                    ' because Mod keeps the sign.
                    If sweep = 270 Then sweep = -90
                    g.DrawArc(penBlue, startx - Math.Abs(curx - startx), cury - Math.Abs(cury - starty), _
                        2 * Math.Abs(curx - startx), 2 * Math.Abs(cury - starty), startAngle, sweep)
                    g.FillRectangle(brush2, startx - 2, starty - 2, 4, 4)
                End If

            Case 2 'Draw Line
                g.DrawLine(penBlue, startx, starty, curx, cury)
                g.FillRectangle(brush2, startx - 2, starty - 2, 4, 4)

            Case 3 'Select

        End Select

        ' All pens, brushes and the font are created anew on each paint, so each is disposed
        ' before returning.
        penBlue.Dispose()
        pen2.Dispose()
        pen3.Dispose()
        oBrush.Dispose()
        brush2.Dispose()
        drawFont.Dispose()

    End Sub


End Class
