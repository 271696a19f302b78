''' <summary>
''' ダイアログ表示用データホルダ（アプリケーション間の受渡し用）
''' </summary>
Public Class MessageBoxDataHolder
    Inherits DataHolder

    ''' <summary>
    ''' Plain storage with no validation or defaults: both strings stay Nothing and both flags stay
    ''' False until a caller sets them.
    ''' </summary>
    Private _MsgFilePath As String
    Public Property MsgFilePath() As String
        Get
            Return _MsgFilePath
        End Get
        Set(ByVal value As String)
            _MsgFilePath = value
        End Set
    End Property

    Private _MessageIsHTML As Boolean
    Public Property MessageIsHTML() As Boolean
        Get
            Return _MessageIsHTML
        End Get
        Set(ByVal value As Boolean)
            _MessageIsHTML = value
        End Set
    End Property

    Private _MsgText As String
    Public Property MsgText() As String
        Get
            Return _MsgText
        End Get
        Set(ByVal value As String)
            _MsgText = value
        End Set
    End Property

    ''' <summary>
    ''' HTMLDispKbn is stored separately from MessageIsHTML; setting one never changes the other.
    ''' </summary>
    Private _HTMLDispKbn As Boolean
    Public Property HTMLDispKbn() As Boolean
        Get
            Return _HTMLDispKbn
        End Get
        Set(ByVal value As Boolean)
            _HTMLDispKbn = value
        End Set
    End Property

End Class
