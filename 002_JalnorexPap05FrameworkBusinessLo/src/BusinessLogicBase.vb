Imports Jalnorex.Pap05.Framework.Library
'-------------------------------------------------------------------------------
' Business logic base class providing common utilities
'-------------------------------------------------------------------------------
Public MustInherit Class BusinessLogicBase

#Region " Abstract Base Method Declarations "

#Region " Public Methods "

#Region " Private Methods "

#End Region

#End Region

#End Region

#Region " Protected Methods "

#Region " Validations "

    '-------------------------------------------------------------------------------
    ' Check if given condition is met, throws error if not met,
    ' To be used for code assertion.
    ' Parameters : condition ; condition to check,
    '              errorText ; error message,
    ' Returns    : nothing
    '-------------------------------------------------------------------------------
    Protected Sub Assert(ByVal condition As Boolean, ByVal errorText As String)
        If Not condition Then
            ' Frame 1 is the method that called Assert. Its file name and line number come
            ' only from debug symbols; without them they are Nothing and 0.
            Dim sf As New StackFrame(1, True)
            Dim msg As String = String.Format("Assert : {0} in {1}({2}) : {3}", _
                                                sf.GetMethod.ToString, _
                                                sf.GetFileName, _
                                                sf.GetFileLineNumber, _
                                                errorText)
            ' The message with the caller's location is logged before the throw, so it is
            ' recorded even if a caller catches the exception.
            Logger.Instance.WriteLine(LogLevel.Error, msg)
            Throw New Pap05ArgumentException(errorText)
        End If
    End Sub

#End Region

#End Region

End Class
