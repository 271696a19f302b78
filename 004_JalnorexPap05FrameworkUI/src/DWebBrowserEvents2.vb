''' <summary>
''' Declares the browser's COM event interface as dispatch-only, so the COM side calls its members
''' through IDispatch by DispId rather than by vtable slot, and the FHidden flag keeps it from being
''' shown in type library browsers. Only NewWindow3 is declared, at DispId 273, and that number must
''' stay as it is for the call to be routed here. pDisp and cancel are In/Out ByRef, so values a
''' handler writes are marshalled back to the caller, with pDisp passed as an IDispatch pointer.
''' </summary>
<System.Runtime.InteropServices.ComImport(), _
 System.Runtime.InteropServices.InterfaceType(System.Runtime.InteropServices.ComInterfaceType.InterfaceIsIDispatch), _
 System.Runtime.InteropServices.TypeLibType(System.Runtime.InteropServices.TypeLibTypeFlags.FHidden), _
 System.Runtime.InteropServices.Guid("34A715A0-6587-11D0-924A-0020AFC7AC4D")> _
Public Interface DWebBrowserEvents2

    ' WebBrowserイベント

    ''' <summary>
    ''' 新しいウィンドウを開く前に発生します。
    ''' </summary>
    ''' <param name="pDisp">新しいウィンドウのIDispatch</param>
    ''' <param name="cancel">新しいウィンドウへ遷移しない場合True<para></para>
    ''' ただし、AxWebBrowserコントロールでは再設定できない。</param>
    ''' <param name="dwFlags">新しいウィンドウの開かれかたを示すフラグ</param>
    ''' <param name="bstrUrlContext">新しいウィンドウでフォーカスを持つフレームのURL</param>
    ''' <param name="bstrUrl">新しいウィンドウに遷移するためのURL</param>
    <System.Runtime.InteropServices.DispId(273)> _
    Sub NewWindow3(<System.Runtime.InteropServices.In(), _
                   System.Runtime.InteropServices.Out(), _
                   System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.IDispatch)> ByRef pDisp As Object, _
                   <System.Runtime.InteropServices.In(), System.Runtime.InteropServices.Out()> ByRef cancel As Boolean, _
                   <System.Runtime.InteropServices.In()> ByVal dwFlags As UInteger, _
                   <System.Runtime.InteropServices.In()> ByVal bstrUrlContext As String, _
                   <System.Runtime.InteropServices.In()> ByVal bstrUrl As String)

End Interface
