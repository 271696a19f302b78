Imports Jalnorex.Pap05.Framework.Data
Imports Xunit

''' <summary>
''' Checks in memory, with no database, the data-layer rules other framework code leans on: the
''' defaults of a new user context, enum members that must share one value, lookups that answer for
''' a missing key, and typed data-set rows that survive copying, filtering and null writes. Each
''' test builds its own objects, so the tests share no state and may run in any order. Each
''' assertion pins a value or an equality that the callers named in the test comments compare
''' against, so renumbering an enum member or changing a default fails here.
''' </summary>
Public Class DataRulesTests

    <Fact>
    Public Sub NewUserContextHasUserAndKomonsakiAndEmptyIds()
        ' 003 writes Komonsaki.NaibuID right after New; FormBase calls SubSystemID.ToUpper.
        Dim uc As New UserContextData
        ' Writing NaibuID and UserID straight after New shows that the constructor creates
        ' Komonsaki and User; if either were Nothing, the test would throw here.
        uc.Komonsaki.NaibuID = 5
        uc.User.UserID = "u1"
        ' The ids start as empty strings rather than Nothing, so calling ToUpper on them or
        ' comparing them does not throw.
        Assert.Equal("", uc.SubSystemID)
        Assert.Equal("", uc.Komonsaki.KomonsakiID)
        Assert.Equal("", uc.Komonsaki.Name)
    End Sub

    <Fact>
    Public Sub LicenceAliasesReadTheSameState()
        ' BL sets HasLicence; Pap05Main tests Valid, FwkEPapInputControlData tests Registered.
        Dim data As OptionLicenceResultData = New OptionLicenceData With {.LicenceState = FwkConst.OptionLicenceKbn.HasLicence}
        ' HasLicence, Valid and Registered must be one value, or a licence set as HasLicence would
        ' fail the checks that test the other two names.
        Assert.True(data.LicenceState = FwkConst.OptionLicenceKbn.Valid)
        Assert.True(data.LicenceState = FwkConst.OptionLicenceKbn.Registered)
        ' The expired and no-licence states must stay apart from Registered, so the alias does not
        ' let every state pass.
        Assert.False(FwkConst.OptionLicenceKbn.Tokigiregire = FwkConst.OptionLicenceKbn.Registered)
        Assert.False(FwkConst.OptionLicenceKbn.None = FwkConst.OptionLicenceKbn.Registered)
        ' Only the state with both a licence and a function permission counts as Allow; a licence
        ' alone does not.
        Assert.True(FwkConst.LicenceFuncPermissionKbn.HasLicenceHasFuncPermission = FwkConst.LicenceFuncPermissionKbn.Allow)
        Assert.False(FwkConst.LicenceFuncPermissionKbn.HasLicence = FwkConst.LicenceFuncPermissionKbn.Allow)
    End Sub

    <Fact>
    Public Sub MessageButtonAliasesMatchTheFormsChecks()
        ' UIUtil passes OK/No; frmFwkMessageInfo2 compares ButtonOK/ButtonNo.
        Assert.Equal(MessageButtonInitFocus.ButtonOK, MessageButtonInitFocus.OK)
        Assert.Equal(MessageButtonInitFocus.ButtonNo, MessageButtonInitFocus.No)
        Assert.Equal(MessageButtonInitFocus.ButtonCancel, MessageButtonInitFocus.BTN_CANCEL)
        Assert.Equal(MessageDialogResult2.OK, MessageDialogResult2.BTN_OK)
        ' None is the zero value, so a focus value that was never set means no button.
        Assert.Equal(MessageButtonInitFocus.None, CType(0, MessageButtonInitFocus))
    End Sub

    <Fact>
    Public Sub MessageLevelIndexesTheFourIcons()
        ' ImageList order: Error, Exclamation, Question, Asterisk.
        Assert.Equal(0, CInt(MessageLevel.エラー))
        Assert.Equal(1, CInt(MessageLevel.ワーニング))
        Assert.Equal(2, CInt(MessageLevel.確認2択))
        Assert.Equal(3, CInt(MessageLevel.インフォメーション))
    End Sub

    <Fact>
    Public Sub LocalTypeKeepsTheRegistryNumbers()
        ' Updates run for lmt <= localOnly; "3" is the mobile value; 2 and 3 skip the check-out test.
        Assert.True(FwkConst.LocalType.localOnly <= 0)
        For Each other As FwkConst.LocalType In {FwkConst.LocalType.Server, FwkConst.LocalType.Local, FwkConst.LocalType.Mobile,
                                                  FwkConst.LocalType.remocon, FwkConst.LocalType.protectionSinkRoot, FwkConst.LocalType.protectionSinkLeaves}
            Assert.True(other > FwkConst.LocalType.localOnly)
        Next
        Assert.Equal(3, CInt(FwkConst.LocalType.Mobile))
        ' Guest shares Mobile's value 3, and vLocalRemote shares remocon's value, so checks
        ' written with either name agree.
        Assert.Equal(FwkConst.LocalType.Mobile, FwkConst.LocalType.Guest)
        Assert.Equal(2, CInt(FwkConst.LocalType.Local))
        Assert.Equal(FwkConst.LocalType.remocon, FwkConst.LocalType.vLocalRemote)
    End Sub

    <Fact>
    Public Sub LookupsFindByKeyAndAnswerForMissingKeys()
        Dim shori As New ShoriKbnCollection From {New ShoriKbnData With {.SubSystemID = "Nen", .SubSystemUseFlg = True, .NaibuID = 7}}
        ' The lookup ignores case: "NEN" finds the row added as "Nen" and gives its NaibuID, 7.
        Assert.Equal(7, shori.GetShoriKbnData("NEN").NaibuID)
        ' A subsystem that is not in the collection gives an object whose SubSystemUseFlg is
        ' False, not Nothing, so callers can read the flag without a null check.
        Assert.False(shori.GetShoriKbnData("Koj").SubSystemUseFlg)

        Dim versions As New VersionControlDataCollection From {
            New VersionControlData With {.DataVersion = 2023, .Revision = "24.1"},
            New VersionControlData With {.DataVersion = 2024, .Revision = "25.1"},
            New VersionControlData With {.DataVersion = 2022, .Revision = "23.1"}}
        ' MaxVersionData chooses by DataVersion, not by position: 2024 sits in the middle, and its
        ' revision 25.1 wins over 2023 and 2022.
        Assert.Equal("25.1", versions.MaxVersionData.Revision)

        Dim tips As New SheetToolTipDataCollection From {New SheetToolTipData With {.SearchData = "A", .DisplayData = "a"}}
        Assert.Equal("a", tips.GetToolTipData("A").DisplayData)
        ' Tool tips answer Nothing for a missing key, whereas guides answer an empty string.
        Assert.Null(tips.GetToolTipData("B"))

        Dim guide As New FixGuideData With {.FixGuide = New DataSet}
        guide.FixGuide.Tables.Add().Columns.Add("ControlID")
        guide.FixGuide.Tables(0).Columns.Add("Guide")
        guide.FixGuide.Tables(0).Rows.Add("txtName", "氏名を入力")
        Assert.Equal("氏名を入力", guide.GetGuideinfo("txtName"))
        Assert.Equal("", guide.GetGuideinfo("txtOther"))

        Dim group As New KomonsakiGroupListCollection From {New KomonsakiGroupList With {.NaibuID = 1}, New KomonsakiGroupList With {.NaibuID = 2}}
        ' Remove(0) removes by index, so the former second element, NaibuID 2, moves to index 0.
        group.Remove(0)
        Assert.Equal(2, group.GetKomonsakiGroupListData(0).NaibuID)
    End Sub

    <Fact>
    Public Sub TypedRowsSurviveImportSelectAndNull()
        ' FwkMyNumberUtilLogic copies with ImportRow, filters with Select and writes DBNull through N* properties.
        Dim source As New CmmNumberInfoData
        ' The values follow the column order of M_CmmNumberInfo; the DBNull in ninth place is the
        ' remark that NBiko reads back below.
        source.M_CmmNumberInfo.Rows.Add("K1", 3, "Trh", 0, 1, "名前", "住所", 0, DBNull.Value, "")
        Dim copy As New CmmNumberInfoData
        ' ImportRow puts a copy into the other table, so changing the copy's KomonsakiID leaves
        ' the source row at K1.
        copy.M_CmmNumberInfo.ImportRow(source.M_CmmNumberInfo(0))
        copy.M_CmmNumberInfo(0).KomonsakiID = "K2"
        Assert.Equal(1, copy.M_CmmNumberInfo.Count)
        Assert.Equal("K1", source.M_CmmNumberInfo(0).KomonsakiID)
        ' Select returns plain DataRow entries, and each must cast back to the typed row class.
        Dim found As CmmNumberInfoData.M_CmmNumberInfoRow = CType(source.M_CmmNumberInfo.Select("NumberShoriID = 'Trh'")(0), CmmNumberInfoData.M_CmmNumberInfoRow)
        Assert.Equal(3, found.NumberID)
        ' The N-prefixed property hands a null column back as DBNull.Value.
        Assert.Equal(DBNull.Value, found.NBiko)

        Dim log As New CmmPersonalInfoLogInfoData
        Dim row = log.M_CmmPersonalInfoLogInfo.NewM_CmmPersonalInfoLogInfoRow()
        ' Writing DBNull through NShoribi leaves the Shoribi column null, which IsNull confirms
        ' below.
        row.NShoribi = DBNull.Value
        row.NShoriNendo = "R6"
        log.M_CmmPersonalInfoLogInfo.Rows.Add(row)
        Assert.True(log.M_CmmPersonalInfoLogInfo(0).IsNull("Shoribi"))
        ' The table is also reached by name through the data set, and NShoriNendo fills the plain
        ' ShoriNendo column.
        Assert.Equal("R6", log.Tables("M_CmmPersonalInfoLogInfo").Rows(0)("ShoriNendo"))
    End Sub

    <Fact>
    Public Sub DataListDataIsFilledInPlace()
        ' DataListLogic ReDims the array and fills each element through With.
        Dim result As New DataListResultData
        ' ReDim Preserve grows the array field to a single element, which must exist before it can
        ' be filled.
        ReDim Preserve result.DataListDatas(0)
        ' The asserts below read the element back, proving that setting it through With changed
        ' the element stored in the array.
        With result.DataListDatas(0)
            .TableName = "M_FwkUser"
            .NendoKbn = -1
        End With
        Assert.Equal("M_FwkUser", result.DataListDatas(0).TableName)
        Assert.Equal(-1, result.DataListDatas(0).NendoKbn)
    End Sub

End Class
