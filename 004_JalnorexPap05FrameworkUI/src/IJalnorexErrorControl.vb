''' <summary>
''' エラーコントロールインターフェース
''' </summary>
Public Interface IJalnorexErrorControl

    Sub SetError()

    ''' <summary>
    ''' Overload of SetError that also supplies a caption and error text.
    ''' </summary>
    Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String)

    Sub ClearError()

    ReadOnly Property IsError() As Boolean

End Interface
