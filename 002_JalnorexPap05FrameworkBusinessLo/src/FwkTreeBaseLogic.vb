' Loads and saves the checked state of tree nodes for one screen, keyed by the office ID, the
' client's NaibuID and the UI class name the caller passes. GetCheckState reads through
' TreeBaseDac in a single call. SetCheckState replaces the saved set: it deletes the existing
' state and writes the given NodeData on one connection inside one transaction, committing only
' when both steps succeed.
Option Strict On
Option Explicit On

Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Data.SqlDbType
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess

Public Class FwkTreeBaseLogic
    Inherits BusinessLogicBase

    Public Function GetCheckState(ByVal UserContext As UserContextData _
                                  , ByVal UIClassName As String) As TreeBaseData()

        Dim DataAccess As New TreeBaseDac
        Return DataAccess.GetCheckState(UserContext.JimushoID, UserContext.Komonsaki.NaibuID, UIClassName)

    End Function

    Public Sub SetCheckState(ByVal UserContext As UserContextData _
                             , ByVal UIClassName As String _
                             , ByVal NodeData() As TreeBaseData)

        Dim SqlConnection As SqlConnection = Nothing
        Dim SqlTransaction As SqlTransaction = Nothing

        Try
            '接続作成〜
            SqlConnection = Connection.Create("Pap05DB")
            SqlConnection.Open()
            SqlTransaction = SqlConnection.BeginTransaction

            'DB更新
            Dim DataAccess As New TreeBaseDac
            ' Both calls share SqlConnection and SqlTransaction, so a failure in the write also
            ' rolls back the delete and the previous check state stays as it was; only the write
            ' records the user ID.
            DataAccess.DeleteCheckState(UserContext.JimushoID, UserContext.Komonsaki.NaibuID, UIClassName, SqlConnection, SqlTransaction)
            DataAccess.SetCheckState(UserContext.JimushoID, UserContext.User.UserID, UserContext.Komonsaki.NaibuID, UIClassName, NodeData, SqlConnection, SqlTransaction)

            SqlTransaction.Commit()

        Catch ex As Exception
            If SqlTransaction IsNot Nothing Then
                SqlTransaction.Rollback()
            End If
            Throw ex
        Finally
            '後片付け
            If SqlTransaction IsNot Nothing Then
                SqlTransaction.Dispose()
            End If
            If SqlConnection IsNot Nothing Then
                SqlConnection.Close()
                SqlConnection.Dispose()
            End If
            SqlTransaction = Nothing
            SqlConnection = Nothing
        End Try

    End Sub

End Class
