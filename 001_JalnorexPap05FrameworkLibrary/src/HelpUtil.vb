''' <summary>
''' ヘルプの利用可否。
''' </summary>
Public Class HelpUtil

    ''' <summary>
    ''' ヘルプを使えるかを返します。モバイル端末 (SystemInfo\LocalType 3) で MobileInfo\IsGetHelp が "0" なら使えません。
    ''' userContext は呼び出し元の UserContextData です。
    ''' </summary>
    Public Function getUseSystem(ByVal userContext As Object) As Boolean
        Return Not (RegUtil.GetSettingString("LocalType", "SystemInfo") = "3" AndAlso RegUtil.GetSettingString("IsGetHelp", "MobileInfo") = "0")
    End Function

End Class

''' <summary>
''' アプリケーション全体の状態。
''' </summary>
Public Class SystemCommon

    Public Shared ReadOnly Property Instance As New SystemCommon

    ''' <summary>F1 ヘルプの操作中なら True</summary>
    Public Property IsHelpMode As Boolean
End Class
