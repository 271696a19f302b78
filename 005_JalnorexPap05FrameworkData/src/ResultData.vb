''' <summary>ログイン結果（Code 1:OK 0:NG）</summary>
Public Class LoginResultData
    Public Property Code As Integer
    Public Property Message As String
    Public Property UserInfo As DataSet

    ''' <summary>
    ''' Only Code and Message are set here. UserInfo stays Nothing until a caller assigns it, so
    ''' code that reads UserInfo from a failed login must expect Nothing.
    ''' </summary>
    Public Sub New(ByVal code As Integer, ByVal message As String)
        Me.Code = code
        Me.Message = message
    End Sub
End Class

''' <summary>クラス情報取得結果（Code 0 が正常）</summary>
Public Class ClassInfoResultData
    ''' <summary>
    ''' Success here is Code 0, while LoginResultData treats 1 as OK, so a check written for one
    ''' result type gives the opposite answer on the other.
    ''' </summary>
    Public Property Code As Integer
    Public Property Message As String
    ''' <summary>
    ''' No constructor fills this array, so it is Nothing until assigned; test for Nothing before
    ''' looping over it.
    ''' </summary>
    Public Property ClassInfoDatas As ClassInfoData()
End Class

''' <summary>クラス情報</summary>
Public Class ClassInfoData
    Public Property ClassName As String
    Public Property AssemblyFile As String
    Public Property SubSystemVersion As Integer
    Public Property IsSystem As Boolean
End Class

''' <summary>データリスト取得結果</summary>
Public Class DataListResultData
    ''' <summary>
    ''' This is a public field that holds structures. Reading an element into a local copies it, so
    ''' changing the copy leaves the array untouched; assign through DataListDatas(i).TableName
    ''' instead.
    ''' </summary>
    Public DataListDatas As DataListData()

    ''' <summary>データリスト1件（NendoKbn -1:NULL 0:False 1:True）</summary>
    Public Structure DataListData
        Public SubSystemID As String
        Public TableName As String
        ''' <summary>
        ''' A new DataListData starts with NendoKbn 0, which under the -1/0/1 encoding reads as
        ''' False, not NULL. Set -1 explicitly when the value is unknown.
        ''' </summary>
        Public NendoKbn As Integer
        Public TableAttribute As String
        Public Option2 As String
        Public Option3 As String
        Public Option4 As String
        Public Option5 As String
    End Structure
End Class

''' <summary>帳票一覧取得結果</summary>
Public Class ReportListResultData
    ''' <summary>
    ''' ReportListData declares no members, so this array conveys only how many entries there are.
    ''' </summary>
    Public Property ReportListDatas As ReportListData()
End Class

''' <summary>帳票一覧1件</summary>
Public Class ReportListData
End Class

''' <summary>印刷指示取得結果</summary>
Public Class PrintShijiResultData
    Public Property ReportList As DataSet
End Class

''' <summary>印刷項目設定取得結果</summary>
Public Class PrintItemSettingResultData
    Public Property PrintItem As DataSet
    Public Property PrintItemDefault As DataSet
End Class

''' <summary>固定ガイド</summary>
Public Class FixGuideData
    Public Property FixGuide As DataSet

    ''' <summary>キー（表0の列0）に対応するガイド文（列1）。無ければ ""。</summary>
    Public Function GetGuideinfo(ByVal key As String) As String
        ' A missing dataset, or a dataset without tables, also yields "", so callers cannot tell
        ' that case apart from an unknown key.
        If FixGuide Is Nothing OrElse FixGuide.Tables.Count = 0 Then Return ""
        Dim table As DataTable = FixGuide.Tables(0)
        For Each row As DataRow In table.Rows
            If String.Equals(CStr(row(0)), key, StringComparison.OrdinalIgnoreCase) Then
                ' A matched row whose column 1 is DBNull gives "", the same result as no match.
                Return If(IsDBNull(row(1)), "", CStr(row(1)))
            End If
        Next
        Return ""
    End Function
End Class

''' <summary>ガイド取得結果</summary>
Public Class GuideResultData
    ''' <summary>表0: NarrowName, NarrowCode, Code, Name</summary>
    Public Property GuideView As DataSet
    ''' <summary>表 "Narrow": NarrowName, NarrowCode</summary>
    Public Property NarrowList As DataSet
