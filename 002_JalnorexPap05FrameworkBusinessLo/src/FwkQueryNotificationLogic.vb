' Wraps one FwkQueryNotificationLogicDac held per logic instance, for SQL Server query
' notification use. IsEnabled checks that Service Broker is on for the database named in the
' connection string. On the first successful check of an instance, outside the cloud, it also sets
' the database owner. SqlDependencyRestart stores the connection string and a callback found by
' reflection in the DAC before restarting. Connection, disconnect and condition settings all act
' on that same DAC instance, so they take effect only when made through the same logic object.
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Data

''' <summary>
''' クランプのシステム間連携ロジックレイヤー
''' </summary>
<EditorBrowsableAttribute(EditorBrowsableState.Never)> _
<BrowsableAttribute(False)> _
Public Class FwkQueryNotificationLogic : Inherits BusinessLogicBase


    ''' <summary>クランプのシステム間連携ファンクションDAC</summary>
    Private logicDac As New DataAccess.FwkQueryNotificationLogicDac

#Region "Public Function"

    ''' <summary>
    ''' Sql MSSQLのQueryNotificationを利用できるかどうか返す
    ''' </summary>
    ''' <param name="usercontext">OVコンテキスト</param>
    ''' <returns>True：利用可結。 False:利用できない。</returns>
    ''' <history>
    '''   20110203 BROKER有効判定ステータスに[STATE]を追加 / 付番:[20110201-001]
    ''' </history>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    <BrowsableAttribute(False)> _
    Public Function IsEnabled(ByVal usercontext As UserContextData) As Boolean

        Dim connDac As New FwkAccessControllerLogic()
        Dim constr As String = connDac.GetConnectionString(usercontext, FwkConst.DataBaseType.Pap05DB)
        ' The database name is read from the connection string's "database=" part, matched
        ' case-insensitively. For example, "Server=s;Database=Pap05;..." yields "Pap05", and a
        ' missing part yields Nothing.
        Dim database As String = constr.Split(";"c).FirstOrDefault(Function(x) x.ToLower.StartsWith("database="))?.Split("="c)(1)
        ' When Service Broker is off, False is returned before the first-access flag is touched.
        If logicDac.GetServiceBrokerEnabled(usercontext, database) = False Then
            Return False
        End If
        ' isFirstAccess is an instance field, so the owner is set at most once per logic object,
        ' not once per process.
        If isFirstAccess Then
            isFirstAccess = False
            Dim con As New FwkAccessControllerLogic()
            ' The cloud check is made with a new, empty context rather than the caller's
            ' usercontext.
            If con.isCloud(New Data.UserContextData) = False Then
                logicDac.SetDataBaseOwner(usercontext, database)
            End If
        End If
        Return True
    End Function


    ''' <summary>　　最初のデータベースアクセスかどうか</summary>
    Private isFirstAccess As Boolean = True

    ''' <summary>
    ''' SqlDependencyのリスタート処理
    ''' </summary>
    ''' <param name="usercontext">OVコンテキスト</param>
    ''' <param name="instanceObject">インスタンスオブジェクト</param>
    ''' <param name="methodName">メソッドネーム</param>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    <BrowsableAttribute(False)> _
    Public Sub SqlDependencyRestart(ByVal usercontext As UserContextData, ByVal instanceObject As Object, ByVal methodName As String)
        ' The connection string is fetched only while the DAC's copy is empty, and later restarts
        ' reuse it.
        If logicDac.connectionString = String.Empty Then
            Dim connDac As New FwkAccessControllerLogic
            logicDac.connectionString = connDac.GetConnectionString(usercontext, FwkConst.DataBaseType.Pap05DB)
        End If
        logicDac.callInstance = instanceObject
        ' Public and non-public instance methods are searched by name. An overloaded name makes
        ' GetMethod throw AmbiguousMatchException, and an unknown name leaves callMethod as
        ' Nothing.
        logicDac.callMethod = instanceObject.GetType().GetMethod(methodName, Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        ' The instance and method are stored before the restart so that the DAC has its callback
        ' in place.
        logicDac.SqlDependencyRestart(usercontext)
    End Sub

    ''' <summary>
    ''' SqlConnection接続処理
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    <BrowsableAttribute(False)> _
    Public Sub SqlConnection(ByVal usercontext As UserContextData, ByVal isNoConnect As Boolean)
        logicDac.SqlConnection(usercontext, isNoConnect)
    End Sub

    ''' <summary>
    ''' SqlBrokerの切断
    ''' </summary>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    <BrowsableAttribute(False)> _
    Public Sub BrokerDisconnect(ByVal usercontext As UserContextData)
        logicDac.BrokerDisconnect()
    End Sub

    ''' <summary>
    ''' 連携データ制御DAOに、検索条件を指定する
    ''' </summary>
    ''' <param name="usercontext">OVコンテキスト</param>
    ''' <param name="jimushoIDList">事務所IDリスト</param>
    ''' <param name="naibuIDList">内部IDリスト</param>
    <EditorBrowsableAttribute(EditorBrowsableState.Never)> _
    <BrowsableAttribute(False)> _
    Public Sub SetBaseCondition(ByVal usercontext As UserContextData, ByVal jimushoIDList As String, ByVal naibuIDList As String)
        ' The ID lists are stored in the shared DAC, so they apply to later calls made through
        ' this same instance.
        logicDac.SetBaseCondition(jimushoIDList, naibuIDList)
    End Sub
#End Region

End Class
