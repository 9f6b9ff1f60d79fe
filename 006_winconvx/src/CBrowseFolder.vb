' Shows the Windows shell folder picker and returns the chosen file-system path, or an empty
' string when nothing is chosen or the call fails. ShowDialog resets the per-dialog state, fills a
' BrowseInfo whose callback points at BFFCallBack, and blocks in SHBrowseForFolder. While the
' dialog is open, the shell calls BFFCallBack to preselect StartDir once it is initialized and
' again on every selection change. There BFFCallBack resolves the item through GetPath and raises
' SelectionChange, then sends the dialog only the OK-state and status-text values that changed.
' When the dialog closes, GetPath turns the returned item list into a path and the list is freed.
Option Strict On

Public Class CBrowseFolder

    '/* Event declarations: */
    Event SelectionChange(ByVal CurrentSelection As String, ByRef EnableOK As Boolean, ByRef StatusText As String)

    '/* Enumerations: */
    Enum BrowseDialogFlags
        BIF_RETURNONLYFSDIRS = &H1
        BIF_DONTGOBELOWDOMAIN = &H2
        BIF_STATUSTEXT = &H4
        BIF_RETURNFSANCESTORS = &H8
        BIF_EDITBOX = &H10
        BIF_VALIDATE = &H20
        BIF_BROWSEFORCOMPUTER = &H1000
        BIF_BROWSEFORPRINTER = &H2000
        BIF_BROWSEINCLUDEFILES = &H4000
        ''' <summary>
        ''' Equals the default BrowseFlags of ShowDialog.
        ''' </summary>
        enDefaultDialog = BIF_RETURNONLYFSDIRS Or BIF_STATUSTEXT
    End Enum

    '/* User defined types: */
    Private Structure BrowseInfo
        Dim hWnd As IntPtr
        ''' <summary>
        ''' Zero asks the shell to root the tree at the desktop.
        ''' </summary>
        Dim pIDLRoot As Integer  'pointer
        ''' <summary>
        ''' Filled by the shell with the selected item's display name; ShowDialog pre-sizes it to
        ''' MAX_PATH + 1 characters.
        ''' </summary>
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Dim pszDisplayName As String
        <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPWStr)> Dim lpszTitle As String
        Dim ulFlags As Integer
        ''' <summary>
        ''' Marshalled as a native function pointer that the shell calls with the notifications
        ''' handled in BFFCallBack.
        ''' </summary>
        Dim lpfnCallBack As CBFunction
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure

    '/* API declarations: */
    Private Declare Unicode Function SHBrowseForFolder _
                   Lib "shell32" Alias "SHBrowseForFolderW" (ByRef lpbi As BrowseInfo) As Integer

    Private Declare Unicode Function SHGetPathFromIDList _
                   Lib "shell32" Alias "SHGetPathFromIDListW" (ByVal pidList As Integer,
                                  <Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.VBByRefStr)>
                                  ByRef lpBuffer As String) As Integer

    Private Declare Sub CoTaskMemFree Lib "ole32.dll" (ByVal hMem As Integer)

    ' Browse for folder messages
    Const WM_USER As Integer = &H400
    ''' <summary>
    ''' BFFM_INITIALIZED and BFFM_SELCHANGED are notifications received from the dialog; the
    ''' WM_USER-based values below are messages sent to it.
    ''' </summary>
    Const BFFM_INITIALIZED As Integer = 1
    Const BFFM_SELCHANGED As Integer = 2
    Const BFFM_ENABLEOK As Integer = (WM_USER + 101)
    Const BFFM_SETSELECTIONW As Integer = (WM_USER + 103)
    Const BFFM_SETSTATUSTEXTW As Integer = (WM_USER + 104)
    Const BFFM_VALIDATEFAILEDW As Integer = 4

