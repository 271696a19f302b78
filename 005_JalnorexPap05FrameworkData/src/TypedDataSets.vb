Imports System.Reflection

''' <summary>
''' 型付きテーブルの共通部分。列は (名前, 型) の組で渡す。行は TRow で作られる。
''' </summary>
Public Class TypedDataTable(Of TRow As DataRow)
    Inherits DataTable

    ''' <summary>
    ''' The ParamArray holds alternating names and types, read two at a time. ("A", GetType(String),
    ''' "B", GetType(Integer)) adds column A as String at i = 0 and column B as Integer at i = 2. An
    ''' empty list yields a table without columns. An odd count makes columns(i + 1) run past the
    ''' end and throw IndexOutOfRangeException, and a non-Type value in a type slot fails the CType.
    ''' </summary>
    Public Sub New(ByVal tableName As String, ByVal ParamArray columns() As Object)
        MyBase.New(tableName)
        For i As Integer = 0 To columns.Length - 1 Step 2
            Me.Columns.Add(CStr(columns(i)), CType(columns(i + 1), Type))
        Next
    End Sub

    ''' <summary>
    ''' The cast to TRow holds because NewRowFromBuilder creates TRow instances for this table; an
    ''' index outside Rows throws IndexOutOfRangeException.
    ''' </summary>
    Default Public ReadOnly Property Item(ByVal index As Integer) As TRow
        Get
            Return CType(Me.Rows(index), TRow)
        End Get
    End Property

    ''' <summary>
    ''' Rows.Count also includes rows marked Deleted until AcceptChanges removes them.
    ''' </summary>
    Public ReadOnly Property Count As Integer
        Get
            Return Me.Rows.Count
        End Get
    End Property

    ''' <summary>
    ''' Reports TRow to DataTable as the row type, matching the instances that NewRowFromBuilder
    ''' makes.
    ''' </summary>
    Protected Overrides Function GetRowType() As Type
        Return GetType(TRow)
    End Function

    ''' <summary>
    ''' DataTable calls this for each new row, including rows from NewRow. Reflection with NonPublic
    ''' is needed because the row constructors are Protected Friend. TRow must declare a constructor
    ''' that takes one DataRowBuilder; without it, the failure appears only at run time, as a
    ''' MissingMethodException when the first row is created.
    ''' </summary>
    Protected Overrides Function NewRowFromBuilder(ByVal builder As DataRowBuilder) As DataRow
        Return CType(Activator.CreateInstance(GetType(TRow), BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic, Nothing, New Object() {builder}, Nothing), TRow)
    End Function

    ''' <summary>
    ''' Creates an empty table of the runtime type, which DataTable uses when it needs a new table
    ''' of the same kind, for example in Clone. Activator needs a public parameterless constructor;
    ''' the derived tables below declare one, and TypedDataTable itself does not.
    ''' </summary>
    Protected Overrides Function CreateInstance() As DataTable
        Return CType(Activator.CreateInstance(Me.GetType()), DataTable)
    End Function
End Class

''' <summary>個人情報操作ログ（M_CmmPersonalInfoLogInfo）。N 付きは DBNull を入れられる Object 版。</summary>
Public Class CmmPersonalInfoLogInfoData
    Inherits DataSet

    ''' <summary>
    ''' The initializer runs before the constructor body, so each DataSet gets its own table and the
    ''' constructor can add it. The property and Tables("M_CmmPersonalInfoLogInfo") then refer to
    ''' the same object.
    ''' </summary>
    Public ReadOnly Property M_CmmPersonalInfoLogInfo As New M_CmmPersonalInfoLogInfoDataTable

    Public Sub New()
        Me.Tables.Add(M_CmmPersonalInfoLogInfo)
    End Sub

    Public Class M_CmmPersonalInfoLogInfoDataTable
        Inherits TypedDataTable(Of M_CmmPersonalInfoLogInfoRow)

        Public Sub New()
            ' Fourteen name/type pairs make 28 arguments. Nendo and RirekiID are Integer, Shoribi
            ' and LastUpdateTime are Date, and all the others, including ShoriNendo, are String.
            MyBase.New("M_CmmPersonalInfoLogInfo",
                       "JimushoID", GetType(String), "Nendo", GetType(Integer), "RirekiID", GetType(Integer),
                       "Shoribi", GetType(Date), "UserName", GetType(String), "SearchUserName", GetType(String),
                       "KomonsakiName", GetType(String), "ShoriNendo", GetType(String), "Shori", GetType(String),
                       "Naiyo", GetType(String), "UserID", GetType(String), "AccountName", GetType(String),
                       "LastUpdateUserID", GetType(String), "LastUpdateTime", GetType(Date))
        End Sub

        Public Function NewM_CmmPersonalInfoLogInfoRow() As M_CmmPersonalInfoLogInfoRow
            ' The cast succeeds because NewRow goes through NewRowFromBuilder. The row stays
            ' detached until it is added with Rows.Add, and its columns hold DBNull until set.
            Return CType(Me.NewRow(), M_CmmPersonalInfoLogInfoRow)
        End Function
    End Class

    Public Class M_CmmPersonalInfoLogInfoRow
        Inherits DataRow

        ''' <summary>
        ''' This constructor is callable only from this assembly or from subclasses, so rows are
        ''' built by the table through reflection rather than with New.
        ''' </summary>
        Protected Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        ''' <summary>
        ''' Typed getters convert with CStr or CInt, so reading a column that still holds DBNull
        ''' throws InvalidCastException; JimushoID on a fresh row is one example. The N-prefixed
        ''' properties return the raw value instead.
        ''' </summary>
        Public Property JimushoID As String
            Get
                Return CStr(Me("JimushoID"))
            End Get
            Set(ByVal value As String)
                Me("JimushoID") = value
            End Set
        End Property

        Public Property Nendo As Integer
            Get
                Return CInt(Me("Nendo"))
            End Get
            Set(ByVal value As Integer)
                Me("Nendo") = value
            End Set
        End Property

        Public Property RirekiID As Integer
            Get
                Return CInt(Me("RirekiID"))
            End Get
            Set(ByVal value As Integer)
                Me("RirekiID") = value
            End Set
        End Property

        Public Property UserName As String
            Get
                Return CStr(Me("UserName"))
            End Get
            Set(ByVal value As String)
                Me("UserName") = value
            End Set
        End Property

        ''' <summary>
        ''' Shoribi has only this Object accessor. It returns DBNull.Value when empty, and assigning
        ''' DBNull.Value clears the column. Assigning a value that the Date column cannot convert
        ''' raises an exception from DataRow.
        ''' </summary>
        Public Property NShoribi As Object
            Get
                Return Me("Shoribi")
            End Get
            Set(ByVal value As Object)
                Me("Shoribi") = value
            End Set
        End Property

        Public Property NSearchUserName As Object
            Get
                Return Me("SearchUserName")
            End Get
            Set(ByVal value As Object)
                Me("SearchUserName") = value
            End Set
        End Property

        Public Property NKomonsakiName As Object
            Get
                Return Me("KomonsakiName")
            End Get
            Set(ByVal value As Object)
                Me("KomonsakiName") = value
            End Set
        End Property

        Public Property NShoriNendo As Object
            Get
                Return Me("ShoriNendo")
            End Get
            Set(ByVal value As Object)
                Me("ShoriNendo") = value
            End Set
        End Property

        Public Property NShori As Object
            Get
                Return Me("Shori")
            End Get
            Set(ByVal value As Object)
                Me("Shori") = value
            End Set
        End Property

        Public Property NNaiyo As Object
            Get
                Return Me("Naiyo")
            End Get
            Set(ByVal value As Object)
                Me("Naiyo") = value
            End Set
        End Property

        ''' <summary>
        ''' UserID, like the other N-prefixed columns here, has no String accessor, so test the
        ''' result with IsDBNull before converting.
        ''' </summary>
        Public Property NUserID As Object
            Get
                Return Me("UserID")
            End Get
            Set(ByVal value As Object)
                Me("UserID") = value
            End Set
        End Property

        Public Property NAccountName As Object
            Get
                Return Me("AccountName")
            End Get
            Set(ByVal value As Object)
                Me("AccountName") = value
            End Set
        End Property

        Public Property NLastUpdateUserID As Object
            Get
                Return Me("LastUpdateUserID")
            End Get
            Set(ByVal value As Object)
                Me("LastUpdateUserID") = value
            End Set
        End Property

        ''' <summary>
        ''' LastUpdateTime is a Date column, so a value set here must convert to Date.
        ''' </summary>
        Public Property NLastUpdateTime As Object
            Get
                Return Me("LastUpdateTime")
            End Get
            Set(ByVal value As Object)
                Me("LastUpdateTime") = value
            End Set
        End Property
    End Class
