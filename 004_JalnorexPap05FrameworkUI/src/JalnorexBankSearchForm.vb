''' <summary>
''' Dialog created by JalnorexBankSearch. Its controls are defined in the designer file.
''' </summary>
Public Class JalnorexBankSearchForm

End Class