#Region "Member Declarations"
    '/* Member vars: */
    Private m_sBrowseStart As String
    Private m_sStatusText As String
    Private m_bEnableOK As Boolean
    ''' <summary>
    ''' Selection changes that arrive before BFFM_INITIALIZED are ignored until this is set.
    ''' </summary>
    Private m_bInitialized As Boolean
#End Region

    Private Const MAX_PATH As Integer = 260

    ''' <summary>
    ''' The String overload passes lParam as a pointer to UTF-16 text (selection path, status text);
    ''' the Integer overload passes a plain number (OK enable flag).
    ''' </summary>
    Private Declare Unicode Function SendMessage Lib "user32" Alias "SendMessageW" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As String) As Integer
    Private Declare Unicode Function SendMessage Lib "user32" Alias "SendMessageW" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Public Function ShowDialog(ByVal hWnd As IntPtr, Optional ByVal UserPrompt As String = "Select Folder:", Optional ByVal StartDir As String = "", Optional ByVal BrowseFlags As BrowseDialogFlags = BrowseDialogFlags.BIF_RETURNONLYFSDIRS Or BrowseDialogFlags.BIF_STATUSTEXT) As String

        Dim lpBrowseInfo As BrowseInfo
        Dim lpIDL As Integer
        Dim sBuffer As String

        ' Reset on every call so one instance can show the dialog repeatedly without stale state
        ' from the last run.
        m_sBrowseStart = StartDir
        m_sStatusText = ""
        m_bEnableOK = True
        m_bInitialized = False

        With lpBrowseInfo
            .hWnd = hWnd
            .pIDLRoot = 0
            .pszDisplayName = Space(MAX_PATH + 1)
            .lpszTitle = UserPrompt
            .ulFlags = Convert.ToInt32(BrowseFlags)
            .lpfnCallBack = AddressOf BFFCallBack
            .lParam = 0
            .iImage = 0
        End With

        Try
            ' Returns 0 when the user cancels, which GetPath turns into an empty string.
            lpIDL = SHBrowseForFolder(lpBrowseInfo)
        Catch ex As DllNotFoundException
            ' Without shell32 WinForms' own folder dialog asks instead.
            Using dlg As New FolderBrowserDialog
                dlg.Description = UserPrompt
                dlg.SelectedPath = StartDir
                If dlg.ShowDialog() = DialogResult.OK Then Return dlg.SelectedPath
            End Using
            Return ""
        Catch
            MsgBox("Failed to browse for folder.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Browse For Folder")
            Return ""
        End Try

        sBuffer = GetPath(lpIDL)

        Try
            ' The item ID list returned by the shell is freed here after its path has been copied
            ' out; freeing 0 after a cancel does nothing.
            CoTaskMemFree(lpIDL)
        Catch
        End Try

        Return sBuffer

    End Function

    Private Function BFFCallBack(ByVal hWnd As Integer, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer

        Dim BLOCK_DIR As Boolean = True
        Dim Current As String
        Dim EnableOK As Boolean
        Dim StatusText As String

        Current = ""
        ' Starting from the last sent values means a handler that changes nothing causes no
        ' messages to the dialog.
        EnableOK = m_bEnableOK
        StatusText = m_sStatusText

        If uMsg = BFFM_INITIALIZED Then

            m_bInitialized = True

            Try
                ' A wParam of -1 (true) tells the dialog that lParam is a path string rather than
                ' an item ID list.
                SendMessage(hWnd, BFFM_SETSELECTIONW, -1, m_sBrowseStart)
            Catch
            End Try

        ElseIf uMsg = BFFM_SELCHANGED And m_bInitialized = BLOCK_DIR Then

            ' For BFFM_SELCHANGED, lParam is the item ID list of the new selection.
            Current = GetPath(lParam)

            ' Items without a file-system path give an empty string, so no event is raised for
            ' them.
            If Current.Length > 0 Then

                RaiseEvent SelectionChange(Current, EnableOK, StatusText)

                Try
                    If EnableOK <> m_bEnableOK Then
                        m_bEnableOK = EnableOK
                        ' Convert.ToInt32 maps True to 1 and False to 0, and any nonzero lParam
                        ' enables the OK button.
                        SendMessage(hWnd, BFFM_ENABLEOK, 0, Convert.ToInt32(m_bEnableOK))
                    End If
                    If StatusText <> m_sStatusText Then
                        m_sStatusText = StatusText
                        SendMessage(hWnd, BFFM_SETSTATUSTEXTW, 0, m_sStatusText)
                    End If
                Catch
                End Try

            End If

        End If

        ' The callback returns 0 for every message.
        Return 0

    End Function

    Private Function GetPath(ByVal pIDL As Integer) As String
        Dim sBuffer As String
        Dim lLen As Integer
        Dim lResult As Integer

        ' The padded buffer is passed as VBByRefStr so the API can write the path into it in
        ' place.
        sBuffer = Space(MAX_PATH + 1)

        If pIDL <> 0 Then
            Try
                lResult = SHGetPathFromIDList(pIDL, sBuffer)
            Catch
                MsgBox("Failed to get folder path.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Exclamation, "Browse For Folder")
                Return ""
            End Try

            ' Cuts at the first NUL; for "C:\Temp" followed by NUL, InStr gives 8 and Substring(0,
            ' 7) yields "C:\Temp". If no NUL is found, the buffer is returned as is.
            lLen = InStr(1, sBuffer, Chr(0), CompareMethod.Binary)

            If lLen > 0 Then
                sBuffer = sBuffer.Substring(0, lLen - 1)
            End If
        Else
            sBuffer = ""
        End If

        Return sBuffer

    End Function

    '/* Function pointers: */
    Private Delegate Function CBFunction(ByVal hWnd As Integer, ByVal uMsg As Integer, ByVal lParam As Integer, ByVal lpData As Integer) As Integer

End Class
