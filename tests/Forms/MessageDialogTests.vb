Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI
Imports Xunit

Namespace Forms

    ''' <summary>The message boxes and the input box through UIUtil, on the seeded message table.</summary>
    Public Class MessageDialogTests
        Inherits DialogTestBase

        ''' <summary>
        ''' Both steps are queued before either call because each ShowMessage blocks until its box
        ''' is closed; the steps answer the boxes in the order the calls are made.
        ''' </summary>
        <Fact>
        Public Sub MessageByIdShowsItsTextAndAnUnknownIdSaysSo()
            Dim uc As UserContextData = Context()
            Dim shown As String = Nothing, unknown As String = Nothing
            WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                shown = MessageText(f)
                                                Click(f, "btnOK")
                                            End Sub)
            WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                unknown = MessageText(f)
                                                Click(f, "btnOK")
                                            End Sub)
            Assert.Equal(DialogResult.OK, UIUtil.ShowMessage(uc, "Fwk_Err_PwdInput001"))
            ' An ID missing from the message table still shows a box, naming the ID, and still
            ' returns OK.
            Assert.Equal(DialogResult.OK, UIUtil.ShowMessage(uc, "NOPE"))
            Assert.True(AllStepsRan())
            Assert.Equal("パスワードが正しくありません。", shown)
            Assert.Equal("メッセージが存在しませんでした。MessageID=NOPE", unknown)
        End Sub

        <Fact>
        Public Sub TheDoNotShowAgainBoxComesBackTicked()
            Dim uc As UserContextData = Context()
            WhenShown(Of frmFwkMessageInfo)(Sub(f)
                                                Find(Of CheckBox)(f, "chkNextNotDisplay").Checked = True
                                                Click(f, "btnOK")
                                            End Sub)
            ' The fourth argument True asks for the "do not show again" check box; the result
            ' reports its state along with the button.
            Dim result As MessageInfoResultData = UIUtil.ShowMessage(uc, "Fwk_Err_PwdInput001", Nothing, True)
            Assert.True(AllStepsRan())
            ' The result's DialogResult is held as an Integer, hence the CInt on the expected
            ' value.
            Assert.Equal(CInt(DialogResult.OK), result.DialogResult)
            Assert.True(result.IsCheckBox)
        End Sub

        <Fact>
        Public Sub AConfirmationClosedByItsTitleBarAnswersNo()
            ' Closing the form directly, as the title bar close would, must count as No for a
            ' confirmation.
            WhenShown(Of frmFwkMessageInfo)(Sub(f) f.Close())
            Assert.Equal(DialogResult.No, UIUtil.ShowConfirmMessage("続けますか？"))
            Assert.True(AllStepsRan())
        End Sub

        <Fact>
        Public Sub TheBigMessageBoxAsksYesOrNoForAConfirmationLevelMessage()
            Dim uc As UserContextData = Context()
            Dim shown As String = Nothing
            WhenShown(Of frmFwkBigMessageInfo)(Sub(f)
                                                   shown = MessageText(f)
                                                   Click(f, "btnYes")
                                               End Sub)
            ' The big message box shows Yes and No for this message, and the button pressed is
            ' what ShowBigMessage returns.
            Assert.Equal(DialogResult.Yes, UIUtil.ShowBigMessage(uc, "FWK_Con_DeleteMessageBoard"))
            Assert.True(AllStepsRan())
            Assert.Equal("選択した伝言を削除します。よろしいですか？", shown)
        End Sub

        <Fact>
        Public Sub AMessageWithCustomButtonsAnswersTheButtonPressedAndShowsItsHtmlInASeparateWindow()
            Dim uc As UserContextData = Context()
            ' Any leftover row from an earlier run is removed before the insert so the key does
            ' not clash; the Finally removes it again.
            RunSql("Pap05DB", "DELETE FROM M_FwkMessageInfo WHERE MessageID = 'Test_Custom3'")
            RunSql("Pap05DB", "INSERT INTO M_FwkMessageInfo (MessageID, MessageTitle, MessageContents, MessageLevel, CustomBottomText1, CustomBottomText2, CustomBottomText3, MessageIsHTML) " &
                "VALUES ('Test_Custom3', N'選択', N'<p>処理を<b>選んで</b>ください。</p>', 4, N'登録', N'削除', N'中止', 1)")
            Dim body As String = Nothing, separate As String = Nothing
            Try
                WhenShown(Of frmFwkMessageInfo2)(Sub(f)
                                                     body = MessageText(f)
                                                     ' btnMessageShow opens a second window with the same
                                                     ' text, answered by the next step before the box
                                                     ' itself is answered.
                                                     Click(f, "btnMessageShow")
                                                 End Sub)
                WhenShown(Of frmFwkMsgOutput)(Sub(f)
                                                  separate = Find(Of Control)(f, "txtText").Text
                                                  f.Close()
                                              End Sub)
                WhenShown(Of frmFwkMessageInfo2)(Sub(f) Click(f, "btn3"))
                ' The third custom button maps to MessageDialogResult2.Button13.
                Assert.Equal(MessageDialogResult2.Button13, UIUtil.ShowMessage2(uc, "Test_Custom3"))
                Assert.True(AllStepsRan())
                ' The body is expected as plain text with the HTML tags stripped, and the separate
                ' window must show the same text.
                Assert.Equal("処理を選んでください。", body)
                Assert.Equal(body, separate)
            Finally
                RunSql("Pap05DB", "DELETE FROM M_FwkMessageInfo WHERE MessageID = 'Test_Custom3'")
            End Try
        End Sub

        <Fact>
        Public Sub TheInputBoxReturnsTheTextTypedAndOK()
            WhenShown(Of frmFwkInputBox)(Sub(f)
                                             Dim box As Control = Find(Of Control)(f, "txtInputArea")
                                             ' The third argument of ShowInputBox is the text the
                                             ' box opens with.
                                             Assert.Equal("abc", box.Text)
                                             box.Text = "abcd"
                                             Click(f, "btnOK")
                                         End Sub)
            Dim result As InputBoxDataHolder = UIUtil.ShowInputBox("名称", "入力", "abc", InputBoxModeEnum.SingleLine)
            Assert.True(AllStepsRan())
            Assert.Equal(DialogResult.OK, result.ResultData)
            Assert.Equal("abcd", result.InputText)
        End Sub

    End Class

End Namespace
