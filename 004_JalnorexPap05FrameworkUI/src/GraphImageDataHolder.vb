' Pairs a GraphFormData base with a graph image collection on a DataHolder. The collection starts
' as a new instance, while the base data stays Nothing until it is set.
Imports Jalnorex.Pap05.Framework.Data

Public Class GraphImageDataHolder : Inherits DataHolder

    Private m_GraphImages As New GraphImageDataCollection
    Private m_BaseData As GraphFormData

    Public Property BaseData() As GraphFormData
        Get
            Return m_BaseData
        End Get
        Set(ByVal value As GraphFormData)
            m_BaseData = value
        End Set
    End Property

    Public Property GraphImages() As GraphImageDataCollection
        Get
            Return m_GraphImages
        End Get
        Set(ByVal value As GraphImageDataCollection)
            m_GraphImages = value
        End Set
    End Property

End Class
