' Builds a Windows Forms front end that runs one of three DirectX command-line mesh converters as
' a separate process. The selected tab decides each run: GetProgramName picks the executable,
' GetFilenameExt picks the source extension, and GetCommandLineSwitches turns that tab's check
' boxes into switches. mnuConvert_Click validates the source and destination, then calls
' RunConvertApp either once for a single file or once per matching file in a folder, each time
' waiting for the converter to exit. The tools folder in m_ToolsPath is found at startup from a
' default path or the registry, can be changed from a menu, and is shared by the existence checks
' and the launch. m_AppWinStyle, toggled from a menu, sets the console window style for every
' launch.
Option Strict On
Option Explicit On 

Imports Microsoft.Win32 'needed to read DX SDK path from the Windows Registry
Imports System.IO 'needed to get extension and filename from full file paths and detect if files exist
Imports System.Reflection
Imports winconvx.CBrowseFolder 'custom windows folder browser class 

Public Class frmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Filter strings for OpenFileDialog1, made of description|pattern pairs; mnuSelectSource_Click
    ''' picks one according to the selected tab.
    ''' </summary>
    Private Const SUPPORTED_3DS_TYPES As String = "All Supported File Types|*.3ds|3D Studio (*.3ds)|*.3ds|All Files (*.*)|*.*"
    Private Const SUPPORTED_X_TYPES As String = "All Supported File Types|*.x|X-File (*.x)|*.x|All Files (*.*)|*.*"
    Private Const SUPPORTED_XOF_TYPES As String = "All Supported File Types|*.xof|XOF File (*.xof)|*.xof|All Files (*.*)|*.*"
    ''' <summary>
    ''' These are compared case-insensitively against single source files and used as the folder
    ''' search pattern; EXTENSION_XFILE is also the extension of every output file, whichever
    ''' converter runs.
    ''' </summary>
    Private Const EXTENSION_XFILE As String = ".x"
    Private Const EXTENSION_XOFFILE As String = ".xof"
    Private Const EXTENSION_3DSFILE As String = ".3ds"
    ''' <summary>
    ''' This is the first folder GetExternalToolsPath probes; like every tools path here it ends
    ''' with a backslash, so executable names can be appended directly.
    ''' </summary>
    Private Const DEF_TOOLS_PATH As String = "C:\DXSDK\Extras\Direct3D\Old DXUtilities\"
    Private Const APP_CONV3DS As String = "conv3ds.exe"
    Private Const APP_CONVX As String = "convx.exe"
    Private Const APP_CONVXOF As String = "convxof.exe"

    ''' <summary>
    ''' Startup folder, always with a trailing backslash; GetExternalToolsPath returns it when no
    ''' other candidate holds a converter.
    ''' </summary>
    Private m_AppPath As String
    ''' <summary>
    ''' Folder the converters are looked up in and launched from; FoundExecutable, RunConvertApp and
    ''' the tools path menu all share it.
    ''' </summary>
    Private m_ToolsPath As String
    ''' <summary>
    ''' Window style passed to Shell for each converter launch; mnuHideDOS_Click switches it between
    ''' Hide and NormalFocus.
    ''' </summary>
    Private m_AppWinStyle As AppWinStyle = AppWinStyle.NormalFocus

    'these constants are copied from the VB6 DXUTILS.BAS sample since we don't have the VB.NET version
    Private Const m_sSDKPath As String = "Software\Microsoft\DirectX SDK"
    ''' <summary>
    ''' Value names under m_sSDKPath, which GetExternalToolsPath tries in the order 9, 8.1, 8.
    ''' </summary>
    Private Const m_sSDK9Key As String = "DX9SDK Samples Path"
    Private Const m_sSDK81Key As String = "DX81SDK Samples Path"
    Private Const m_sSDK8Key As String = "DX8SDK Samples Path"

    ''' <summary>
    ''' A single folder picker reused by the source, destination and tools path menus; WithEvents
    ''' lets m_oBrowse_SelectionChange handle its SelectionChange event.
    ''' </summary>
    Private WithEvents m_oBrowse As New CBrowseFolder

