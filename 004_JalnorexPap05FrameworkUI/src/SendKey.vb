' Simulates pressing Shift+Tab by filling four keyboard INPUT records, sending them in one
' SendInput call, and then pausing. The private structures mirror the Win32 INPUT union so the
' records can be passed by reference to user32.
Imports System.Runtime.CompilerServices
Imports System.Runtime.InteropServices
Imports System.Threading
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' キーコードを返します。
''' </summary>
''' <remarks></remarks>
<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("10.0.0")> Public Class SendKey

#Region "DllImport"
    ''' <summary>
    ''' Takes a count, a reference to the first record and the size of one record. SendInput reads
    ''' that many consecutive records starting at the reference.
    ''' </summary>
    <DllImport("user32.dll")> _
    Private Shared Sub SendInput(ByVal nInputs As Integer, _
        ByRef pInputs As INPUT, _
        ByVal cbsize As Integer _
    )
    End Sub

    ''' <summary>
    ''' This is the ANSI entry point. Map type 0 converts a virtual-key code into its scan code.
    ''' </summary>
    <DllImport("user32.dll", EntryPoint:="MapVirtualKeyA")> _
    Private Shared Function MapVirtualKey(ByVal wCode As Integer, _
        ByVal wMapType As Integer) As Integer
    End Function

    ''' <summary>
    ''' Returns the calling thread's extra message information, which is copied into each record's
    ''' dwExtraInfo.
    ''' </summary>
    <DllImport("user32.dll", CharSet:=CharSet.Auto)> _
    Friend Shared Function GetMessageExtraInfo() As IntPtr
    End Function
#End Region

#Region "構造体"
    ''' <summary>
    ''' Type value that marks a record as keyboard input, so the ki member of the union is the one
    ''' read.
    ''' </summary>
    Private Const INPUT_KEYBOARD As Integer = 1

    'Input Data Structure
    <StructLayout(LayoutKind.Explicit)> _
    Private Structure INPUT
        ''' <summary>
        ''' Explicit layout puts the type at offset 0 and overlays the three input kinds at
        ''' offset 0; each begins with a pointer-sized slot covering the type and its padding,
        ''' so their members sit where the Win32 union places them in 32-bit and 64-bit processes.
        ''' </summary>
        <FieldOffset(0)> Public type As Int32
        <FieldOffset(0)> Public no As MOUSEINPUT
        <FieldOffset(0)> Public ki As KEYBDINPUT
        <FieldOffset(0)> Public hi As HARDWAREINPUT
    End Structure

    'Mouse Data Structure
    Private Structure MOUSEINPUT
        ''' <summary>
        ''' MOUSEINPUT is the largest of the three overlays, so its size determines Marshal.SizeOf
        ''' of INPUT, which is the cbsize passed to SendInput.
        ''' </summary>
        Private typeSlot As IntPtr
        Public dx As Int32
        Public dy As Int32
        Public mouseData As Int32
        Public dwFlags As Int32
        Public time As Int32
        Public dwExtraInfo As IntPtr
    End Structure

    'Keyboard Data Structure
    Private Structure KEYBDINPUT
        Private typeSlot As IntPtr
        Public wVk As Short
        Public wScan As Short
        Public dwFlags As Int32
        Public time As Int32
        Public dwExtraInfo As IntPtr
    End Structure

    'Hardware Data Structure
    Private Structure HARDWAREINPUT
        Private typeSlot As IntPtr
        Public uMsg As Int32
        Public wParamL As Short
        Public wParamH As Short
    End Structure

    ''' <summary>
    ''' KEYEVENTF_KEYDOWN is zero, meaning no flags are set. KEYEVENTF_KEYUP marks a release.
    ''' </summary>
    Private Const KEYEVENTF_KEYDOWN As Integer = &H0
    Private Const KEYEVENTF_KEYUP As Integer = &H2
    Private Const KEYEVENTF_EXTENDEDKEY As Integer = &H1

    Private Const VK_SHIFT As Short = &H10
    Private Const VK_TAB As Short = &H9

#End Region

    ''' <summary>
    ''' シフト+タブキーをシュミレートします。
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub SendShiftTab(Optional ByVal wait As Integer = 50)
        ' An upper bound of 3 gives four records in nested order: Shift down, Tab down, Tab up,
        ' Shift up. This way the Tab arrives while Shift is held.
        Dim ip(3) As INPUT

        'シフトキー（DOWN）
        ip(0).type = INPUT_KEYBOARD
        ip(0).ki.wVk = VK_SHIFT
        ' The scan code is filled in alongside the virtual key. A time of 0 lets the system stamp
        ' the event itself.
        ip(0).ki.wScan = MapVirtualKey(ip(0).ki.wVk, 0)
        ip(0).ki.dwFlags = KEYEVENTF_KEYDOWN
        ip(0).ki.time = 0
        ip(0).ki.dwExtraInfo = GetMessageExtraInfo()

        '------------------------------------------------
        ' タブキー（DOWN）
        ip(1).type = INPUT_KEYBOARD
        ip(1).ki.wVk = VK_TAB
        ip(1).ki.wScan = MapVirtualKey(ip(1).ki.wVk, 0)
        ip(1).ki.dwFlags = KEYEVENTF_KEYDOWN   '整数値　0 ( 0x0000 )
        ip(1).ki.time = 0
        ip(1).ki.dwExtraInfo = GetMessageExtraInfo()

        '------------------------------------------------
        'タブキー(UP)
        ip(2).type = INPUT_KEYBOARD
        ip(2).ki.wVk = VK_TAB
        ip(2).ki.wScan = MapVirtualKey(ip(2).ki.wVk, 0)
        ip(2).ki.dwFlags = KEYEVENTF_KEYUP   '整数値　2 ( 0x0002 )
        ip(2).ki.time = 0
        ip(2).ki.dwExtraInfo = GetMessageExtraInfo()

        'シフトキー（UP）
        ip(3).type = INPUT_KEYBOARD
        ip(3).ki.wVk = VK_SHIFT
        ip(3).ki.wScan = MapVirtualKey(ip(3).ki.wVk, 0)
        ip(3).ki.dwFlags = KEYEVENTF_KEYUP   '整数値　2 ( 0x0002 )
        ip(3).ki.time = 0
        ip(3).ki.dwExtraInfo = GetMessageExtraInfo()

        ' ip.Length is 4. ip(0) is passed by reference, so the call reads all four adjacent
        ' elements of the array.
        SendInput(ip.Length, ip(0), Marshal.SizeOf(ip(0)))
        ' After sending, the calling thread blocks for wait milliseconds, 50 by default.
        Thread.Sleep(wait)
    End Sub

End Class
