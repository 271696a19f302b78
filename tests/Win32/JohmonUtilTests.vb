' Checks that VerifyFileSignature on a new JohmonUtil returns False here.
Imports Jalnorex.Pap05.Framework.Library
Imports Xunit

Public Class JohmonUtilTests

    <Fact>
    Public Sub SignatureCheckRefusesAnUnsignedSystem()
        Assert.False(New JohmonUtil().VerifyFileSignature())
    End Sub

End Class
