' Accepts a server certificate only when its reported problem code is zero.
Imports System.Net
Imports System.Security.Cryptography.X509Certificates

''' <summary>
''' TnesWebサービス関連ユーティリティクラス
''' </summary>
Public Class YurikagoPolicy
    Implements ICertificatePolicy

    Public Function CheckValidationResult(ByVal srvPoint As ServicePoint, ByVal cert As X509Certificate, ByVal request As WebRequest, ByVal certificateProblem As Integer) As Boolean Implements ICertificatePolicy.CheckValidationResult
        ' Any nonzero problem code rejects the connection.
        Return certificateProblem = 0
    End Function
End Class
