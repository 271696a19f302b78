Imports Jalnorex.Pap05.Framework.BusinessLogic
Imports Jalnorex.Pap05.Framework.Data

Namespace ServiceGateway

    ''' <summary>The UI's gateway to <see cref="FwkKomonsakiUtilLogic"/>, in process: each method hands on to the same-named logic method.</summary>
    Public Class FwkKomonsakiUtilLogicGW
        ''' <summary>
        ''' This one logic instance serves the instance-based methods below; the methods that call
        ''' through the type name do not touch it.
        ''' </summary>
        Private ReadOnly logic As New FwkKomonsakiUtilLogic

        ''' <summary>
        ''' The array of child contexts goes on as given, and nothing here checks whether it is
        ''' Nothing or empty. GetChildUserContext further down returns the same array type.
        ''' </summary>
        Public Sub ConvertTables(ByVal UserContext As UserContextData, ByVal ChildUserContext() As UserContextData, ByVal ToVersion As Integer)
            logic.ConvertTables(UserContext, ChildUserContext, ToVersion)
        End Sub
        ''' <summary>
        ''' The ArrayList is untyped, so the compiler does not check what the caller put in the ID
        ''' list; the list goes on unchanged.
        ''' </summary>
        Public Sub DeleteCmmKomonsakiValue(ByVal UserContext As UserContextData, ByVal DelKomonsakiIDList As ArrayList)
            logic.DeleteCmmKomonsakiValue(UserContext, DelKomonsakiIDList)
        End Sub
        ''' <summary>
        ''' This delete and the ones that follow, down to DeleteSubSystemPassword, all share one
        ''' shape: a context plus an untyped ID list, passed on with no result. Each one is a
        ''' separate call, so this gateway gives no shared transaction or ordering between them.
        ''' </summary>
        Public Sub DeleteDssAutoDirectSetteiEtax(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssAutoDirectSetteiEtax(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteDssELtaxRiyoTodokedeNew(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssELtaxRiyoTodokedeNew(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteDssELtaxRiyoTodokedeNewMeisai(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssELtaxRiyoTodokedeNewMeisai(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteDssEtaxShinkokuTokureiTodokede(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssEtaxShinkokuTokureiTodokede(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteDssEtaxTenpu(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssEtaxTenpu(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteDssEtaxTenpuJiyo(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssEtaxTenpuJiyo(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteDssKomonsakiIDRireki(ByVal UserContext As UserContextData, ByVal DelKomonsakiIDList As ArrayList)
            logic.DeleteDssKomonsakiIDRireki(UserContext, DelKomonsakiIDList)
        End Sub
        Public Sub DeleteDssXmlInfo(ByVal userContext As UserContextData, ByVal delKomonsakiIDList As ArrayList)
            logic.DeleteDssXmlInfo(userContext, delKomonsakiIDList)
        End Sub
        Public Sub DeleteSubSystemPassword(ByVal UserContext As UserContextData, ByVal DelKomonsakiIDList As ArrayList)
            logic.DeleteSubSystemPassword(UserContext, DelKomonsakiIDList)
        End Sub
        ''' <summary>
        ''' The returned array comes back as the logic layer built it; callers must handle Nothing
        ''' or zero length themselves.
        ''' </summary>
        Public Function GetChildUserContext(ByVal UserContext As UserContextData) As UserContextData()
            Return logic.GetChildUserContext(UserContext)
        End Function
        ''' <summary>
        ''' Call goes through the type name, not the logic field, which in Visual Basic means
        ''' GetDssZeirishiName is a Shared member. The same holds for the other name helpers here
        ''' called through FwkKomonsakiUtilLogic.
        ''' </summary>
        Public Function GetDssZeirishiName(ByVal userContext As UserContextData, ByVal jimushoName As String, ByVal zeirishiName As String) As String
            Return FwkKomonsakiUtilLogic.GetDssZeirishiName(userContext, jimushoName, zeirishiName)
        End Function
        ''' <summary>
        ''' KomonsakiID is passed as a String, and a typed collection rather than a DataSet comes
        ''' back.
        ''' </summary>
        Public Function GetDuplicationKomonsaki(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As KomonsakiGroupListCollection
            Return logic.GetDuplicationKomonsaki(UserContext, KomonsakiID)
        End Function
        ''' <summary>
        ''' Shared call, like GetDssZeirishiName; the instance's logic field plays no part in it.
        ''' </summary>
        Public Function GetJimushoName(userContext As UserContextData, kanyoZeirishiName As String) As String
            Return FwkKomonsakiUtilLogic.GetJimushoName(userContext, kanyoZeirishiName)
        End Function
        Public Function GetKomonsakiDssZeirishiName(ByVal userContext As UserContextData) As String
            Return FwkKomonsakiUtilLogic.GetKomonsakiDssZeirishiName(userContext)
        End Function
        ''' <summary>
        ''' The DataSet-returning lookups, this one and the two below, hand back whatever the logic
        ''' layer returns; no table or row checks are made here.
        ''' </summary>
        Public Function GetKomonsakiValue(ByVal UserContext As UserContextData) As DataSet
            Return logic.GetKomonsakiValue(UserContext)
        End Function
        Public Function GetKomonsakiInfoAllByNaibuID(ByVal userContext As UserContextData) As DataSet
            Return logic.GetKomonsakiInfoAllByNaibuID(userContext)
        End Function
        Public Function GetKomonsakiList(ByVal UserContext As UserContextData) As DataSet
            Return logic.GetKomonsakiList(UserContext)
        End Function
        Public Function GetKomonsakiJimushoName(ByVal userContext As UserContextData) As String
            Return FwkKomonsakiUtilLogic.GetKomonsakiJimushoName(userContext)
        End Function
        Public Function GetKomonsakiZeirishiName(ByVal userContext As UserContextData) As String
            Return FwkKomonsakiUtilLogic.GetKomonsakiZeirishiName(userContext)
        End Function
        ''' <summary>
        ''' NaibuID is an Integer here, while KomonsakiID elsewhere is a String; the Integer array
        ''' result is returned as received.
        ''' </summary>
        Public Function GetShimebi(ByVal userContext As UserContextData, ByVal NaibuID As Integer) As Integer()
            Return logic.GetShimebi(userContext, NaibuID)
        End Function
        ''' <summary>
        ''' The data version comes back as an Integer for the given SubSystemID string.
        ''' </summary>
        Public Function GetSubSystemDataVersion(ByVal userContext As UserContextData, ByVal SubSystemID As String) As Integer
            Return logic.GetSubSystemDataVersion(userContext, SubSystemID)
        End Function
        Public Function GetSubSystemKomonDataInfo(ByVal user As UserContextData) As SubSystemKomonSearchData
            Return logic.GetSubSystemKomonDataInfo(user)
        End Function
        ''' <summary>
        ''' A new or looked-up UserContextData comes back from the logic layer; this gateway does
        ''' not alter the caller's context.
        ''' </summary>
        Public Function GetSubSystemUserContext(ByVal UserContext As UserContextData, ByVal NaibuID As Integer, ByVal SubSystemID As String) As UserContextData
            Return logic.GetSubSystemUserContext(UserContext, NaibuID, SubSystemID)
        End Function
        ''' <summary>
        ''' Unlike GetSubSystemUserContext, this takes no NaibuID, only the context and a
        ''' SubSystemID string.
        ''' </summary>
        Public Function GetSubSystemUserContextbyJigyoNendoisMatch(ByVal UserContext As UserContextData, ByVal SubSystemID As String) As UserContextData
            Return logic.GetSubSystemUserContextbyJigyoNendoisMatch(UserContext, SubSystemID)
        End Function
        Public Function GetTounenKomonsakiInfo(ByVal UserContext As UserContextData, ByVal KomonsakiID As String) As DataSet
            Return logic.GetTounenKomonsakiInfo(UserContext, KomonsakiID)
        End Function
        ''' <summary>
        ''' The version comes back as a String, even though GetSubSystemDataVersion returns an
        ''' Integer.
        ''' </summary>
        Public Function GetUpdateVersion(ByVal UserContext As UserContextData, ByVal TableName As String) As String
            Return logic.GetUpdateVersion(UserContext, TableName)
        End Function
        Public Function GetUserContextData(ByVal UserContext As UserContextData) As UserContextData
            Return logic.GetUserContextData(UserContext)
        End Function
        ''' <summary>
        ''' SelectedNaibuID goes in and an Integer comes back, which may differ from the input;
        ''' callers should use the returned value.
        ''' </summary>
        Public Function GetValidNaibuID(ByVal UserContext As UserContextData, ByVal SelectedNaibuID As Integer) As Integer
            Return logic.GetValidNaibuID(UserContext, SelectedNaibuID)
        End Function
        Public Function GetZeirishiInfo(ByVal UserContext As UserContextData, ByVal ZeirishiName As String) As DataSet
            Return logic.GetZeirishiInfo(UserContext, ZeirishiName)
        End Function
        ''' <summary>
        ''' Shared call with three arguments besides the context. kanyoZeirishiName and
        ''' kanyoZeirishiKataGaki are both Strings, so their order must be kept.
        ''' </summary>
        Public Function GetZeirishiName(userContext As UserContextData, kanyoZeirishiName As String, ByVal kanyoZeirishiKataGaki As String, ByVal isChokusetsuJyunin As Boolean) As String
            Return FwkKomonsakiUtilLogic.GetZeirishiName(userContext, kanyoZeirishiName, kanyoZeirishiKataGaki, isChokusetsuJyunin)
        End Function
        Public Function GetZeirishiNameForZeimuDairi(ByVal userContext As UserContextData) As String
            Return FwkKomonsakiUtilLogic.GetZeirishiNameForZeimuDairi(userContext)
        End Function
        Public Function GetZeirishiNameForZeirishiho332(ByVal userContext As UserContextData) As String
            Return FwkKomonsakiUtilLogic.GetZeirishiNameForZeirishiho332(userContext)
        End Function
        ''' <summary>
        ''' Shared call; the Boolean result is passed straight back.
        ''' </summary>
        Public Function IsDaihyoZeirishi(userContext As UserContextData, kanyoZeirishiName As String) As Boolean
            Return FwkKomonsakiUtilLogic.IsDaihyoZeirishi(userContext, kanyoZeirishiName)
        End Function
        ''' <summary>
        ''' IsDataConvert and IsDataConvert2 return Integers, not Booleans, so callers compare
        ''' against specific values. The first needs KomonsakiID and IsCheckParent, which the second
        ''' lacks.
        ''' </summary>
        Public Function IsDataConvert(ByVal UserContext As UserContextData, ByVal KomonsakiID As String, ByVal NaibuID As Integer, ByVal SubSystemID As String, ByVal IsCheckParent As Boolean) As Integer
            Return logic.IsDataConvert(UserContext, KomonsakiID, NaibuID, SubSystemID, IsCheckParent)
        End Function
        Public Function IsDataConvert2(ByVal UserContext As UserContextData, ByVal NaibuID As Integer, ByVal SubSystemID As String) As Integer
            Return logic.IsDataConvert2(UserContext, NaibuID, SubSystemID)
        End Function
        ''' <summary>
        ''' This gives a Boolean answer for one NaibuID.
        ''' </summary>
        Public Function IsTounen(ByVal UserContext As UserContextData, ByVal NaibuID As Integer) As Boolean
            Return logic.IsTounen(UserContext, NaibuID)
        End Function
        ''' <summary>
        ''' The context parameter is named user here; naibuID and systemID pass through with the
        ''' Integer result.
        ''' </summary>
        Public Function SetShoriKbnLastUpdateTime(ByVal user As UserContextData, ByVal naibuID As Integer, ByVal systemID As String) As Integer
            Return logic.SetShoriKbnLastUpdateTime(user, naibuID, systemID)
        End Function
        ''' <summary>
        ''' The typed ShoriKbnCollection from the logic layer is returned as is.
        ''' </summary>
        Public Function ShoriKbnInfo(ByVal user As UserContextData) As ShoriKbnCollection
            Return logic.ShoriKbnInfo(user)
        End Function
    End Class

End Namespace
