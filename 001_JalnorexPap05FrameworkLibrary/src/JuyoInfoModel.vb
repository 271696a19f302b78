''' <summary>
''' 重要情報メモリーテーブル
''' </summary>
''' <remarks></remarks>

Public Class JuyoInfoModel

#Region "プロパティ"
    ''' <summary>
    ''' ePAPシステム区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ePAPSystemKbn As String

    ''' <summary>
    ''' テストモード
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TestMode As Boolean

    ''' <summary>
    ''' 画面DSS使用ライセンス情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FwkDssLicenceInfoList As New List(Of FwkDssLicenceInfo)

    ''' <summary>
    ''' システムコントロール情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FwkSystemControlList As New List(Of FwkSystemControl)

    ''' <summary>
    ''' 支払・還付システムコントロール情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FwkSystemInfoList As New List(Of FwkSystemInfo)

    ''' <summary>
    ''' 在システムコントロール情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ZaiSystemInfoList As New List(Of ZaiSystemInfo)

    ''' <summary>
    ''' メンテナンスバージョン情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FwkVersionControlList As New List(Of FwkVersionControl)

    ''' <summary>
    ''' 個別オプションライセンス情報
    ''' </summary>
    ''' <remarks></remarks>
    Public Property CmmOptionLicenceInfoList As New List(Of CmmOptionLicenceInfo)

#End Region


End Class

#Region "重要情報メモリ内データクラス"
''' <summary>
''' 画面DSS使用ライセンス情報クラス
''' </summary>
''' <remarks></remarks>
Public Class FwkDssLicenceInfo
    ''' <summary>
    ''' パッケージID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property PackageID As String

    ''' <summary>
    ''' データバージョン
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DataVersion As Integer

End Class

''' <summary>
''' システムコントロール情報クラス
''' </summary>
''' <remarks></remarks>
Public Class FwkSystemControl
    ''' <summary>
    ''' サブシステムID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubSystemID As String

    ''' <summary>
    ''' サブシステム名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubSystemName As String

    ''' <summary>
    ''' 体験フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property TrialFlg As Boolean

    ''' <summary>
    ''' ライセンス数
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LicenseCount As Integer

    ''' <summary>
    ''' 有効期限開始日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FromKigen As DateTime

    ''' <summary>
    ''' 有効期限終了日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ToKigen As DateTime

End Class

''' <summary>
''' 支払・還付システムコントロール情報クラス
''' </summary>
''' <remarks></remarks>
Public Class FwkSystemInfo
    ''' <summary>
    ''' 年度・予備システム区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NkyuyoSystemKbn As String

    ''' <summary>
    ''' 年度・予備設定区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Property NkyuyoSetKbn As String

    ''' <summary>
    ''' リモート稼働区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Property RemoteKbn As String

    ''' <summary>
    ''' 高門崎ライセンス数
    ''' </summary>
    ''' <remarks></remarks>
    Public Property KomonsakiLicense As Integer

    ''' <summary>
    ''' 高門崎有効期限開始日付
    ''' </summary>
    ''' <remarks></remarks>
    Public Property KomonsakiFromKigen As DateTime

    ''' <summary>
    ''' 高門崎有効期限終了日付
    ''' </summary>
    ''' <remarks></remarks>
    Public Property KomonsakiToKigen As DateTime

End Class

''' <summary>
''' 在システムコントロール情報クラス
''' </summary>
''' <remarks></remarks>
Public Class ZaiSystemInfo
    ''' <summary>
    ''' 在システム区分
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SystemKbn As String

    ''' <summary>
    ''' オプション1使用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option1 As Boolean

    ''' <summary>
    ''' オプション1有効期限終了日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option1ToKigen As DateTime

    ''' <summary>
    ''' オプション2使用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option2 As Boolean

    ''' <summary>
    ''' オプション2有効期限終了日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option2ToKigen As DateTime

    ''' <summary>
    ''' オプション3使用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option3 As Boolean

    ''' <summary>
    ''' オプション3有効期限終了日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option3ToKigen As DateTime

    ''' <summary>
    ''' オプション4使用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option4 As Boolean

    ''' <summary>
    ''' オプション4有効期限終了日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option4ToKigen As DateTime

    ''' <summary>
    ''' オプション5使用フラグ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option5 As Boolean

    ''' <summary>
    ''' オプション5有効期限終了日時
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Option5ToKigen As DateTime

    ''' <summary>
    ''' システム名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SystemName As String

