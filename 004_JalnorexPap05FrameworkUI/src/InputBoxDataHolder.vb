''' <summary>
''' インプットボックス用データホルダー
''' </summary>
''' <remarks></remarks>
Public Class InputBoxDataHolder
    Inherits DataHolder

#Region "インスタンス変数"
    ''' <summary>
    ''' Starts as None, so None means no dialog result has been recorded yet.
    ''' </summary>
    Private m_ResultData As System.Windows.Forms.DialogResult = System.Windows.Forms.DialogResult.None
    ''' <summary>
    ''' Starts as an empty string, so readers never see Nothing before a value is set.
    ''' </summary>
    Private m_InputText As String = ""
#End Region

#Region "コンストラクタ"
#End Region

#Region "プロパティ"
    Public Property ResultData() As System.Windows.Forms.DialogResult
        Get
            Return m_ResultData
        End Get
        Set(ByVal value As System.Windows.Forms.DialogResult)
            m_ResultData = value
        End Set
    End Property
    Public Property InputText() As String
        Get
            Return m_InputText
        End Get
        Set(ByVal value As String)
            m_InputText = value
        End Set
    End Property
#End Region


End Class
