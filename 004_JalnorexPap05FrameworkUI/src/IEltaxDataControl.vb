Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' 法人用eLTAX電子データコントロールインターフェース
''' </summary>
Public Interface IEltaxDataControl

    ''' <summary>
    ''' eLTAX用電子ファイル作成
    ''' </summary>
    ''' <param name="userContext">ユーザコンテキスト情報</param>
    ''' <param name="teishutsuDate">提出年月日</param>
    ''' <param name="kbn">初版と訂正版を分ける場合はTrue</param>
    Sub EltaxDataMake(ByVal userContext As UserContextData, ByVal teishutsuDate As DateTime, Optional ByVal kbn As Boolean = False)


End Interface
