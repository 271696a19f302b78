' Keeps one shared settings object holding two input preferences. Instance loads it from a
' Shift-JIS XML file in a fixed subfolder of the user's application-data folder the first time it
' is called. Save writes it back. Instance must run before Save, because Instance fixes the file
' path and creates the shared object that Save serializes. Save writes the shared object, not the
' object it is called on. Dispose clears the shared object, so the next Instance call reads the
' file again.
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports System.IO
Imports System.Text
Imports System.Xml.Serialization

<ClassVersionAttribute("11.0.0")> _
Public NotInheritable Class FwkInputSetting
    Implements IDisposable

#Region " Fields "

    ''' <summary>
    ''' Filled by the first Instance call and returned by every later call until Dispose sets it
    ''' back to Nothing.
    ''' </summary>
    Private Shared m_Instance As FwkInputSetting = Nothing
    ''' <summary>
    ''' Starts as Nothing, which Visual Basic treats as equal to String.Empty, so Instance builds
    ''' the path on its first call.
    ''' </summary>
    Private Shared fileName As String

#End Region

#Region " Constructor "
    ''' <summary>
    ''' XmlSerializer needs this public parameterless constructor to deserialize; callers use
    ''' Instance to get the shared object.
    ''' </summary>
    Public Sub New()
    End Sub 'New
#End Region ' Constructor

#Region " Properties "

    ''' <summary>
    ''' The default True stays in effect when no settings file exists or the file lacks this
    ''' element.
    ''' </summary>
    Private m_KamokuInitIMEMode As Boolean = True
    ''' <summary>
    ''' 科目コントロール初期IME入力モード
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Property KamokuInitIMEMode() As Boolean
        Get
            Return m_KamokuInitIMEMode
        End Get
        Set(ByVal Value As Boolean)
            m_KamokuInitIMEMode = Value
        End Set
    End Property

    ''' <summary>
    ''' 繰越時仕訳の色
    ''' </summary>
    ''' <value></value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private m_ShiwakeColor As String = "0"
    ''' <summary>
    ''' Kept as a string with default "0"; nothing in this class parses or range-checks it.
    ''' </summary>
    Public Property ShiwakeColor() As String
        Get
            Return m_ShiwakeColor
        End Get
        Set(ByVal value As String)
            m_ShiwakeColor = value
        End Set
    End Property
#End Region 'Properties 

#Region " Shared Methods "

    Public Shared Function Instance() As FwkInputSetting
        If fileName = String.Empty Then
            fileName = Environment.GetFolderPath( _
                Environment.SpecialFolder.ApplicationData) & "\JalnorexSoftware\ePAP\FwkInputSetting.config"
        End If

        ' An unreadable or malformed file throws inside the Try. The Catch deletes the file so the
        ' next start does not fail on it again, and the Finally falls back to a new object with
        ' default values.
        If m_Instance Is Nothing Then
            Try
                If File.Exists(fileName) Then
                    Dim sr As StreamReader = Nothing
                    Try
                        sr = New StreamReader(fileName, Encoding.GetEncoding("SHIFT-JIS"))
                        Dim x As New XmlSerializer(GetType(FwkInputSetting))
                        m_Instance = CType(x.Deserialize(sr), FwkInputSetting)
                    Finally
                        If sr IsNot Nothing Then
                            sr.Close()
                        End If
                    End Try
                End If
            Catch ex As Exception
                ' Attributes are reset to Normal first so that Delete also succeeds on a read-only
                ' file.
                File.SetAttributes(fileName, FileAttributes.Normal)
                File.Delete(fileName)
            Finally
                ' Covers both a missing file and a failed read, so Instance never returns Nothing.
                If m_Instance Is Nothing Then
                    m_Instance = New FwkInputSetting()
                End If
            End Try
        End If
        Return m_Instance
    End Function

#End Region 'Shared Methods

#Region " Methods "


    ''' <summary>
    ''' 自分自身のEXE以外ならば、更新を行わない
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub Save()

        ' The first command-line argument is the running executable's path. Upper-casing it makes
        ' the name comparison case-insensitive. Only three fixed executable names may write the
        ' file; any other host returns here without saving.
        Dim exeName As String = Path.GetFileName(Environment.GetCommandLineArgs()(0)).ToUpper()
        If exeName.Equals("PAP05.EXE") = False AndAlso exeName.Equals("EPAPR.EXE") = False AndAlso exeName.Equals("EPAPCLOUD.EXE") = False Then
            '対象外
            Exit Sub
        End If

        Dim sw As StreamWriter = Nothing
        If m_Instance IsNot Nothing Then
            ' Locking on the shared object makes concurrent Save calls in one process write one at
            ' a time.
            SyncLock m_Instance
                Try
                    ' The old file is deleted before the writer opens in append mode, so the XML
                    ' is always written into an empty file. Any failure is rethrown with a
                    ' Japanese message, and the original error is kept as the InnerException.
                    If File.Exists(fileName) Then
                        File.SetAttributes(fileName, FileAttributes.Normal)
                        File.Delete(fileName)
                    End If
                    Directory.CreateDirectory(Path.GetDirectoryName(fileName))
                    '記録
                    sw = New StreamWriter(fileName, True, Encoding.GetEncoding("SHIFT-JIS"))
                    Dim x As New XmlSerializer(GetType(FwkInputSetting))
                    x.Serialize(sw, m_Instance)
                Catch ex As Exception
                    Throw New Exception("コントロール設定の保存時にエラーが発生しました。", ex)
                Finally
                    If sw IsNot Nothing Then
                        sw.Close()
                    End If
                End Try
            End SyncLock
        End If
    End Sub

#End Region ' Methods 

#Region " IDisposable Support "
#Region " Base Members "
    Public Sub Dispose() Implements System.IDisposable.Dispose
        m_Instance = Nothing
    End Sub
#End Region 'Base Members
#End Region ' IDisposable Support
End Class
