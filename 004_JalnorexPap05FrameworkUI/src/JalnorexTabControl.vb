' Declares a tab control type deriving from UltraTabControl, with no members declared in this
' body.
Option Strict Off
Imports Infragistics.Win.UltraWinTabControl
Imports Infragistics.Win
Public Class JalnorexTabControl
    Inherits UltraTabControl


End Class
