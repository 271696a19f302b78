Imports System.Reflection

''' <summary>
''' 他の端末の更新の通知 (SQL Server の Query Notification)。通知は T_FwkQueryNotification の行で、
''' SetBaseCondition の事務所・内部IDのものを監視し、変わると callInstance の callMethod に行 (DataSet) を渡す。
''' Service Broker が無効なデータベースでは使わない (GetServiceBrokerEnabled が False)。
''' </summary>
Public Class FwkQueryNotificationLogicDac

    ''' <summary>
    ''' Must be set before SqlDependencyRestart or SqlConnection. SqlDependency.Start and the
    ''' watched command must use the same string.
    ''' </summary>
    Public connectionString As String = String.Empty
    Public callInstance As Object
    ''' <summary>
    ''' Invoked on callInstance with one DataSet argument holding the watched rows.
    ''' </summary>
    Public callMethod As MethodInfo

    Private m_JimushoIDs As New List(Of String)
    Private m_NaibuIDs As New List(Of Integer)

    Public Function GetServiceBrokerEnabled(ByVal uc As UserContextData, ByVal dataBaseName As String) As Boolean
        ' Read through the Pap05DB connection. An unknown name gives Nothing from Scalar before
        ' NBool.
        Return NBool(Scalar("Pap05DB", "SELECT is_broker_enabled FROM sys.databases WHERE name = @N", Nothing, Nothing, "@N", dataBaseName))
    End Function

    Public Sub SetDataBaseOwner(ByVal uc As UserContextData, ByVal dataBaseName As String)
        ' Doubling "]" keeps the name inside the bracket delimiter.
        Exec("Pap05DB", "ALTER AUTHORIZATION ON DATABASE::[" & dataBaseName.Replace("]", "]]") & "] TO sa", Nothing, Nothing)
    End Sub

    ''' <summary>監視する事務所ID ('A','B' の形) と内部ID (1,2 の形) の一覧</summary>
    Public Sub SetBaseCondition(ByVal jimushoIDList As String, ByVal naibuIDList As String)
        ' "'A','B'" becomes A and B, and doubled quotes are undone. An empty input still yields
        ' one empty ID.
        m_JimushoIDs = (From id In jimushoIDList.Split(","c) Select id.Trim().Trim("'"c).Replace("''", "'")).ToList()
        ' Empty entries are skipped; a non-numeric entry makes CInt throw.
        m_NaibuIDs = (From id In naibuIDList.Split(","c) Where id.Trim() <> "" Select CInt(id)).ToList()
    End Sub

    Public Sub SqlDependencyRestart(ByVal uc As UserContextData)
        SqlDependency.Stop(connectionString)
        SqlDependency.Start(connectionString)
    End Sub

    ''' <summary>監視を登録する (isNoConnect のときは最初の登録)</summary>
    Public Sub SqlConnection(ByVal uc As UserContextData, ByVal isNoConnect As Boolean)
        Using con As New SqlConnection(connectionString)
            con.Open()
            Dim args As New List(Of Object)
            Dim jimusho As New List(Of String)
            For Each id As String In m_JimushoIDs
                ' Each value gets a numbered name, e.g. two IDs give IN (@J0, @J1).
                jimusho.Add("@J" & jimusho.Count)
                args.AddRange({jimusho(jimusho.Count - 1), id})
            Next
            Dim naibu As New List(Of String)
            For Each id As Integer In m_NaibuIDs
                naibu.Add("@N" & naibu.Count)
                args.AddRange({naibu(naibu.Count - 1), id})
            Next
            ' Query notification needs an explicit column list and a two-part table name. An empty
            ' list becomes IN (NULL), which matches nothing.
            Dim cmd As SqlCommand = Command(con, Nothing, "SELECT JimushoID, NaibuID, SubSystemID, SubSystemVersion, Identifier, UserID, Paramater1, Paramater2, Paramater3" &
                                            " FROM dbo.T_FwkQueryNotification WHERE JimushoID IN (" & If(jimusho.Count = 0, "NULL", String.Join(", ", jimusho)) & ")" &
                                            " AND NaibuID IN (" & If(naibu.Count = 0, "NULL", String.Join(", ", naibu)) & ")", args.ToArray())
            ' The dependency must be attached before the command runs; it fires only once, so
            ' OnChange registers again.
            Dim dependency As New SqlDependency(cmd)
            AddHandler dependency.OnChange, Sub(sender, e) OnChange(uc)
            Dim ds As New DataSet
            Using adapter As New SqlDataAdapter(cmd)
                adapter.Fill(ds)
            End Using
            ' On the first registration the rows are only read. After each change, the fresh rows
            ' are passed to callMethod.
            If Not isNoConnect AndAlso callMethod IsNot Nothing Then callMethod.Invoke(callInstance, {ds})
        End Using
    End Sub

    Private Sub OnChange(ByVal uc As UserContextData)
        ' Re-registers the watch and fetches the current rows in one step.
        SqlConnection(uc, False)
    End Sub

    Public Sub BrokerDisconnect()
        ' Stop needs the same string Start was given; nothing runs while it is still empty.
        If connectionString <> String.Empty Then SqlDependency.Stop(connectionString)
    End Sub

End Class
