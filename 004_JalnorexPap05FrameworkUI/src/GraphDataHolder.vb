' Carries a zip path and a save name, both starting as empty strings, and an open-mode flag
' starting True on a DataHolder. The setters store values as given, with no checks.
Imports Jalnorex.Pap05.Framework.Data

Public Class GraphDataHolder : Inherits DataHolder

    Private m_ZipPath As String = ""
    Private m_SaveName As String = ""
    Private m_OpenMode As Boolean = True

    Public Property ZipPath() As String
        Get
            Return m_ZipPath
        End Get
        Set(ByVal value As String)
            m_ZipPath = value
        End Set
    End Property

    Public Property SaveName() As String
        Get
            Return m_SaveName
        End Get
        Set(ByVal value As String)
            m_SaveName = value
        End Set
    End Property

    Public Property OpenMode() As Boolean
        Get
            Return m_OpenMode
        End Get
        Set(ByVal value As Boolean)
            m_OpenMode = value
        End Set
    End Property

End Class