#Region " Windows Form Designer generated code "

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' The application path must be set before GetExternalToolsPath runs, because that function
        ' falls back to it.
        m_AppPath = Application.StartupPath
        If m_AppPath.EndsWith("\") = False Then m_AppPath += "\"
        m_ToolsPath = GetExternalToolsPath()

        ' Item order matters: GetCommandLineSwitches appends SelectedIndex directly after -v, so
        ' "Detailed Information" at index 2 yields -v2.
        cboVerboseLevel.Items.Add("Verbose Mode Off")
        cboVerboseLevel.Items.Add("General Information")
        cboVerboseLevel.Items.Add("Detailed Information")
        cboVerboseLevel.Items.Add("Very Verbose")
        cboVerboseLevel.SelectedIndex = 0

        ' Kept in the same order as the Select Case in GetCommandLineSwitches, which maps the
        ' index, not the displayed text, to the -e argument.
        cboMapExtension.Items.Add(".bmp")
        cboMapExtension.Items.Add(".jpg")
        cboMapExtension.Items.Add(".tga")
        cboMapExtension.Items.Add(".png")
        cboMapExtension.Items.Add(".ppm")
        cboMapExtension.Items.Add(".dib")
        cboMapExtension.SelectedIndex = 0

        ' Starting values for the numeric fields that are passed, quoted, as switch arguments;
        ' cmdConv3dsDefault_Click restores the same values.
        txtFaceColorAlpha.Text = "1.0"
        txtFaceColorAlphaMax.Text = "1.0"
        txtScaleFactor.Text = "1.0"

        Text = Application.ProductName
    End Sub

#End Region

#Region " Startup and Exiting Routines "

    <STAThread()> _
    Public Shared Sub Main()
        Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' The button and the menu item share one exit path through Close.
    ''' </summary>
    Private Sub CmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdExit.Click
        mnuExit_Click(sender, e)
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Close()
    End Sub

#End Region

#Region " About Box "

    Private Sub mnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        MsgBox( _
           Application.ProductName & " (" & [Assembly].GetExecutingAssembly.GetName.Name & ")" & vbCrLf & _
           "Version: " & Application.ProductVersion & vbCrLf & vbCrLf & _
           "(c)2002 Sample Author" & vbCrLf & _
           "http://www.sample-author.example/" & vbCrLf & vbCrLf & _
           "This program is FREEWARE and comes with absolutely no" & vbCrLf & _
           "warrantee or guarantees as to fitness or correctness.", _
           MsgBoxStyle.Information, "About...")
    End Sub

#End Region

#Region " Button/Menu Actions "

    ''' <summary>
    ''' Checks run in a fixed order before anything is launched: converter present, destination
    ''' given and existing, then source given, existing and, for a single file, of the tab's
    ''' extension. Each failure shows a message and returns before the controls are disabled.
    ''' </summary>
    Private Sub mnuConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuConvert.Click

        'convert the selected file(s)

        Dim sSource As String = txtSrc.Text.Trim()
        Dim sDestination As String = txtDest.Text.Trim()
        Dim sProgram As String = GetProgramName()
        Dim i As Int32, iCount As Int32

        If FoundExecutable() = False Then
            MsgBox( _
               "The required program """ & sProgram & """" & _
                  " can't be found." & vbCrLf & vbCrLf & _
                  "You must install the Microsoft DirectX SDK Extras to get this application.", _
               MsgBoxStyle.Exclamation, Application.ProductName)
            Exit Sub
        End If

        Dim sSwitches As String = GetCommandLineSwitches()

        If sDestination = "" Then
            MsgBox("You must specify a destination path first.", MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End If

        ' The trailing backslash is trimmed so Dir tests the folder itself; an empty result means
        ' the folder does not exist.
        If Dir(sDestination.TrimEnd("\"c), FileAttribute.Directory) = "" Then
            MsgBox("The specified destination path could not be found.", MsgBoxStyle.Information, Application.ProductName)
            Exit Sub
        End If

        ' From here on sDestination ends with a backslash, so a file name can be appended to it.
        If sDestination.EndsWith("\") = False Then sDestination += "\"

        If chkConvertFolder.CheckState = CheckState.Checked Then
            If sSource = "" Then
                MsgBox("You must specify the source path first.", MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            If Dir(sSource, FileAttribute.Directory) = "" Then
                MsgBox("The specified source folder could not be found.", MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If
            If sSource.EndsWith("\") = False Then sSource += "\"

            ' Lists only files matching the tab's extension, for example *.3ds on the conv3ds tab.
            Dim objFileList As New CFileList(sSource, "*" & GetFilenameExt())
            If objFileList.Count = 0 Then
                MsgBox("The specified source folder does not contain any valid files.", MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            'disable the controls while converting
            CmdConvert.Enabled = False
            mnuConvert.Enabled = False

            iCount = 0  'keep a running total of the number of files converted
            ' Files are indexed from 1 to Count. Each output keeps the source base name with .x,
            ' so "ship.3ds" becomes the destination folder plus "ship.x".
            For i = 1 To objFileList.Count
                lblStatus.Text = "Converting file " & i.ToString & " of " & CStr(objFileList.Count) & "..."
                ' DoEvents lets the status label repaint before the launch blocks the UI thread.
                Application.DoEvents()
                ' The loop stops at the first launch that throws, and iCount then covers only the
                ' files before it: with 5 files and the third failing, it reports 2.
                If RunConvertApp(sProgram, sSwitches, sSource & objFileList.GetFilename(i), _
                  sDestination & Path.GetFileNameWithoutExtension(objFileList.GetFilename(i)) & EXTENSION_XFILE) = False Then
                    Exit For
                End If
                iCount += 1 'increment the counter only if the file is successfully converted
            Next
            lblStatus.Text = "Done..."
            Application.DoEvents()
            MsgBox("Finished converting " & iCount.ToString & " file(s)...", MsgBoxStyle.Information, Application.ProductName)
        Else
            If sSource = "" Then
                MsgBox("You must specify a source file first.", MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            If Dir(sSource, FileAttribute.Normal) = "" Then
                MsgBox("The specified source file could not be found.", MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            ' Both sides are compared in upper case, so "MODEL.3DS" matches ".3ds".
            If Path.GetExtension(sSource).ToUpper() <> GetFilenameExt.ToUpper Then
                MsgBox("The specified source file does not have the correct extension.", MsgBoxStyle.Information, Application.ProductName)
                Exit Sub
            End If

            sDestination += Path.GetFileNameWithoutExtension(sSource) & EXTENSION_XFILE

            'disable the controls while converting
            CmdConvert.Enabled = False
            mnuConvert.Enabled = False
            lblStatus.Text = "Converting file..."

            Application.DoEvents()
            ' RunConvertApp shows its own message if the launch fails, and the controls are
            ' re-enabled below either way.
            RunConvertApp(sProgram, sSwitches, sSource, sDestination)
        End If

        'enable the controls
        CmdConvert.Enabled = True
        mnuConvert.Enabled = True
        lblStatus.Text = ""


    End Sub

    Private Sub CmdConvert_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdConvert.Click
        mnuConvert_Click(sender, e)
    End Sub

    Private Sub mnuSelectSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectSource.Click

        Dim sNewPath As String

        ' In folder mode the picker's result is stored with a trailing backslash; an empty result
        ' leaves txtSrc as it was.
        If chkConvertFolder.CheckState = CheckState.Checked Then
            sNewPath = m_oBrowse.ShowDialog(Handle, "Select the location of the files to convert:", txtSrc.Text, _
                  CBrowseFolder.BrowseDialogFlags.enDefaultDialog)
            If sNewPath <> "" Then
                If sNewPath.EndsWith("\") = False Then sNewPath += "\"
                txtSrc.Text = sNewPath
            End If
        Else
            If TabControl1.SelectedTab Is TabConv3ds Then
                OpenFileDialog1.Filter = SUPPORTED_3DS_TYPES
            ElseIf TabControl1.SelectedTab Is TabConvx Then
                OpenFileDialog1.Filter = SUPPORTED_X_TYPES
            Else
                OpenFileDialog1.Filter = SUPPORTED_XOF_TYPES
            End If
            OpenFileDialog1.Title = "Open Mesh File"
            ' The return value is not read; the chosen file reaches txtSrc through
            ' OpenFileDialog1_FileOk.
            OpenFileDialog1.ShowDialog()
        End If

        ' Whichever branch ran, the source text is selected and focused so it can be edited or
        ' replaced.
        txtSrc.SelectionStart = 0
        txtSrc.SelectionLength = Len(txtSrc.Text)
        txtSrc.Focus()

    End Sub

    Private Sub mnuSelectDestination_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuSelectDestination.Click

        Dim sNewPath As String = m_oBrowse.ShowDialog(Handle, "Select the location to save the converted files:", txtDest.Text, _
             CBrowseFolder.BrowseDialogFlags.enDefaultDialog)
        If sNewPath <> "" Then
            If sNewPath.EndsWith("\") = False Then sNewPath += "\"
            txtDest.Text = sNewPath
        End If

    End Sub

    Private Sub CmdBrowseSource_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBrowseSource.Click
        mnuSelectSource_Click(sender, e)
    End Sub

    Private Sub CmdBrowseDestination_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CmdBrowseDestination.Click
        mnuSelectDestination_Click(sender, e)
    End Sub

    Private Sub mnuToolsPath_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuToolsPath.Click
        Dim sNewPath As String = m_oBrowse.ShowDialog(Handle, "Select the location of the DX Utilities folder:", m_ToolsPath, _
            CBrowseFolder.BrowseDialogFlags.enDefaultDialog)
        If sNewPath <> "" Then
            If sNewPath.EndsWith("\") = False Then sNewPath += "\"
            ' The new path is kept even when it holds no converter; the message is only a warning,
            ' and FoundExecutable blocks conversion later.
            m_ToolsPath = sNewPath
            If TestToolsPath(sNewPath) = False Then
                MsgBox("The specified folder does not contain the required DX Utilities.", MsgBoxStyle.Information, Application.ProductName)
            End If
        End If

    End Sub

    Private Sub mnuHideDOS_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHideDOS.Click
        ' Checked flips on every click, and the matching style applies from the next converter
        ' launch.
        Dim bChecked As Boolean = True
        mnuHideDOS.Checked = Not mnuHideDOS.Checked
        If mnuHideDOS.Checked = bChecked Then
            m_AppWinStyle = AppWinStyle.Hide
        Else
            m_AppWinStyle = AppWinStyle.NormalFocus
        End If
    End Sub

    Private Sub mnuResetAll_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuResetAll.Click
        ' Reuses the three per-tab default handlers, then resets the shared state they don't
        ' touch.
        cmdConv3dsDefault_Click(sender, e)
        cmdConvxDefault_Click(sender, e)
        cmdConvxofDefault_Click(sender, e)
        mnuHideDOS.Checked = False
        m_AppWinStyle = AppWinStyle.NormalFocus
        ' Setting CheckState raises CheckStateChanged, which restores the single-file captions.
        chkConvertFolder.CheckState = CheckState.Unchecked
        txtSrc.Text = ""
        txtDest.Text = ""
        ' Re-runs the startup search, discarding any path chosen through mnuToolsPath_Click.
        m_ToolsPath = GetExternalToolsPath()
        TabControl1.SelectedTab = TabConv3ds
    End Sub

    ''' <summary>
    ''' Runs only when the user accepts a file, so cancelling leaves txtSrc unchanged.
    ''' </summary>
    Private Sub OpenFileDialog1_FileOk(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles OpenFileDialog1.FileOk
        txtSrc.Text = OpenFileDialog1.FileName
    End Sub

    ''' <summary>
    ''' Clears every conv3ds option and restores the numeric fields to 1.0; unticking a box raises
    ''' its CheckedChanged handler, which disables the matching field.
    ''' </summary>
    Private Sub cmdConv3dsDefault_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdConv3dsDefault.Click
        chkSingleMesh.Checked = False
        chkAnimationData.Checked = False
        chkSingleFrame.Checked = False
        chkChangeMapExtension.Checked = False
        cboMapExtension.SelectedIndex = 0
        chkMaterialData.Checked = False
        chkNormalData.Checked = False
        chkFrameTransforms.Checked = False
        chkKeyframeData.Checked = False
        chkTextureCoords.Checked = False
        chkReverseWinding.Checked = False
        chkTextureMapping.Checked = False
        chkFaceColorAlpha.Checked = False
        txtFaceColorAlpha.Text = "1.0"
        chkFaceColorAlphaMax.Checked = False
        txtFaceColorAlphaMax.Text = "1.0"
        chkBlackFaces.Checked = False
        chkSpecular.Checked = False
        chkScaleMeshes.Checked = False
        txtScaleFactor.Text = "1.0"
        chkSaveText.Checked = False
        chkSaveTemplates.Checked = False
        chkVerbose.Checked = False
        cboVerboseLevel.SelectedIndex = 0
    End Sub

    Private Sub cmdConvxDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvxDefault.Click
        chkXText.Checked = False
        chkXTemplate.Checked = False
    End Sub

    Private Sub cmdConvxofDefault_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdConvxofDefault.Click
        chkXOFText.Checked = False
        chkXOFTemplate.Checked = False
    End Sub
#End Region

#Region " Check Box Actions "

    ''' <summary>
    ''' Switching to folder mode trims a file path to its folder, so "D:\in\ship.3ds" becomes
    ''' "D:\in\"; a value that is empty or already ends in a backslash is left as is. Switching back
    ''' only changes the captions.
    ''' </summary>
    Private Sub chkConvertFolder_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkConvertFolder.CheckStateChanged
        If chkConvertFolder.CheckState = CheckState.Checked Then
            GroupSrc.Text = "Source Folder:"
            mnuSelectSource.Text = "Select S&ource Folder..."
            CmdConvert.Text = "&Convert Files"
            mnuConvert.Text = "&Convert Files"
            If txtSrc.Text.EndsWith("\") = False And txtSrc.Text <> "" Then
                txtSrc.Text = Path.GetDirectoryName(txtSrc.Text)
                If txtSrc.Text.EndsWith("\") = False Then txtSrc.Text += "\"
            End If
        Else
            GroupSrc.Text = "Source File:"
            mnuSelectSource.Text = "Select S&ource File..."
            CmdConvert.Text = "&Convert File"
            mnuConvert.Text = "&Convert File"
        End If
    End Sub

    ''' <summary>
    ''' Each option field can be edited only while its check box is ticked, and
    ''' GetCommandLineSwitches likewise reads a field only when its box is ticked.
    ''' </summary>
    Private Sub chkChangeMapExtension_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkChangeMapExtension.CheckedChanged
        cboMapExtension.Enabled = chkChangeMapExtension.Checked
    End Sub

    Private Sub chkFaceColorAlpha_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFaceColorAlpha.CheckedChanged
        txtFaceColorAlpha.Enabled = chkFaceColorAlpha.Checked
    End Sub

    Private Sub chkFaceColorAlphaMax_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkFaceColorAlphaMax.CheckedChanged
        txtFaceColorAlphaMax.Enabled = chkFaceColorAlphaMax.Checked
    End Sub

    Private Sub chkScaleMeshes_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkScaleMeshes.CheckedChanged
        txtScaleFactor.Enabled = chkScaleMeshes.Checked
    End Sub

    Private Sub chkVerbose_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkVerbose.CheckedChanged
        cboVerboseLevel.Enabled = chkVerbose.Checked
    End Sub

#End Region

#Region " Support Routines "

    ''' <summary>
    ''' Builds the switch string for the selected tab's converter by appending each ticked option
    ''' with a leading space and trimming once at the end. For example, Single Mesh plus Verbose at
    ''' level 2 gives "-m -v2". Options always come out in code order, whatever order they were
    ''' ticked in.
    ''' </summary>
    Private Function GetCommandLineSwitches() As String
        Dim bChecked As Boolean = True
        Dim sRet As String = ""
        Dim sTemp As String = ""

        If TabControl1.SelectedTab Is TabConv3ds Then
            'build switches from conv3ds.exe dialog

            If chkSingleMesh.Checked = bChecked Then sRet += " -m"
            If chkAnimationData.Checked = bChecked Then sRet += " -A"
            If chkSingleFrame.Checked = bChecked Then sRet += " -T"

            ' The extension goes in quotes right after -e, so index 3 gives -e"png"; any index
            ' above 4 falls through to dib.
            If chkChangeMapExtension.Checked = bChecked Then
                Select Case cboMapExtension.SelectedIndex
                    Case 0
                        sTemp = "bmp"
                    Case 1
                        sTemp = "jpg"
                    Case 2
                        sTemp = "tga"
                    Case 3
                        sTemp = "png"
                    Case 4
                        sTemp = "ppm"
                    Case Else
                        sTemp = "dib"
                End Select
                sRet &= " -e" & """" & sTemp & """"
            End If

            If chkMaterialData.Checked = bChecked Then sRet += " -M"
            If chkNormalData.Checked = bChecked Then sRet += " -N"
            If chkFrameTransforms.Checked = bChecked Then sRet += " -f"
            If chkKeyframeData.Checked = bChecked Then sRet += " -h"
            If chkTextureCoords.Checked = bChecked Then sRet += " -c"
            If chkReverseWinding.Checked = bChecked Then sRet += " -r"
            If chkTextureMapping.Checked = bChecked Then sRet += " -t"

            ' Double quotes are stripped from typed values so they can't close the surrounding
            ' quotes early; the text itself is not checked as a number.
            If chkFaceColorAlpha.Checked = bChecked Then sRet &= " -z" & """" & txtFaceColorAlpha.Text.Replace("""", "") & """"
            If chkFaceColorAlphaMax.Checked = bChecked Then sRet &= " -Z" & """" & txtFaceColorAlphaMax.Text.Replace("""", "") & """"

            If chkBlackFaces.Checked = bChecked Then sRet += " -C"
            If chkSpecular.Checked = bChecked Then sRet += " -p"

            If chkScaleMeshes.Checked = bChecked Then sRet &= " -s" & """" & txtScaleFactor.Text.Replace("""", "") & """"
            If chkSaveText.Checked = bChecked Then sRet += " -x"
            If chkSaveTemplates.Checked = bChecked Then sRet += " -X"

            ' SelectedIndex 0 to 3 is appended as a digit, so index 0 ("Verbose Mode Off") still
            ' sends -v0 when the box is ticked.
            If chkVerbose.Checked = bChecked Then sRet &= " -v" & cboVerboseLevel.SelectedIndex

            Return Trim(sRet)
        ElseIf TabControl1.SelectedTab Is TabConvx Then
            'build switches from convx.exe dialog
            If chkXText.Checked = bChecked Then sRet += " -t"
            If chkXTemplate.Checked = bChecked Then sRet += " -s"
            Return Trim(sRet)
        Else
            'build switches from convxof.exe dialog
            If chkXOFText.Checked = bChecked Then sRet += " -t"
            If chkXOFTemplate.Checked = bChecked Then sRet += " -s"
            Return Trim(sRet)
        End If
    End Function

    Private Function GetProgramName() As String
        If TabControl1.SelectedTab Is TabConv3ds Then
            Return APP_CONV3DS
        ElseIf TabControl1.SelectedTab Is TabConvx Then
            Return APP_CONVX
        Else
            Return APP_CONVXOF
        End If
    End Function

    ''' <summary>
    ''' A function that reaches End Function without a Return gives False, so only a Dir hit on
    ''' m_ToolsPath plus the tab's program name yields True.
    ''' </summary>
    Private Function FoundExecutable() As Boolean
        If Dir(m_ToolsPath & GetProgramName) <> "" Then Return True
    End Function

    ''' <summary>
    ''' Builds a quoted command line of the form "tools\prog.exe" switches -o "dest" "src". Shell,
    ''' with Wait True and a timeout of -1, then blocks until the converter exits. True means the
    ''' process started and ran to exit. Any exception from Shell, such as a missing executable,
    ''' shows a message and returns False.
    ''' </summary>
    Private Function RunConvertApp(ByVal sProgram As String, ByVal sSwitches As String, ByVal sSrc As String, ByVal sDest As String) As Boolean
        Dim iResult As Int32, bRet As Boolean
        Try
            iResult = Shell("""" & m_ToolsPath & sProgram & """" & " " & sSwitches & " -o " & """" & sDest & """" & " " & """" & sSrc & """", m_AppWinStyle, True, -1)
            bRet = True
        Catch
            MsgBox("Falied to start external application.", MsgBoxStyle.Exclamation, Application.ProductName)
            bRet = False
        End Try
        Return bRet
    End Function

    ''' <summary>
    ''' Source extension for the selected tab; in folder mode it also forms the *.ext search
    ''' pattern.
    ''' </summary>
    Private Function GetFilenameExt() As String
        If TabControl1.SelectedTab Is TabConv3ds Then
            Return EXTENSION_3DSFILE
        ElseIf TabControl1.SelectedTab Is TabConvx Then
            Return EXTENSION_XFILE
        Else
            Return EXTENSION_XOFFILE
        End If
    End Function

    ''' <summary>
    ''' Returns the first candidate holding at least one converter. The order is DEF_TOOLS_PATH,
    ''' then the DX9, DX8.1 and DX8 SDK folders from the registry with the Old DXUtilities subfolder
    ''' appended. If none qualify it returns m_AppPath, so a converter placed beside this program is
    ''' found.
    ''' </summary>
    Private Function GetExternalToolsPath() As String
        'try to assume a few common values for the path to DX Utilities folder
        Dim bChecked As Boolean = True
        Dim sRet As String
        If TestToolsPath(DEF_TOOLS_PATH) = bChecked Then Return DEF_TOOLS_PATH
        sRet = GetDXSDKPath(m_sSDK9Key)
        If sRet <> "" Then
            sRet += "Extras\Direct3D\Old DXUtilities\"
            If TestToolsPath(sRet) = bChecked Then Return sRet
        End If
        sRet = GetDXSDKPath(m_sSDK81Key)
        If sRet <> "" Then
            sRet += "Extras\Direct3D\Old DXUtilities\"
            If TestToolsPath(sRet) = bChecked Then Return sRet
        End If
        sRet = GetDXSDKPath(m_sSDK8Key)
        If sRet <> "" Then
            sRet += "Extras\Direct3D\Old DXUtilities\"
            If TestToolsPath(sRet) = bChecked Then Return sRet
        End If

        Return m_AppPath
    End Function

    ''' <summary>
    ''' Any one of the three converters is enough, so a folder holding only convx.exe passes;
    ''' FoundExecutable still checks the specific program at conversion time.
    ''' </summary>
    Private Function TestToolsPath(ByVal sPath As String) As Boolean
        'make sure at least one dx utilities file is in this path
        If Dir(sPath & APP_CONV3DS) <> "" Then Return True
        If Dir(sPath & APP_CONVX) <> "" Then Return True
        If Dir(sPath & APP_CONVXOF) <> "" Then Return True
        Return False
    End Function

    ''' <summary>
    ''' Reads the SDK path from HKEY_LOCAL_MACHINE. It returns an empty string when the key or value
    ''' is absent, and callers test for that before appending subfolders. Being Shared, it uses only
    ''' the constants and its argument.
    ''' </summary>
    Public Shared Function GetDXSDKPath( _
      Optional ByVal SDKKey As String = m_sSDK9Key) As String

        'the following code lifted from the VB6 DXUTILS.BAS sample

        Dim regKey As RegistryKey = Registry.LocalMachine.OpenSubKey(m_sSDKPath)
        Dim value As String = Nothing
        Dim result As String

        If Not regKey Is Nothing Then
            ' CStr of Nothing gives Nothing, so a missing value leaves value as Nothing and the
            ' function falls through to the empty string.
            value = CStr(regKey.GetValue(SDKKey))
            regKey.Close()
        End If

        If Not value Is Nothing Then
            ' Remove the last 'Samples' part of the
            ' registry path - we need to be in the 'main'
            ' directory for D3DX to work correctly.
            result = value.Remove(Len(value) - 7, 7)
            Return result
        End If

        Return ""

    End Function

    'Event handler for folder selection changed events,
    'update the status bar and enable the OK button...
    Private Sub m_oBrowse_SelectionChange(ByVal CurrentSelection As String, _
                  ByRef EnableOK As Boolean, ByRef StatusText As String) _
                  Handles m_oBrowse.SelectionChange
        ' Results go back through the ByRef parameters: a non-empty selection sets EnableOK to
        ' True and shows the path as the status text, while an empty one sets EnableOK to False
        ' and blanks the status text.
        If Len(CurrentSelection) > 0 Then
            EnableOK = True
            StatusText = CurrentSelection
        Else
            EnableOK = False
            StatusText = ""
        End If
    End Sub

#End Region

End Class
