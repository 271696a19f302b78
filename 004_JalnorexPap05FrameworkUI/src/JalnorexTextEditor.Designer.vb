Partial Class JalnorexTextEditor

End Class
