''' <summary>
''' テーブルのカタログ (データベースごとの M_FwkDataList)。NendoKbn の表名にはデータバージョンを付けて使う。
''' TableAttribute "1" は共通のテーブル、"2" は顧問先 (内部ID) ごとのテーブル。
''' </summary>
Public Class DataListDac

    ''' <summary>カタログの読み出し結果 (表 "DataList")</summary>
    Public Class DataListResult
        Public Property DataList As DataSet
    End Class

    Private Shared Function List(ByVal db As String, ByVal columns As String, ByVal where As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction,
                                 ByVal ParamArray args() As Object) As DataSet
        ' Every catalog query goes through here into a table named "DataList", ordered by
        ' SubSystemID then TableName. columns and where are inserted into the SQL text as is.
        Return Fill(db, "DataList", "SELECT " & columns & " FROM M_FwkDataList WHERE " & where & " ORDER BY SubSystemID, TableName", con, tran, args)
    End Function

    Public Function GetDataList(ByVal subSystemID As String, Optional ByVal con As SqlConnection = Nothing, Optional ByVal tran As SqlTransaction = Nothing) As DataListResult
        ' When con is Nothing, DacUtil opens and commits its own connection to Pap05DB.
        Return New DataListResult With {.DataList = List("Pap05DB", "TableName, NendoKbn, TableAttribute", "SubSystemID = @S", con, tran, "@S", subSystemID)}
    End Function

    Public Function GetDataListColAll(ByVal subSystemID As String) As DataListResult
        Return New DataListResult With {.DataList = List("Pap05DB", "*", "SubSystemID = @S", Nothing, Nothing, "@S", subSystemID)}
    End Function

    ''' <summary>サブシステムIDと表名 (空なら条件にしない) で絞ったカタログ</summary>
    Public Function GetDataListDatas(ByVal params As DataListResultData.DataListData) As DataListResult
        ' An empty parameter disables its filter, and Nothing is mapped to "" first. With both
        ' empty, the whole catalog is returned.
        Return New DataListResult With {.DataList = List("Pap05DB", "*", "(@S = '' OR SubSystemID = @S) AND (@T = '' OR TableName = @T)", Nothing, Nothing,
                                                         "@S", If(params.SubSystemID, ""), "@T", If(params.TableName, ""))}
    End Function

    Public Function GetTableList(ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        ' Attribute '2' selects the tables kept per client (internal ID).
        Return List("Pap05DB", "SubSystemID, TableName, NendoKbn", "TableAttribute = '2'", con, tran)
    End Function

    Public Function GetTableList_Kyotsu(ByVal con As SqlConnection, ByVal tran As SqlTransaction, Optional ByVal timeout As Integer = 0) As DataSet
        Return List("Pap05DB", "SubSystemID, TableName, NendoKbn", "TableAttribute = '1'", con, tran)
    End Function

    Public Function GetMyNumberTableList(ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        ' Same catalog query against NMDB, without the NendoKbn column.
        Return List("NMDB", "SubSystemID, TableName", "TableAttribute = '2'", con, tran)
    End Function

    Public Function GetMyNumberTableList_Kyotsu(ByVal con As SqlConnection, ByVal tran As SqlTransaction) As DataSet
        Return List("NMDB", "SubSystemID, TableName", "TableAttribute = '1'", con, tran)
    End Function

    Public Function ExistTable(ByVal tableName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean
        ' INFORMATION_SCHEMA.TABLES lists both tables and views of the connected database. The
        ' match is on the name only, in any schema, and follows the database collation.
        Return Exists("Pap05DB", "SELECT 1 FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @T", con, tran, "@T", tableName)
    End Function

    Public Function ExistMynumberTable(ByVal tableName As String, ByVal con As SqlConnection, ByVal tran As SqlTransaction) As Boolean
        Return Exists("NMDB", "SELECT 1 FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_NAME = @T", con, tran, "@T", tableName)
    End Function

End Class
