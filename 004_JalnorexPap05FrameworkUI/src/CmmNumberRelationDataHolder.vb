''' <summary>
''' マイナンバー / ID未設定者出力 / ID設定CSV出力　処理用のDataHolder
''' </summary>
''' <remarks></remarks>
Public Class CmmNumberRelationDataHolder

    Inherits DataHolder

    '処理区分
    ''' <summary>処理区分</summary>
    ''' <remarks>処理区分</remarks>
    Public Property ShoriKbn As String

    ''' <summary>対象者印字データセット</summary>
    ''' <remarks></remarks>
    Public Property SubsystemInyoDs As DataSet

    ''' <summary>免罪符データセット</summary>
    ''' <remarks></remarks>
    Public Property NumberIkkatsuDs As DataSet

End Class
