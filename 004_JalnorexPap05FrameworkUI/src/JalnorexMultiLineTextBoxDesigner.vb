Imports System.Windows.Forms.Design

''' <summary>
''' Designer of JalnorexMultiLineTextBox: like the other editors' designers, it keeps DBValue
''' out of the designer's property list, so it is not set at design time.
''' </summary>
Public Class JalnorexMultiLineTextBoxDesigner
    Inherits ControlDesigner

    Protected Overrides Sub PostFilterProperties(ByVal Properties As System.Collections.IDictionary)
        Properties.Remove("DBValue")
        MyBase.PostFilterProperties(Properties)
    End Sub

End Class
