''' <summary>
''' Input modes of UIUtil.ShowInputBox, given as its row count: one line, or the dialog's
''' multi-line default of four rows.
''' </summary>
Public Enum InputBoxModeEnum As Integer
    SingleLine = 1
    MultiLine = 4
End Enum
