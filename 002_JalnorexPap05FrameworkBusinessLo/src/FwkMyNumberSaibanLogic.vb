' Issues my-number numbers through MyNumberSaibanDac. GetNumber and GetLogNumber hand the caller's
' connection and transaction straight through, so each numbering step commits or rolls back with
' the caller's work. UpdateCurrentNumber instead opens its own NMDB connection and transaction,
' reads the highest stored ID, and writes it back as the current number, committing only if both
' steps succeed.
Imports System.Data.SqlClient
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' 共通部：個人番号採番に関するロジック
''' </summary>
<ClassVersion("11.1.0")> _
Public Class FwkMyNumberSaibanLogic
    Inherits BusinessLogicBase

#Region "Method"

    ''' <summary>
    ''' 新規採番
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="con"></param>
    ''' <param name="trans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetNumber(ByVal userContext As UserContextData, _
                              con As SqlConnection, _
                              ByVal trans As SqlTransaction) As Integer
        Dim da As MyNumberSaibanDac = New MyNumberSaibanDac()
        Return da.GetNumber(userContext, con, trans)
    End Function

    ''' <summary>
    ''' ログから採番する
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <param name="nendo"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetLogNumber(ByVal userContext As UserContextData, _
                                 ByVal nendo As Integer, _
                                 con As SqlConnection, _
                                 ByVal trans As SqlTransaction) As Integer
        Dim da As MyNumberSaibanDac = New MyNumberSaibanDac()
        Return da.GetLogNumber(userContext, nendo, con, trans)
    End Function

    ''' <summary>
    ''' 採番テーブルの最新番号を更新する
    ''' </summary>
    ''' <param name="userContext"></param>
    ''' <remarks></remarks>
    Public Sub UpdateCurrentNumber(ByVal userContext As UserContextData)
        Dim da As MyNumberSaibanDac = New MyNumberSaibanDac()
        ' The NMDB connection is created and owned here; the Using block disposes it even though
        ' Finally also closes it.
        Dim conNMDB As SqlConnection = Connection.Create("NMDB")
        Dim tranNMDB As SqlTransaction = Nothing
        Dim max As Integer

        Using conNMDB
            conNMDB.Open()
            Try
                tranNMDB = conNMDB.BeginTransaction
                ' The maximum is read without conNMDB or tranNMDB, so only the update below runs
                ' inside this transaction.
                max = da.GetMaxMyNumberID(userContext)
                da.UpdateCurrentNumber(userContext, max, conNMDB, tranNMDB)

                tranNMDB.Commit()
            Catch ex As Exception
                ' tranNMDB is still Nothing if BeginTransaction itself failed, hence the check;
                ' otherwise the update is rolled back and the exception goes back to the caller.
                If Not tranNMDB Is Nothing Then
                    tranNMDB.Rollback()
                End If
                Throw ex
            Finally
                If Not conNMDB Is Nothing Then
                    conNMDB.Close()
                End If
            End Try
        End Using
    End Sub

#End Region

End Class
