' A dialog class tagged with ClassVersion whose constructor only calls InitializeComponent.
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("2.70.0")> Public Class JalnorexOpenFileDialog

    Public Sub New()
        InitializeComponent()
    End Sub

End Class
