''' <summary>
''' ヘルプコントロールインターフェース
''' </summary>
Public Interface IJalnorexHelpControl

    ''' <summary>
    ''' Setter paired with GetHelpControl; it accepts any Windows Forms control.
    ''' </summary>
    Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control)
    Function GetHelpControl() As System.Windows.Forms.Control
    Sub SetHelpCursor()
    Sub ClearHelpCursor()

End Interface
