' Smooths the profile of one section across a run of segments. It reads the altitude and slope at
' the end (False) of the start segment and at the start (True) of the end segment. It then
' rewrites every segment strictly between them so that their altitudes follow one cubic curve
' matching both ends in value and slope. The curve parameter runs from 0 to 1 over the summed
' lengths of those middle segments, and when the end number is below the start the run wraps past
' the last segment back to segment 1. SetProp must run first, since it supplies the main form and
' the spinner limits.
Partial Public Class frmBankTransEdit

    Private startseg As Integer
    Private endseg As Integer
    Private section As Integer
    ''' <summary>
    ''' Receives the completion or error message; set only by SetProp.
    ''' </summary>
    Private mainform As CL4Lib.CL4Mainform


    Public Sub New()

        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()


    End Sub

    ''' <summary>
    ''' Limits both spinners to 1..segCount, so only existing segment numbers can be chosen.
    ''' </summary>
    Public Sub SetProp(ByVal f As CL4Lib.CL4Mainform)
        mainform = f
        bPaint = False
        NumSegStart.Maximum = clDoc.segCount
        NumSegStart.Minimum = 1
        NumSegEnd.Maximum = clDoc.segCount
        NumSegEnd.Minimum = 1
    End Sub

    Private Sub bnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnOK.Click


        startseg = NumSegStart.Value
        endseg = NumSegEnd.Value
        section = tbSection.Text

        ' A zero start leaves the dialog open with nothing changed.
        If startseg = 0 Then
            Exit Sub
        End If

        Dim t, i As Integer
        Dim ycoeff, dycoeff, y1, y2, x1, x2, dydx, distline, dist, lt, rt, lineval As Double
        Dim ys As Double = 0
        Dim dys As Double = 0
        Dim distlinecount As Double = 0

        Try

            ' The fixed ends of the curve are fetched by passing 999999.99 as the third argument;
            ' the writes below pass computed values in its place and discard the result.
            y1 = clDoc.segments(startseg).GetAlt(section, False, 999999.99)
            x1 = clDoc.segments(startseg).GetSlope(section, False, 999999.99)
            y2 = clDoc.segments(endseg).GetAlt(section, True, 999999.99)
            x2 = clDoc.segments(endseg).GetSlope(section, True, 999999.99)

            ' Example: start 2, end 5, segment 3 of length 10 and segment 4 of length 30 give
            ' distline 40. When end is below start, the sum runs from start+1 to segCount and then
            ' from 1 to end-1.
            If endseg > startseg Then

                For t = (startseg + 1) To (endseg - 1)

                    distline += (clDoc.segments(t).GetSegLengthX(section))

                Next

            ElseIf startseg = endseg Then

                MsgBox("These cannot be the same.")

                Exit Sub

            Else

                For t = (startseg + 1) To (clDoc.segCount)

                    distline += (clDoc.segments(t).GetSegLengthX(section))

                Next

                For t = 1 To (endseg - 1)

                    distline += (clDoc.segments(t).GetSegLengthX(section))

                Next

            End If

            lt = x1 * distline

            rt = x2 * distline

            ' Hermite form y(t) = ycoeff t^3 + dycoeff t^2 + lt t + y1 gives y1 at t=0 and y2 at
            ' t=1, with slopes x1 and x2 once divided by distline. Example: y1 0, y2 10, flat
            ' ends, distline 40 gives ycoeff -20 and dycoeff 30.
            ycoeff = (-2 * y2) + rt + lt + (2 * y1)
            dycoeff = ((-rt) + (3 * y2) - (2 * lt) - (3 * y1))

            dist = 0
            lineval = 0
            dydx = 0

            ' With end = start + 1 there are no middle segments, so nothing is rewritten, yet
            ' completion is still reported.
            If endseg > startseg Then

                For i = (startseg + 1) To (endseg - 1)

                    'First
                    dist += (clDoc.segments(i).GetSegLengthX(section))
                    ' t is the fraction of the run reached at this segment's end. In the example,
                    ' segment 3 gives 0.25, so ys = 1.5625 and dys = 11.25/40 = 0.28125. The last
                    ' middle segment reaches t = 1 and lands on y2 and x2.
                    distlinecount = dist / distline

                    ys = ycoeff * (distlinecount ^ 3) + (dycoeff) * (distlinecount ^ 2) + (lt) * (distlinecount) + (y1)
                    dys = ((3 * ycoeff * (distlinecount ^ 2) + (2 * dycoeff) * (distlinecount) + (lt)) / distline)

                    ' The first middle segment starts from the start segment's end values, and
                    ' each later one from the previous computed end, which keeps the profile
                    ' continuous.
                    If i = (startseg + 1) Then

                        'Next Part
                        clDoc.segments(i).GetAlt(section, True, clDoc.segments(startseg).GetAlt(section, False, 999999.99))
                        clDoc.segments(i).GetSlope(section, True, clDoc.segments(startseg).GetSlope(section, False, 999999.99))

                        clDoc.segments(i).GetAlt(section, False, ys)
                        clDoc.segments(i).GetSlope(section, False, dys)

                    End If

                    If i <> (startseg + 1) Then

                        'Next Part
                        clDoc.segments(i).GetAlt(section, True, lineval)
                        clDoc.segments(i).GetSlope(section, True, dydx)

                        'Next Part
                        clDoc.segments(i).GetAlt(section, False, ys)
                        clDoc.segments(i).GetSlope(section, False, dys)

                    End If

                    ' Carried forward as the next segment's start values.
                    lineval = ys
                    dydx = dys

                Next

            ElseIf startseg = endseg Then

                MsgBox("These cannot be the same.")

                Exit Sub

            Else

                For i = (startseg + 1) To (clDoc.segCount)

                    'First
                    dist += (clDoc.segments(i).GetSegLengthX(section))
                    distlinecount = dist / distline

                    ys = ycoeff * (distlinecount ^ 3) + (dycoeff) * (distlinecount ^ 2) + (lt) * (distlinecount) + (y1)
                    dys = ((3 * ycoeff * (distlinecount ^ 2) + (2 * dycoeff) * (distlinecount) + (lt)) / distline)

                    If i = (startseg + 1) Then

                        'Next Part
                        clDoc.segments(i).GetAlt(section, True, clDoc.segments(startseg).GetAlt(section, False, 999999.99))
                        clDoc.segments(i).GetSlope(section, True, clDoc.segments(startseg).GetSlope(section, False, 999999.99))

                        clDoc.segments(i).GetAlt(section, False, ys)
                        clDoc.segments(i).GetSlope(section, False, dys)

                    End If

                    If i <> (startseg + 1) Then

                        'Next Part
                        clDoc.segments(i).GetAlt(section, True, lineval)
                        clDoc.segments(i).GetSlope(section, True, dydx)

                        'Next Part
                        clDoc.segments(i).GetAlt(section, False, ys)
                        clDoc.segments(i).GetSlope(section, False, dys)
                    End If

                    lineval = ys
                    dydx = dys

                Next

                ' dist keeps accumulating, so t continues on from the first part. Segment 1 always
                ' starts from the last segment's end, which is read directly when the first part
                ' was empty because start is the last segment.
                For i = 1 To (endseg - 1)

                    'First
                    dist += (clDoc.segments(i).GetSegLengthX(section))
                    distlinecount = dist / distline

                    ys = ycoeff * (distlinecount ^ 3) + (dycoeff) * (distlinecount ^ 2) + (lt) * (distlinecount) + (y1)
                    dys = ((3 * ycoeff * (distlinecount ^ 2) + (2 * dycoeff) * (distlinecount) + (lt)) / distline)

                    If startseg = clDoc.segCount And i = 1 Then

                        'Next Part
                        clDoc.segments(i).GetAlt(section, True, clDoc.segments(clDoc.segCount).GetAlt(section, False, 999999.99))
                        clDoc.segments(i).GetSlope(section, True, clDoc.segments(clDoc.segCount).GetSlope(section, False, 999999.99))

                        clDoc.segments(i).GetAlt(section, False, ys)
                        clDoc.segments(i).GetSlope(section, False, dys)

                    Else

                        'Next Part
                        clDoc.segments(i).GetAlt(section, True, lineval)
                        clDoc.segments(i).GetSlope(section, True, dydx)

                        'Next Part
                        clDoc.segments(i).GetAlt(section, False, ys)
                        clDoc.segments(i).GetSlope(section, False, dys)

                    End If
                    lineval = ys
                    dydx = dys

                Next

            End If

            ' Marked changed even on error, since segments before the failure may already be
            ' rewritten.
            clDoc.bDirty = True
            mainform.OutputLine("Transition completed.")

        Catch e1 As Exception
            clDoc.bDirty = True
            mainform.OutputLine("An error occurred: " & e1.Message)
        End Try

        ' Closes on success and on error alike; only the zero-start and same-segment cases leave
        ' it open.
        Me.Close()

    End Sub

    Private Sub bnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles bnCancel.Click

        Me.Close()

    End Sub
End Class
