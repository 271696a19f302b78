Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' 個人用eLTAX電子データコントロールインターフェース
''' </summary>
Public Interface IEtaxDataControl

    ''' <summary>
    ''' eLTAX用電子ファイル作成
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    Sub EtaxDataMake(ByVal userContext As UserContextData)

End Interface
