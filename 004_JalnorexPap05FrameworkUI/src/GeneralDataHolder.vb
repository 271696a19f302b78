' Carries an arbitrary ArrayList on a DataHolder; it starts as an empty list and can be replaced
' whole.
Imports Jalnorex.Pap05.Framework.Data
Public Class GeneralDataHolder : Inherits DataHolder

    Private m_GeneralData As New ArrayList


    Public Property GeneralData() As ArrayList
        Get
            Return m_GeneralData
        End Get
        Set(ByVal value As ArrayList)
            m_GeneralData = value
        End Set
    End Property

End Class
