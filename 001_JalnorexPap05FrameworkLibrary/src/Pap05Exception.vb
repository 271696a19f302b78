''' <summary>
''' フレームワークの例外の基底。派生例外は Pap05Exception として捕捉できます。
''' </summary>
Public Class Pap05Exception
    Inherits System.Exception

    ''' <summary>
    ''' Both constructors only forward to System.Exception; the class adds no members, so callers
    ''' tell these exceptions apart by type alone.
    ''' </summary>
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    ''' <summary>
    ''' Keeps the cause in InnerException, so the original error and its stack trace stay reachable
    ''' after wrapping.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>引数が不正なときの例外</summary>
Public Class Pap05ArgumentException
    Inherits Pap05Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>呼び出しが現在の状態に合わないときの例外</summary>
Public Class Pap05InvalidOperationException
    Inherits Pap05Exception

    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub

    Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub
End Class

''' <summary>データベース処理の例外</summary>
Public Class Pap05DBException
    Inherits Pap05Exception

    ''' <summary>
    ''' Only the wrapping constructor exists, so every Pap05DBException is built with an
    ''' inner-exception argument, though a caller may still pass Nothing.
    ''' </summary>
    Public Sub New(ByVal message As String, ByVal innerException As System.Exception)
        MyBase.New(message, innerException)
    End Sub
End Class