End Class

''' <summary>
''' メンテナンスバージョン情報クラス
''' </summary>
''' <remarks></remarks>
Public Class FwkVersionControl
    ''' <summary>
    ''' サブシステムID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubSystemID As String

    ''' <summary>
    ''' データバージョン
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DataVersion As Integer

    ''' <summary>
    ''' リビジョン
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Revision As String

    ''' <summary>
    ''' バージョン表示
    ''' </summary>
    ''' <remarks></remarks>
    Public Property DisplayVersion As String

End Class

''' <summary>
''' 個別オプションライセンス情報クラス
''' </summary>
''' <remarks></remarks>
Public Class CmmOptionLicenceInfo
    ''' <summary>
    ''' サブシステムID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubSystemID As String

    ''' <summary>
    ''' オプションライセンスID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OptionLicenceID As String

    ''' <summary>
    ''' サブシステム名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubSystemName As String

    ''' <summary>
    ''' オプションライセンス名称
    ''' </summary>
    ''' <remarks></remarks>
    Public Property OptionLicenceName As String

    ''' <summary>
    ''' 有効期限開始日付
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FromKigen As DateTime

    ''' <summary>
    ''' 有効期限終了日付
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ToKigen As DateTime

    ''' <summary>
    ''' ライセンスタイプ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LicenceType As String

End Class

''' <summary>
''' 機能許可リストクラス
''' </summary>
''' <remarks></remarks>
''' <history>
'''     2013/07/12      新規作成
''' </history>
Public Class KinoKyokaListModel
    ''' <summary>
    ''' リターンコード
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ReturnCode As String

    ''' <summary>
    ''' リターンメッセージ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ReturnMessage As String

    ''' <summary>
    ''' アイコンリスト
    ''' </summary>
    ''' <remarks></remarks>
    Public Property IconList As New List(Of IconInfo)

    ''' <summary>
    ''' A new instance starts with ReturnCode "00", an empty ReturnMessage and an empty IconList.
    ''' Callers can read all three without a null check unless a property has been replaced.
    ''' </summary>
    Public Sub New()
        ReturnCode = "00"
        ReturnMessage = String.Empty
    End Sub

End Class
''' <summary>
''' アイコン情報クラス
''' </summary>
''' <remarks></remarks>
''' <history>
'''     2013/07/12      新規作成
''' </history>
Public Class IconInfo
    ''' <summary>
    ''' サブシステムID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property SubSystemID As String

    ''' <summary>
    ''' 画面ID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property FormID As String

    ''' <summary>
    ''' コントロールID
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ControlID As String

    ''' <summary>
    ''' リビジョン1
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Revision1 As Integer

    ''' <summary>
    ''' リビジョン2
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Revision2 As Integer

    ''' <summary>
    ''' リビジョン3
    ''' </summary>
    ''' <remarks></remarks>
    Public Property Revision3 As Integer

    ''' <summary>
    ''' ツールチップ
    ''' </summary>
    ''' <remarks></remarks>
    Public Property ToolTip As String

    ''' <summary>
    ''' 案内種別
    ''' </summary>
    ''' <remarks></remarks>
    Public Property InfoKbn As String

    ''' <summary>
    ''' リンク先URL
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LinkURL As String

#Region "追加"
    ''' <summary>
    ''' アイコンを張り付けるフォームのコントロール座標X軸
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LocationX As Integer

    ''' <summary>
    ''' アイコンを張り付けるフォームのコントロール座標Y軸
    ''' </summary>
    ''' <remarks></remarks>
    Public Property LocationY As Integer
#End Region

End Class

#End Region
