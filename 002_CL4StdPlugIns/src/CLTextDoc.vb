''' <summary>
''' Supplies tools plug-ins that act on the main form's current document, plus a text document type.
''' The two bank editors open a modal dialog only when the current document reports the name
''' "CLTrackDocument", and they dispose of the dialog afterwards. The validator walks a track's
''' segments and writes to the main form's output in three cases: adjacent segment ends do not meet,
''' curve section lats pass the curve radius, or W- and F-section lats fall outside or across the
''' segment's X-section lats. Its helpers share per-segment state in fields, so BuildXArr must run
''' before CheckWalls and CheckFs for each segment.
''' </summary>
Public Class BankEdit
    Inherits CL4Lib.CL4LibToolsPlugIn

    ''' <summary>
    ''' The dialog gets the main form before the document is read. It is disposed whether or not it
    ''' was shown, because a form shown with ShowDialog is hidden, not disposed, when closed.
    ''' </summary>
    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim doc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument
        Dim frm As New frmBankEdit
        frm.SetProp(f)
        doc = f.GetCurrentDoc
        ' Any document name other than a track's leaves the dialog unshown. The current document
        ' is fetched again as a track document so that its segment count can be passed on.
        If (doc.DocName = "CLTrackDocument") Then
            trkDoc = f.GetCurrentDoc
            frm.SetDocument(doc)
            frm.SetProperties(trkDoc.segCount)
            frm.ShowDialog(f)
        End If
        frm.Dispose()
    End Sub
End Class
Public Class BankTransEdit
    Inherits CL4Lib.CL4LibToolsPlugIn

    ''' <summary>
    ''' Same flow as BankEdit, except that the main form is handed over after the document and no
    ''' segment count is passed.
    ''' </summary>
    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        Dim doc As CL4Lib.ClDocument
        Dim trkDoc As CL4Lib.ClTrkDocument
        Dim frm As New frmBankTransEdit
        doc = f.GetCurrentDoc
        If (doc.DocName = "CLTrackDocument") Then
            trkDoc = f.GetCurrentDoc
            frm.SetDocument(doc)
            frm.SetProp(f)
            frm.ShowDialog(f)
        End If
        frm.Dispose()
    End Sub
End Class
Public Class CLTextDocument
    Inherits Cl4Lib.ClDocument

    Public Filename As String
    Public FilePath As String

    ''' <summary>
    ''' Because this name differs from "CLTrackDocument", the bank editors and the validator do
    ''' nothing while a text document is current.
    ''' </summary>
    Public Overrides Function DocName() As String
        Return "TextEdit"
    End Function

End Class
#Region "Validate"
Public Class CLValidate
    Inherits CL4Lib.CL4LibToolsPlugIn

    Dim mainform As Cl4Lib.CL4Mainform
    Dim trkForm As TrackForm
    Dim CLDoc As Cl4Lib.ClDocument
    Dim CLTrkDoc As Cl4Lib.ClTrkDocument
    Dim segNode As Xml.XmlNode
    Dim startlat As Double
    Dim endlat As Double
    Dim curSeg As Integer

    ''' <summary>
    ''' Sorted start and end lats of the current segment's X-sections, filled by BuildXArr. xcnt
    ''' holds how many were found.
    ''' </summary>
    Dim xarrStart() As Double
    Dim xarrEnd() As Double
    Dim xcnt As Integer

    Public Overrides Sub PerformAction(ByVal f As Cl4Lib.CL4Mainform)
        mainform = f
        CLDoc = f.GetCurrentDoc
        If (CLDoc.DocName = "CLTrackDocument") Then
            CLTrkDoc = f.GetCurrentDoc
            Validate()
        End If
    End Sub
    ''' <summary>
    ''' Runs three passes: the locking of segment ends, the radius limits on curves, and then the
    ''' per-segment section-lat checks.
    ''' </summary>
    Private Sub Validate()
        Dim locks As Boolean = True
        Dim i As Integer
        If CLTrkDoc.segCount > 1 Then
            For i = 2 To CLTrkDoc.segCount
                ' Segments are numbered from 1. A joint locks when the start X, Y and orientation
                ' equal the previous segment's end values, and each value is turned into text and
                ' back before it is compared. Every failing joint is reported.
                If CDbl(CStr(CLTrkDoc.segments(i).GetSX)) = CDbl(CStr(CLTrkDoc.segments(i - 1).GetEX)) And CDbl(CStr(CLTrkDoc.segments(i).GetSY)) = CDbl(CStr(CLTrkDoc.segments(i - 1).GetEY)) And CDbl(CStr(CLTrkDoc.segments(i).GetSORadians)) = CDbl(CStr(CLTrkDoc.segments(i - 1).GetEORadians)) Then
                Else
                    mainform.OutputLine("Track Seg #" & i & " doesn't lock to previous.")
                    locks = False
                End If
            Next
            ' The track is treated as a closed loop, so the last segment's end must also meet the
            ' first segment's start.
            If CDbl(CStr(CLTrkDoc.segments(CLTrkDoc.segCount).GetEX)) = CDbl(CStr(CLTrkDoc.segments(1).GetSX)) And CDbl(CStr(CLTrkDoc.segments(CLTrkDoc.segCount).GetEY)) = CDbl(CStr(CLTrkDoc.segments(1).GetSY)) And CDbl(CStr(CLTrkDoc.segments(CLTrkDoc.segCount).GetEORadians)) = CDbl(CStr(CLTrkDoc.segments(1).GetSORadians)) Then
            Else
                mainform.OutputLine("Track Seg #" & CLTrkDoc.segCount & " doesn't lock to first.")
                locks = False
            End If
            If locks Then mainform.OutputLine("Segments all lock.")
        End If

        For i = 1 To CLTrkDoc.segCount
            ' Only segment types 1 and 2 are checked against the radius. A right curve (type 2)
            ' has its centre on the negative side, so its lats are checked mirrored and its X lat
            ' is the smallest of its X-section lats.
            If CLTrkDoc.segments(i).GetSegType = 1 Or CLTrkDoc.segments(i).GetSegType = 2 Then
                Dim side As Integer = 1
                Dim xLat As Double = CLTrkDoc.segments(i).GetXInLat
                If CLTrkDoc.segments(i).GetSegType = 2 Then
                    side = -1
                    ' BuildXArr reads segNode, so the node is assigned first. This overwrites the
                    ' shared arrays, which the final pass rebuilds per segment.
                    segNode = CLTrkDoc.segments(i).GetXMLNode : BuildXArr()
                    xLat = Math.Min(xarrStart(0), xarrEnd(0))
                End If
                ' Example: a type 2 segment with radius 500 and smallest X lat -520 gives side *
                ' xLat = 520, which exceeds 500 and is reported. A lat of -480 gives 480, which
                ' passes.
                If side * xLat > CLTrkDoc.segments(i).GetRadius Then
                    mainform.OutputLine("Track Seg #" & i & "  X-Section: " & xLat & " lat is beyond the center point of curve. Radius = " & CLTrkDoc.segments(i).GetRadius & ".")
                End If
                If side * CLTrkDoc.segments(i).GetWInLat > CLTrkDoc.segments(i).GetRadius Then
                    mainform.OutputLine("Track Seg #" & i & "  W-Section: " & CLTrkDoc.segments(i).GetWInLat & " lat is beyond the center point of curve. Radius = " & CLTrkDoc.segments(i).GetRadius & ".")
                End If
                If side * CLTrkDoc.segments(i).GetFInLat > CLTrkDoc.segments(i).GetRadius Then
                    mainform.OutputLine("Track Seg #" & i & "  F-Section: " & CLTrkDoc.segments(i).GetFInLat & " lat is beyond the center point of curve. Radius = " & CLTrkDoc.segments(i).GetRadius & ".")
                End If
            End If
        Next
        ' The node and the segment number must be stored before BuildXArr runs, and the arrays
        ' must be built before the checks read them.
        For i = 1 To CLTrkDoc.segCount
            segNode = CLTrkDoc.segments(i).GetXMLNode
            curSeg = i
            BuildXArr()
            CheckWalls()
            CheckFs()
        Next
    End Sub
    ''' <summary>
    ''' Collects the first child (start lat) and fourth child (end lat) of each X_SectionDescriptor
    ''' under segNode.
    ''' </summary>
    Public Sub BuildXArr()
        Dim x As System.xml.XmlNode
        Dim y As System.xml.XmlNode
        Dim firstNode As System.Xml.XmlNode
        Dim temp As Double

        Dim Z As Double
        xcnt = 0
        x = segNode.FirstChild
        Do Until x Is Nothing

            If x.Name = "X_SectionDescriptor" Then
                firstNode = x.FirstChild
                y = firstNode.NextSibling
                y = y.NextSibling
                y = y.NextSibling
                temp = CL4Lib.CenteLine.GetValue(firstNode)
                Z = CL4Lib.CenteLine.GetValue(y)
                ' When at least one descriptor is found, the arrays end up with exactly one
                ' element per descriptor, and earlier values are kept.
                ReDim Preserve xarrStart(xcnt + 0)
                ReDim Preserve xarrEnd(xcnt + 0)
                xarrStart(xcnt) = temp
                xarrEnd(xcnt) = Z
                xcnt = xcnt + 1
            End If
            x = x.NextSibling
        Loop
        ' The arrays are sorted separately, in ascending order, so index 0 holds the smallest lat
        ' and xcnt - 1 the largest. A given index need not pair values from one descriptor.
        Array.Sort(xarrStart)
        Array.Sort(xarrEnd)
    End Sub
    Public Sub CheckWalls()
        Dim x As Xml.XmlNode
        Dim y As Xml.XmlNode
        Dim endNode As Xml.XmlNode
        x = segNode.FirstChild
        Dim i As Integer
        Do Until x Is Nothing
            If x.Name = "W_SectionDescriptor" Then
                y = x.FirstChild
                endNode = y.NextSibling
                startlat = CL4Lib.CenteLine.GetValue(y)
                endlat = CL4Lib.CenteLine.GetValue(endNode)
                ' A lat below the smallest X lat is reported as outside, and one above the largest
                ' as inside. After one such report, Exit Do skips the segment's remaining
                ' W-sections.
                If startlat < xarrStart(0) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  W-Section is outside of outter lat. Startlat: " & startlat)
                    Exit Do
                End If
                If endlat < xarrEnd(0) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  W-Section is outside of outter lat. Endlat: " & endlat)
                    Exit Do
                End If

                If startlat > xarrStart(xcnt - 1) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  W-Section is inside of inner lat. Startlat: " & startlat)
                    Exit Do
                End If
                If endlat > xarrEnd(xcnt - 1) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  W-Section is inside of inner lat. Endlat: " & endlat)
                    Exit Do
                End If
                ' Finds the first X start lat at or above startlat, then requires endlat to lie
                ' within the matching pair of X end lats. Example: both arrays hold -30, 0, 30 and
                ' startlat is 10, so the loop stops at i = 2 and endlat -5, outside 0..30, is
                ' reported. This loop does not run for a single X-section.
                For i = 1 To xcnt - 1
                    If startlat <= xarrStart(i) Then
                        If startlat <= xarrStart(i) And startlat >= xarrStart(i - 1) Then
                        Else
                            mainform.OutputLine("Track Seg #" & curSeg & "  W-Section crosses X-Section boundry. Startlat:" & startlat & " X-Section start boundry:" & xarrStart(i) & " to " & xarrStart(i - 1))
                        End If
                        If endlat <= xarrEnd(i) And endlat >= xarrEnd(i - 1) Then
                        Else
                            mainform.OutputLine("Track Seg #" & curSeg & "  W-Section crosses X-Section boundry. Endlat:" & endlat & " X-Section start boundry:" & xarrEnd(i) & " to " & xarrEnd(i - 1))
                        End If
                        Exit For
                    End If
                Next
            End If
            x = x.NextSibling
        Loop
    End Sub
    ''' <summary>
    ''' Applies the same range and boundary checks as CheckWalls to each F_SectionDescriptor, with
    ''' the same early exit after an out-of-range report.
    ''' </summary>
    Public Sub CheckFs()
        Dim x As Xml.XmlNode
        Dim y As Xml.XmlNode
        Dim endNode As Xml.XmlNode
        x = segNode.FirstChild
        Dim i As Integer
        Do Until x Is Nothing
            If x.Name = "F_SectionDescriptor" Then
                y = x.FirstChild
                endNode = y.NextSibling
                startlat = CL4Lib.CenteLine.GetValue(y)
                endlat = CL4Lib.CenteLine.GetValue(endNode)
                If startlat < xarrStart(0) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  F-Section is outside of outter lat. Startlat: " & startlat)
                    Exit Do
                End If
                If endlat < xarrEnd(0) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  F-Section is outside of outter lat. Endlat: " & endlat)
                    Exit Do
                End If

                If startlat > xarrStart(xcnt - 1) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  F-Section is inside of inner lat. Startlat: " & startlat)
                    Exit Do
                End If
                If endlat > xarrEnd(xcnt - 1) Then
                    mainform.OutputLine("Track Seg #" & curSeg & "  F-Section is inside of inner lat. Endlat: " & endlat)
                    Exit Do
                End If
                For i = 1 To xcnt - 1
                    If startlat <= xarrStart(i) Then
                        If startlat <= xarrStart(i) And startlat >= xarrStart(i - 1) Then
                        Else
                            mainform.OutputLine("Track Seg #" & curSeg & "  F-Section crosses X-Section boundry. Startlat:" & startlat & " X-Section start boundry:" & xarrStart(i) & " to " & xarrStart(i - 1))
                        End If
                        If endlat <= xarrEnd(i) And endlat >= xarrEnd(i - 1) Then
                        Else
                            mainform.OutputLine("Track Seg #" & curSeg & "  F-Section crosses X-Section boundry. Endlat:" & endlat & " X-Section start boundry:" & xarrEnd(i) & " to " & xarrEnd(i - 1))
                        End If
                        Exit For
                    End If
                Next
            End If
            x = x.NextSibling
        Loop
    End Sub
End Class
#End Region
