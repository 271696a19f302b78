''' <summary>
''' 画面オープン（FormController.Open）の結果を受け取る型です。
''' </summary>
''' <remarks>Open は開けたかどうかを Boolean で返すため、その値を保持します。</remarks>
Public Structure UIForm
    ''' <summary>
    ''' The default value of the structure has this False, so an uninitialised UIForm reads as not
    ''' opened.
    ''' </summary>
    Private ReadOnly m_IsOpened As Boolean

    Public Sub New(ByVal isOpened As Boolean)
        m_IsOpened = isOpened
    End Sub

    ''' <summary>画面が開けたときTrue</summary>
    Public ReadOnly Property IsOpened As Boolean
        Get
            Return m_IsOpened
        End Get
    End Property

    ''' <summary>
    ''' A Widening conversion lets Open's Boolean result be assigned directly, so Dim f As UIForm =
    ''' True gives IsOpened True.
    ''' </summary>
    Public Shared Widening Operator CType(ByVal isOpened As Boolean) As UIForm
        Return New UIForm(isOpened)
    End Operator
End Structure
