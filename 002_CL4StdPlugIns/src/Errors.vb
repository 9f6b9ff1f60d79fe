' Defines exception types for Direct3D device and media failures, and each one supplies fixed text
' for the user as its message. SampleException derives from ApplicationException, and the other
' types derive from it and override Message again. None of them passes a message to a base
' constructor, so the text comes only from these overrides. MediaNotFoundException also appends
' the file name it was given.
Option Strict On

Imports System
Imports System.Runtime.InteropServices
Imports System.Collections
Imports System.ComponentModel
Imports System.Windows.Forms

Imports Microsoft.Win32
Imports Microsoft.DirectX
Imports Microsoft.DirectX.Direct3D
''' <summary>
''' Summary of SampleException.
''' </summary>
Public Class SampleException
    Inherits ApplicationException
    ''' <summary>
    ''' VB names are case-insensitive, so this lowercase property overrides Exception.Message. The
    ''' text comes out on two lines, joined by a line feed.
    ''' </summary>
    Public Overrides ReadOnly Property message() As String
        Get
            Dim msg As String = String.Empty
            msg = "Generic application error. Enable" + ControlChars.Lf
            msg += "debug output for detailed information."
            Return msg
        End Get
    End Property
    Public Sub New()
    End Sub
End Class
''' <summary>
''' Summary of NoCompatibleDevices.
''' </summary>
Public Class NoCompatibleDevicesException
    Inherits SampleException
    ''' <summary>
    ''' This overrides SampleException's text, so code that catches the exception as a
    ''' SampleException still gets this message.
    ''' </summary>
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim msg As String = String.Empty
            msg = "This sample cannot run in a desktop" + ControlChars.Lf
            msg += "window with the current display settings." + ControlChars.Lf
            msg += "Please change your desktop settings to a" + ControlChars.Lf
            msg += "16- or 32-bit display mode and re-run this" + ControlChars.Lf
            msg += "sample."
            Return msg
        End Get
    End Property
    Public Sub New()
    End Sub
End Class
''' <summary>
''' Summary of NullReferenceDeviceException.
''' </summary>
Public Class NullReferenceDeviceException
    Inherits SampleException
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim msg As String = String.Empty
            msg = "Warning: Nothing will be rendered." + ControlChars.Lf
            msg += "The reference rendering device was selected, but your" + ControlChars.Lf
            msg += "computer only has a reduced-functionality reference device" + ControlChars.Lf
            msg += "installed.  Install the DirectX SDK to get the full" + ControlChars.Lf
            msg += "reference device." + ControlChars.Lf
            Return msg
        End Get
    End Property
    Public Sub New()
    End Sub
End Class

''' <summary>
''' Summary of ResetFailedException.
''' </summary>
Public Class ResetFailedException
    Inherits SampleException
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim msg As String = String.Empty
            msg = "Could not reset the Direct3D device."
            Return msg
        End Get
    End Property
    Public Sub New()
    End Sub
End Class
''' <summary>
''' Summary of MediaNotFoundException.
''' </summary>
Public Class MediaNotFoundException
    Inherits SampleException
    ''' <summary>
    ''' File name shown in the message. When it is empty, the File line is left out.
    ''' </summary>
    Private mediaFile As String
    ''' <summary>
    ''' filename must not be Nothing, because Message reads its Length.
    ''' </summary>
    Public Sub New(ByVal filename As String)
        mediaFile = filename
    End Sub
    Public Sub New()
        mediaFile = String.Empty
    End Sub
    Public Overrides ReadOnly Property Message() As String
        Get
            Dim msg As String = String.Empty
            msg = "Could not load required media."
            ' Example: New("tex.bmp") yields the fixed text, then CR LF, then "File: tex.bmp".
            ' New() yields only the fixed text.
            If mediaFile.Length > 0 Then
                msg += ControlChars.CrLf + String.Format("File: {0}", mediaFile)
            End If
            Return msg
        End Get
    End Property
End Class
