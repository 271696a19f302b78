' Checks whether JMNAPIX.ocx in the Windows system folder passes WinVerifyTrust, calling it
' through P/Invoke. VerifyFileSignature fills a WINTRUST_FILE_INFO with the path and turns the
' action GUID string into a GUID with CLSIDFromString. It copies the file structure into unmanaged
' memory and points a WINTRUST_DATA block at it. It returns True only when WinVerifyTrust reports
' zero. The nested classes and GUID structure define the marshaled layouts those calls read.
Imports Nm.Fw.Library
Imports System.IO
Public Class JohmonUtil

    '戻り値の定数
    Public Const WTD_UI_NONE = 2
    ''' <summary>
    ''' These values are written into the WINTRUST_DATA fields named after them: no UI, no
    ''' revocation checking, the file member of the union, and the provider flag word.
    ''' </summary>
    Public Const WTD_REVOKE_NONE = 0
    Public Const WTD_CHOICE_FILE = 1
    Public Const WTD_SAFER_FLAG = &H100
    '...............................................................................
    ' 戻り値の定数
    '...............................................................................
    Public Const TRUST_E_PROVIDER_UNKNOWN As Integer = &H800B0001
    Public Const TRUST_E_ACTION_UNKNOWN As Integer = &H800B0002
    Public Const TRUST_E_SUBJECT_FORM_UNKNOWN As Integer = &H800B0003
    Public Const TRUST_E_SUBJECT_NOT_TRUSTED As Integer = &H800B0004

    'サブＣＡに必要な関数
    Public Declare Function WinVerifyTrust Lib "Wintrust.dll" ( _
       ByRef hwnd As Long, _
       ByRef pgActionID As GUID, _
       ByVal pWVTData As IntPtr _
       ) As Integer

    ''' <summary>
    ''' Parses a braced GUID string into pCLSID and returns an HRESULT, where zero means success.
    ''' </summary>
    Public Declare Function CLSIDFromString Lib "ole32.dll" ( _
       <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)> ByVal lpszProgID As String, _
       ByRef pCLSID As GUID _
       ) As Integer

    ''' <summary>
    ''' Returns False when the GUID cannot be parsed or when verification returns anything but zero.
    ''' The unmanaged blocks it allocates are freed before it returns.
    ''' </summary>
    Public Function VerifyFileSignature() As Boolean
        Dim ret As Integer
        Dim ActionV2 As GUID
        Dim FileData As New WINTRUST_FILE_INFO
        Dim WVTData As New WINTRUST_DATA

        Dim st As String = Environment.GetFolderPath(Environment.SpecialFolder.System)
        st = Trim(st)
        st = st.TrimEnd()
        ' In VB the literal is a backslash followed by a zero, so this strips any trailing
        ' backslash or '0' characters before the file name and its leading separator are appended.
        st = st.TrimEnd(CType("\0", Char()))

        Dim path As String = st + "\JMNAPIX.ocx"

        ' ファイル情報の設定
        FileData.pcwszFilePath = Space(path.Length)
        ' cbStruct tells the native side the structure's size, so it must be the marshaled size.
        With FileData
            ' 変数の長さを設定
            .cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(FileData)
            ' 調査対象のファイルのパスを設定
            .pcwszFilePath = path
        End With

        '認証の判断
        Dim verifyStr As String = "{00AAC56B-CD44-11d0-8CC2-00C04FC295EE}"
        Dim retCLSID As Integer = CLSIDFromString(verifyStr, ActionV2)

        ' Failing here, before any allocation, leaves nothing unmanaged to free.
        If retCLSID <> 0 Then
            Return False
        End If

        ' ファイル指定用ポインタ生成
        Dim ptrFile As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem _
                           (System.Runtime.InteropServices.Marshal.SizeOf(FileData))

        ' 構造体とポインタ相互変換
        System.Runtime.InteropServices.Marshal.StructureToPtr _
               (FileData, ptrFile, False)

        ' 認証に使用するデータ
        With WVTData
            ' 用意した変数の長さを設定
            .cbStruct = System.Runtime.InteropServices.Marshal.SizeOf(WVTData)
            ' 認証時のUIのレベル
            .dwUIChoice = WTD_UI_NONE
            ' 証明書取り消しチェック
            .fdwRevocationChecks = WTD_REVOKE_NONE
            ' チェック方法の設定
            .dwUnionChoice = WTD_CHOICE_FILE
            '全般
            .dwProvFlags = WTD_SAFER_FLAG
            ' チェックを行うファイル
            .pFile = ptrFile
        End With

        ' ポインタの生成
        Dim ptr As IntPtr = System.Runtime.InteropServices.Marshal.AllocCoTaskMem _
                            (System.Runtime.InteropServices.Marshal.SizeOf(WVTData))

        ' ポインタと変換
        System.Runtime.InteropServices.Marshal.StructureToPtr(WVTData, ptr, False)

        ' 認証を実行(失敗：０以外　成功：０)
        ret = WinVerifyTrust(Nothing, ActionV2, ptr)

        ' 使用したメモリを開放
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptr)
        ' 使用したメモリを開放
        System.Runtime.InteropServices.Marshal.DestroyStructure(ptrFile, GetType(WINTRUST_FILE_INFO))
        ' The file block is freed only after WinVerifyTrust returns, because WVTData.pFile points
        ' into it. DestroyStructure first released the path string that StructureToPtr allocated
        ' separately.
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(ptrFile)

        ' 戻り値の判定
        If ret <> 0 Then
            Return False
        Else
            Return True
        End If

    End Function


    ''' <summary>
    ''' Fields are marshaled in declaration order. The path goes out as a pointer to a wide string,
    ''' and the pgKnownSubject fields are never set here.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Class WINTRUST_FILE_INFO
        Public cbStruct As Integer
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
        Public pcwszFilePath As String
        Public hFile As Integer
        Public pgKnownSubject_Data1 As Integer
        Public pgKnownSubject_Data2 As Short
        Public pgKnownSubject_Data3 As Short
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
        Public pgKnownSubject_Data4() As Byte
    End Class

    ''' <summary>
    ''' Fields that VerifyFileSignature does not assign keep their default zero or Nothing values
    ''' when marshaled.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, CharSet:=System.Runtime.InteropServices.CharSet.Auto)> _
    Public Class WINTRUST_DATA
        Public cbStruct As Integer
        Public pPolicyCallbackData As Integer
        Public pSIPClientData As Integer
        Public dwUIChoice As Integer
        Public fdwRevocationChecks As Integer
        Public dwUnionChoice As Integer
        ''' <summary>
        ''' Holds the address of the marshaled WINTRUST_FILE_INFO block, not the structure itself.
        ''' </summary>
        Public pFile As IntPtr
        Public dwStateAction As Integer
        Public hWVTStateData As Integer
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.LPWStr)> _
        Public pwszURLReference As String
        Public dwProvFlags As Integer
    End Class

    ''' <summary>
    ''' Pack 1 with an inline eight-byte array gives 4 + 2 + 2 + 8 = 16 bytes, which CLSIDFromString
    ''' fills in place.
    ''' </summary>
    <System.Runtime.InteropServices.StructLayoutAttribute(System.Runtime.InteropServices.LayoutKind.Sequential, Pack:=1)> _
    Public Structure GUID
        Public Data1 As Integer
        Public Data2 As Short
        Public Data3 As Short
        <System.Runtime.InteropServices.MarshalAsAttribute(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=8)> _
        Public Data4() As Byte
    End Structure

End Class
