' Flow layout panel subclass tagged with a class version attribute.
Option Explicit On

Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("10.0.0")> _
Public Class JalnorexFlowLayoutPanel
    Inherits System.Windows.Forms.FlowLayoutPanel
End Class
