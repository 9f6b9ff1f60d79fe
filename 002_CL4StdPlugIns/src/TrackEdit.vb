' Provides the standard plug-ins that open files and editors for the main form. ImportTrackWiz
' reads templates from a config file and runs a three-dialog wizard. It then copies the chosen
' template to trackwiz.xtf, fills its segments from a centerline file and passes the result to
' OpenTrackXTF.OpenFile. OpenTrackXTF parses an .xtf track into a ClTrkDocument (header values,
' trackside details and objects, segments, totals and undo) and shows it in a TrackForm. TextEdit
' opens a text file in a TextEditForm. SegmentEdit, LPEdit and FSectionEdit open their editors on
' the current document only when it is a track document.
Option Strict Off
Option Explicit On 
Imports System.Math
Imports System.Xml
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
Imports Microsoft.DirectX.Direct3DX
Imports CL4Lib
Imports CL4Lib.CL4Mainform

''' <summary>
''' PerformAction and RunTrackWizard share the wizard step, the template table and the two chosen
''' file paths through the fields below.
''' </summary>
Public Class ImportTrackWiz
    Inherits CL4Lib.CL4LibFileOpenPlugIn
    '-----------------------------------------------------------------------------------------------------------
    '   Mainform object - for communication with mainform
    '-----------------------------------------------------------------------------------------------------------
    Dim mainform As CL4Mainform
    Dim trkForm As TrackForm
    '-----------------------------------------------------------------------------------------------------------
    '   Xml Objects
    '-----------------------------------------------------------------------------------------------------------
    Dim CLDoc As ClTrkDocument
    Dim xmlNodeTrack As XmlNode
    Dim xmlNodeTrackDesc As XmlNode
    Dim xmlNodeSegments As XmlNode
    Dim xmlNodeSegment As XmlNode

    Dim xmlImportSegments As XmlNode
    Dim xmlImportSegment As XmlNode

    Dim xmlNodeTemp As XmlNode
    Dim xmlNodeChild As XmlNode
    Dim xmlImportSegmentChild As XmlNode
    '-----------------------------------------------------------------------------------------------------------
    '   Local Variables
    '-----------------------------------------------------------------------------------------------------------
    Dim i As Integer
    Dim cnt As Integer
    Dim trklen As Double

    'CL Documents:
    Dim trkWizardStep As Integer
    ''' <summary>
    ''' A relative name, so File.Exists and ReadXml resolve it against the process's current working
    ''' directory.
    ''' </summary>
    Const TRKCONFIGFILE As String = "CLTrackTemplates.xml"
    Dim TrackTemplates As DataSet
    Dim templatecount As Integer
    ''' <summary>
    ''' Column layout: row 0 holds the display text and row 1 the template file path; the second
    ''' subscript is the template index. Row 2 is allocated but never written.
    ''' </summary>
    Dim templates(,) As String

    ''' <summary>
    ''' Kept between wizard runs on the same instance and used to prefill the second dialog, so Back
    ''' and a later run both show the last entered path.
    ''' </summary>
    Dim centerlinefile As String
    Dim templatefile As String

    '=============================================================
    'General Function for retrieval of documents after the 
    'plugin function is complete.
    '=============================================================
    Public Overrides Function GetDocument() As ClDocument
        ' Returns Nothing until the wizard has once reached step 4; the opened track's document is
        ' built by a separate OpenTrackXTF instance.
        Return CLDoc
    End Function

    '=============================================================
    'Starts the Track Wizard
    '=============================================================
    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        mainform = f

        'Read in the Config File:
        TrackTemplates = New DataSet()

        ' Without the config file, the wizard never opens and no message is shown.
        If (Not System.IO.File.Exists(TRKCONFIGFILE)) Then
            Exit Sub
        End If

        Try
            TrackTemplates.ReadXml(TRKCONFIGFILE)
        Catch ex As Exception
            MsgBox("Error Reading Track Templates Config file. Make sure tags match up." & vbCr & "Will now close wizard.", MsgBoxStyle.OkOnly + MsgBoxStyle.Critical)
        Finally
        End Try

        ' Reset here so that a repeated run rebuilds the template list from the file.
        templatecount = 0

        Dim templateTable As DataTable = TrackTemplates.Tables("TrackTemplate")

        ' A config file with no TrackTemplate elements also ends the action without a message.
        If (templateTable Is Nothing) Then
            Exit Sub
        End If

        Dim row As DataRow
        For Each row In templateTable.Rows
            templatecount = templatecount + 1
            ' ReDim Preserve can only grow the last dimension, which is why the template index is
            ' the second subscript. Example: three rows where the second lacks TrackTTF give
            ' counts 1, 2→1, 2, so the third row overwrites column 1.
            ReDim Preserve templates(2, templatecount - 1)
            ' A row without a "Text" or "TrackTTF" column is not counted as a template, and its
            ' column is reused by the next row.
            Try
                templates(0, templatecount - 1) = row("Text")
                templates(1, templatecount - 1) = row("TrackTTF")
            Catch
                templatecount = templatecount - 1
            End Try

        Next

        ' Required before the wizard: step 2 sets SelectedIndex to 0, which throws on an empty
        ' combo box.
        If (templatecount = 0) Then
            Exit Sub
        End If

        trkWizardStep = 1

        RunTrackWizard()
        ' Only Finish on the third dialog leaves the step at 4; a cancel sets it to 0 and nothing
        ' is imported.
        If (trkWizardStep = 4) Then
            'Create new document and add to the document list
            CLDoc = New ClTrkDocument
            Cursor.Current = Cursors.WaitCursor
            CLDoc.segCount = 0
            CLDoc.curSeg = 0
            CLDoc.tsoCount = 0
            CLDoc.tsdcount = 0
            ' tsds starts with a single element while tsdcount is 0.
            ReDim CLDoc.tsds(CLDoc.tsdcount)
            mainform.OutputLine("Importing Track File....")

            'Delete file if already exists:
            If (System.IO.File.Exists(CenteLine.GetFilePath + "\trackwiz.xtf")) Then
                System.IO.File.Delete(CenteLine.GetFilePath + "\trackwiz.xtf")
            End If
            'Copy Template to file
            System.IO.File.Copy(templatefile, CenteLine.GetFilePath + "\trackwiz.xtf")

            '*********************************************************************8
            Dim doc As XmlDocument = New XmlDocument
            Dim importSegDoc As XmlDocument = New XmlDocument
            ' With no resolver, external resources such as DTDs referenced by the centerline file
            ' are not fetched.
            doc.XmlResolver = Nothing
            doc.Load(centerlinefile)
            ' Each child of the centerline root is one imported segment. Its first six children
            ' are copied in order into six template fields.
            xmlImportSegments = doc.DocumentElement
            importSegDoc.Load(CenteLine.GetFilePath() + "\trackwiz.xtf")
            xmlNodeTrack = importSegDoc.DocumentElement
            xmlNodeTrackDesc = xmlNodeTrack.FirstChild
            xmlNodeTemp = xmlNodeTrackDesc.FirstChild
            xmlNodeTemp = xmlNodeTemp.NextSibling
            xmlNodeTemp = xmlNodeTemp.NextSibling
            xmlNodeTemp = xmlNodeTemp.NextSibling
            xmlNodeTemp = xmlNodeTemp.NextSibling
            xmlNodeTemp = xmlNodeTemp.NextSibling
            'Read Segments
            mainform.OutputLine("Importing Segments....")
            ' The segments container is the last child of the template's description node, and its
            ' first segment serves as the pattern for all imported ones.
            xmlNodeSegments = xmlNodeTrackDesc.LastChild
            xmlImportSegment = xmlImportSegments.FirstChild
            xmlNodeSegment = xmlNodeSegments.FirstChild
            Dim seg As XmlNode = xmlNodeSegment


            While (Not xmlImportSegment Is Nothing)
                ' The first imported segment fills the template's first segment in place. Every
                ' later one fills a clone of that segment, appended to the same parent. Example:
                ' three centerline segments give one filled template segment plus two appended
                ' clones.
                If (seg Is Nothing) Then
                    seg = xmlNodeSegment.Clone()
                    xmlNodeSegment.ParentNode.AppendChild(seg)
                End If
                ' Finds segment_type by name. It must exist and be followed by at least five
                ' siblings, because the six copies below step through NextSibling without checks.
                xmlNodeTemp = seg.FirstChild
                While (Not xmlNodeTemp Is Nothing)
                    If xmlNodeTemp.Name = "segment_type" Then Exit While
                    xmlNodeTemp = xmlNodeTemp.NextSibling
                End While
                xmlImportSegmentChild = xmlImportSegment.FirstChild

                ' Copies the import segment's first child into segment_type. Each following pair
                ' of siblings is then copied in the same order, so both files must list these six
                ' fields in matching order.
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlNodeTemp = xmlNodeTemp.NextSibling
                xmlImportSegmentChild = xmlImportSegmentChild.NextSibling
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlNodeTemp = xmlNodeTemp.NextSibling
                xmlImportSegmentChild = xmlImportSegmentChild.NextSibling
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlNodeTemp = xmlNodeTemp.NextSibling
                xmlImportSegmentChild = xmlImportSegmentChild.NextSibling
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlNodeTemp = xmlNodeTemp.NextSibling
                xmlImportSegmentChild = xmlImportSegmentChild.NextSibling
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlNodeTemp = xmlNodeTemp.NextSibling
                xmlImportSegmentChild = xmlImportSegmentChild.NextSibling
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlNodeTemp = xmlNodeTemp.NextSibling
                xmlImportSegmentChild = xmlImportSegmentChild.NextSibling
                CenteLine.SetValue(xmlNodeTemp, CenteLine.GetValue(xmlImportSegmentChild), False)

                xmlImportSegment = xmlImportSegment.NextSibling
                ' Clearing seg makes the next imported segment take the clone path above.
                seg = Nothing
            End While

            '*******************************************************************************
            importSegDoc.Save(CenteLine.GetFilePath() + "\trackwiz.xtf")

            mainform.OutputLine("Importing Completed.")
            Dim openTrk As OpenTrackXTF = New OpenTrackXTF
            openTrk.OpenFile(CenteLine.GetFilePath + "\trackwiz.xtf", mainform)
        End If

    End Sub

    '=============================================================================
    'Subroutine to run the Track Wizard.
    '=============================================================================
    Private Sub RunTrackWizard()
        ' A step machine: 0 closes, 1 to 3 show the three dialogs, and 4 means finished. Each
        ' dialog's btnPressed picks the next step. Example: Next, Next, Finish goes 1→2→3→4, while
        ' Back on the third dialog returns to 2. The loop only exits through Return at steps 0 and
        ' 4.
        While (1)
            Select Case (trkWizardStep)
                Case 0 'Close Wizard
                    Return
                Case 1 'First prompt
                    Dim firstStep As frmTrackWiz1 = New frmTrackWiz1()
                    ' Shown modally with the main form as owner, so the loop continues only after
                    ' the dialog closes.
                    firstStep.ShowDialog(mainform)
                    If firstStep.btnPressed = 0 Then
                        trkWizardStep = 0
                    Else
                        trkWizardStep = 2
                    End If
                    firstStep.Dispose()
                Case 2 'Second Prompt:
                    Dim secondStep As frmTrackWiz2 = New frmTrackWiz2()
                    secondStep.tbCenterLineFile.Text = centerlinefile
                    For i = 0 To templatecount - 1
                        secondStep.cbTemplates.Items.Add(templates(0, i))
                    Next
                    ' The template choice is reset to the first entry each time this dialog opens,
                    ' even after Back.
                    secondStep.cbTemplates.SelectedIndex = 0
                    secondStep.ShowDialog(mainform)
                    ' Any other btnPressed value leaves the step at 2, so the same dialog is shown
                    ' again.
                    Select Case secondStep.btnPressed
                        Case 0
                            trkWizardStep = 0
                        Case 1
                            trkWizardStep = 1
                        Case 2
                            trkWizardStep = 3
                            centerlinefile = secondStep.tbCenterLineFile.Text
                            ' The selected combo index matches the template column, because items
                            ' were added in column order.
                            templatefile = templates(1, secondStep.cbTemplates.SelectedIndex)
                    End Select
                    secondStep.Dispose()
                Case 3
                    Dim thirdStep As frmTrackWiz3 = New frmTrackWiz3()
                    thirdStep.ShowDialog(mainform)
                    Select Case thirdStep.btnPressed
                        Case 0 'Cancel
                            trkWizardStep = 0
                        Case 1
                            trkWizardStep = 2
                        Case 2
                            trkWizardStep = 4
                    End Select
                    thirdStep.Dispose()
                Case 4
                    Return
            End Select
        End While
    End Sub
