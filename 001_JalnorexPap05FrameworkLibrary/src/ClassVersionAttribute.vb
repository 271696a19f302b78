Namespace Attribute

    ''' <summary>
    ''' クラスのバージョンを表す属性です。
    ''' </summary>
    <AttributeUsage(AttributeTargets.Class)> _
    Public NotInheritable Class ClassVersionAttribute
        Inherits System.Attribute

        ''' <summary>
        ''' The version text is stored exactly as passed, with no format check.
        ''' </summary>
        Public Sub New(ByVal version As String)
            Me.Version = version
        End Sub

        ''' <summary>
        ''' This is read-only and set only by the constructor, so an applied attribute's version
        ''' cannot change afterward.
        ''' </summary>
        Public ReadOnly Property Version As String
    End Class

End Namespace
