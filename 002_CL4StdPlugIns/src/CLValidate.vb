' Checks the active track document and writes its findings to the main form's output.
' PerformAction stores the main form and document in fields, and ValidateSegLock reads them, so it
' must run after they are set. The check only reports and changes nothing. It tests that
' consecutive segments join in position and orientation, that the last segment closes back to the
' first, and that section lats on segment types 1 and 2 do not exceed the radius.
Imports CL4Lib

Public Class CLValidate : Inherits CL4LibToolsPlugIn
    Dim mainform As CL4Mainform
    Dim trackform As TrackForm

    Dim CLDoc As ClDocument
    Dim CLTrkDoc As ClTrkDocument

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        mainform = f

        CLDoc = f.GetCurrentDoc
        If CLDoc.DocName = "CLTrackDocument" Then
            CLTrkDoc = f.GetCurrentDoc
            ValidateSegLock()

        End If

    End Sub

    ''' <summary>
    ''' Segments are indexed 1 to segCount. With segCount 3, segment 2 is compared to 1, then 3 to
    ''' 2, then the end of 3 to the start of 1; X stays True only if none of these mismatch.
    ''' </summary>
    Private Sub ValidateSegLock()
        Dim i As Integer
        Dim X As Boolean = True

        If CLTrkDoc.segCount > 1 Then
            For i = 2 To CLTrkDoc.segCount
                ' Each value passes through CStr and CDbl before the comparison, so the numbers
                ' compared are the ones rendered as strings. A difference in any one of X, Y or
                ' orientation flags the joint.
                If CDbl(CStr(CLTrkDoc.segments(i).GetSX(999999.99))) <> CDbl(CStr(CLTrkDoc.segments(i - 1).GetEX(999999.99))) Or _
                        CDbl(CStr(CLTrkDoc.segments(i).GetSY(999999.99))) <> CDbl(CStr(CLTrkDoc.segments(i - 1).GetEY(999999.99))) Or _
                        CDbl(CStr(CLTrkDoc.segments(i).GetSORadians(999999.99))) <> CDbl(CStr(CLTrkDoc.segments(i - 1).GetEORadians(999999.99))) Then
                    mainform.OutputLine("Track Seg #" & i & " doesn't lock to previous.")
                    X = False
                End If
            Next
            If CDbl(CStr(CLTrkDoc.segments(CLTrkDoc.segCount).GetEX(999999.99))) <> CDbl(CStr(CLTrkDoc.segments(1).GetSX(999999.99))) Or _
                CDbl(CStr(CLTrkDoc.segments(CLTrkDoc.segCount).GetEY(999999.99))) <> CDbl(CStr(CLTrkDoc.segments(1).GetSY(999999.99))) Or _
                CDbl(CStr(CLTrkDoc.segments(CLTrkDoc.segCount).GetEORadians(999999.99))) <> CDbl(CStr(CLTrkDoc.segments(1).GetSORadians(999999.99))) Then
                mainform.OutputLine("Track Seg #" & CLTrkDoc.segCount & " doesn't lock to first.")
                X = False

            End If

            If X Then mainform.OutputLine("Segments all lock.")
        End If

        ' This loop runs even for a single segment, unlike the lock checks. Each of the three
        ' sections is tested and reported separately against the same radius.
        For i = 1 To CLTrkDoc.segCount
            If CLTrkDoc.segments(i).GetSegType = 1 Or CLTrkDoc.segments(i).GetSegType = 2 Then
                If CLTrkDoc.segments(i).GetXInLat > CLTrkDoc.segments(i).GetRadius(999999.99) Then
                    mainform.OutputLine("Track Seg #" & i & _
                    "  X-Section: " & CLTrkDoc.segments(i).GetXInLat & _
                    " lat is beyond the center point of curve. Radius = " & CLTrkDoc.segments(i).GetRadius(999999.99) & ".")

                End If
                If CLTrkDoc.segments(i).GetWInLat > CLTrkDoc.segments(i).GetRadius(999999.99) Then
                    mainform.OutputLine("Track Seg #" & i & _
                    "  W-Section: " & CLTrkDoc.segments(i).GetWInLat & _
                    " lat is beyond the center point of curve. Radius = " & CLTrkDoc.segments(i).GetRadius(999999.99) & ".")

                End If
                If CLTrkDoc.segments(i).GetFInLat > CLTrkDoc.segments(i).GetRadius(999999.99) Then
                    mainform.OutputLine("Track Seg #" & i & _
                    "  F-Section: " & CLTrkDoc.segments(i).GetFInLat & _
                    " lat is beyond the center point of curve. Radius = " & CLTrkDoc.segments(i).GetRadius(999999.99) & ".")

                End If
            End If

        Next
    End Sub

End Class
