' Extends the WinForms WebBrowser with two extra events and mouse-button navigation. WndProc
' watches window messages: destruction of the browser's first child window raises WindowClosing,
' and back or forward app commands call GoBack or GoForward. CreateSink attaches a nested sink to
' the ActiveX control's DWebBrowserEvents2 connection point so that NewWindow3 reaches handlers.
' DetachSink disconnects that sink through the stored cookie.
Option Strict On

Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("10.0.0")> _
Public Class JalnorexBrowser
    Inherits WebBrowser

    Public Event WindowClosing As EventHandler
    Protected Overridable Sub OnWindowClosing(ByVal e As EventArgs)
        RaiseEvent WindowClosing(Me, e)
    End Sub

    Public Enum GETWINDOWCMD As Integer
        GW_HWNDFIRST = 0
        GW_HWNDLAST = 1
        GW_HWNDNEXT = 2
        GW_HWNDPREV = 3
        GW_OWNER = 4
        GW_CHILD = 5
        GW_ENABLEDPOPUP = 6
    End Enum

    Public Enum APPCOMMAND As Integer
        BROWSER_BACKWARD = 1
        BROWSER_FORWARD = 2
        BROWSER_REFRESH = 3
        BROWSER_STOP = 4
        BROWSER_SEARCH = 5
        BROWSER_FAVORITES = 6
        BROWSER_HOME = 7
    End Enum

    <DllImport("user32.dll")> _
    Private Shared Function GetWindow(ByVal hWnd As IntPtr, _
     ByVal uCmd As GETWINDOWCMD) As IntPtr
    End Function


    ''' <summary>
    ''' Keeps the high word of lParam and masks off its top four bits to get the command. For
    ''' example, &amp;H80020000 gives &amp;H8002 and then 2, which is BROWSER_FORWARD.
    ''' </summary>
    Private Function GET_APPCOMMAND_LPARAM(ByVal lParam As IntPtr) As Short
        Try
            Return CType((lParam.ToInt64() And &HFFFF0000L) >> 16 And &HFFFL, Short)
        Catch ex As Exception

        End Try
    End Function

    Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)
        ' &H210 is WM_PARENTNOTIFY. A wParam of 2 (WM_DESTROY) whose lParam is the browser's first
        ' child window means that window is being destroyed, and the message is consumed once
        ' WindowClosing is raised.
        If m.Msg = &H210 Then
            If m.WParam.ToInt32() = 2 Then
                If m.LParam = GetWindow(Me.Handle, GETWINDOWCMD.GW_CHILD) Then
                    Dim ee As New EventArgs()
                    OnWindowClosing(ee)
                    Return
                End If
            End If
        ElseIf m.Msg = &H319 Then
            Select Case CType(GET_APPCOMMAND_LPARAM(m.LParam), APPCOMMAND)
                Case APPCOMMAND.BROWSER_BACKWARD
                    Me.GoBack()
                    Return
                Case APPCOMMAND.BROWSER_FORWARD
                    Me.GoForward()
                    Return
            End Select
        End If
        MyBase.WndProc(m)
    End Sub

    Public Event NewWindow3 As WebBrowserNewWindow3EventHandler

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.LinkDemand, Name:="FullTrust")> _
    Protected Overrides Sub CreateSink()
        ' MUST call the base or no events will be raised.
        MyBase.CreateSink()

        ' Listen for events.
        helper = New WebBrowser2EventHelper(Me)
        ' The cookie is kept so that DetachSink can disconnect the helper.
        cookie = New AxHost.ConnectionPointCookie(Me.ActiveXInstance, helper, GetType(DWebBrowserEvents2))
    End Sub

    <System.Security.Permissions.PermissionSet(System.Security.Permissions.SecurityAction.LinkDemand, Name:="FullTrust")> _
    Protected Overrides Sub DetachSink()
        ' Disconnects before the base detaches and clears the cookie, so a repeated call skips
        ' this step.
        If (Not (cookie) Is Nothing) Then
            cookie.Disconnect()
            cookie = Nothing
        End If
        MyBase.DetachSink()
    End Sub

    Protected Overridable Sub OnNewWindow3(ByVal e As WebBrowserNewWindow3EventArgs)
        RaiseEvent NewWindow3(Me, e)
    End Sub

    ' Nested class handles the events raised by ActiveX control.
    Private Class WebBrowser2EventHelper
        Inherits StandardOleMarshalObject
        Implements DWebBrowserEvents2

        Private parent As JalnorexBrowser

        Public Sub New(ByVal obj As JalnorexBrowser)
            parent = obj
        End Sub

        ''' <summary>
        ''' Wraps the COM arguments, raises NewWindow3 on the owning browser and writes back ppDisp
        ''' and Cancel. A handler can therefore supply the window object or cancel the new window.
        ''' </summary>
        Public Sub NewWindow3(ByRef ppDisp As Object, ByRef cancel As Boolean, ByVal dwFlags As UInteger, ByVal bstrUrlContext As String, ByVal bstrUrl As String) Implements DWebBrowserEvents2.NewWindow3
            Dim e As New WebBrowserNewWindow3EventArgs(ppDisp, bstrUrlContext, bstrUrl)
            parent.OnNewWindow3(e)
            ppDisp = e.ppDisp
            cancel = e.Cancel
        End Sub

    End Class

    Private cookie As AxHost.ConnectionPointCookie
    Private helper As WebBrowser2EventHelper

End Class
