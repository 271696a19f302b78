''' <summary>
''' ClientConfiguration is singleton.
''' </summary>
''' <remarks></remarks>
Public Class ClientConfiguration
    ''' <summary>
    ''' Created eagerly; with the private constructor it is the only instance.
    ''' </summary>
    Private Shared m_ClientConfiguration As New ClientConfiguration

    Private Sub New()

    End Sub

    Public Shared ReadOnly Property Instance() As ClientConfiguration
        Get
            Return m_ClientConfiguration
        End Get
    End Property

    Public ReadOnly Property LogLevel() As Library.LogLevel
        Get
            Dim logLevelKbn As String = System.Configuration.ConfigurationSettings.AppSettings("LogLevel")

            ' A missing or empty LogLevel setting falls back to ERR.
            If logLevelKbn Is Nothing OrElse logLevelKbn = "" Then
                Return Library.LogLevel.ERR
            Else
                ' Enum.Parse is case-sensitive and throws ArgumentException for a name that is not
                ' a LogLevel member.
                Return [Enum].Parse(GetType(Library.LogLevel), logLevelKbn)
            End If
        End Get
    End Property

    Public ReadOnly Property LogFileName() As String
        Get
            Dim logFile As String = System.Configuration.ConfigurationSettings.AppSettings("LogFileName")

            If logFile Is Nothing OrElse logFile = "" Then
                ' Default path under the roaming application-data folder; the {0:yyyyMMdd}
                ' placeholder is left for a caller to fill through String.Format with a date.
                logFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\JalnorexSoftware\ePAP\ePAP{0:yyyyMMdd}.log"
            End If

            Return logFile
        End Get
    End Property

    '2012/07/02　CD12A03クラウド対応 追加----start
    Public ReadOnly Property LogFileNameCloud() As String
        Get
            ' Reads the same LogFileName key, so a configured value serves both properties; only
            ' the default file name differs.
            Dim logFile As String = System.Configuration.ConfigurationSettings.AppSettings("LogFileName")

            If logFile Is Nothing OrElse logFile = "" Then
                logFile = Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\JalnorexSoftware\ePAP\ePAPCloud{0:yyyyMMdd}.log"
            End If

            Return logFile
        End Get
    End Property
    '2012/07/02　CD12A03クラウド対応 追加----end

End Class
