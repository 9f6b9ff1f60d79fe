' Loads a track design from an XML file the user picks into a new track document and opens it in a
' TrackForm. PerformAction drives everything. It remembers the chosen folder and parses the file.
' It then walks the children of the root element's first child three times, collecting track
' details, trackside objects and segments in that order. Finally it derives the deepest fractal
' level and total length and starts a fresh undo history. GetDocument hands back the document
' built by the latest call.
Imports System.Xml
Imports System.IO
Imports System.Windows.Forms
Imports CL4Lib

Public Class OpenTrackXTF
    Inherits CL4Lib.CL4LibFileOpenPlugIn

    Private mainform As CL4Lib.CL4Mainform
    Private trkForm As TrackForm
    Private CLDoc As ClTrkDocument
    
    Private xmlNodeTrack As XmlNode
    Private xmlNodeTrackDesc As XmlNode
    Private xmlNodeSegments As XmlNode
    Private xmlNodeSegment As XmlNode
    Private xmlNodeTemp As XmlNode
    Private xmlNodeChild As XmlNode

    ''' <summary>
    ''' These loop and scratch values are class fields, so every call shares them and they keep the
    ''' last load's values afterwards.
    ''' </summary>
    Dim i As Integer
    Dim cnt As Integer
    Dim trklen As Double

    ''' <summary>
    ''' Returns Nothing until PerformAction has run; after a cancelled dialog it returns the new,
    ''' empty document created before the dialog was shown.
    ''' </summary>
    Public Overrides Function GetDocument() As CL4Lib.ClDocument
        Return CLDoc
    End Function

    Public Overrides Sub PerformAction(ByVal f As CL4Lib.CL4Mainform)
        mainform = f

        CLDoc = New ClTrkDocument

        Dim dlgOpen As New System.Windows.Forms.OpenFileDialog()

        CLDoc.filePath = CenteLine.GetFilePath()
        dlgOpen.InitialDirectory = CLDoc.filePath

        dlgOpen.Filter = "XTF files (*.xtf|*.xtf|All files (*.*)|*.*"
        dlgOpen.FilterIndex = 1
        dlgOpen.RestoreDirectory = True

        If dlgOpen.ShowDialog() = Windows.Forms.DialogResult.OK Then
            CLDoc.FileName = dlgOpen.FileName
            CLDoc.filePath = Path.GetDirectoryName(CLDoc.FileName)
            CenteLine.SaveFilePath(CLDoc.filePath)
            Cursor.Current = Cursors.WaitCursor
            CLDoc.segCount = 0
            CLDoc.curSeg = 0
            CLDoc.tsoCount = 0
            CLDoc.tsdcount = 0
            ' Starts the details array with one empty slot at index 0; the loop below fills that
            ' slot first, so after two details tsdcount is 2 and the array spans indices 0 to 1.
            ReDim CLDoc.tsds(CLDoc.tsdcount)

            CLDoc.document = CLDoc.FileName
            CLDoc.filePath = Path.GetDirectoryName(CLDoc.FileName)
            CLDoc.shortFileName = Path.GetFileName(CLDoc.FileName)

            CLDoc.XmlDocument = New XmlDocument

            mainform.OutputLine("Loading Track File :" & CLDoc.FileName)
            CLDoc.XmlDocument.Load(CLDoc.document)
            xmlNodeTrack = CLDoc.XmlDocument.DocumentElement
            xmlNodeTrackDesc = xmlNodeTrack.FirstChild
            xmlNodeTemp = xmlNodeTrackDesc.FirstChild
            CLDoc.bDirty = False

            mainform.OutputLine("Reading Trackside details....")
            Do Until xmlNodeTemp Is Nothing
                If xmlNodeTemp.Name = "TrackDetails" Then
                    xmlNodeChild = xmlNodeTemp.FirstChild
                    Do Until xmlNodeChild Is Nothing

                        CLDoc.tsdcount += 1
                        ReDim Preserve CLDoc.tsds(CLDoc.tsdcount - 1)
                        CLDoc.tsds(CLDoc.tsdcount - 1) = New TSD(xmlNodeChild)

                        xmlNodeChild = xmlNodeChild.NextSibling
                    Loop
                End If
                xmlNodeTemp = xmlNodeTemp.NextSibling
            Loop

            mainform.OutputLine("Reading Trackside objects....")
            xmlNodeTemp = xmlNodeTrackDesc.FirstChild
            Do Until xmlNodeTemp Is Nothing
                If xmlNodeTemp.Name = "TSOReferences" Then
                    xmlNodeChild = xmlNodeTemp.FirstChild
                    Do Until xmlNodeChild Is Nothing
                        AddTSOs(xmlNodeChild)
                        xmlNodeChild = xmlNodeChild.NextSibling
                    Loop
                End If
                xmlNodeTemp = xmlNodeTemp.NextSibling
            Loop

            mainform.OutputLine("Reading Segments....")
            ' Segments come from the last child of the description node, and only its
            ' SegmentDescriptor children are added; any other siblings are skipped.
            xmlNodeSegments = xmlNodeTrackDesc.LastChild
            xmlNodeSegment = xmlNodeSegments.FirstChild
            Do Until xmlNodeSegment Is Nothing
                If xmlNodeSegment.Name = "SegmentDescriptor" Then
                    AddSegments(xmlNodeSegment)
                End If
                xmlNodeSegment = xmlNodeSegment.NextSibling
            Loop

            'At this point we've read in the entire track design.
            'Let's get the maximum level of the fractals
            CLDoc.flevel = 0
            ' Keeps the largest FCount over segments 1 to segCount, e.g. counts 2, 5 and 3 give 5;
            ' with no segments flevel stays 0 and maxflevel keeps whatever value it had.
            For i = 1 To CLDoc.segCount
                cnt = CLDoc.segments(i).FCount
                If cnt > CLDoc.flevel Then
                    CLDoc.flevel = cnt
                    CLDoc.maxflevel = cnt
                End If
            Next

            trklen = 0
            For i = 1 To CLDoc.segCount
                trklen += CLDoc.segments(i).GetSegLength
            Next

            CLDoc.trkLen = trklen

            'Need to set up the Undo latter
            If CLDoc.CL_Undo Is Nothing = False Then
                CLDoc.CL_Undo = Nothing
            End If

            ' Any earlier undo object is dropped and a new one is built from the document's buffer
            ' and folder, so undo history starts from the freshly loaded state.
            CLDoc.CL_Undo = New Undo(CLDoc.undobuffer, CLDoc.filePath)

            mainform.OutputLine("Track Loaded.")
            trkForm = New TrackForm
            trkForm.SetDocument(CLDoc)

            trkForm.mainform = mainform

            mainform.AddForm(trkForm, CLDoc.shortFileName)
            trkForm.Show()
        End If


    End Sub

    Private Sub AddTSOs(ByVal xmlNode As XmlNode)
        CLDoc.tsoCount += 1
        CLDoc.tsos(CLDoc.tsoCount) = New TSO(xmlNode)
    End Sub

    Private Sub AddSegments(ByVal xmlNode As XmlNode)
        CLDoc.segCount += 1
        CLDoc.segments(CLDoc.segCount) = New Segment(xmlNode)
    End Sub

End Class