End Class


Public Class OpenTrackXTF
    Inherits CL4Lib.CL4LibFileOpenPlugIn

    '-----------------------------------------------------------------------------------------------------------
    '   Mainform object - for communication with mainform
    '-----------------------------------------------------------------------------------------------------------
    Dim mainform As CL4Mainform
    Dim trkForm As TrackForm
    '-----------------------------------------------------------------------------------------------------------
    '   Xml Objects
    '-----------------------------------------------------------------------------------------------------------
    Dim CLDoc As ClTrkDocument
    Dim xmlNodeTrack As XmlNode
    Dim xmlNodeTrackDesc As XmlNode
    Dim xmlNodeSegments As XmlNode
    Dim xmlNodeSegment As XmlNode

    Dim xmlNodeTemp As XmlNode
    Dim xmlNodeChild As XmlNode
    '-----------------------------------------------------------------------------------------------------------
    '   Local Variables
    '-----------------------------------------------------------------------------------------------------------
    Dim i As Integer
    Dim cnt As Integer
    Dim trklen As Double

    '=============================================================
    'General Function for retrieval of documents after the 
    'plugin function is complete.
    '=============================================================
    Public Overrides Function GetDocument() As ClDocument
        Return CLDoc
    End Function

    '=============================================================
    'Function for this function is to call open file dialogue.
    'Then after retrieving file name it will call openFile function
    '=============================================================
    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)

        '----------------------------------------------------------------------------------------
        'Open Track XTF file
        '   Shows a Open file dialogue and open track xtf file
        '----------------------------------------------------------------------------------------
        Dim openDoc As New OpenFileDialog

        ' Starts in the folder last stored with CenteLine.SaveFilePath.
        openDoc.InitialDirectory = CenteLine.GetFilePath
        openDoc.Filter = "XTF files (*.xtf|*.xtf|All files (*.*)|*.*"
        openDoc.FilterIndex = 1
        openDoc.RestoreDirectory = True

        If openDoc.ShowDialog() = DialogResult.OK Then
            ' The wizard also calls OpenFile directly, so all track loading goes through one path.
            OpenFile(openDoc.FileName(), f)
        End If

    End Sub


    '=============================================================
    'Area For Adding Functions and Subroutines
    '=============================================================
    '---------------------------------------------------------------------------------------------------------------
    '   Opens File
    '---------------------------------------------------------------------------------------------------------------
    Public Sub OpenFile(ByVal _filename As String, ByVal _f As CL4Mainform)
        mainform = _f

        'Create new document and add to the document list
        CLDoc = New ClTrkDocument

        CLDoc.FileName = _filename
        CLDoc.filePath = System.IO.Path.GetDirectoryName(CLDoc.FileName)
        ' Remembering the folder makes later open dialogs start there.
        CenteLine.SaveFilePath(CLDoc.filePath)

        Cursor.Current = Cursors.WaitCursor

        ' The TSO and segment counts start at 0 because AddTSOs and AddSegments increment before
        ' storing, so those arrays are used from index 1.
        CLDoc.segCount = 0
        CLDoc.curSeg = 0
        CLDoc.tsoCount = 0

        CLDoc.tsdcount = 0
        ReDim CLDoc.tsds(CLDoc.tsdcount)
        CLDoc.document = CLDoc.FileName

        CLDoc.filePath = System.IO.Path.GetDirectoryName(CLDoc.FileName)
        CLDoc.shortFileName = System.IO.Path.GetFileName(CLDoc.FileName)


        CLDoc.XmlDocument = New XmlDocument
        mainform.OutputLine("Loading Track File :" & CLDoc.FileName)
        ' Keeps the loader from fetching external resources referenced by the track file.
        CLDoc.XmlDocument.XmlResolver = Nothing
        CLDoc.XmlDocument.Load(CLDoc.document)
        xmlNodeTrack = CLDoc.XmlDocument.DocumentElement      'this should be a Track node
        xmlNodeTrackDesc = xmlNodeTrack.FirstChild
        ' Header values are read only by position. The second to sixth children of the description
        ' node become night, nightred, nightgreen, nightblue and northAngle, so inserting or
        ' reordering header elements shifts every value.
        xmlNodeTemp = xmlNodeTrackDesc.FirstChild
        xmlNodeTemp = xmlNodeTemp.NextSibling   'Skip the GPS Track

        CLDoc.night = CenteLine.GetValue(xmlNodeTemp)
        xmlNodeTemp = xmlNodeTemp.NextSibling   'Skip the Track Name

        CLDoc.nightred = CenteLine.GetValue(xmlNodeTemp)
        xmlNodeTemp = xmlNodeTemp.NextSibling
        CLDoc.nightgreen = CenteLine.GetValue(xmlNodeTemp)
        xmlNodeTemp = xmlNodeTemp.NextSibling
        CLDoc.nightblue = CenteLine.GetValue(xmlNodeTemp)
        xmlNodeTemp = xmlNodeTemp.NextSibling   'Skip to the Northangle
        CLDoc.northAngle = CenteLine.GetValue(xmlNodeTemp)
        ' A freshly loaded document starts with no unsaved changes.
        CLDoc.bDirty = False

        '--------------------------------
        '   Read TSD from file
        '--------------------------------
        mainform.OutputLine("Reading Trackside details....")

        ' The scan continues from the northAngle node, so only TrackDetails elements after it are
        ' read. Every such element's children are appended.
        Do Until xmlNodeTemp Is Nothing

            If xmlNodeTemp.Name = "TrackDetails" Then
                xmlNodeChild = xmlNodeTemp.FirstChild
                Do Until xmlNodeChild Is Nothing
                    CLDoc.tsdcount += 1
                    ' Example: the first detail sets tsdcount to 1 and keeps tsds at one element,
                    ' index 0. The second grows it to two, so details sit at 0 to tsdcount-1.
                    ReDim Preserve CLDoc.tsds(CLDoc.tsdcount - 1)
                    CLDoc.tsds(CLDoc.tsdcount - 1) = New TSD(xmlNodeChild)
                    xmlNodeChild = xmlNodeChild.NextSibling
                Loop
            End If
            xmlNodeTemp = xmlNodeTemp.NextSibling
        Loop

        '--------------------------------
        '   Read TSO objects
        '--------------------------------
        mainform.OutputLine("Reading Trackside objects....")

        ' Unlike the details scan, the TSO scan restarts at the description's first child.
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

        '--------------------------------
        '   Read Segments
        '--------------------------------
        mainform.OutputLine("Reading Segments....")
        ' As in the wizard template, segments are the last child of the description;
        ' non-SegmentDescriptor children are skipped.
        xmlNodeSegments = xmlNodeTrackDesc.LastChild
        xmlNodeSegment = xmlNodeSegments.FirstChild
        Do Until xmlNodeSegment Is Nothing
            If xmlNodeSegment.Name = "SegmentDescriptor" Then
                AddSegments(xmlNodeSegment)
            End If
            xmlNodeSegment = xmlNodeSegment.NextSibling
        Loop
        '--------------------------------
        'Read the facility level info from the file.
        '--------------------------------
        CLDoc.flevel = 0
        ' Finds the largest FCount over segments 1 to segCount. Example: counts 2, 5 and 3 give
        ' flevel 5. If no count exceeds 0, flevel stays 0 and maxflevel is not assigned.
        For i = 1 To CLDoc.segCount
            cnt = CInt(CLDoc.segments(i).FCount)
            If cnt > CLDoc.flevel Then
                CLDoc.flevel = cnt
                CLDoc.maxflevel = cnt
            End If
        Next
        ' trklen is a field, so it is reset before each file's sum; e.g. segments of 100 and 250
        ' give 350.
        trklen = 0
        For i = 1 To CLDoc.segCount
            trklen = trklen + CLDoc.segments(i).GetSegLength()
        Next
        CLDoc.trkLen = trklen

        If (Not CLDoc.CL_Undo Is Nothing) Then
            CLDoc.CL_Undo = Nothing
        End If
        ' Every load gets a fresh undo history, built from the shared undo buffer setting and the
        ' track's folder.
        CLDoc.CL_Undo = New Undo(CenteLine.GetUndoBuffer, CLDoc.filePath)

        mainform.OutputLine("Track Loaded.")

        trkForm = New TrackForm()
        trkForm.SetDocument(CLDoc)
        ' The form gets the document and main form before Show, so it has both when it first
        ' loads.
        trkForm.mainform = mainform

        ' The window is registered under the short file name as its title.
        mainform.AddForm(trkForm, CLDoc.shortFileName)

        trkForm.Show()
    End Sub

    '----------------------------------------------------------------------------------------------------------------
    '   Add TSO
    '       Function add new added TSO to the TSO array
    '       This function will call back by xml readers
    '----------------------------------------------------------------------------------------------------------------
    Private Sub AddTSOs(ByVal node As XmlNode)
        ' tsos is not resized here, so it must already hold index tsoCount for every reference in
        ' the file.
        CLDoc.tsoCount += 1
        CLDoc.tsos(CLDoc.tsoCount) = New TSO(node)

    End Sub

    '----------------------------------------------------------------------------------------------------------------
    '   Add Segments
    '       Function add new added Segments to the Segment array
    '       This function will call back by xml readers
    '----------------------------------------------------------------------------------------------------------------
    Private Sub AddSegments(ByVal node As XmlNode)
        ' As with TSOs, segments are stored from index 1 and the array is not grown here.
        CLDoc.segCount += 1
        CLDoc.segments(CLDoc.segCount) = New Segment(node)
    End Sub

