' Stand-in for GrapeCity.Win.Input.Mask (InputMan masked box) on the WinForms TextBox; the callers set
' no mask pattern, so Value is the text.
Namespace GrapeCity.Win.Input

    Public Class Mask
        Inherits EditBase

        Public Property Value As String
            Get
                Return Text
            End Get
            Set(ByVal v As String)
                Text = v
            End Set
        End Property

        Protected Overrides Function AcceptEdit(ByVal newText As String) As Boolean
            Return True
        End Function
    End Class

    ''' <summary>Stand-in for GrapeCity.Win.Input.List: the WinForms ListBox.</summary>
    Public Class List
        Inherits ListBox
        Implements System.ComponentModel.ISupportInitialize

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
