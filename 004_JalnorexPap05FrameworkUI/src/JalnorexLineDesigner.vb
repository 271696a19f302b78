Imports System.Windows.Forms.Design

Public Class JalnorexLineDesigner : Inherits ControlDesigner
  Public Overrides ReadOnly Property SelectionRules() As SelectionRules
    Get
      ' Returns the base rules unchanged, so the line can be moved and resized like any control.
      Dim tmpSelectionRules As SelectionRules = MyBase.SelectionRules

      Return tmpSelectionRules
    End Get
  End Property

  Public Overrides Sub OnSetComponentDefaults()
    MyBase.OnSetComponentDefaults()
    ' Clears the Text the designer gives a new control, since OnPaint never draws text.
    Me.Control.Text = ""
  End Sub

  Public Sub New()
    MyBase.New()
  End Sub
End Class