End Class

''' <summary>マイナンバー操作ログ（NMLogDB の M_CmmNumberLogInfo）</summary>
Public Class CmmNumberLogInfoData
    Inherits DataSet

    ''' <summary>
    ''' This table is a plain DataTable with no typed row class, so its fields are read and written
    ''' through row("name").
    ''' </summary>
    Public ReadOnly Property M_CmmNumberLogInfo As New DataTable("M_CmmNumberLogInfo")

    Public Sub New()
        ' Array order becomes column order, so ordinal positions follow it: JimushoID is 0 and
        ' LastUpdateTime is 15. Names not listed in a Case, such as JigyoNendo or Biko, fall to
        ' Case Else and become String. A new name added here needs its own Case to get another
        ' type.
        For Each col As String In New String() {"JimushoID", "Nendo", "RirekiID", "KakuninFlg", "Shoribi", "UserName", "SearchUserName",
                                                "KomonsakiName", "JigyoNendo", "Shori", "Naiyo", "Biko", "UserID", "AccountName",
                                                "LastUpdateUserID", "LastUpdateTime"}
            Select Case col
                Case "Nendo", "RirekiID"
                    M_CmmNumberLogInfo.Columns.Add(col, GetType(Integer))
                Case "KakuninFlg"
                    M_CmmNumberLogInfo.Columns.Add(col, GetType(Boolean))
                Case "Shoribi", "LastUpdateTime"
                    M_CmmNumberLogInfo.Columns.Add(col, GetType(Date))
                Case Else
                    M_CmmNumberLogInfo.Columns.Add(col, GetType(String))
            End Select
        Next
        ' The table is added only after all its columns exist.
        Me.Tables.Add(M_CmmNumberLogInfo)
    End Sub
End Class

''' <summary>マイナンバー管理票（NMDB の M_CmmNumberInfo）。NBiko は Biko の Object 版。</summary>
Public Class CmmNumberInfoData
    Inherits DataSet

    Public ReadOnly Property M_CmmNumberInfo As New M_CmmNumberInfoDataTable

    Public Sub New()
        Me.Tables.Add(M_CmmNumberInfo)
    End Sub

    Public Class M_CmmNumberInfoDataTable
        Inherits TypedDataTable(Of M_CmmNumberInfoRow)

        Public Sub New()
            ' Ten pairs. DataKubun, JugyoinNumberID and Biko have no typed property in
            ' M_CmmNumberInfoRow and are reached through the row indexer or NBiko. The table has
            ' no typed NewRow helper, but CType(table.NewRow(), M_CmmNumberInfoRow) works because
            ' of NewRowFromBuilder.
            MyBase.New("M_CmmNumberInfo",
                       "KomonsakiID", GetType(String), "NumberID", GetType(Integer), "NumberShoriID", GetType(String),
                       "DataKubun", GetType(Integer), "HyojiID", GetType(Integer), "Name", GetType(String),
                       "Address", GetType(String), "JugyoinNumberID", GetType(Integer), "Biko", GetType(String),
                       "HonninKakunin", GetType(String))
        End Sub
    End Class

    Public Class M_CmmNumberInfoRow
        Inherits DataRow

        Protected Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property KomonsakiID As String
            Get
                Return CStr(Me("KomonsakiID"))
            End Get
            Set(ByVal value As String)
                Me("KomonsakiID") = value
            End Set
        End Property

        Public Property NumberID As Integer
            Get
                Return CInt(Me("NumberID"))
            End Get
            Set(ByVal value As Integer)
                Me("NumberID") = value
            End Set
        End Property

        Public Property NumberShoriID As String
            Get
                Return CStr(Me("NumberShoriID"))
            End Get
            Set(ByVal value As String)
                Me("NumberShoriID") = value
            End Set
        End Property

        Public Property HyojiID As Integer
            Get
                Return CInt(Me("HyojiID"))
            End Get
            Set(ByVal value As Integer)
                Me("HyojiID") = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return CStr(Me("Name"))
            End Get
            Set(ByVal value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property Address As String
            Get
                Return CStr(Me("Address"))
            End Get
            Set(ByVal value As String)
                Me("Address") = value
            End Set
        End Property

        ''' <summary>
        ''' Reads and writes the Biko column as Object, so DBNull passes through without conversion.
        ''' </summary>
        Public Property NBiko As Object
            Get
                Return Me("Biko")
            End Get
            Set(ByVal value As Object)
                Me("Biko") = value
            End Set
        End Property

        ''' <summary>
        ''' CStr throws when HonninKakunin is DBNull.
        ''' </summary>
        Public Property HonninKakunin As String
            Get
                Return CStr(Me("HonninKakunin"))
            End Get
            Set(ByVal value As String)
                Me("HonninKakunin") = value
            End Set
        End Property
    End Class
End Class

''' <summary>マイナンバー基本情報（NMDB の M_CmmNumberBasicInfo）。Number は暗号化済み、NNumber はその Object 版。</summary>
Public Class CmmNumberBasicInfoData
    Inherits DataSet

    Public ReadOnly Property M_CmmNumberBasicInfo As New M_CmmNumberBasicInfoDataTable

    Public Sub New()
        Me.Tables.Add(M_CmmNumberBasicInfo)
    End Sub

    Public Class M_CmmNumberBasicInfoDataTable
        Inherits TypedDataTable(Of M_CmmNumberBasicInfoRow)

        Public Sub New()
            MyBase.New("M_CmmNumberBasicInfo",
                       "KomonsakiID", GetType(String), "NumberID", GetType(Integer), "Number", GetType(String))
        End Sub
    End Class

    Public Class M_CmmNumberBasicInfoRow
        Inherits DataRow

        Protected Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property KomonsakiID As String
            Get
                Return CStr(Me("KomonsakiID"))
            End Get
            Set(ByVal value As String)
                Me("KomonsakiID") = value
            End Set
        End Property

        Public Property NumberID As Integer
            Get
                Return CInt(Me("NumberID"))
            End Get
            Set(ByVal value As Integer)
                Me("NumberID") = value
            End Set
        End Property

        ''' <summary>
        ''' Number and NNumber share the Number column. Number throws InvalidCastException on
        ''' DBNull, while NNumber returns DBNull.Value and accepts it.
        ''' </summary>
        Public Property Number As String
            Get
                Return CStr(Me("Number"))
            End Get
            Set(ByVal value As String)
                Me("Number") = value
            End Set
        End Property

        Public Property NNumber As Object
            Get
                Return Me("Number")
            End Get
            Set(ByVal value As Object)
                Me("Number") = value
            End Set
        End Property
    End Class
End Class

''' <summary>マイナンバー設定状態（入力: NumberShoriID, DataKubun, Name, Address, JugyoinNumberID。結果: SettingStatus 0/1/2, NumberID, Biko）</summary>
Public Class CFwkMyNumberSettingInfoData
    Inherits DataSet

    Public ReadOnly Property C_FwkMyNumberSettingInfo As New C_FwkMyNumberSettingInfoDataTable

    Public Sub New()
        Me.Tables.Add(C_FwkMyNumberSettingInfo)
    End Sub

    Public Class C_FwkMyNumberSettingInfoDataTable
        Inherits TypedDataTable(Of C_FwkMyNumberSettingInfoRow)

        Public Sub New()
            ' Eight pairs, with input and result columns sharing one row. NumberShoriID has no
            ' typed property here and is reached via row("NumberShoriID").
            MyBase.New("C_FwkMyNumberSettingInfo",
                       "NumberShoriID", GetType(String), "DataKubun", GetType(Integer), "Name", GetType(String),
                       "Address", GetType(String), "JugyoinNumberID", GetType(Integer), "SettingStatus", GetType(Integer),
                       "NumberID", GetType(Integer), "Biko", GetType(String))
        End Sub
    End Class

    Public Class C_FwkMyNumberSettingInfoRow
        Inherits DataRow

        Protected Friend Sub New(ByVal builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public Property DataKubun As Integer
            Get
                Return CInt(Me("DataKubun"))
            End Get
            Set(ByVal value As Integer)
                Me("DataKubun") = value
            End Set
        End Property

        Public Property Name As String
            Get
                Return CStr(Me("Name"))
            End Get
            Set(ByVal value As String)
                Me("Name") = value
            End Set
        End Property

        Public Property Address As String
            Get
                Return CStr(Me("Address"))
            End Get
            Set(ByVal value As String)
                Me("Address") = value
            End Set
        End Property

        Public Property JugyoinNumberID As Integer
            Get
                Return CInt(Me("JugyoinNumberID"))
            End Get
            Set(ByVal value As Integer)
                Me("JugyoinNumberID") = value
            End Set
        End Property

        ''' <summary>
        ''' Until the result columns are filled, SettingStatus, NumberID and Biko hold DBNull, so
        ''' these typed getters throw on a row that has only its input set.
        ''' </summary>
        Public Property SettingStatus As Integer
            Get
                Return CInt(Me("SettingStatus"))
            End Get
            Set(ByVal value As Integer)
                Me("SettingStatus") = value
            End Set
        End Property

        Public Property NumberID As Integer
            Get
                Return CInt(Me("NumberID"))
            End Get
            Set(ByVal value As Integer)
                Me("NumberID") = value
            End Set
        End Property

        Public Property Biko As String
            Get
                Return CStr(Me("Biko"))
            End Get
            Set(ByVal value As String)
                Me("Biko") = value
            End Set
        End Property
    End Class
End Class
