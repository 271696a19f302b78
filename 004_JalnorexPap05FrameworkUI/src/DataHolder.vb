''' <summary>
''' Branch-Downの情報をやり取りするためのDataHolderクラス。
''' Branch-Top間でやり取りする場合は、このクラスを継承して実装してください。
''' </summary>
''' <remarks></remarks>
Public MustInherit Class DataHolder

    ''' <summary>
    ''' Public, but MustInherit means only subclasses can call it.
    ''' </summary>
    Public Sub New()

    End Sub

End Class
