' Defines a Splitter subclass with no added members, so it behaves exactly like Splitter.
Imports System.Drawing.Drawing2D

Public Class JalnorexSplitter
    Inherits Splitter

#Region "Fields"

#End Region

#Region "Constructor"

#End Region

#Region "Properties"

#End Region

#Region "Methods"

#End Region

#Region "Events"

#End Region

#Region "Event Arguments"

#End Region

End Class