End Class


Public Class TextEdit
    Inherits CL4Lib.CL4LibFileOpenPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        '----------------------------------------------------------------------------------------
        'Open text document for editing:
        '   Shows a Open file dialogue and opens a text window for editing
        '----------------------------------------------------------------------------------------
        Dim openDoc As New OpenFileDialog
        Dim tDoc As CLTextDocument = New CLTextDocument


        ' Opens in the last saved folder; the path is replaced once a file is chosen.
        tDoc.FilePath = CenteLine.GetFilePath
        openDoc.InitialDirectory = tDoc.FilePath
        openDoc.Filter = "Txt files (*.txt|*.txt|All files (*.*)|*.*"
        openDoc.FilterIndex = 1
        openDoc.RestoreDirectory = True

        If openDoc.ShowDialog() = DialogResult.OK Then
            tDoc.Filename = openDoc.FileName()
            tDoc.FilePath = System.IO.Path.GetDirectoryName(tDoc.Filename)
            CenteLine.SaveFilePath(tDoc.FilePath)
            Cursor.Current = Cursors.WaitCursor

            Dim editForm As TextEditForm = New TextEditForm()
            ' Both setters must run before Show, because TextEditForm's Load reads the document's
            ' file name and OnSave writes to the main form.
            editForm.SetProp(f)

            editForm.SetDocument(tDoc)

            ' Text windows are titled with the full path, while track windows use the short name.
            f.AddForm(editForm, tDoc.Filename)

            editForm.Show()
        End If
    End Sub
