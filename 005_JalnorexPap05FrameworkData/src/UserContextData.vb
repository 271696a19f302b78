''' <summary>
''' ユーザコンテキスト。New で User と Komonsaki を作り、SubSystemID は "" で始まる。
''' </summary>
Public Class UserContextData
    Public Property JimushoID As String
    ''' <summary>
    ''' Starting at "" lets callers compare or measure SubSystemID without a Nothing check, but the
    ''' setter still accepts Nothing.
    ''' </summary>
    Public Property SubSystemID As String = ""
    Public Property SubSystemVersion As Integer
    Public Property IsKanendo As Boolean
    Public Property IsEtax As Boolean
    Public Property AuthKey As String
    Public Property GroupID As String
    Public Property LoginGroupID As String
    ''' <summary>
    ''' User and Komonsaki are created with each context. Assigning one context's User to another
    ''' makes both share the same UserData object, so changes show in both.
    ''' </summary>
    Public Property User As UserData = New UserData
    Public Property Komonsaki As KomonsakiSelectData = New KomonsakiSelectData
End Class

''' <summary>ログインユーザ情報</summary>
Public Class UserData
    Public Property UserID As String
    Public Property Password As String
    Public Property IsAdminiPermission As Boolean
    Public Property IsKomonsakiUser As Boolean
    ''' <summary>"0":事務所 "1":顧問先グループ</summary>
    Public Property GroupKbn As String
End Class

''' <summary>選択中の顧問先（未選択は KomonsakiID・Name が ""）</summary>
Public Class KomonsakiSelectData
    Public Property NaibuID As Integer
    ''' <summary>
    ''' KomonsakiID and Name start as "", while NaibuID starts at 0 and the dates at Date.MinValue.
    ''' </summary>
    Public Property KomonsakiID As String = ""
    Public Property Name As String = ""
    ''' <summary>FwkConst.KomonsakiKubun（0:法人 1:個人）</summary>
    Public Property Kubun As Integer
    Public Property BusinessKbn As String
    Public Property GroupNumber As Integer
    Public Property FromJigyoNendo As Date
    Public Property ToJigyoNendo As Date
    Public Property FromBasicJigyoNendo As Date
    Public Property ToBasicJigyoNendo As Date
    Public Property ShimebiMonth As Integer
    Public Property ShimebiDay As Integer
    Public Property MultiSelect As Boolean
    Public Property IsKomonsakiChange As Boolean
End Class

''' <summary>顧問先選択結果（顧問先ごとのユーザコンテキスト）</summary>
Public Class KomonsakiSelectCollection
    Inherits List(Of UserContextData)

    ''' <summary>
    ''' This is positional access; an index outside the list throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Function GetKomonsakiSelectData(ByVal index As Integer) As UserContextData
        Return Me(index)
    End Function
End Class
