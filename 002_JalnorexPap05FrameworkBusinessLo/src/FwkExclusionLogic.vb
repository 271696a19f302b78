' Wraps ExclusionDac to register, check, release and move exclusive locks, and runs a mobile
' check-out test before some calls. The private IsCheckOut overloads resolve a KomonsakiID and ask
' FwkMobileControlLogic whether that record is checked out. When it is, the register, check and
' Komonsaki-change calls report failure without reaching the DAC. Release, clear and the two
' lookup methods go straight to the DAC without this test.
Imports System
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("13.0.0")> _
Public Class FwkExclusionLogic
    Inherits BusinessLogicBase

#Region "[ 公開メソッド ]"
    Public Function ExclusionRegister(ByVal UserContext As UserContextData, _
                                      ByVal RegistParam As ExclusionResultData.ExclusionParameters, _
                                      ByVal CheckLevel As ExclusionResultData.ExclusionLevel, _
                                      Optional ByVal IsNullAll As Boolean = True) As ExclusionResultData
        ' A checked-out record yields this fresh result with only CheckResult set to False.
        ' Otherwise the DAC's own result object replaces it.
        Dim result As New ExclusionResultData
        'モバイルなら常に排他済みの内観ID（モバイル=納付のみ）
        If IsCheckOut(UserContext, RegistParam, CheckLevel) Then
            result.CheckResult = False
            Return result
        End If
        Dim ExclusionDao As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac
        result = ExclusionDao.ExclusionRegister(UserContext, RegistParam, CheckLevel, IsNullAll)

        Return result
    End Function

    Public Function ExclusionReleace(ByVal UserContext As UserContextData, _
                                     ByVal ReleaseParam As ExclusionResultData.ExclusionParameters, _
                                     Optional ByVal IsGuidChk As Boolean = False) As Boolean
        ' Release has no mobile test and does not use the user context. IsGuidChk is forwarded to
        ' the DAC unchanged.
        Dim ExclusionDao As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac

        Return ExclusionDao.ExclusionRelease(ReleaseParam, IsGuidChk)
    End Function

    Public Function ExclusionChangeKomon(ByVal NewUserContext As UserContextData, _
                                         ByVal OldParam As ExclusionResultData.ExclusionParameters) As Boolean
        ' The mobile test uses the NaibuID of the new context's Komonsaki and has no level check.
        ' If that record is checked out, the change returns False.
        If IsCheckOut(NewUserContext) Then
            Return False
        End If

        Dim ExclusionDao As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac

        Return ExclusionDao.ExclusionChangeKomon(NewUserContext, OldParam)
    End Function

    Public Function ExclusionCheck(ByVal UserContext As UserContextData, _
                                           ByVal RegistParam As ExclusionResultData.ExclusionParameters, _
                                           ByVal CheckLevel As ExclusionResultData.ExclusionLevel, _
                                           Optional ByVal IsNullAll As Boolean = True) As ExclusionResultData
        Dim result As New ExclusionResultData
        'モバイルなら常に排他済みの内観ID（モバイル=納付のみ）
        Dim prm As FwkAccessControllerLogic = New FwkAccessControllerLogic
        ' For cloud logins the mobile test is skipped entirely. Other logins get the same test as
        ' ExclusionRegister.
        If Not prm.isCloud(UserContext) Then
            If IsCheckOut(UserContext, RegistParam, CheckLevel) Then
                result.CheckResult = False
                Return result
            End If
        End If
        Dim ExclusionDao As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac
        ' Unlike registration, this DAC check is not given the user context.
        result = ExclusionDao.ExclusionCheck(RegistParam, CheckLevel, IsNullAll)

        Return result
    End Function

    Public Sub ClearMyExclusion(ByVal UserContext As UserContextData)
        Dim ExclusionDao As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac
        ExclusionDao.ClearMyExclusion(UserContext)
    End Sub

    '排他済み内観IDの場合（モバイル）はTrueを返す
    Private Function IsCheckOut(ByVal UserContext As UserContextData, _
                                ByVal RegistParam As ExclusionResultData.ExclusionParameters, _
                                ByVal CheckLevel As ExclusionResultData.ExclusionLevel) As Boolean

        ' The mobile test applies only when CheckLevel has the SeiriBango flag and NaibuID is
        ' non-zero. A level without SeiriBango, or a NaibuID of 0, returns False without any
        ' lookup.
        Dim result As Boolean = False

        ' レベルによってチェックの振り分け
        If (CheckLevel And ExclusionResultData.ExclusionLevel.SeiriBango) = ExclusionResultData.ExclusionLevel.SeiriBango AndAlso RegistParam.NaibuID <> 0 Then
            'モバイルによる排他ならTrueを返す（現状のモバイルは納付のみ）
            Dim komonsaki As New FwkKomonsakiUtilLogic
            Dim FwkMobileControlLogic As New FwkMobileControlLogic
            ' The NaibuID is first mapped to a KomonsakiID, because the mobile check takes a
            ' KomonsakiID.
            Dim KomonsakiID As String = komonsaki.GetKomonsakiID(UserContext, RegistParam.NaibuID)
            result = FwkMobileControlLogic.IsCheckOut(UserContext, KomonsakiID)

        End If
        Return result
    End Function

    ''' <summary>
    ''' This overload always runs the lookup, and it takes the NaibuID from the context's current
    ''' Komonsaki instead of from lock parameters.
    ''' </summary>
    Private Function IsCheckOut(ByVal UserContext As UserContextData) As Boolean

        Dim result As Boolean = False
        'モバイルによる排他ならTrueを返す（現状のモバイルは納付のみ）
        Dim komonsaki As New FwkKomonsakiUtilLogic
        Dim FwkMobileControlLogic As New FwkMobileControlLogic
        Dim KomonsakiID As String = komonsaki.GetKomonsakiID(UserContext, UserContext.Komonsaki.NaibuID)
        result = FwkMobileControlLogic.IsCheckOut(UserContext, KomonsakiID)


        Return result
    End Function

    Public Function GetExclusionByFuncID(ByVal UserContext As UserContextData, ByVal FuncID As String) As DataSet
        Dim ExclusionDao As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac
        ' Both lookup methods only forward their key (FuncID or subSystemID) together with the
        ' user context, and return the DAC's DataSet unchanged.
        Dim ResultDs As DataSet = ExclusionDao.GetExclusionByFuncID(UserContext, FuncID)

        Return ResultDs
    End Function


    Public Function GetExclusionByUserIDSubSystemID(ByVal userContext As UserContextData, ByVal subSystemID As String) As DataSet
        Dim ExclusionDac As New Jalnorex.Pap05.Framework.DataAccess.ExclusionDac
        Dim Ds As DataSet = ExclusionDac.GetExclusionByUserIDSubSystemID(userContext, subSystemID)

        Return Ds


    End Function

#End Region
End Class