End Class

Public Class SegmentEdit
    Inherits CL4Lib.CL4LibSegmentPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        ' The form is created and linked to the main form even when no track document is current,
        ' but then it is never shown.
        Dim segformx As frmSegmentEdit = New frmSegmentEdit
        segformx.SetProp(f)
        Dim clds As CL4Lib.ClDocument = f.GetCurrentDoc()
        ' Opening requires a current document, and only one whose DocName is CLTrackDocument gets
        ' an editor.
        If clds.DocName = ("CLTrackDocument") Then
            ' Option Strict Off allows this implicit narrowing from ClDocument to ClTrkDocument,
            ' which the DocName check above guards.
            Dim cltrkdc As CL4Lib.ClTrkDocument = f.GetCurrentDoc()
            segformx.SetDocument(clds)
            ' The "S:" prefix tells the segment editor window apart from other windows on the same
            ' track.
            f.AddForm(segformx, "S:" & cltrkdc.shortFileName)
            segformx.Show()
        End If
    End Sub

End Class

Public Class LPEdit
    Inherits CL4Lib.CL4LibTrackAIPlugIn

    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        Dim lpForm As frmLPEdit = New frmLPEdit()
        lpForm.SetProp(f)
        Dim clds As CL4Lib.ClDocument = f.GetCurrentDoc()
        ' Same pattern as SegmentEdit: the editor opens only on a current track document, titled
        ' with "LP:" and the short file name.
        If clds.DocName = ("CLTrackDocument") Then
            Dim cltrkdc As CL4Lib.ClTrkDocument = f.GetCurrentDoc()
            lpForm.SetDocument(clds)
            f.AddForm(lpForm, "LP:" & cltrkdc.shortFileName)
            lpForm.Show()
        End If
    End Sub

End Class


Public Class FSectionEdit
    Inherits CL4Lib.CL4LibFSectionPlugIn

    '=================================================================================================
    'Opens the facility and slopes editor 
    '=================================================================================================
    Public Overrides Sub PerformAction(ByVal f As CL4Mainform)
        Dim ftForm As frmFSectionEdit = New frmFSectionEdit()
        ftForm.SetProp(f)
        Dim clds As CL4Lib.ClDocument = f.GetCurrentDoc()
        ' Same track-document check; the facility and slopes window is titled with "F:" and the
        ' short file name.
        If clds.DocName = ("CLTrackDocument") Then
            Dim cltrkdc As CL4Lib.ClTrkDocument = f.GetCurrentDoc()
            ftForm.SetDocument(clds)
            f.AddForm(ftForm, "F:" & cltrkdc.shortFileName)
            ftForm.Show()
        End If
    End Sub
End Class
