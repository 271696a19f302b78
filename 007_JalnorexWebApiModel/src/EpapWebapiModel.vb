Imports System.Collections.Generic

' e-PAP クラウド Web API の送受信モデル。JSON の項目名はプロパティ名のままです。
' New で作ったモデルは ReturnCode が "" で、リストは空 (Nothing ではない) です。
Namespace Jalnorex.EpapCloud.EpapWebapi.Model

    ''' <summary>ログイン結果 (ReturnCode "00" が成功)</summary>
    Public Class LoginModel
        Public Property ReturnCode As String = ""
        Public Property ReturnMessage As String = ""
        Public Property AuthKey As String = ""
        Public Property GroupID As String = ""
        ''' <summary>
        ''' The GroupModel entries listed on this login, separate from the single GroupID value
        ''' above.
        ''' </summary>
        Public Property Groups As New List(Of GroupModel)
    End Class

    ''' <summary>ログインできるグループ (EnterpriseKbn "0" 法人 / "1" 個人、ClosingMonth "1"～"12")</summary>
    Public Class GroupModel
        Public Property GroupID As String = ""
        Public Property GroupName As String = ""
        Public Property GroupNameRuby As String = ""
        Public Property GroupKbn As String = ""
        Public Property EnterpriseKbn As String = ""
        Public Property ClosingMonth As String = ""
    End Class

    ''' <summary>グループログインの結果: 接続先データベース、ユーザー、ライセンス</summary>
    Public Class LoginGroupModel
        Public Property ReturnCode As String = ""
        Public Property ReturnMessage As String = ""
        ''' <summary>
        ''' The server and the database names below make up the connection target returned for the
        ''' chosen group; DbUserID and DbPassword belong with them.
        ''' </summary>
        Public Property DbServer As String = ""
        Public Property Pap05dbName As String = ""
        Public Property Pap05logdbName As String = ""
        Public Property NMDBName As String = ""
        Public Property NMLogDBName As String = ""
        Public Property ShareDBName As String = ""
        Public Property DbUserID As String = ""
        ''' <summary>Base64 の DES 暗号文</summary>
        Public Property DbPassword As String = ""
        ''' <summary>
        ''' A Boolean defaults to False, so a response without this value reads as not a first
        ''' login.
        ''' </summary>
        Public Property IsFirstLogin As Boolean
        Public Property Users As New List(Of UserModel)
        ''' <summary>
        ''' Created with As New, so License is never Nothing on a new model; its ReturnCode starts
        ''' as "", which is not "00", so its values are not applied until a response fills it.
        ''' </summary>
        Public Property License As New LicenseModel
    End Class

    Public Class UserModel
        Public Property UserID As String = ""
        Public Property InternalID As String = ""
        Public Property UserName As String = ""
        Public Property UserNameRyakusyo As String = ""
        Public Property AdminiPermission As Boolean
        Public Property KomonsakiUserKbn As Boolean
        Public Property KeiriSystemKbn As String = ""
        Public Property KomonsakiPermissionFlg As Boolean
        Public Property FuncPermissionFlg As Boolean
        ''' <summary>グループの代表ユーザー</summary>
        Public Property Represent As Boolean
    End Class

    ''' <summary>グループのライセンス (ReturnCode "00" のときだけ反映されます)</summary>
    Public Class LicenseModel
        Public Property ReturnCode As String = ""
        Public Property SystemControls As New List(Of SystemControlModel)
        Public Property NkyuyoSystemKbn As String = ""
        Public Property KomonsakiLicenseCount As Integer
        ''' <summary>
        ''' Unset Date properties here and below hold Date.MinValue, so compare with that value
        ''' rather than Nothing to detect an empty date.
        ''' </summary>
        Public Property KomonsakiLicenseStartDate As Date
        Public Property KomonsakiLicenseEndDate As Date
        Public Property OptionLicenses As New List(Of OptionLicenseModel)
        Public Property SystemKbn As String = ""
        Public Property SystemName As String = ""
        ''' <summary>
        ''' Five fixed flag and end-date pairs, each Option n matching Option n EndDate, alongside
        ''' the OptionLicenses list.
        ''' </summary>
        Public Property Option1 As Boolean
        Public Property Option1EndDate As Date
        Public Property Option2 As Boolean
        Public Property Option2EndDate As Date
        Public Property Option3 As Boolean
        Public Property Option3EndDate As Date
        Public Property Option4 As Boolean
        Public Property Option4EndDate As Date
        Public Property Option5 As Boolean
        Public Property Option5EndDate As Date
    End Class

    ''' <summary>サブシステムのライセンス</summary>
    Public Class SystemControlModel
        Public Property SubSystemID As String = ""
        Public Property SubSystemName As String = ""
        ''' <summary>
        ''' Integer, so a missing count reads as 0.
        ''' </summary>
        Public Property LicenseCount As Integer
        Public Property StartDate As Date
        Public Property EndDate As Date
        Public Property IsFreeLicense As Boolean
    End Class

    Public Class OptionLicenseModel
        Public Property SubSystemID As String = ""
        Public Property OptionLicenseID As String = ""
        Public Property SubSystemName As String = ""
        Public Property SubSystemSortNumber As Integer
        Public Property OptionLicenseName As String = ""
        Public Property IsVersionInfoDisplay As Boolean
        ''' <summary>
        ''' JSON field names equal the property names, so renaming a property here changes the field
        ''' it maps to and stops it binding.
        ''' </summary>
        Public Property IsOptionLiscenseInfoDisplay As Boolean
        Public Property SortNumber As Integer
        Public Property StartDate As Date
        Public Property EndDate As Date
    End Class

    ''' <summary>メンテナンス情報。RemainingTime は開始 (予告中) または終了 (実施中) までの分です。</summary>
    Public Class MaintenanceModel

        ''' <summary>
        ''' Previous and Start are aliases of value 1, and Starting is an alias of value 2, so
        ''' comparisons treat them as the same status and name lookups such as ToString cannot tell
        ''' them apart.
        ''' </summary>
        Public Enum MaintenanceStatus
            ''' <summary>メンテナンスなし</summary>
            None = 0
            ''' <summary>メンテナンス予告中</summary>
            ForecastMaintenance = 1
            Previous = 1
            Start = 1
            ''' <summary>メンテナンス実施中</summary>
            RealTimeMaintenance = 2
            Starting = 2
        End Enum

        Public Property ReturnCode As String = ""
        Public Property ReturnMessage As String = ""
        ''' <summary>
        ''' Defaults to None (0) on a new model, so an unfilled result reads as no maintenance.
        ''' </summary>
        Public Property Status As MaintenanceStatus
        Public Property StartDate As Date
        Public Property EndDate As Date
        Public Property RemainingTime As Integer
    End Class

    ''' <summary>
    ''' Records which limit was exceeded; None (0) is the default for a new LicenseOverLogModel.
    ''' </summary>
    Public Enum LicenseOverEnum
        None = 0
        LicenseOverSubSystemCount = 1
        LicenseOverKomonsakiUser = 2
    End Enum

    ''' <summary>ライセンス数を超えた利用の記録</summary>
    Public Class LicenseOverLogModel
        Public Property LoginGroupID As String = ""
        Public Property UserID As String = ""
        Public Property SubSystems As New List(Of LicenseOverSubSystem)
        ''' <summary>
        ''' The advisory-client license count and the actual use count, recorded side by side for
        ''' the KomonsakiUser case.
        ''' </summary>
        Public Property KomonsakiLicenseCount As Integer
        Public Property KomonsakiUseCount As Integer
        Public Property LicenseOverKbn As LicenseOverEnum
    End Class

    ''' <summary>
    ''' A per-sub-system pair of licensed count and used count, kept in
    ''' LicenseOverLogModel.SubSystems.
    ''' </summary>
    Public Class LicenseOverSubSystem
        Public Property SubSystemID As String = ""
        Public Property LicenseCount As Integer
        Public Property UseCount As Integer
    End Class

End Namespace