End Class

''' <summary>ガイド画面の位置・列幅</summary>
Public Class GuideInfoData
    Public Property FormID As String
    Public Property HelpID As String
    Public Property Control As String
    Public Property Left As Integer
    Public Property Top As Integer
    Public Property Width As Integer
    Public Property Height As Integer
    ''' <summary>
    ''' Nothing here keeps ColumnName and ColumnWidth the same length, so code that pairs them by
    ''' index must check both bounds.
    ''' </summary>
    Public Property ColumnName As String()
    Public Property ColumnWidth As Integer()
End Class

''' <summary>記憶したパス</summary>
Public Class PathInfoData
    Public Property FormID As String
    Public Property HelpID As String
    Public Property Control As String
    Public Property Path As String
End Class

''' <summary>ヘルプ情報</summary>
Public Class HelpData
    Public Property IsSystem As Boolean
    Public Property HelpNamespace As String
    Public Property Helpcontext As String
End Class

''' <summary>処理ログ</summary>
Public Class ProcessLoggingData
    Public Property StartTime As Date
    Public Property LogNumber As Integer
    Public Property CallLogNumber As Integer
End Class

''' <summary>排他結果</summary>
Public Class ExclusionResultData
    ''' <summary>
    ''' CheckResult and ExclusionParameter are set independently; ExclusionParameter is Nothing
    ''' until assigned.
    ''' </summary>
    Public Property CheckResult As Boolean
    Public Property ExclusionParameter As ExclusionParameters

    ''' <summary>
    ''' 排他レベル（ビットは比較する項目: &amp;H2 内部ID, &amp;H4 年度, &amp;H8 サブシステム, &amp;H10 詳細機能。事務所IDは常に比較）
    ''' </summary>
    <Flags()>
    Public Enum ExclusionLevel
        ''' <summary>
        ''' The values combine the bits from the summary. SeiriBango is &amp;H2 (2, internal ID
        ''' only). Komonsaki is &amp;H2 Or &amp;H10 = &amp;H12 (18, internal ID and detail
        ''' function). The last member is &amp;H8 Or &amp;H10 = &amp;H18 (24, subsystem and detail
        ''' function). None of the three sets &amp;H4, so (level And &amp;H4) &lt;&gt; 0 is False
        ''' for all of them.
        ''' </summary>
        SeiriBango = &H2
        Komonsaki = &H2 Or &H10
        レベル45 = &H8 Or &H10
    End Enum

    ''' <summary>排他パラメータ</summary>
    Public Class ExclusionParameters
        Public Property ExclusionGuid As String
        Public Property JimushoID As String
        Public Property UserID As String
        Public Property NaibuID As Integer
        ''' <summary>
        ''' Nothing here checks that FromNendo is not later than ToNendo, or that SystemFromNendo is
        ''' not later than SystemToNendo; unset dates are Date.MinValue.
        ''' </summary>
        Public Property FromNendo As Date
        Public Property ToNendo As Date
        Public Property SystemFromNendo As Date
        Public Property SystemToNendo As Date
        Public Property SubSystemID As String
        Public Property DetailesFuncID As String
    End Class
End Class

''' <summary>アクセス制御情報（HasPermission が Valid と InvalidReason を設定する）</summary>
Public Class AccessControllerInfoData
    Public Property SubSystemID As String
    Public Property FormID As String
    Public Property ControlID As String
    Public Property FuncID As String
    Public Property UserID As String
    Public Property IsRemoteEnabled As Boolean
    Public Property IsCloudEnabled As Boolean
    Public Property UseKomonsakiUser As Boolean
    ''' <summary>
    ''' Valid starts False, so an entry that has not been evaluated reads as not permitted, and
    ''' InvalidReason stays Nothing until set.
    ''' </summary>
    Public Property Valid As Boolean
    Public Property InvalidReason As String
End Class

Public Class AccessControllerInfoCollection
    Inherits List(Of AccessControllerInfoData)

    ''' <summary>
    ''' This is plain positional access through the List indexer; an index outside 0 to Count - 1
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetAccessControllerInfoData(ByVal index As Integer) As AccessControllerInfoData
        Return Me(index)
    End Function
End Class

''' <summary>一括権限判定用データ（DBなし判定）</summary>
Public Class FwkHasAllPermissionData
    ''' <summary>
    ''' All reference members start as Nothing and the flags start as False, so the caller must fill
    ''' every member the check relies on.
    ''' </summary>
    Public Property UserInfo As UserInfoResultData
    Public Property SystemInfo As SystemInfoResultData
    Public Property HasSubSystemPermission As Boolean
    Public Property KomonsakiUserKbn As Boolean
    Public Property FuncList As DataSet
    Public Property FuncPermissionInfo As DataSet
End Class

''' <summary>ユーザ情報</summary>
Public Class UserInfoResultData
    Public Property UserID As String
    Public Property UserName As String
    Public Property AdminiPermission As Boolean
    Public Property FuncPermissionFlg As Boolean
    Public Property KomonsakiPermissionFlg As Boolean
End Class

''' <summary>サブシステムのライセンス情報</summary>
Public Class SystemInfoResultData
    Public Property TrialFlg As Boolean
    ''' <summary>
    ''' Unset limits are Date.MinValue.
    ''' </summary>
    Public Property FromKigen As Date
    Public Property ToKigen As Date
End Class

''' <summary>機能情報</summary>
Public Class FuncInfoResultData
    Public Property ManagerFlg As Boolean
End Class

''' <summary>顧問先ライセンス</summary>
Public Class KomonsakiLicenseData
    Public Property KomonsakiLicense As Integer
    Public Property KomonsakiToKigen As Date
End Class

''' <summary>顧問先ライセンス期限（Status 0～3）</summary>
Public Class KomonsakiLicenseLimitData
    ''' <summary>
    ''' Status is a plain Integer; nothing here restricts it to 0 to 3.
    ''' </summary>
    Public Property Status As Integer
    Public Property ToKigen As Date
End Class

''' <summary>サブシステムライセンス期限（Status 0/2/3）</summary>
Public Class SubSystemLisenceLimitData
    Public Property Status As Integer
    Public Property LimitDateList As DataTable
End Class

''' <summary>低価格版の顧問先数制限</summary>
Public Class RestrictionResultData
    ''' <summary>
    ''' isMax and isOver are stored flags. Nothing here derives them from LowCostKomonsakiCount and
    ''' CurrentKomonsakiCount, so set them together with the counts to keep them consistent.
    ''' </summary>
    Public Property isMax As Boolean
    Public Property isOver As Boolean
    Public Property LowCostFlg As Boolean
    Public Property LowCostKomonsakiCount As Integer
    Public Property CurrentKomonsakiCount As Integer
End Class

''' <summary>電子申告ライセンス</summary>
Public Class DssLicenceInfoData
    Public Property HasDssLicenceInfo As Boolean
    Public Property DisplayVersion As String
End Class

''' <summary>財務オプション（HasOptionLicense 0:なし 1:有効 -1:期限切れ）</summary>
Public Class ZaiOptionData
    ''' <summary>
    ''' A new instance reads 0, the no-license value of the encoding, and OptionToKigen is
    ''' Date.MinValue.
    ''' </summary>
    Public Property HasOptionLicense As Integer
    Public Property OptionToKigen As Date
End Class

''' <summary>オプションライセンス結果</summary>
Public Class OptionLicenceResultData
    Public Property LicenceState As FwkConst.OptionLicenceKbn
    Public Property ToKigen As Date
End Class

''' <summary>オプションライセンス</summary>
Public Class OptionLicenceData
    Inherits OptionLicenceResultData
End Class

''' <summary>処理区分（サブシステムごとの顧問先情報）</summary>
Public Class ShoriKbnData
    Public Property SubSystemID As String
    Public Property SubSystemUseFlg As Boolean
    Public Property NaibuID As Integer
    Public Property DataVersion As Integer
    Public Property FromJigyoNendo As Date
    Public Property ToJigyoNendo As Date
End Class

Public Class ShoriKbnCollection
    Inherits List(Of ShoriKbnData)

    ''' <summary>サブシステムIDの処理区分（大小文字を区別しない）。無ければ未使用の空データ。</summary>
    Public Function GetShoriKbnData(ByVal subSystemID As String) As ShoriKbnData
        For Each data As ShoriKbnData In Me
            If String.Equals(data.SubSystemID, subSystemID, StringComparison.OrdinalIgnoreCase) Then Return data
        Next
        ' The fallback object is not added to the list, so changes made to it are not kept and a
        ' later call returns another new object.
        Return New ShoriKbnData With {.SubSystemID = subSystemID}
    End Function
End Class

''' <summary>サブシステムの顧問先年度情報</summary>
Public Class SubSystemKomonSearchData
    Public Property NaibuID As Integer
    Public Property FromJigyoNendo As Date
    Public Property ToJigyoNendo As Date
    Public Property FromBasicJigyoNendo As Date
    Public Property ToBasicJigyoNendo As Date
    ''' <summary>
    ''' ShimebiMonth and ShimebiDay are plain integers with no range check here.
    ''' </summary>
    Public Property ShimebiMonth As Integer
    Public Property ShimebiDay As Integer
End Class

''' <summary>顧問先グループの1件</summary>
Public Class KomonsakiGroupList
    Public Property NaibuID As Integer
End Class

Public Class KomonsakiGroupListCollection
    Inherits List(Of KomonsakiGroupList)

    Public Function GetKomonsakiGroupListData(ByVal index As Integer) As KomonsakiGroupList
        Return Me(index)
    End Function

    ''' <summary>
    ''' Takes a position, not an item: Remove(2) removes the third element via RemoveAt, while
    ''' passing a KomonsakiGroupList still reaches List.Remove(item). An index outside the list
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Overloads Sub Remove(ByVal index As Integer)
        RemoveAt(index)
    End Sub
End Class

''' <summary>モバイル持出・バージョンアップ対象テーブル</summary>
Public Class KomonsakiTableListData
    Public Property SubSystemID As String
    Public Property TableName As String
    ''' <summary>
    ''' The list is created with each instance and the property cannot be reassigned, but its
    ''' contents can change; SetNaibuID appends to it.
    ''' </summary>
    Public ReadOnly Property NaibuIDCollection As New List(Of Integer)

    ''' <summary>
    ''' Appends at the end with no duplicate check, so calling it twice with 10 leaves two entries
    ''' of 10.
    ''' </summary>
    Public Sub SetNaibuID(ByVal naibuID As Integer)
        NaibuIDCollection.Add(naibuID)
    End Sub
End Class

Public Class KomonsakiTableListCollection
    Inherits List(Of KomonsakiTableListData)

    Public Function GetKomonsakiTableListData(ByVal index As Integer) As KomonsakiTableListData
        Return Me(index)
    End Function
End Class

''' <summary>バージョン履歴1件</summary>
Public Class VersionControlData
    Public Property DataVersion As Integer
    Public Property Revision As String
    Public Property DisplayVersion As String
End Class

Public Class VersionControlDataCollection
    Inherits List(Of VersionControlData)

    ''' <summary>データバージョン最大の履歴（同じなら後のもの）</summary>
    Public ReadOnly Property MaxVersionData As VersionControlData
        Get
            Dim result As VersionControlData = Nothing
            For Each data As VersionControlData In Me
                ' Because of >=, a tie replaces the earlier pick: for versions 3, 5, 5 the third
                ' entry is returned. An empty collection returns Nothing.
                If result Is Nothing OrElse data.DataVersion >= result.DataVersion Then result = data
            Next
            Return result
        End Get
    End Property
End Class

''' <summary>ツリーのチェック状態</summary>
Public Class TreeBaseData
    Public Property NodeKey As String
    Public Property NodeChecked As Boolean
End Class

''' <summary>エラー項目</summary>
Public Class ErrorFieldInfoData
    Public Property ErrorField As String
    Public Property ErrorMessageCaption As String
    Public Property ErrorMessageText As String
End Class

Public Class ErrorFieldInfoCollection
    Inherits List(Of ErrorFieldInfoData)

    ''' <summary>
    ''' This is positional access; an index outside the list throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetErrorFieldInfoData(ByVal index As Integer) As ErrorFieldInfoData
        Return Me(index)
    End Function
End Class

''' <summary>シートのツールチップ（SearchData が一致したら DisplayData を出す）</summary>
Public Class SheetToolTipData
    Public Property SearchData As String
    Public Property DisplayData As String
End Class

Public Class SheetToolTipDataCollection
    Inherits List(Of SheetToolTipData)

    Public Function GetToolTipData(ByVal text As String) As SheetToolTipData
        ' Find returns the first entry whose SearchData equals text, or Nothing when none does.
        ' The VB string = operator follows the project's Option Compare setting and treats Nothing
        ' and "" as equal, so an entry with SearchData Nothing matches "".
        Return Find(Function(d) d.SearchData = text)
    End Function
End Class

''' <summary>シート日付変換結果（ErrCode True が成功）</summary>
Public Class SheetUtilResultData
    Public Property ReturnDate As Date
    Public Property ErrCode As Boolean
End Class

''' <summary>グラフ画面のデータ（派生画面で拡張する）</summary>
Public Class GraphFormData
End Class

''' <summary>グラフ画像</summary>
Public Class GraphImageData
    Public Property FormTypeName As String
    Public Property ChartName As String
    Public Property ImagePath As String
    Public Property MonochromeImagePath As String
End Class

Public Class GraphImageDataCollection
    Inherits List(Of GraphImageData)

    ''' <summary>
    ''' Builds a GraphImageData from the four strings and appends it through List.Add. The base
    ''' Add(item) remains available, and duplicates are not checked.
    ''' </summary>
    Public Overloads Sub Add(ByVal formTypeName As String, ByVal chartName As String, ByVal imagePath As String, ByVal monochromeImagePath As String)
        Add(New GraphImageData With {.FormTypeName = formTypeName, .ChartName = chartName, .ImagePath = imagePath, .MonochromeImagePath = monochromeImagePath})
    End Sub
End Class

''' <summary>お知らせ確認結果</summary>
Public Class NewsInfoResultData
    Public Property NewInfo As Boolean
    Public Property DwldInfo As DataTable
End Class

''' <summary>freee ログイン設定</summary>
Public Class FreeeLoginData
End Class

''' <summary>ひろばログイン設定</summary>
Public Class HirobaLoginData
    Public Property HirobaMemberSetting As FwkConst.HirobaMember
    Public Property HirobaUserID As String
    Public Property HirobaPassword As String
End Class

''' <summary>ゆりかごログイン設定</summary>
Public Class YurikagoLoginData
    Public Property YurikagoMemberSetting As FwkConst.YurikagoMember
    Public Property YurikagoUserID As String
    Public Property YurikagoPassword As String
End Class

''' <summary>顧問先連携情報</summary>
Public Class KomonsakiRenkeiData
    Public Property KomonsakiID As String
    Public Property YurikagoClientNo As String
    Public Property KomonsakiRenkeiStatus As FwkConst.KomonsakiRenkeiStatus
    Public Property UpdateKbn As FwkConst.KomonsakiRenkeiUpdateKbn
    Public Property IsUpdateTime As Boolean
End Class

''' <summary>ゆりかご顧問先更新（UpdateKbn "A"/"U"/"D"）</summary>
Public Class YurikagoUpdateData
    Public Property KomonsakiID As String
    ''' <summary>
    ''' UpdateKbn is a plain string; nothing here limits it to "A", "U" or "D".
    ''' </summary>
    Public Property UpdateKbn As String
End Class

''' <summary>ゆりかご連携削除対象</summary>
Public Class YurikagoRenkeiDeleteData
    Public Property RenkeiKomonsakiID As String
End Class

''' <summary>Webメニューの接続情報</summary>
Public Class WebMenuContextData
    Public Property IsInternetConnect As Boolean
    Public Property UserID As String
    Public Property Password As String
    Public Property AutoLoginUrl As String
    Public Property NonAutoLoginUrl As String
    Public Property IsBrowserView As Boolean
    Public Property IsAutoLogin As Boolean
End Class

''' <summary>マイナンバー複写対象</summary>
Public Class FwkNumberCopyData
End Class
