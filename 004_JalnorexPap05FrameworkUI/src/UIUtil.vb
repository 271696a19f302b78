' Shared, non-instantiable helpers for the framework's Windows Forms screens. Message methods look
' up a message record through FwkMessageInfoLogicGW, choose buttons and an icon from its level,
' and show one of the framework message windows; the shorter overloads pack loose arguments and
' forward to the fullest overload of the same name. SetResultTextState stores a TextState on an
' editor control or a sheet cell, and GetResultTextState reads it back through GetResultState.
' SetEnable and the value-setting overloads for result editors call into that pair, so their flag
' mappings must stay consistent. Value helpers move data between controls or cells and
' DBNull-based values, cutting numbers to each editor's range; SetCellValue and GetCellValue
' convert in opposite directions. The remaining members open other forms under a temporarily
' replaced UserContext, export a trademark image, check phone and postal-code text, scroll sheets
' by mouse wheel, quote command-line arguments and generate passwords.
Option Explicit On
Option Strict On
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

Imports Jalnorex.Pap05.Framework.Library.Attribute
Imports Jalnorex.Pap05.Framework.Library
Imports Infragistics.Win.UltraWinEditors
Imports System.Runtime.InteropServices

Imports System.Diagnostics
Imports GrapeCity.Win.ElTabelle
Imports GrapeCity.Win.ElTabelle.Selection


Imports System.IO

Imports System.Web
Imports System.ComponentModel


''' <summary>
''' 様々なヘルパーメソッドを提供するクラス
''' </summary>
''' <remarks></remarks>
<ClassVersionAttribute("10.0.5")> _
Public NotInheritable Class UIUtil

#Region "インスタンスの生成"
    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub New()
    End Sub
#End Region

#Region "メッセージ系 "

#Region "Pap05の共通メッセージボックス "
#Region "メッセージがある場合 "
    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="MessageParam1">置換パラメータ1(省略可)</param>
    ''' <param name="MessageStr1">置換文字１</param>
    ''' <param name="MessageParam2">置換パラメータ2(省略可)</param>
    ''' <param name="MessageStr2">置換文字2</param>
    ''' <param name="MessageParam3">置換パラメータ3(省略可)</param>
    ''' <param name="MessageStr3">置換文字3</param>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' </remarks>
    Public Overloads Shared Function ShowMessage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                Optional ByVal MessageParam1 As String = "", Optional ByVal MessageStr1 As String = "", _
                Optional ByVal MessageParam2 As String = "", Optional ByVal MessageStr2 As String = "", _
                Optional ByVal MessageParam3 As String = "", Optional ByVal MessageStr3 As String = "") As DialogResult

        ' Builds the replacement array from up to three optional name/text pairs. Only pairs whose
        ' name is not empty are kept, and they are packed with no gaps. Example: if only
        ' MessageParam2 is given, the array has length 1 and holds that pair at index 0. If no
        ' name is given at all, Params stays Nothing, and Nothing is what the array overload
        ' receives.
        Dim i As Integer = -1
        Dim Params As Pap05.Framework.Data.MessageParameter()

        ' MessageStr1 is read only when MessageParam1 is set, so a replacement text passed with an
        ' empty name is dropped. An empty replacement text with a set name is kept.
        If MessageParam1 <> "" Then
            i = i + 1
            ' ReDim Preserve grows the array by one slot and keeps the earlier entries. On the
            ' first growth Params is still Nothing, and the statement creates the array.
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam1
            Params(i).ChangeString = MessageStr1
        End If
        If MessageParam2 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam2
            Params(i).ChangeString = MessageStr2
        End If
        If MessageParam3 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam3
            Params(i).ChangeString = MessageStr3
        End If
        ' The call goes through the array overload, which calls the four-argument overload with
        ' ShowCheckBox False. On this path the check box is never shown and its state is never
        ' returned.
        Return UIUtil.ShowMessage(UserContext, MessageID, Params)
    End Function
#End Region

#Region "メッセージがない場合 "
    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="Parameters">置換パラメータの配列</param>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' </remarks>
    Public Overloads Shared Function ShowMessage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                ByVal Parameters() As Pap05.Framework.Data.MessageParameter) As DialogResult

        ' The four-argument overload stores the pressed button as an Integer, and the CType turns
        ' it back into a DialogResult. The IsCheckBox flag is discarded, which matches the check
        ' box not being displayed here.
        Return CType(ShowMessage(UserContext, MessageID, Parameters, False).DialogResult, DialogResult)

    End Function
#End Region

#Region "メッセージがある場合結果にチェックボックスの状況をセットした場合 "
    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="Parameters">置換パラメータの配列</param>
    ''' <param name="ShowCheckBox">「２度と表示しない」チェックボックス表示の有無</param>
    ''' <returns>メッセージウィンドウの戻り値。チェックボックスのチェック状況を含む</returns>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' 
    ''' チェックボックスは呼び出し元でユーザーにより生成されるべき内容に使用されることを想定している
    ''' </remarks>
    Public Overloads Shared Function ShowMessage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                ByVal Parameters() As Pap05.Framework.Data.MessageParameter, ByVal ShowCheckBox As Boolean) As Pap05.Framework.Data.MessageInfoResultData

        ' メッセージ基本情報を取得
        Dim MessageInfoLogic As New Pap05.Framework.UI.ServiceGateway.FwkMessageInfoLogicGW
        Dim infoData As Pap05.Framework.Data.MessageInfoData
        ' The title, contents and level come back already prepared from the gateway call. Nothing
        ' in this method uses Parameters again, so any replacement of placeholders happens inside
        ' FwkMessageInfoLogicGW.
        infoData = MessageInfoLogic.GetMessageInfoEX(UserContext, MessageID, Parameters)

        ' A missing message ID does not throw. An error-level record is built whose text names the
        ' ID, so the user still sees a dialog and the caller gets OK back after it closes.
        If infoData Is Nothing Then

            '　存在しない場合
            infoData = New Pap05.Framework.Data.MessageInfoData
            infoData.MessageID = MessageID
            infoData.MessageTitle = "エラー"
            infoData.MessageContents = "メッセージが存在しませんでした。MessageID=" & MessageID
            infoData.MessageLevel = MessageLevel.エラー

        End If

        ' 表示するメッセージダイアログの設定を初期化する
        Dim dialogButtons As MessageBoxButtons = CType(0, MessageBoxButtons)
        ' These zero values are the fallback: MessageBoxButtons value 0 is OK and MessageBoxIcon
        ' value 0 is None. A MessageLevel not listed in the Select Case below therefore shows a
        ' single OK button with no icon.
        Dim dialogIcon As MessageBoxIcon = CType(0, MessageBoxIcon)
        Dim showSupport As Boolean = False ' サポート用の詳細エリアは表示しない

        ' メッセージレベルに応じて使用するダイアログボタンとアイコンを設定する
        Select Case infoData.MessageLevel

            ' Level-to-dialog mapping shared by every message-table overload in this class. Error,
            ' warning and information get OK only. The two- and three-way confirmations get YesNo
            ' and YesNoCancel with the question icon. The two 警告 levels get YesNo or OKCancel with
            ' the exclamation icon.
            Case MessageLevel.エラー
                dialogButtons = MessageBoxButtons.OK
                dialogIcon = MessageBoxIcon.Error

            Case MessageLevel.ワーニング
                dialogButtons = MessageBoxButtons.OK
                dialogIcon = MessageBoxIcon.Exclamation

            Case MessageLevel.インフォメーション
                dialogButtons = MessageBoxButtons.OK
                dialogIcon = MessageBoxIcon.Information

            Case MessageLevel.確認2択
                dialogButtons = MessageBoxButtons.YesNo
                dialogIcon = MessageBoxIcon.Question

            Case MessageLevel.確認3択
                dialogButtons = MessageBoxButtons.YesNoCancel
                dialogIcon = MessageBoxIcon.Question

            ' 警告 and 警告2 differ only in their buttons. A caller can test for DialogResult.Yes with
            ' 警告, but must test for DialogResult.OK with 警告2.
            Case MessageLevel.警告
                dialogButtons = MessageBoxButtons.YesNo
                dialogIcon = MessageBoxIcon.Exclamation

            Case MessageLevel.警告2
                dialogButtons = MessageBoxButtons.OKCancel
                dialogIcon = MessageBoxIcon.Exclamation

        End Select

        ' ダイアログウィンドウを作成する
        Dim DialogWindow As New frmFwkMessageInfo(infoData.MessageTitle, infoData.MessageContents, _
                                                  dialogButtons, dialogIcon, showSupport, ShowCheckBox, Nothing)
        ' メッセージウィンドウをダイアログ表示してボタン押下結果を受け取る
        Dim ret As New Pap05.Framework.Data.MessageInfoResultData
        ' ShowDialog blocks until the window closes, and its result is kept as an Integer in the
        ' result object. IsCheckBox is read only after the window has closed, so it holds the
        ' user's final choice.
        ret.DialogResult = CInt(DialogWindow.ShowDialog())
        ret.IsCheckBox = DialogWindow.IsCheckBox
        Return ret
    End Function
#End Region

#End Region

#Region "大メッセージBOX Pap05の場合 "
#Region "メッセージがある場合 "
    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="MessageParam1">置換パラメータ1(省略可)</param>
    ''' <param name="MessageStr1">置換文字１</param>
    ''' <param name="MessageParam2">置換パラメータ2(省略可)</param>
    ''' <param name="MessageStr2">置換文字2</param>
    ''' <param name="MessageParam3">置換パラメータ3(省略可)</param>
    ''' <param name="MessageStr3">置換文字3</param>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' </remarks>
    Public Overloads Shared Function ShowBigMessage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                Optional ByVal MessageParam1 As String = "", Optional ByVal MessageStr1 As String = "", _
                Optional ByVal MessageParam2 As String = "", Optional ByVal MessageStr2 As String = "", _
                Optional ByVal MessageParam3 As String = "", Optional ByVal MessageStr3 As String = "") As DialogResult

        ' Same packing of up to three optional pairs as ShowMessage: gap-free order, and Nothing
        ' when no names are given. Only the window class at the end of the chain differs.
        Dim i As Integer = -1
        Dim Params As Pap05.Framework.Data.MessageParameter()

        If MessageParam1 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam1
            Params(i).ChangeString = MessageStr1
        End If
        If MessageParam2 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam2
            Params(i).ChangeString = MessageStr2
        End If
        If MessageParam3 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam3
            Params(i).ChangeString = MessageStr3
        End If

        ' Chains to the array overload, and from there to the four-argument overload with
        ' ShowCheckBox False.
        Return UIUtil.ShowBigMessage(UserContext, MessageID, Params)

    End Function
#End Region

#Region "メッセージがない場合 "
    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="Parameters">置換パラメータの配列</param>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' </remarks>
    Public Overloads Shared Function ShowBigMessage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                ByVal Parameters() As Pap05.Framework.Data.MessageParameter) As DialogResult

        ' Casts the stored Integer back to DialogResult and drops the check-box flag, as the
        ' matching ShowMessage overload does.
        Return CType(ShowBigMessage(UserContext, MessageID, Parameters, False).DialogResult, DialogResult)

    End Function
#End Region

#Region "メッセージがある場合結果にチェックボックスの状況をセットした場合 "
    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="Parameters">置換パラメータの配列</param>
    ''' <param name="ShowCheckBox">「２度と表示しない」チェックボックス表示の有無</param>
    ''' <returns>メッセージウィンドウの戻り値。チェックボックスのチェック状況を含む</returns>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' 
    ''' チェックボックスは呼び出し元でユーザーにより生成されるべき内容に使用されることを想定している
    ''' </remarks>
    Public Overloads Shared Function ShowBigMessage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                ByVal Parameters() As Pap05.Framework.Data.MessageParameter, ByVal ShowCheckBox As Boolean) As Pap05.Framework.Data.MessageInfoResultData

        ' メッセージ基本情報を取得
        Dim MessageInfoLogic As New Pap05.Framework.UI.ServiceGateway.FwkMessageInfoLogicGW
        Dim infoData As Pap05.Framework.Data.MessageInfoData
        ' The message lookup and the missing-ID fallback below are identical to ShowMessage; keep
        ' both in step when changing either.
        infoData = MessageInfoLogic.GetMessageInfoEX(UserContext, MessageID, Parameters)

        If infoData Is Nothing Then

            '　存在しない場合
            infoData = New Pap05.Framework.Data.MessageInfoData
            infoData.MessageID = MessageID
            infoData.MessageTitle = "エラー"
            infoData.MessageContents = "メッセージが存在しませんでした。MessageID=" & MessageID
            ' The fallback record uses the error level, so the large window shows OK with the
            ' error icon.
            infoData.MessageLevel = MessageLevel.エラー

        End If

        ' 表示するメッセージダイアログの設定を初期化する
        Dim dialogButtons As MessageBoxButtons = CType(0, MessageBoxButtons)
        ' The zero values give OK and no icon for a level not handled in the Select Case.
        Dim dialogIcon As MessageBoxIcon = CType(0, MessageBoxIcon)
        Dim showSupport As Boolean = False ' サポート用の詳細エリアは表示しない

        ' メッセージレベルに応じて使用するダイアログボタンとアイコンを設定する
        Select Case infoData.MessageLevel

            ' Same level-to-button mapping as ShowMessage. The only difference in behaviour is the
            ' frmFwkBigMessageInfo window built next.
            Case MessageLevel.エラー
                dialogButtons = MessageBoxButtons.OK
                dialogIcon = MessageBoxIcon.Error

            Case MessageLevel.ワーニング
                dialogButtons = MessageBoxButtons.OK
                dialogIcon = MessageBoxIcon.Exclamation

            Case MessageLevel.インフォメーション
                dialogButtons = MessageBoxButtons.OK
                dialogIcon = MessageBoxIcon.Information

            Case MessageLevel.確認2択
                dialogButtons = MessageBoxButtons.YesNo
                dialogIcon = MessageBoxIcon.Question

            Case MessageLevel.確認3択
                dialogButtons = MessageBoxButtons.YesNoCancel
                dialogIcon = MessageBoxIcon.Question

            Case MessageLevel.警告
                dialogButtons = MessageBoxButtons.YesNo
                dialogIcon = MessageBoxIcon.Exclamation

            Case MessageLevel.警告2
                dialogButtons = MessageBoxButtons.OKCancel
                dialogIcon = MessageBoxIcon.Exclamation

        End Select

        ' ダイアログウィンドウを作成する
        Dim DialogWindow As New frmFwkBigMessageInfo(infoData.MessageTitle, infoData.MessageContents, _
                                                     dialogButtons, dialogIcon, showSupport, ShowCheckBox, Nothing)

        ' メッセージウィンドウをダイアログ表示してボタン押下結果を受け取る
        Dim ret As New Pap05.Framework.Data.MessageInfoResultData
        ' The button result is stored as an Integer, and IsCheckBox is read after the dialog has
        ' closed.
        ret.DialogResult = CInt(DialogWindow.ShowDialog())
        ret.IsCheckBox = DialogWindow.IsCheckBox
        Return ret
    End Function
#End Region
#End Region

#Region "一般的なメッセージボックス表示処理 "

#Region "インフォメーション用"
    ''' <summary>
    ''' インフォメーション用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowInfomationMessage(ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, _
        Optional ByVal showSupport As Boolean = False) As DialogResult
        ' Forwards with a Nothing exception, so the plain overload and the exception overload end
        ' in the same window with the same fixed title.
        Return ShowInfomationMessage(text, Nothing, buttons, icon, showSupport)
    End Function

    ''' <summary>
    ''' インフォメーション用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowInfomationMessage(ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, _
        Optional ByVal showSupport As Boolean = False) As DialogResult

        ' The title is the only value this method fixes. Buttons, icon, showSupport and ex go to
        ' frmFwkMessageInfo as given, so a caller can replace the defaults, for example asking
        ' YesNo with an information icon.
        Dim frm As New frmFwkMessageInfo("インフォメーション", text, buttons, icon, showSupport, ex)
        ' Returns whatever ShowDialog reports, normally the button that closed the window.
        Return frm.ShowDialog()
    End Function
#End Region

#Region "確認用"
    ''' <summary>
    ''' 確認用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowConfirmMessage(ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNo, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
        Optional ByVal showSupport As Boolean = False) As DialogResult
        ' Forwards with a Nothing exception. The defaults are YesNo with the question icon, so
        ' callers usually test for DialogResult.Yes.
        Return ShowConfirmMessage(text, Nothing, buttons, icon, showSupport)
    End Function

    ''' <summary>
    ''' 確認用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowConfirmMessage(ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNo, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
        Optional ByVal showSupport As Boolean = False) As DialogResult

        ' Only the window title differs from the information variant; the buttons and icon passed
        ' in are used unchanged.
        Dim frm As New frmFwkMessageInfo("確認", text, buttons, icon, showSupport, ex)
        Return frm.ShowDialog()
    End Function
#End Region

#Region "ワーニング用"
    ''' <summary>
    ''' ワーニング用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowWarningMessage(ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Warning, _
        Optional ByVal showSupport As Boolean = False) As DialogResult
        ' Forwards with a Nothing exception. The default MessageBoxIcon.Warning has the same
        ' numeric value as MessageBoxIcon.Exclamation, the icon used for warning-level table
        ' messages.
        Return ShowWarningMessage(text, Nothing, buttons, icon, showSupport)
    End Function

    ''' <summary>
    ''' ワーニング用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowWarningMessage(ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Warning, _
        Optional ByVal showSupport As Boolean = False) As DialogResult

        ' Only the fixed title distinguishes this method from the other three general-purpose
        ' variants.
        Dim frm As New frmFwkMessageInfo("ワーニング", text, buttons, icon, showSupport, ex)
        Return frm.ShowDialog()
    End Function
#End Region

#Region "エラー用"
    ''' <summary>
    ''' エラー用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowErrorMessage(ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal showSupport As Boolean = False) As DialogResult
        ' Forwards with a Nothing exception; the default is a single OK button with the error
        ' icon.
        Return ShowErrorMessage(text, Nothing, buttons, icon, showSupport)
    End Function

    ''' <summary>
    ''' エラー用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowErrorMessage(ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal showSupport As Boolean = False) As DialogResult

        ' Same window as the other variants, with the error title; ex reaches the window
        ' unchanged.
        Dim frm As New frmFwkMessageInfo("エラー", text, buttons, icon, showSupport, ex)
        Return frm.ShowDialog()
    End Function
#End Region

#End Region

#End Region

#Region "その他 "
    ''' <summary>
    ''' 指定されたコントロールを探索します。
    ''' </summary>
    ''' <param name="HParent">探索開始のコントロール</param>
    ''' <param name="SearchName">探索するコントロールの名前</param>
    ''' <returns>見つかったコントロール</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function FindControl(ByVal HParent As Control, ByVal SearchName As String) As Control
        ' Depth-first search of the control tree below HParent. The first match in Controls order
        ' wins, and HParent's own name is never compared. Returns Nothing when no control below
        ' HParent has the name.
        Dim ret As Control = Nothing
        For Each Hctrl As Control In HParent.Controls
            ' A control's children are searched before its own name is checked. So when a panel
            ' and a text box inside it share the name, the text box is returned.
            If Hctrl.HasChildren Then
                Dim LRet As Control = FindControl(Hctrl, SearchName)
                If Not LRet Is Nothing Then
                    ret = LRet
                    ' Exit For stops the scan as soon as any branch has produced a match, so later
                    ' siblings are not visited.
                    Exit For
                End If
            End If
            If Hctrl.Name = SearchName Then
                ret = Hctrl
                Exit For
            End If
        Next
        Return ret
    End Function

    ''' <summary>
    ''' エラーコードが返ってきた場合の処理を行なう関数
    ''' </summary>
    ''' <param name="val">判定する値</param>
    ''' <param name="maxValue">オーバーフローチェック用の最大値</param>
    ''' <param name="minValue">アンダーフローチェック用の最小値</param>
    ''' <param name="digit">返り値用の文字列処理書式</param>
    ''' <param name="Message">表示するメッセージ Pap05の場合はメッセージＩＤ）</param>
    ''' <returns>桁落ち処理した文字列 またはMessage表から取得したメッセージ</returns>
    ''' <remarks></remarks>
    Public Overloads Shared Function Udc(ByVal val As Decimal, ByVal maxValue As Decimal, ByVal minValue As Decimal, _
            Optional ByVal digit As String = Nothing, _
            Optional ByVal Message As String = "オーバーフローが発生しました。") As Decimal
        ' Checks val against maxValue and minValue through DecimalUtil.CheckDecimal. An in-range
        ' result (Actions) returns val untouched. Both out-of-range results show Message in an
        ' error box and then fall through to CutDecimal, so the caller always gets a number back,
        ' never an exception, and the user has already been told.
        Select Case DecimalUtil.CheckDecimal(val, maxValue, minValue)
            Case DecimalUtil.checkInfo.GreaterThanMaxLength
                UIUtil.ShowErrorMessage(Message)
            ' The below-minimum case shows the same Message as the above-maximum case; there is no
            ' separate text for it.
            Case DecimalUtil.checkInfo.LessThanMaxLength
                UIUtil.ShowErrorMessage(Message)
            ' Only this case returns the value unchanged. Any other result of CheckDecimal not
            ' listed here also falls through to CutDecimal, without a message.
            Case DecimalUtil.checkInfo.Actions
                Return val
        End Select
        ' In Visual Basic, a String compared with Nothing by = is also True for "". So both an
        ' omitted digit and an empty one take the three-argument CutDecimal.
        If digit = Nothing Then
            Return DecimalUtil.CutDecimal(val, maxValue, minValue)
        Else
            Return DecimalUtil.CutDecimal(val, maxValue, minValue, digit)
        End If
    End Function

    ''' <summary>
    ''' 上書き連動設定関数(JalnorexResultTextEditor用)
    ''' </summary>
    ''' <param name="ResultEditor">設定するコントロール</param>
    ''' <param name="Status">設定する状態</param>
    ''' <remarks>
    ''' UseOverWrite,IsOverWrite,ReadOnlyの設定を行う
    ''' 以下の組み合わせのみ設定可
    ''' ESSAM上書き:UseOverWrite=True,IsOverWrite=True
    ''' ESSAM連動:UseOverWrite=True,IsOverWrite=False
    ''' 通常:UseOverWrite=False,IsOverWrite=False,ReadOnly=False
    ''' 通常(ReadOnly):UseOverWrite=False,IsOverWrite=False,ReadOnly=True
    ''' </remarks>
    ''' <history Version="2.4.0.0 Jalnorex" Date="2012.01.31">
    '''     非表示状態でも設定できるように修正
    ''' </history>
    Public Overloads Shared Sub SetResultTextState(ByVal ResultEditor As Control, ByVal Status As TextState)

        ' 引数の検証
        If ResultEditor Is Nothing Then
            ' Checked before GetType is called, which would otherwise throw a
            ' NullReferenceException.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If

        ' Dispatch uses the exact runtime type name, not TypeOf. A class derived from a supported
        ' editor under a different name reaches the final Else and throws.
        Dim EditorName As String = ResultEditor.GetType.Name

        ' SetResultTextStateに渡されたコントロールのタイプ別に処理を設定
        If EditorName = "JalnorexResultTextEditor" Then

            ' 上書き連動設定テキスト
            Dim txt As JalnorexResultTextEditor = CType(ResultEditor, JalnorexResultTextEditor)

            ' In every supported branch, UseOverWrite is switched on before IsOverWrite is
            ' written, and IsOverWrite is cleared before UseOverWrite is switched off. Keep
            ' that order in any branch added later. ReadOnly is only ever set to True here;
            ' clearing it is left to callers such as SetEnable and the value-setting overload
            ' for JalnorexResultNumericEditor.
            Select Case Status

                Case TextState.Syudo

                    txt.IsOverWrite = False
                    txt.UseOverWrite = False

                Case TextState.Uwagaki

                    txt.UseOverWrite = True
                    txt.IsOverWrite = True

                Case TextState.Rendo

                    txt.UseOverWrite = True
                    txt.IsOverWrite = False

                ' RendoReadOnly clears both flags like Syudo and also sets ReadOnly. The
                ' background colour for this state is applied once, after the type branches, not
                ' here.
                Case TextState.RendoReadOnly

                    txt.UseOverWrite = False
                    txt.IsOverWrite = False
                    txt.ReadOnly = True

            End Select

        ElseIf EditorName = "JalnorexTelEditor" Then
            ' The telephone editor has no state of its own. Each of its three text parts gets the
            ' same state through a recursive call, and GetResultTextState later reads only the
            ' first part.
            Dim tel As JalnorexTelEditor = CType(ResultEditor, JalnorexTelEditor)

            SetResultTextState(tel.txtTel1, Status)
            SetResultTextState(tel.txtTel2, Status)
            SetResultTextState(tel.txtTel3, Status)
            ' Exit Sub skips the colour step at the end, because each part has already had its own
            ' colour set by the recursive calls.
            Exit Sub
        ElseIf EditorName = "JalnorexResultTextEditorForUserControl" Then
            ' 上書き連動設定テキスト
            Dim txt As JalnorexResultTextEditorForUserControl = CType(ResultEditor, JalnorexResultTextEditorForUserControl)

            Select Case Status

                Case TextState.Syudo

                    txt.IsOverWrite = False
                    txt.UseOverWrite = False

                Case TextState.Uwagaki

                    txt.UseOverWrite = True
                    txt.IsOverWrite = True

                Case TextState.Rendo

                    txt.UseOverWrite = True
                    txt.IsOverWrite = False

                Case TextState.RendoReadOnly

                    txt.UseOverWrite = False
                    txt.IsOverWrite = False
                    txt.ReadOnly = True

            End Select

        ElseIf EditorName = "JalnorexResultNumericEditor" Then

            ' 上書き連動設定テキスト
            Dim master As JalnorexResultNumericEditor = CType(ResultEditor, JalnorexResultNumericEditor)

            Select Case Status

                Case TextState.Syudo

                    master.IsOverWrite = False
                    master.UseOverWrite = False

                Case TextState.Uwagaki

                    master.UseOverWrite = True
                    master.IsOverWrite = True

                Case TextState.Rendo

                    master.UseOverWrite = True
                    master.IsOverWrite = False

                Case TextState.RendoReadOnly

                    master.UseOverWrite = False
                    master.IsOverWrite = False
                    master.ReadOnly = True

            End Select

        ElseIf EditorName = "JalnorexResultMultiLineTextBox" Then

            ' 上書き連動設定テキスト
            Dim txt As JalnorexResultMultiLineTextBox = CType(ResultEditor, JalnorexResultMultiLineTextBox)

            Select Case Status

                Case TextState.Syudo

                    txt.IsOverWrite = False
                    txt.UseOverWrite = False

                Case TextState.Uwagaki

                    txt.UseOverWrite = True
                    txt.IsOverWrite = True

                Case TextState.Rendo

                    txt.UseOverWrite = True
                    txt.IsOverWrite = False

                Case TextState.RendoReadOnly

                    txt.UseOverWrite = False
                    txt.IsOverWrite = False
                    txt.ReadOnly = True

            End Select

        ElseIf EditorName = "JalnorexResultMaskedEdit" Then
            Dim ctrl As JalnorexResultMaskedEdit = CType(ResultEditor, JalnorexResultMaskedEdit)

            Select Case Status

                Case TextState.Syudo

                    ctrl.IsOverWrite = False
                    ctrl.UseOverWrite = False

                Case TextState.Uwagaki

                    ctrl.UseOverWrite = True
                    ctrl.IsOverWrite = True

                Case TextState.Rendo

                    ctrl.UseOverWrite = True
                    ctrl.IsOverWrite = False

                Case TextState.RendoReadOnly

                    ctrl.UseOverWrite = False
                    ctrl.IsOverWrite = False
                    ctrl.ReadOnly = True

            End Select
        Else
            ' Any other control type is rejected, including containers, so callers cannot pass a
            ' form or panel to set all of its editors at once.
            Throw New Pap05ArgumentException("上書き連動コントロールでないコントロールが指定されました。")
        End If

        ' 指定コントロールの背景色を変更する
        If Status = TextState.RendoReadOnly Then
            ' Only RendoReadOnly changes the colour here; the other states keep the existing
            ' BackColor. That is why SetEnable paints the control white before calling this
            ' method.
            ResultEditor.BackColor = NotCorrectColor
        End If

    End Sub

    ''' <summary>
    ''' 上書き連動設定関数(JalnorexSheet用)
    ''' </summary>
    ''' <param name="Sheet">設定するシート</param>
    ''' <param name="CellPos">設定するセル位置</param>
    ''' <param name="Status">設定する状態</param>
    ''' <remarks>
    ''' セルオブジェクトのUseOverWrite,IsOverWrite,ReadOnlyの設定を行う
    ''' 以下の組み合わせのみ設定可
    ''' ESSAM上書き:UseOverWrite=True,IsOverWrite=True
    ''' ESSAM連動:UseOverWrite=True,IsOverWrite=False
    ''' 通常:UseOverWrite=False,IsOverWrite=False,ReadOnly=False
    ''' 通常(ReadOnly):UseOverWrite=False,IsOverWrite=False,ReadOnly=True
    ''' </remarks>
    ''' <history>
    ''' 1.3.0 2006.08.24
    '''         上書きチェック機能追加に伴い、Sheet.Locked設定時にもSheet.IsUseOverWrite=TrueならSheet.KeyActionを実行するよう変更
    ''' 1.3.9 2006.01.09
    '''         通常(ReadOnly)実装時のバグ修正（RendoReadOnlyの時に、誤った設定でシートを凍結してしまう）
    ''' </history>
    Public Overloads Shared Sub SetResultTextState(ByVal Sheet As JalnorexSheet, ByVal CellPos As Position, ByVal Status As TextState)

        ' 引数の検証
        If Sheet Is Nothing Then
            ' The checks run in order: sheet first, then position, then editor type, so each later
            ' step can rely on the earlier ones.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If
        ' Both indices are zero-based and checked inclusively. With MaxRows = 10 and MaxColumns =
        ' 5, rows 0 to 9 and columns 0 to 4 pass, while row 10 or column -1 throws. All four
        ' comparisons are evaluated, because Or does not short-circuit.
        If CellPos.Row < 0 Or CellPos.Row > Sheet.MaxRows - 1 Or _
            CellPos.Column < 0 Or CellPos.Column > Sheet.MaxColumns - 1 Then
            Throw New Pap05ArgumentException("セルのインデックスが不正です。")
        End If

        ' 対象セルの確認
        Dim objCell As Cell = Sheet.Item(CellPos.Column, CellPos.Row)
        ' 型をチェック
        Dim EditorName As String = objCell.Editor.GetType.Name
        ' Only the grid's TextEditor, NumberEditor and MaskEditor cells can carry this state,
        ' matched on the exact type name. EditorName keeps the same value for the ReadOnly step
        ' further down.
        If Not (objCell.Editor.GetType.Name = "TextEditor" Or _
            objCell.Editor.GetType.Name = "NumberEditor" Or _
            objCell.Editor.GetType.Name = "MaskEditor") Then
            Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End If

        ' Returning early on an unchanged state also skips the KeyAction call at the end. Repeated
        ' calls with the same state therefore leave the sheet untouched.
        If GetResultTextState(Sheet, CellPos) = Status Then
            Exit Sub
        End If

        ' 上書き連動属性を持っていない場合は追加
        If Not Sheet.Controller.IsResultCell(CellPos) Then
            ' 上書き連動有効化
            Sheet.Controller.SetResultCell(CellPos, True)
        End If
        ' マスタ編集テキスト
        Select Case Status

            ' The result-cell attribute that was switched on just above is switched off again. A
            ' Color assigned Nothing is the default Color value, Color.Empty, and the cell colour
            ' is reset to it.
            Case TextState.Syudo

                ' 上書き連動とマスタを無効化
                Sheet.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                Dim cellColor As Color = Nothing
                Sheet.Controller.SetCellBackColor(CellPos, cellColor)

            ' Uwagaki keeps the result-cell attribute from the step above and turns on both
            ' use-overwrite and write-only. GetResultTextState reads write-only as the IsOverWrite
            ' input, so this combination reads back as Uwagaki.
            Case TextState.Uwagaki

                ' 上書き有効化
                Sheet.Controller.SetCellUseOverWrite(CellPos, True)
                Sheet.Controller.SetCellWriteOnly(CellPos, True)

            ' Rendo keeps use-overwrite on but turns write-only off, which GetResultState reads
            ' back as Rendo.
            Case TextState.Rendo

                ' 上書き連動有効化 連動オンにすると上書きも勝手に解除される
                Sheet.Controller.SetCellUseOverWrite(CellPos, True)
                ' 上書き解除
                Sheet.Controller.SetCellWriteOnly(CellPos, False)

            ' The result-cell attribute is turned off and the editor is made ReadOnly below, so
            ' GetResultState receives (False, False, True) and reports RendoReadOnly.
            Case TextState.RendoReadOnly

                ' マスタ編集テキストリセット
                Sheet.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                Sheet.Controller.SetCellBackColor(CellPos, NotCorrectColor)

        End Select

        ' Only RendoReadOnly writes the editor's ReadOnly flag. EditorName was captured before the
        ' state change, and the type check above limits it to three names, so exactly one Case
        ' matches. The KeyAction call that follows runs for every state that got past the early
        ' return.
        If Status = TextState.RendoReadOnly Then
            Dim tx As String = EditorName
            Select Case tx
                Case "TextEditor"
                    Dim ted As Editors.TextEditor = CType(objCell.Editor, Editors.TextEditor)
                    ted.ReadOnly = True
                    objCell.Editor = ted
                Case "NumberEditor"
                    Dim ned As Editors.NumberEditor = CType(objCell.Editor, Editors.NumberEditor)
                    ned.ReadOnly = True
                    objCell.Editor = ned
                Case "MaskEditor"
                    Dim med As Editors.MaskEditor = CType(objCell.Editor, Editors.MaskEditor)
                    med.ReadOnly = True
                    objCell.Editor = med
            End Select
        End If
        'RSV2,V315,V316
        'SheetのEditFormに値を反映させない。(KeyActionメソッドでDBにselection値がDBの値で更新される)
        Sheet.KeyAction(CType(16, KeyAction))
    End Sub

    ''' <summary>
    ''' 上書き連動設定関数 (JalnorexMultiRowSheet用)
    ''' </summary>
    ''' <param name="MRowSheet">コントロール</param>
    ''' <param name="CellPos">セル位置</param>
    ''' <param name="Status">モード</param>
    ''' <remarks></remarks>
    ''' <history Version="1.3.9">
    '''     2006.01.09
    '''         通常(ReadOnly)実装時のバグ修正（RendoReadOnlyの時に、誤った設定でシートを凍結してしまう）
    ''' </history>
    Public Overloads Shared Sub SetResultTextState(ByVal MRowSheet As JalnorexMultiRowSheet, ByVal CellPos As MPosition, ByVal Status As TextState)

        ' 引数の検証
        If MRowSheet Is Nothing Then
            ' Same argument checks as the single-row overload, adapted to MultiRowSheet positions.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If
        ' MRow is checked against the number of records, Row against the row count of one record
        ' in the template, and Column against the sheet's columns. With a two-row template, Row
        ' may only be 0 or 1 whatever MRow is.
        If CellPos.MRow < 0 Or CellPos.MRow > MRowSheet.MaxMRows - 1 Or _
            CellPos.Row < 0 Or CellPos.Row > MRowSheet.Template.Cells.MaxRows - 1 Or _
            CellPos.Column < 0 Or CellPos.Column > MRowSheet.MaxColumns - 1 Then
            Throw New Pap05ArgumentException("セルのインデックスが不正です。")
        End If

        ' 対象セルの確認
        Dim objCell As MCell = MRowSheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row)
        ' 型をチェック
        Dim EditorName As String = objCell.Editor.GetType.Name
        ' Accepts the same three editor type names as the single-row overload.
        If Not (objCell.Editor.GetType.Name = "TextEditor" Or _
            objCell.Editor.GetType.Name = "NumberEditor" Or _
            objCell.Editor.GetType.Name = "MaskEditor") Then
            Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End If

        ' Same early return as the JalnorexSheet overload. The steps below match it, except
        ' that positions are MPosition values and the final KeyAction uses MKeyAction.
        If GetResultTextState(MRowSheet, CellPos) = Status Then
            Exit Sub
        End If

        ' The result-cell attribute is added when missing, so the Uwagaki and Rendo branches below
        ' start from a result cell. Syudo and RendoReadOnly switch it off again.
        If Not MRowSheet.Controller.IsResultCell(CellPos) Then
            ' マスタ編集テキストリセット
            MRowSheet.Controller.SetResultCell(CellPos, True)
        End If

        ' マスタ編集テキスト
        Select Case Status

            ' Syudo turns the attribute off and resets the cell colour to Color.Empty.
            Case TextState.Syudo

                ' 上書き連動とマスタを無効化
                MRowSheet.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                Dim cellColor As Color = Nothing
                MRowSheet.Controller.SetCellBackColor(CellPos, cellColor)

            ' With write-only on, the cell reads back as Uwagaki through GetResultTextState.
            Case TextState.Uwagaki

                ' 上書き有効化
                MRowSheet.Controller.SetCellUseOverWrite(CellPos, True)
                MRowSheet.Controller.SetCellWriteOnly(CellPos, True)

            Case TextState.Rendo

                ' 上書き連動有効化 連動オンにすると上書きも勝手に解除される
                MRowSheet.Controller.SetCellUseOverWrite(CellPos, True)
                ' 上書き解除
                MRowSheet.Controller.SetCellWriteOnly(CellPos, False)

            ' The attribute is turned off and the editor is made ReadOnly below, so the cell reads
            ' back as RendoReadOnly.
            Case TextState.RendoReadOnly

                ' マスタ編集テキストリセット
                MRowSheet.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                MRowSheet.Controller.SetCellBackColor(CellPos, NotCorrectColor)

        End Select

        ' EditorName is one of the three accepted names, so exactly one Case applies.
        If Status = TextState.RendoReadOnly Then
            Dim tx As String = EditorName
            Select Case tx
                Case "TextEditor"
                    Dim ted As Editors.TextEditor = CType(objCell.Editor, Editors.TextEditor)
                    ted.ReadOnly = True
                    objCell.Editor = ted
                Case "NumberEditor"
                    Dim ned As Editors.NumberEditor = CType(objCell.Editor, Editors.NumberEditor)
                    ned.ReadOnly = True
                    objCell.Editor = ned
                Case "MaskEditor"
                    Dim med As Editors.MaskEditor = CType(objCell.Editor, Editors.MaskEditor)
                    med.ReadOnly = True
                    objCell.Editor = med
            End Select
        End If
        'RSV2,V315,V316
        'SheetのEditFormに値を反映させない。(KeyActionメソッドでDBにselection値がDBの値で更新される)
        MRowSheet.KeyAction(CType(18, MKeyAction))
    End Sub


    ''' <summary>
    ''' 上書き連動設定関数(JalnorexSheetEx用)
    ''' </summary>
    ''' <param name="SheetEx">設定するシート</param>
    ''' <param name="CellPos">設定するセル位置</param>
    ''' <param name="Status">設定する状態</param>
    ''' <remarks>
    ''' セルオブジェクトのUseOverWrite,IsOverWrite,ReadOnlyの設定を行う
    ''' 以下の組み合わせのみ設定可
    ''' ESSAM上書き:UseOverWrite=True,IsOverWrite=True
    ''' ESSAM連動:UseOverWrite=True,IsOverWrite=False
    ''' 通常:UseOverWrite=False,IsOverWrite=False,ReadOnly=False
    ''' 通常(ReadOnly):UseOverWrite=False,IsOverWrite=False,ReadOnly=True
    ''' </remarks>
    ''' <history>
    ''' 1.3.0 2006.08.24
    '''         上書きチェック機能追加に伴い、Sheet.Locked設定時にもSheet.IsUseOverWrite=TrueならSheet.KeyActionを実行するよう変更
    ''' 1.3.9 2006.01.09
    '''         通常(ReadOnly)実装時のバグ修正（RendoReadOnlyの時に、誤った設定でシートを凍結してしまう）
    ''' </history>
    Public Overloads Shared Sub SetResultTextStateEX(ByVal SheetEx As JalnorexSheetEx, ByVal CellPos As Position, ByVal Status As TextState)

        ' 引数の検証
        If SheetEx Is Nothing Then
            ' Same validation as the JalnorexSheet overload, applied to JalnorexSheetEx.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If
        ' Zero-based, inclusive bounds on row and column, as in the JalnorexSheet overload.
        If CellPos.Row < 0 Or CellPos.Row > SheetEx.MaxRows - 1 Or _
           CellPos.Column < 0 Or CellPos.Column > SheetEx.MaxColumns - 1 Then
            Throw New Pap05ArgumentException("セルのインデックスが不正です。")
        End If

        ' 対象セルの確認
        Dim objCell As Cell = SheetEx.Item(CellPos.Column, CellPos.Row)
        ' 型をチェック
        Dim EditorName As String = objCell.Editor.GetType.Name
        ' Only TextEditor, NumberEditor and MaskEditor cells are accepted.
        If Not (objCell.Editor.GetType.Name = "TextEditor" Or _
          objCell.Editor.GetType.Name = "NumberEditor" Or _
          objCell.Editor.GetType.Name = "MaskEditor") Then
            Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End If

        ' Same sequence as SetResultTextState for JalnorexSheet, but the early return uses
        ' GetResultTextStateEX. Keep the four cell overloads in step when changing one of
        ' them.
        If GetResultTextStateEX(SheetEx, CellPos) = Status Then
            Exit Sub
        End If

        ' 上書き連動属性を持っていない場合は追加
        If Not SheetEx.Controller.IsResultCell(CellPos) Then
            ' 上書き連動有効化
            SheetEx.Controller.SetResultCell(CellPos, True)
        End If
        ' マスタ編集テキスト
        Select Case Status

            ' Each branch matches the JalnorexSheet overload, so reading the cell back with
            ' GetResultTextStateEX returns the state just set.
            Case TextState.Syudo

                ' 上書き連動とマスタを無効化
                SheetEx.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                Dim cellColor As Color = Nothing
                SheetEx.Controller.SetCellBackColor(CellPos, cellColor)

            Case TextState.Uwagaki

                ' 上書き有効化
                SheetEx.Controller.SetCellUseOverWrite(CellPos, True)
                SheetEx.Controller.SetCellWriteOnly(CellPos, True)

            Case TextState.Rendo

                ' 上書き連動オンにすると上書きも勝手に解除される
                SheetEx.Controller.SetCellUseOverWrite(CellPos, True)
                ' 上書き解除
                SheetEx.Controller.SetCellWriteOnly(CellPos, False)

            ' The result-cell attribute is turned off and the colour set here; ReadOnly is set
            ' below.
            Case TextState.RendoReadOnly

                ' マスタ編集テキストリセット
                SheetEx.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                SheetEx.Controller.SetCellBackColor(CellPos, NotCorrectColor)

        End Select

        ' One Case always matches because of the earlier type check.
        If Status = TextState.RendoReadOnly Then
            Dim tx As String = EditorName
            Select Case tx
                Case "TextEditor"
                    Dim ted As Editors.TextEditor = CType(objCell.Editor, Editors.TextEditor)
                    ted.ReadOnly = True
                    objCell.Editor = ted
                Case "NumberEditor"
                    Dim ned As Editors.NumberEditor = CType(objCell.Editor, Editors.NumberEditor)
                    ned.ReadOnly = True
                    objCell.Editor = ned
                Case "MaskEditor"
                    Dim med As Editors.MaskEditor = CType(objCell.Editor, Editors.MaskEditor)
                    med.ReadOnly = True
                    objCell.Editor = med
            End Select
        End If
        'RSV2,V315,V316
        'SheetのEditFormに値を反映させない。(KeyActionメソッドでDBにselection値がDBの値で更新される)
        SheetEx.KeyAction(CType(16, KeyAction))
    End Sub

    ''' <summary>
    ''' 上書き連動設定関数 (JalnorexMultiRowSheetEx用)
    ''' </summary>
    ''' <param name="MRowSheetEx">コントロール</param>
    ''' <param name="CellPos">セル位置</param>
    ''' <param name="Status">モード</param>
    ''' <remarks></remarks>
    ''' <history Version="1.3.9">
    '''     2006.01.09
    '''         通常(ReadOnly)実装時のバグ修正（RendoReadOnlyの時に、誤った設定でシートを凍結してしまう）
    ''' </history>
    Public Overloads Shared Sub SetResultTextStateEX(ByVal MRowSheetEx As JalnorexMultiRowSheetEx, ByVal CellPos As MPosition, ByVal Status As TextState)

        ' 引数の検証
        If MRowSheetEx Is Nothing Then
            ' Same validation as the JalnorexMultiRowSheet overload, applied to
            ' JalnorexMultiRowSheetEx.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If
        ' MRow is checked against MaxMRows, Row against the template row count, and Column against
        ' MaxColumns, all zero-based.
        If CellPos.MRow < 0 Or CellPos.MRow > MRowSheetEx.MaxMRows - 1 Or _
            CellPos.Row < 0 Or CellPos.Row > MRowSheetEx.Template.Cells.MaxRows - 1 Or _
            CellPos.Column < 0 Or CellPos.Column > MRowSheetEx.MaxColumns - 1 Then
            Throw New Pap05ArgumentException("セルのインデックスが不正です。")
        End If

        ' 対象セルの確認
        Dim objCell As MCell = MRowSheetEx.Item(CellPos.MRow, CellPos.Column, CellPos.Row)
        ' 型をチェック
        Dim EditorName As String = objCell.Editor.GetType.Name
        ' Only the three accepted editor types pass.
        If Not (objCell.Editor.GetType.Name = "TextEditor" Or _
            objCell.Editor.GetType.Name = "NumberEditor" Or _
            objCell.Editor.GetType.Name = "MaskEditor") Then
            Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End If

        ' Same sequence as the JalnorexMultiRowSheet overload, but the early return uses
        ' GetResultTextStateEX.
        If GetResultTextStateEX(MRowSheetEx, CellPos) = Status Then
            Exit Sub
        End If

        ' The attribute is added first, so the Uwagaki and Rendo branches start from a result
        ' cell.
        If Not MRowSheetEx.Controller.IsResultCell(CellPos) Then
            ' マスタ編集テキストリセット
            MRowSheetEx.Controller.SetResultCell(CellPos, True)
        End If

        ' マスタ編集テキスト
        Select Case Status

            ' Branch outcomes match the JalnorexMultiRowSheet overload.
            Case TextState.Syudo

                ' 上書き連動とマスタを無効化
                MRowSheetEx.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                Dim cellColor As Color = Nothing
                MRowSheetEx.Controller.SetCellBackColor(CellPos, cellColor)

            Case TextState.Uwagaki

                ' 上書き有効化
                MRowSheetEx.Controller.SetCellUseOverWrite(CellPos, True)
                MRowSheetEx.Controller.SetCellWriteOnly(CellPos, True)

            Case TextState.Rendo

                ' 上書き連動有効化 連動オンにすると上書きも勝手に解除される
                MRowSheetEx.Controller.SetCellUseOverWrite(CellPos, True)
                ' 上書き解除
                MRowSheetEx.Controller.SetCellWriteOnly(CellPos, False)

            Case TextState.RendoReadOnly

                ' マスタ編集テキストリセット
                MRowSheetEx.Controller.SetResultCell(CellPos, False)
                ' 背景色変更
                MRowSheetEx.Controller.SetCellBackColor(CellPos, NotCorrectColor)

        End Select

        ' EditorName is one of the three accepted names here, so one Case applies.
        If Status = TextState.RendoReadOnly Then
            Dim tx As String = EditorName
            Select Case tx
                Case "TextEditor"
                    Dim ted As Editors.TextEditor = CType(objCell.Editor, Editors.TextEditor)
                    ted.ReadOnly = True
                    objCell.Editor = ted
                Case "NumberEditor"
                    Dim ned As Editors.NumberEditor = CType(objCell.Editor, Editors.NumberEditor)
                    ned.ReadOnly = True
                    objCell.Editor = ned
                Case "MaskEditor"
                    Dim med As Editors.MaskEditor = CType(objCell.Editor, Editors.MaskEditor)
                    med.ReadOnly = True
                    objCell.Editor = med
            End Select
        End If
        'RSV2,V315,V316
        'SheetのEditFormに値を反映させない。(KeyActionメソッドでDBにselection値がDBの値で更新される)
        MRowSheetEx.KeyAction(CType(18, MKeyAction))
    End Sub

    ''' <summary>
    ''' 上書き連動状態取得(JalnorexResultTextEditor用)
    ''' </summary>
    ''' <param name="ResultEditor">設定するコントロール</param>
    ''' <remarks>
    ''' IsOverWrite,UseOverWrite,ReadOnlyから連動状態を取得する
    ''' Editorによっては値の取得方法の特殊なものに対応が必要
    ''' </remarks>
    Public Overloads Shared Function GetResultTextState(ByVal ResultEditor As Control) As TextState

        ' 引数の検証
        If ResultEditor Is Nothing Then
            ' Throws on a Nothing control before GetType is reached.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If

        ' Dispatch on the exact type name matches SetResultTextState(Control), so any control that
        ' can be set can also be read back.
        Dim EditorName As String = ResultEditor.GetType.Name

        ' SetResultTextStateに渡されたコントロールのタイプ別に処理を設定
        If EditorName = "JalnorexResultTextEditor" Then

            ' 上書き連動設定テキスト
            Dim txt As JalnorexResultTextEditor = CType(ResultEditor, JalnorexResultTextEditor)

            ' 取得したプロパティより判定 
            Return GetResultState(txt.IsOverWrite, txt.UseOverWrite, txt.ReadOnly)

        ElseIf EditorName = "JalnorexTelEditor" Then
            ' Only txtTel1 is read. SetResultTextState and SetEnable always give the three parts
            ' the same state.
            Dim tel As JalnorexTelEditor = CType(ResultEditor, JalnorexTelEditor)
            Return GetResultTextState(tel.txtTel1)
        ElseIf EditorName = "JalnorexResultTextEditorForUserControl" Then
            ' 上書き連動設定テキスト
            Dim txt As JalnorexResultTextEditorForUserControl = CType(ResultEditor, JalnorexResultTextEditorForUserControl)

            ' 取得したプロパティより判定 
            Return GetResultState(txt.IsOverWrite, txt.UseOverWrite, txt.ReadOnly)

        ElseIf EditorName = "JalnorexResultNumericEditor" Then

            ' 上書き連動設定テキスト
            Dim Master As JalnorexResultNumericEditor = CType(ResultEditor, JalnorexResultNumericEditor)

            ' 取得したプロパティより判定 
            Return GetResultState(Master.IsOverWrite, Master.UseOverWrite, Master.ReadOnly)

        ElseIf EditorName = "JalnorexResultMultiLineTextBox" Then
            ' 上書き連動設定テキスト
            Dim txt As JalnorexResultMultiLineTextBox = CType(ResultEditor, JalnorexResultMultiLineTextBox)

            ' 取得したプロパティより判定 
            Return GetResultState(txt.IsOverWrite, txt.UseOverWrite, txt.ReadOnly)


        ElseIf EditorName = "JalnorexResultMaskedEdit" Then

            ' Every supported control exposes the same three properties, and GetResultState turns
            ' them into one TextState.
            Dim ctrl As JalnorexResultMaskedEdit = CType(ResultEditor, JalnorexResultMaskedEdit)

            Return GetResultState(ctrl.IsOverWrite, ctrl.UseOverWrite, ctrl.ReadOnly)

        Else
            ' Unsupported types are rejected with the same message as the setter uses.
            Throw New Pap05ArgumentException("上書き連動コントロールでないコントロールが指定されました。")
        End If
    End Function

    ''' <summary>
    ''' 上書き連動状態取得(JalnorexSheet用)
    ''' </summary>
    ''' <param name="Sheet">設定するシート</param>
    ''' <param name="CellPos">設定するセル位置</param>
    Public Overloads Shared Function GetResultTextState(ByVal Sheet As JalnorexSheet, ByVal CellPos As Position) As TextState

        ' 引数の検証
        If Sheet Is Nothing Then
            ' Only the sheet is checked here; unlike the setter, this method does not bounds-check
            ' the position.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If

        ' 対象セルの確認
        Select Case CType(Sheet.Item(CellPos.Column, CellPos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.GridEditor).GetType.Name
            ' The editor's runtime type name decides the cast. The three branches differ only in
            ' the editor type read for ReadOnly.
            Case "TextEditor"
                Dim ResultEditor As Editors.TextEditor = CType(Sheet.Item(CellPos.Column, CellPos.Row).Editor, Editors.TextEditor)

                With Sheet.Controller
                    ' The controller's write-only flag is passed as IsOverWrite and its
                    ' result-cell flag as UseOverWrite. This mirrors how SetResultTextState stores
                    ' Uwagaki and Rendo in cells.
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "NumberEditor"
                Dim ResultEditor As Editors.NumberEditor = CType(Sheet.Item(CellPos.Column, CellPos.Row).Editor, Editors.NumberEditor)

                With Sheet.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "MaskEditor"
                Dim ResultEditor As Editors.MaskEditor = CType(Sheet.Item(CellPos.Column, CellPos.Row).Editor, Editors.MaskEditor)

                With Sheet.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            ' Cells with any other editor cannot hold this state and are rejected.
            Case Else
                Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End Select

    End Function

    ''' <summary>
    ''' 上書き連動状態取得(JalnorexMultiRowSheet用)
    ''' </summary>
    ''' <param name="MRowSheet">コントロール</param>
    ''' <param name="CellPos">セル位置</param>
    Public Overloads Shared Function GetResultTextState(ByVal MRowSheet As JalnorexMultiRowSheet, ByVal CellPos As MPosition) As TextState

        ' 引数の検証
        If MRowSheet Is Nothing Then
            ' Only the sheet is checked; the MPosition is used as given.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If

        ' 対象セルの確認
        Select Case CType(MRowSheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.GridEditor).GetType.Name
            ' Same dispatch and flag mapping as the JalnorexSheet overload, using the three-index
            ' MultiRowSheet item.
            Case "TextEditor"
                Dim ResultEditor As Editors.TextEditor = CType(MRowSheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, Editors.TextEditor)

                With MRowSheet.Controller
                    ' Write-only feeds IsOverWrite, result-cell feeds UseOverWrite, and the
                    ' editor's ReadOnly feeds IsReadOnly.
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "NumberEditor"
                Dim ResultEditor As Editors.NumberEditor = CType(MRowSheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, Editors.NumberEditor)

                With MRowSheet.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "MaskEditor"
                Dim ResultEditor As Editors.MaskEditor = CType(MRowSheet.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, Editors.MaskEditor)

                With MRowSheet.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case Else
                Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End Select

    End Function

    ''' <summary>
    ''' 上書き連動状態取得(JalnorexSheetEx用)
    ''' </summary>
    ''' <param name="SheetEx">設定するシート</param>
    ''' <param name="CellPos">設定するセル位置</param>
    Public Overloads Shared Function GetResultTextStateEX(ByVal SheetEx As JalnorexSheetEx, ByVal CellPos As Position) As TextState

        ' 引数の検証
        If SheetEx Is Nothing Then
            ' The Ex sheet is checked for Nothing; the position is not range-checked.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If

        ' Same mapping as GetResultTextState for JalnorexSheet. SetResultTextStateEX relies on
        ' this method for its early return.
        Select Case CType(SheetEx.Item(CellPos.Column, CellPos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.GridEditor).GetType.Name
            Case "TextEditor"
                Dim ResultEditor As Editors.TextEditor = CType(SheetEx.Item(CellPos.Column, CellPos.Row).Editor, Editors.TextEditor)

                With SheetEx.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "NumberEditor"
                Dim ResultEditor As Editors.NumberEditor = CType(SheetEx.Item(CellPos.Column, CellPos.Row).Editor, Editors.NumberEditor)

                With SheetEx.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "MaskEditor"
                Dim ResultEditor As Editors.MaskEditor = CType(SheetEx.Item(CellPos.Column, CellPos.Row).Editor, Editors.MaskEditor)

                With SheetEx.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case Else
                Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End Select

    End Function

    ''' <summary>
    ''' 上書き連動状態取得(JalnorexMultiRowSheetEx用)
    ''' </summary>
    ''' <param name="MRowSheetEx">コントロール</param>
    ''' <param name="CellPos">セル位置</param>
    Public Overloads Shared Function GetResultTextStateEX(ByVal MRowSheetEx As JalnorexMultiRowSheetEx, ByVal CellPos As MPosition) As TextState

        ' 引数の検証
        If MRowSheetEx Is Nothing Then
            ' Only the sheet reference is checked here.
            Throw New Pap05ArgumentException("コントロールが指定されていません。")
        End If

        ' Same mapping as the JalnorexMultiRowSheet reader. SetResultTextStateEX uses it for its
        ' early return.
        Select Case CType(MRowSheetEx.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, GrapeCity.Win.ElTabelle.Editors.GridEditor).GetType.Name
            Case "TextEditor"
                Dim ResultEditor As Editors.TextEditor = CType(MRowSheetEx.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, Editors.TextEditor)

                With MRowSheetEx.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "NumberEditor"
                Dim ResultEditor As Editors.NumberEditor = CType(MRowSheetEx.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, Editors.NumberEditor)

                With MRowSheetEx.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case "MaskEditor"
                Dim ResultEditor As Editors.MaskEditor = CType(MRowSheetEx.Item(CellPos.MRow, CellPos.Column, CellPos.Row).Editor, Editors.MaskEditor)

                With MRowSheetEx.Controller
                    Return GetResultState(.IsCellWriteOnly(CellPos), .IsResultCell(CellPos), ResultEditor.ReadOnly)
                End With

            Case Else
                Throw New Pap05ArgumentException("上書き連動に設定できないセルが指定されました。")
        End Select

    End Function

    ''' <summary>
    ''' 上書き連動状態名の取得
    ''' </summary>
    ''' <param name="IsOverWrite">IsOverWrite</param>
    ''' <param name="UseOverWrite">UseOverWrite</param>
    ''' <param name="IsReadOnly">IsReadOnly</param>
    Private Overloads Shared Function GetResultState(ByVal IsOverWrite As Boolean, ByVal UseOverWrite As Boolean, ByVal IsReadOnly As Boolean) As TextState

        ' 上書き許可の連動・通常
        If UseOverWrite Then
            ' UseOverWrite decides first, and IsReadOnly is ignored when it is True. With
            ' arguments in the order IsOverWrite, UseOverWrite, IsReadOnly: (True, True, any)
            ' gives Uwagaki and (False, True, any) gives Rendo.
            If IsOverWrite Then
                Return TextState.Uwagaki
            Else
                Return TextState.Rendo
            End If
        Else
            ' 上書き許可なしの通常・通常(ReadOnly)
            If IsReadOnly Then
                ' Without UseOverWrite, IsOverWrite is ignored. So (True, False, False) reads as
                ' Syudo, and (any, False, True) reads as RendoReadOnly.
                Return TextState.RendoReadOnly
            Else
                Return TextState.Syudo
            End If
        End If

    End Function


    ''' <summary>
    ''' 測定入力と科目の基金欄に設定する背景色
    ''' </summary>
    ''' <remarks></remarks>
    Shared NotCorrectColor As Color = Color.FromArgb(220, 210, 255)
#End Region

#Region "コントロール操作系 "

#Region "Control用"
    ''' <summary>
    ''' コントロールをEnableに設定する
    ''' </summary>
    ''' <param name="Control">入力コントロール</param>
    ''' <param name="IsEnable">有効かどうか</param>
    ''' <history>
    ''' 1.3.0.1 2006.09.06 無効時の動作にコントロールのForeColorをグレーにする処理を追加
    ''' </history>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetEnable(ByVal Control As Control, ByVal IsEnable As Boolean, Optional ByVal ResultState As TextState = TextState.Syudo)
        ' Dispatch uses the exact runtime type name. Control must not be Nothing, because GetType
        ' is called on it first.
        Dim EditorName As String = Control.GetType.Name
        ' Every part of a JalnorexTelEditor, the two labels included, goes back through this
        ' method. Each part must therefore be one of the types handled below, or the call
        ' throws.
        If EditorName = "JalnorexTelEditor" Then
            Dim tel As JalnorexTelEditor = CType(Control, JalnorexTelEditor)
            ' The composite control's own TabStop is switched, as well as those of its parts.
            Control.TabStop = IsEnable
            SetEnable(tel.lblTelKigo1, IsEnable, ResultState)
            SetEnable(tel.lblTelKigo2, IsEnable, ResultState)
            SetEnable(tel.txtTel1, IsEnable, ResultState)
            SetEnable(tel.txtTel2, IsEnable, ResultState)
            SetEnable(tel.txtTel3, IsEnable, ResultState)
            Exit Sub
        End If

        ' For result-aware editors, enabling restores the colours and then re-applies ResultState
        ' through SetResultTextState. Disabling greys the control and makes it ReadOnly regardless
        ' of ResultState.
        If EditorName = "JalnorexResultTextEditor" OrElse _
            EditorName = "JalnorexResultTextEditorForUserControl" OrElse _
            EditorName = "JalnorexResultNumericEditor" OrElse _
            EditorName = "JalnorexResultMultiLineTextBox" OrElse _
            EditorName = "JalnorexResultMaskedEdit" Then

            ' TabStop follows IsEnable even for RendoReadOnly, unlike the plain editors below.
            Control.TabStop = IsEnable

            ' White and black are painted before the state is applied. SetResultTextState then
            ' only needs to paint the RendoReadOnly colour, and every other state ends white.
            If IsEnable Then
                Control.BackColor = Color.White
                Control.ForeColor = Color.Black
            End If

            Select Case EditorName

                Case "JalnorexResultTextEditor"
                    Dim ResultEditor As JalnorexResultTextEditor = CType(Control, JalnorexResultTextEditor)

                    ' ReadOnly is cleared on enable before the state is re-applied. This is how a
                    ' control left ReadOnly by an earlier RendoReadOnly becomes editable again,
                    ' since SetResultTextState only ever sets ReadOnly to True.
                    ResultEditor.ReadOnly = Not IsEnable

                    If IsEnable Then
                        ' The control goes back through SetResultTextState because that method
                        ' sets the two flags in their required order and paints the RendoReadOnly
                        ' colour.
                        SetResultTextState(Control, ResultState)
                    Else
                        ' The disabled look uses the system control and gray-text colours, and the
                        ' state flags are left as they were. Re-enabling with the same ResultState
                        ' restores the earlier look.
                        ResultEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        ResultEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexResultTextEditorForUserControl"
                    Dim ResultEditor As JalnorexResultTextEditorForUserControl = CType(Control, JalnorexResultTextEditorForUserControl)

                    ResultEditor.ReadOnly = Not IsEnable

                    If IsEnable Then
                        SetResultTextState(Control, ResultState)
                    Else
                        ResultEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        ResultEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexResultNumericEditor"
                    Dim ResultEditor As JalnorexResultNumericEditor = CType(Control, JalnorexResultNumericEditor)

                    ResultEditor.ReadOnly = Not IsEnable

                    If IsEnable Then
                        SetResultTextState(Control, ResultState)
                    Else
                        ResultEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        ResultEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexResultMultiLineTextBox"
                    Dim ResultEditor As JalnorexResultMultiLineTextBox = CType(Control, JalnorexResultMultiLineTextBox)

                    ResultEditor.ReadOnly = Not IsEnable

                    If IsEnable Then
                        SetResultTextState(Control, ResultState)
                    Else
                        ResultEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        ResultEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexResultMaskedEdit"
                    Dim ResultEditor As JalnorexResultMaskedEdit = CType(Control, JalnorexResultMaskedEdit)

                    ResultEditor.ReadOnly = Not IsEnable

                    If IsEnable Then
                        SetResultTextState(Control, ResultState)
                    Else
                        ResultEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        ResultEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

            End Select
        ElseIf EditorName = "JalnorexTextEditor" OrElse _
                EditorName = "JalnorexNumericEditor" OrElse _
                EditorName = "JalnorexMultiLineTextBox" OrElse _
                EditorName = "JalnorexMaskedEdit" Then

            ' Plain editors treat RendoReadOnly as enabled but not editable: they leave the tab
            ' order and become ReadOnly. And evaluates both sides, which are plain Booleans here.
            Control.TabStop = IsEnable And (ResultState <> TextState.RendoReadOnly)

            Select Case EditorName

                Case "JalnorexTextEditor"
                    Dim textEditor As JalnorexTextEditor = CType(Control, JalnorexTextEditor)

                    If IsEnable Then
                        ' Plain editors have no Uwagaki or Rendo behaviour; every ResultState
                        ' other than RendoReadOnly is handled exactly like Syudo.
                        If ResultState = TextState.RendoReadOnly Then
                            textEditor.ReadOnly = True
                            ' Same RGB value as the shared NotCorrectColor field, written out as a
                            ' literal.
                            Control.BackColor = Color.FromArgb(220, 210, 255)
                        Else
                            textEditor.ReadOnly = False
                            Control.BackColor = Color.White
                        End If
                        Control.ForeColor = Color.Black
                    Else
                        ' Disabled plain editors are made ReadOnly and greyed, whatever
                        ' ResultState says.
                        textEditor.ReadOnly = True
                        textEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        textEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexNumericEditor"
                    Dim numericEditor As JalnorexNumericEditor = CType(Control, JalnorexNumericEditor)
                    numericEditor.ReadOnly = Not IsEnable

                    If IsEnable Then
                        If ResultState = TextState.RendoReadOnly Then
                            numericEditor.ReadOnly = True
                            Control.BackColor = Color.FromArgb(220, 210, 255)
                        Else
                            numericEditor.ReadOnly = False
                            Control.BackColor = Color.White
                        End If
                        Control.ForeColor = Color.Black
                    Else
                        numericEditor.ReadOnly = True
                        numericEditor.BackColor = Color.FromKnownColor(KnownColor.Control)
                        numericEditor.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexMultiLineTextBox"
                    Dim multiLineBox As JalnorexMultiLineTextBox = CType(Control, JalnorexMultiLineTextBox)
                    If IsEnable Then
                        If ResultState = TextState.RendoReadOnly Then
                            multiLineBox.ReadOnly = True
                            Control.BackColor = Color.FromArgb(220, 210, 255)
                        Else
                            multiLineBox.ReadOnly = False
                            Control.BackColor = Color.White
                        End If
                        Control.ForeColor = Color.Black
                    Else
                        multiLineBox.ReadOnly = True
                        multiLineBox.BackColor = Color.FromKnownColor(KnownColor.Control)
                        multiLineBox.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

                Case "JalnorexMaskedEdit"
                    Dim maskedEdit As JalnorexMaskedEdit = CType(Control, JalnorexMaskedEdit)
                    If IsEnable Then
                        If ResultState = TextState.RendoReadOnly Then
                            maskedEdit.ReadOnly = True
                            Control.BackColor = Color.FromArgb(220, 210, 255)
                        Else
                            maskedEdit.ReadOnly = False
                            Control.BackColor = Color.White
                        End If
                        Control.ForeColor = Color.Black
                    Else
                        maskedEdit.ReadOnly = True
                        maskedEdit.BackColor = Color.FromKnownColor(KnownColor.Control)
                        maskedEdit.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
                    End If

            End Select
        ElseIf EditorName = "JalnorexComboEditor" Then
            ' Combo editors ignore ResultState. Only the drop-down part, the spin part and TabStop
            ' follow IsEnable; the control's own Enabled property is left as it is.
            Dim combo As JalnorexComboEditor = CType(Control, JalnorexComboEditor)
            combo.DropDown.Enabled = IsEnable
            combo.TabStop = IsEnable
            combo.Spin.Enabled = IsEnable
            If IsEnable Then
                combo.BackColor = Color.White
                combo.ForeColor = Color.Black
            Else
                combo.BackColor = Color.FromKnownColor(KnownColor.Control)
                combo.ForeColor = Color.FromKnownColor(KnownColor.GrayText)
            End If
        ElseIf EditorName = "JalnorexLabel" OrElse _
                EditorName = "JalnorexLabelForUserControl" Then
            ' Labels only change their text colour; ResultState is ignored.
            If IsEnable Then
                Control.ForeColor = Color.Black
            Else
                Control.ForeColor = Color.Gray
            End If
        ElseIf EditorName = "JalnorexLine" Then
            Dim line As JalnorexLine = CType(Control, JalnorexLine)
            ' Only lines whose name starts with "lin", matched case-sensitively, are
            ' recoloured. Other JalnorexLine controls pass through with no change and no
            ' error.
            If line.Name.StartsWith("lin") Then
                If IsEnable Then
                    line.LineColor = Color.Black
                Else
                    line.LineColor = Color.Gray
                End If
            End If
        Else
            ' Any other control type throws, so callers should pass only the supported editor,
            ' label and line types.
            Throw New Pap05ArgumentException("指定されたコントロールは無効に出来ません。")
        End If
    End Sub
#End Region

#End Region

#Region "システム情報系 "
    ''' <summary>
    ''' 指定されたサブシステムのバージョン履歴を取得する関数
    ''' </summary>
    ''' <param name="UserContext">ユーザ情報</param>
    ''' <param name="SubSystemID">バージョン履歴が必要なサブシステムのID</param>
    ''' <returns>バージョンデータコレクション</returns>
    ''' <remarks>
    ''' </remarks>
    ''' <history>
    ''' 1.07.04 2006.01.10 新しいサブシステムを追加した際にその開発日付が表示できるよう対応
    ''' </history>
    Public Shared Function GetSubSystemVersionHistory(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal SubSystemID As String) As Pap05.Framework.Data.VersionControlDataCollection

        ' 上記で指定されたサブシステムのバージョン履歴を取得する
        Dim objLogic As New Pap05.Framework.UI.ServiceGateway.FwkVersionControlLogicGW
        ' Passes straight through to FwkVersionControlLogicGW and returns the collection the
        ' gateway gives back.
        Return objLogic.GetSubSystemVersionHistory(UserContext, SubSystemID)

    End Function
#End Region

#Region "InputBox系 "
    ''' <summary>
    ''' InputBoxを表示する関数
    ''' </summary>
    ''' <param name="Prompt">メッセージの内容</param>
    ''' <param name="Title">タイトル</param>
    ''' <param name="DefaultResponse">デフォルトの表示内容</param>
    ''' <param name="MaxRow">複数行入力の場合の最大行数</param>
    ''' <returns>InputBoxダイアログの結果 入力した内容</returns>
    ''' <remarks>
    ''' </remarks>
    Public Shared Function ShowInputBox(ByVal Prompt As String, _
                Optional ByVal Title As String = "", Optional ByVal DefaultResponse As String = "", Optional ByVal MaxRow As Integer = 4) As InputBoxDataHolder
        ' MaxRow is handed to frmFwkInputBox, with a default of 4.
        Dim objInputBox As New frmFwkInputBox(Prompt, Title, DefaultResponse, MaxRow)
        Dim setData As New InputBoxDataHolder
        ' Both the dialog result and the entered text are kept, so the caller can tell Cancel from
        ' an empty OK. InputText is read after the dialog has closed.
        setData.ResultData = objInputBox.ShowDialog()
        setData.InputText = objInputBox.InputText
        Return setData
    End Function
#End Region

#Region "音 "
    ''' <summary>
    ''' システムイベントのサウンドを鳴らす
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub JalnorexBeep()
        ' The sound is on unless the setting reads exactly "0"; a missing setting and any other
        ' value both let it play.
        Try
            '設定がなくても実行可能に
            Dim _IsRing As Boolean
            ' Object.Equals does not throw when GetSettingString returns Nothing; Nothing then
            ' counts as "not 0", and the sound plays.
            If Object.Equals(RegUtil.GetSettingString("IsBeep", "SystemInfo"), "0") Then
                _IsRing = False
            Else
                _IsRing = True
            End If

            If _IsRing Then
                ' .Default with SND_ALIAS plays the sound the system assigns to its default-beep
                ' alias. SND_ASYNC returns at once instead of waiting for the sound to end, and
                ' SND_NODEFAULT keeps silence when the alias has no sound.
                PlaySound(".Default", IntPtr.Zero, PlaySoundFlags.SND_ASYNC Or PlaySoundFlags.SND_NODEFAULT Or PlaySoundFlags.SND_ALIAS)
            End If
        Catch ex As Exception
            ' A failure while reading the setting still plays the sound, so a settings error never
            ' suppresses the beep.
            PlaySound(".Default", IntPtr.Zero, PlaySoundFlags.SND_ASYNC Or PlaySoundFlags.SND_NODEFAULT Or PlaySoundFlags.SND_ALIAS)
        End Try
    End Sub

#End Region

#Region "実行"

    ''' <summary>
    ''' 指定された実行形式を管理者権限で実行する
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns>0:正常終了       9:管理者権限がない場合取得できなかった</returns>
    ''' <remarks></remarks>
    ''' <history>
    ''' 2.7.0.0 2012.12.17
    ''' <para>ePAP Win7_64bit対応</para>
    ''' </history>
    Public Shared Function AdminExcec(path As String) As Integer
        ' Starts path elevated. UseShellExecute is required for the runas verb to take effect, and
        ' the shell then asks the user for administrator consent.
        Dim psi As New ProcessStartInfo()
        psi.FileName = path
        psi.UseShellExecute = True
        psi.Verb = "runas"

        Try
            ' Returns as soon as the process has started; the method neither waits for it to
            ' finish nor looks at its exit code.
            Dim p As Process = System.Diagnostics.Process.Start(psi)
            If p IsNot Nothing Then
                ' Disposing the Process object releases only this handle, and the started program
                ' keeps running. Process.Start can return Nothing when no new process is created,
                ' hence the check.
                p.Dispose()
            End If
            ' 0 means the start succeeded. Any exception, for example the user declining the
            ' consent prompt or a file that does not exist, becomes 9.
            Return 0
        Catch ex As Exception
            '管理者権限がない場合取得できなかった
            Return 9
        End Try

    End Function

#End Region

#Region "画面遷移系 "

#Region "小門崎処理込み"
    ''' <summary>
    ''' 小門崎処理込みの画面遷移
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function OtherFormOpenByKomonsaki(ByVal SubSystemID As String, ByVal NextFormID As String, ByVal Form As FormBase, Optional ByVal DataHolder As Pap05.Framework.UI.DataHolder = Nothing) As Boolean

        ' 遷移前のUserContextを退避
        Dim BeforeUserContext As UserContextData = FormController.Instance.Copy2NewUserContext(Form.UserContext)

        ' 新しいUserContextに有効な小問を追加する
        Dim objKomonsakiUtilLogicGW As New Pap05.Framework.UI.ServiceGateway.FwkKomonsakiUtilLogicGW
        ' The form's UserContext is set aside through Copy2NewUserContext and replaced by the one
        ' FwkKomonsakiUtilLogicGW builds for SubSystemID from the current Komonsaki.NaibuID. That
        ' context is used to open NextFormID, then the saved one is put back. The opened screen
        ' sees the subsystem context, and this form has its own again once the call returns.
        Form.UserContext = objKomonsakiUtilLogicGW.GetSubSystemUserContext(Form.UserContext, Form.UserContext.Komonsaki.NaibuID, SubSystemID)

        ' 画面を開く
        Dim Result As Boolean = FormController.Instance.Open(NextFormID, Form, DataHolder)

        ' Formを開きなおす前のUserContextに戻す
        Form.UserContext = BeforeUserContext

        ' Open結果をreturn
        Return Result

    End Function
#End Region

#Region "共通(小門崎処理除く）"
    ''' <summary>
    ''' 小門崎処理なしの画面遷移
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function OtherFormOpenByCommon(ByVal SubSystemID As String, ByVal NextFormID As String, ByVal Form As FormBase, Optional ByVal DataHolder As Pap05.Framework.UI.DataHolder = Nothing) As Boolean

        ' The value returned by Copy2NewUserContext is taken before any field is changed and is
        ' assigned back after Open returns.
        Dim Copy As UserContextData = FormController.Instance.Copy2NewUserContext(Form.UserContext)

        ' 新しい共通UserContextの設定(既存処理を元にしている為、全てを設定しないとログインしたユーザのプロパティが入ってしまうため)
        Form.UserContext.IsKanendo = False
        ' The fields are written on the form's current UserContext object itself; SubSystemID is
        ' the only value taken from the arguments.
        Form.UserContext.IsEtax = False
        Form.UserContext.SubSystemID = SubSystemID
        Form.UserContext.SubSystemVersion = 0
        ' "C2" and the zero or empty values below are written as fixed values for every common
        ' transition.
        Form.UserContext.Komonsaki.BusinessKbn = "C2"
        Form.UserContext.Komonsaki.FromBasicJigyoNendo = Nothing
        Form.UserContext.Komonsaki.FromJigyoNendo = Nothing
        Form.UserContext.Komonsaki.GroupNumber = 0
        Form.UserContext.Komonsaki.IsKomonsakiChange = False
        Form.UserContext.Komonsaki.KomonsakiID = ""
        Form.UserContext.Komonsaki.Kubun = 0
        Form.UserContext.Komonsaki.MultiSelect = False
        Form.UserContext.Komonsaki.NaibuID = 0
        Form.UserContext.Komonsaki.Name = ""
        Form.UserContext.Komonsaki.ToBasicJigyoNendo = Nothing
        Form.UserContext.Komonsaki.ToJigyoNendo = Nothing
        Form.UserContext.Komonsaki.ShimebiMonth = 0
        Form.UserContext.Komonsaki.ShimebiDay = 0

        ' 画面を開く
        Dim Result As Boolean = FormController.Instance.Open(NextFormID, Form, DataHolder)

        ' Formを開きなおす前のUserContextに戻す
        Form.UserContext = Copy

        ' Open結果をreturn
        Return Result
    End Function
#End Region

#End Region

#Region "ダイアログ遷移系 "
#Region "小門崎処理込み"
    ''' <summary>
    ''' 小門崎処理込みのダイアログ遷移
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function OtherFormShowDialogByKomonsaki(ByVal AssemblyName As String, ByVal SubSystemID As String, ByVal NextFormID As String, ByVal Form As FormBase, Optional ByVal DataHolder As Pap05.Framework.UI.DataHolder = Nothing, Optional ByVal Params() As Object = Nothing) As FormBase
        ' 遷移前のUserContextを退避
        Dim BeforeUserContext As UserContextData = FormController.Instance.Copy2NewUserContext(Form.UserContext)

        ' 新しいUserContextに有効な小問を追加する
        Dim objKomonsakiUtilLogicGW As New Pap05.Framework.UI.ServiceGateway.FwkKomonsakiUtilLogicGW
        ' Same swap-open-restore pattern as OtherFormOpenByKomonsaki, except that the form is
        ' created from AssemblyName and shown modally through OtherFormShowDialog.
        Form.UserContext = objKomonsakiUtilLogicGW.GetSubSystemUserContext(Form.UserContext, Form.UserContext.Komonsaki.NaibuID, SubSystemID)

        ' 画面を開く
        Dim Result As FormBase = OtherFormShowDialog(AssemblyName, SubSystemID, NextFormID, Form, DataHolder, Params)

        ' Formを開きなおす前のUserContextに戻す
        Form.UserContext = BeforeUserContext
        ' The returned form has already been closed, but the caller can still read its properties.
        Return Result
    End Function
#End Region

#Region "小門崎処理込み(小門崎処理無し)"
    ''' <summary>
    ''' 小門崎処理無しのダイアログ遷移
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function OtherFormShowDialogByCommon(ByVal AssemblyName As String, ByVal SubSystemID As String, ByVal NextFormID As String, ByVal Form As FormBase, _
                                                       Optional ByVal DataHolder As Pap05.Framework.UI.DataHolder = Nothing, Optional ByVal Params() As Object = Nothing) As FormBase

        ' 遷移前のUserContextを退避
        Dim copy As UserContextData = FormController.Instance.Copy2NewUserContext(Form.UserContext)

        ' 新しい共通UserContextの設定(既存処理を元にしている為、全てを設定しないとログインしたユーザのプロパティが入ってしまうため)
        Form.UserContext.IsKanendo = False
        ' The fields are cleared exactly as in OtherFormOpenByCommon; keep the two lists
        ' identical.
        Form.UserContext.IsEtax = False
        Form.UserContext.SubSystemID = SubSystemID
        Form.UserContext.SubSystemVersion = 0
        Form.UserContext.Komonsaki.BusinessKbn = "C2"
        Form.UserContext.Komonsaki.FromBasicJigyoNendo = Nothing
        Form.UserContext.Komonsaki.FromJigyoNendo = Nothing
        Form.UserContext.Komonsaki.GroupNumber = 0
        Form.UserContext.Komonsaki.IsKomonsakiChange = False
        Form.UserContext.Komonsaki.KomonsakiID = ""
        Form.UserContext.Komonsaki.Kubun = 0
        Form.UserContext.Komonsaki.MultiSelect = False
        Form.UserContext.Komonsaki.NaibuID = 0
        Form.UserContext.Komonsaki.Name = ""
        Form.UserContext.Komonsaki.ToBasicJigyoNendo = Nothing
        Form.UserContext.Komonsaki.ToJigyoNendo = Nothing
        Form.UserContext.Komonsaki.ShimebiMonth = 0
        Form.UserContext.Komonsaki.ShimebiDay = 0

        ' 画面を開く
        Dim Result As FormBase = OtherFormShowDialog(AssemblyName, SubSystemID, NextFormID, Form, DataHolder, Params)

        ' Formを開きなおす前のUserContextに戻す
        Form.UserContext = copy
        ' The saved context is back in place before the dialog form is returned.
        Return Result
    End Function
#End Region

    ''' <summary>
    ''' Creates the next form by name through InstanceUtil.CreateInstance from AssemblyName, passing
    ''' Params on, and casts it to FormBase. It then shows the form modally through
    ''' FormController.ShowDialog with Form and DataHolder.
    ''' </summary>
    Private Shared Function OtherFormShowDialog(ByVal AssemblyName As String, ByVal SubSystemID As String, ByVal NextFormID As String, ByVal Form As FormBase, Optional ByVal DataHolder As Pap05.Framework.UI.DataHolder = Nothing, Optional ByVal Params() As Object = Nothing) As FormBase

        ' 画面を開く
        Dim FormObj As Object = Pap05.Framework.Library.InstanceUtil.CreateInstance(AssemblyName, NextFormID, Params)
        ' The CType throws an InvalidCastException when the created object is not a FormBase,
        ' before anything is shown.
        Dim FormBase As Pap05.Framework.UI.FormBase = CType(FormObj, Pap05.Framework.UI.FormBase)
        Try
            Pap05.Framework.UI.FormController.Instance.ShowDialog(FormBase, Form, DataHolder)
            ' The form object is returned after ShowDialog comes back, so callers can read values
            ' it set before closing.
            Return FormBase
        Catch ex As Exception
            Throw ex
        End Try
    End Function

#End Region

#Region "商標 "
    ''' <summary>
    ''' DBより商標を取得し、一時フォルダに格納してファイルのパスを返す
    ''' </summary>
    ''' <param name="UserContext">ユーザ情報</param>
    ''' <param name="TrademarkType">取得する商標のタイプ</param>
    ''' <param name="IsColor">カラーかどうか</param>
    ''' <returns>商標のフルパス</returns>
    ''' <remarks></remarks>
    Public Shared Function GetTrademarkImage(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal TrademarkType As Integer, ByVal IsColor As Boolean) As String

        ' A new file path is chosen first; it is returned only when an image is actually written.
        Dim filePath As String = String.Empty
        Do
            ' The folder lies under the user's roaming application data, and the GUID name makes a
            ' clash practically impossible, so the loop normally runs once.
            filePath = System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) + "\JalnorexSoftware\ePAP\Temp\Work\" + Guid.NewGuid().ToString() + ".bmp"
            If File.Exists(filePath) = False Then
                'Fileが存在していないPathになるまでループ
                Exit Do
            End If
        Loop

        ' TrademarkType 0 reads the office trademark and 1 reads the Komonsaki trademark. Any
        ' other value leaves objTrademarkImgB as Nothing, and the method returns "".
        Dim objLogic As New Pap05.Framework.UI.ServiceGateway.FwkShohyoLogicGW
        ' 商標取得
        Dim objTrademarkImgB As Object = Nothing
        If TrademarkType = 0 Then
            ' 事務所の商標
            Dim dsShohyo As System.Data.DataSet = objLogic.GetJimushoShohyo(UserContext)
            ' Only the first row's ShohyoImage column is used. An empty table gives "" without
            ' writing a file.
            If dsShohyo.Tables("M_CmmJimushoShohyo").Rows.Count = 0 Then
                objTrademarkImgB = Nothing
            Else
                objTrademarkImgB = dsShohyo.Tables("M_CmmJimushoShohyo").Rows(0)("ShohyoImage")
            End If
        ElseIf TrademarkType = 1 Then
            ' ユーザーの商標
            Dim dsShohyo As System.Data.DataSet = objLogic.GetKomonsakiShohyo(UserContext)
            If dsShohyo.Tables("M_CmmKomonsakiShohyo").Rows.Count = 0 Then
                objTrademarkImgB = Nothing
            Else
                objTrademarkImgB = dsShohyo.Tables("M_CmmKomonsakiShohyo").Rows(0)("ShohyoImage")
            End If
        End If

        ' Or evaluates both tests, and IsDBNull(Nothing) is False. So both a DBNull column and a
        ' missing row reach Return "".
        If IsDBNull(objTrademarkImgB) Or objTrademarkImgB Is Nothing Then
            Return ""
        End If

        ' 商標読込
        Dim bmp As System.Drawing.Bitmap = Nothing
        Dim img As System.Drawing.Bitmap = Nothing
        Dim gra As System.Drawing.Graphics = Nothing
        Try
            ' 商標バイナリーをGraphicオブジェクトに変換
            Dim ic As System.Drawing.ImageConverter = New System.Drawing.ImageConverter()
            ' ImageConverter turns the stored bytes into an image object. This and every later
            ' step run inside the Try, so failures are wrapped below.
            img = CType(ic.ConvertFrom(objTrademarkImgB), System.Drawing.Bitmap)

            ' ImageオブジェクトからGraphicオブジェクトに変換
            bmp = New Drawing.Bitmap(img.Width, img.Height, System.Drawing.Imaging.PixelFormat.Format24bppRgb)
            ' The source is redrawn onto a new 24-bit RGB bitmap of the same size. The saved file
            ' therefore has no alpha channel, and the grayscale loop works on a copy with a known
            ' pixel format.
            gra = Graphics.FromImage(bmp)
            gra.DrawImage(img, 0, 0, bmp.Width, bmp.Height)

            ' モノクロ化
            If Not IsColor Then
                ' Grayscale runs only when IsColor is False, pixel by pixel with GetPixel and
                ' SetPixel, so the time grows with width times height.
                Dim monoPixel As Integer
                Dim col As System.Drawing.Color
                For x As Integer = 0 To bmp.Width - 1
                    For y As Integer = 0 To bmp.Height - 1
                        col = bmp.GetPixel(x, y)
                        ' Luminance weights are 0.30, 0.59 and 0.11, and CInt rounds each term
                        ' separately. For (200, 100, 50) the terms are 60, 59 and 5.5; CInt rounds
                        ' 5.5 to 6, so the gray level is 125.
                        monoPixel = CInt(col.R * 0.3) + CInt(col.G * 0.59) + CInt(col.B * 0.11)
                        Dim newColor As Color = Color.FromArgb(monoPixel, monoPixel, monoPixel)
                        bmp.SetPixel(x, y, newColor)
                    Next
                Next
            End If

            Dim DirectoryName As String = System.IO.Path.GetDirectoryName(filePath)
            ' Directory.CreateDirectory creates every missing level of the Temp\Work path on first
            ' use.
            If Directory.Exists(DirectoryName) = False Then
                Directory.CreateDirectory(DirectoryName)
            End If

            ' The file is written only after all drawing is done. It is not deleted here and stays
            ' on disk for the caller to use through the returned path.
            bmp.Save(filePath)

        Catch ex As System.Exception
            ' Any failure from decoding to saving is rethrown with a fixed message, with the
            ' original as inner exception.
            Throw New System.Exception("商標画像取得処理でエラーが発生しました。", ex)
        Finally
            ' All three drawing objects are released on both the success and failure paths; the
            ' file on disk is not affected.
            If Not bmp Is Nothing Then
                bmp.Dispose()
            End If
            If Not img Is Nothing Then
                img.Dispose()
            End If
            If Not gra Is Nothing Then
                gra.Dispose()
            End If
        End Try

        Return filePath

    End Function
#End Region

#Region "stringText設定 "
    ''' <summary>
    ''' 電話番号のテキストをセットする関数
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetTelText(ByVal obj As Object) As String

        ' Empty, blank and DBNull input all give "".
        If obj Is DBNull.Value OrElse Trim(NullReplace.NStr(obj)) = "" Then
            Return ""
        End If

        ' The trimmed text is split on hyphens and must have exactly three all-digit parts: 2 to 5
        ' digits, then 1 to 4, then exactly 4. Example: "03-1234-5678" passes, "0312345678" has
        ' one part and gives "", and "03-1234-567" fails the last check.
        Dim tel As String() = Split(Trim(NullReplace.NStr(obj)), "-")

        If Not tel.Length = 3 Then
            Return ""
        End If


        If Not IsNumeric(tel(0)) OrElse (tel(0).Length < 2 Or tel(0).Length > 5) Then
            Return ""
        End If

        If Not IsNumeric(tel(1)) OrElse (tel(1).Length < 1 Or tel(1).Length > 4) Then
            Return ""
        End If

        If Not IsNumeric(tel(2)) OrElse Not tel(2).Length = 4 Then
            Return ""
        End If

        ' On success the original text is returned as NStr gives it, not the trimmed copy used for
        ' the checks, so surrounding spaces are kept.
        Return NullReplace.NStr(obj)


    End Function
#End Region
#Region "stringText設定 "
    ''' <summary>
    ''' 郵便番号のテキストをセットする関数
    ''' </summary>
    ''' <param name="obj"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function SetZipText(ByVal obj As Object) As String

        ' Same empty and DBNull handling as SetTelText.
        If obj Is DBNull.Value OrElse Trim(NullReplace.NStr(obj)) = "" Then
            Return ""
        End If

        ' A postal code must be exactly two all-digit parts of 3 and 4 digits: "123-4567" passes,
        ' while "1234567" and "12-34567" give "".
        Dim Zip As String() = Split(Trim(NullReplace.NStr(obj)), "-")

        If Not Zip.Length = 2 Then
            Return ""
        End If

        If Not IsNumeric(Zip(0)) OrElse Not Zip(0).Length = 3 Then
            Return ""
        End If

        If Not IsNumeric(Zip(1)) OrElse Not Zip(1).Length = 4 Then
            Return ""
        End If


        ' Returns the untrimmed original text on success.
        Return NullReplace.NStr(obj)


    End Function
#End Region

#Region "JalnorexResultBase系 "

#Region "JalnorexResultNumericEditor "
    ''' <summary>
    ''' 上書き連動もしくは連動状態のセット
    ''' </summary>
    ''' <param name="ctrl">対象コントロール</param>
    ''' <param name="rendoValue">連動時の値</param>
    ''' <param name="uwagakiValue">上書き時の値</param>
    ''' <param name="isUwagaki">上書きかどうか</param>
    ''' <param name="isValueClear">値をクリアするかどうか</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetResultTextState(ByRef ctrl As JalnorexResultNumericEditor, ByVal rendoValue As Object, ByVal uwagakiValue As Object, ByVal isUwagaki As Boolean, Optional ByVal isValueClear As Boolean = False)
        ' Short form with no Syudo case: isShudo is False and the Syudo value is DBNull, so the
        ' result is Uwagaki or Rendo.
        Call UIUtil.SetResultTextState(ctrl, rendoValue, uwagakiValue, DBNull.Value, isUwagaki, False, isValueClear)
    End Sub

    ''' <summary>
    ''' 上書き連動もしくは連動状態のセット
    ''' </summary>
    ''' <param name="ctrl">対象コントロール</param>
    ''' <param name="rendoValue">連動時の値</param>
    ''' <param name="uwagakiValue">上書き時の値</param>
    ''' <param name="shudoValue">手動時の値</param>
    ''' <param name="isUwagaki">上書きかどうか</param>
    ''' <param name="isShudo">手動かどうか</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetResultTextState(ByRef ctrl As JalnorexResultNumericEditor, ByVal rendoValue As Object, ByVal uwagakiValue As Object, ByVal shudoValue As Object, ByVal isUwagaki As Boolean, ByVal isShudo As Boolean, Optional ByVal isValueClear As Boolean = False)
        ' Chooses value and state by priority, and isShudo wins over isUwagaki: with both True the
        ' result is Syudo with shudoValue. Otherwise isUwagaki chooses Uwagaki and its value, and
        ' Rendo is the default.
        Try
            Dim value As Object
            Dim state As UIUtil.TextState

            If isShudo Then
                ' 手動入力の場合は手動書き込み用の値を格納して、手動入力状態とする
                value = shudoValue
                state = UIUtil.TextState.Syudo
            Else
                If isUwagaki Then

                    ' 上書きの場合は上書き情報を格納して上書き状態とする
                    value = uwagakiValue
                    state = UIUtil.TextState.Uwagaki
                Else
                    ' 連動の場合は連動情報を格納して連動状態とする
                    value = rendoValue
                    state = UIUtil.TextState.Rendo
                End If
            End If

            ' 今の状態と異なる場合は状態につけかえる
            If GetResultTextState(ctrl) <> state Then
                ' The state is re-applied only when it differs. Here state is never RendoReadOnly,
                ' so the control overload changes only the two flags and never the colour.
                Call SetResultTextState(ctrl, state)
            End If

            ' 連動の場合は読み取り専用設定を行う
            If state = TextState.Rendo Then
                ' Rendo makes the editor ReadOnly so the linked value cannot be typed over. Syudo
                ' and Uwagaki clear ReadOnly, which also undoes a ReadOnly left from an earlier
                ' RendoReadOnly.
                ctrl.ReadOnly = True
            Else
                ctrl.ReadOnly = False
            End If

            ' 値の設定

            ' 値クリアの場合(このタイミングで値をクリアするしかない場合)
            If isValueClear Then
                ' With isValueClear the chosen value is ignored and DBNull is written; the state
                ' and ReadOnly changes above still take effect.
                ctrl.DBValue = DBNull.Value
                Exit Sub
            End If

            ctrl.DBValue = value
        Catch e As Exception
            ' Any failure is rethrown with the control name added to the message, with the
            ' original as inner exception.
            Throw New Pap05Exception(e.Message & " ControlName=" & ctrl.Name, e)
        End Try
    End Sub
#End Region

#Region "JalnorexResultComboEditor "
    ''' <summary>
    ''' 上書き連動もしくは連動状態のセット
    ''' </summary>
    ''' <param name="cbo">対象コントロール</param>
    ''' <param name="rendoValue">連動時の値</param>
    ''' <param name="uwagakiValue">上書き時の値</param>
    ''' <param name="isUwagaki">上書きかどうか</param>
    ''' <param name="isValueClear">値をクリアするかどうか（このタイミングで値をクリアするしかない場合(JalnorexResultCommand.ShowForm2が呼び出せない場合)に使う）</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetResultTextState(ByRef cbo As JalnorexResultComboEditor, ByVal rendoValue As Object, ByVal uwagakiValue As Object, ByVal isUwagaki As Boolean, Optional ByVal isValueClear As Boolean = False)
        ' Short form: isShudo is False and the Syudo value is DBNull, so the combo ends in Uwagaki
        ' or Rendo.
        Call SetResultTextState(cbo, rendoValue, uwagakiValue, DBNull.Value, isUwagaki, False, isValueClear)
    End Sub

    ''' <summary>
    ''' 上書き連動もしくは連動状態のセット
    ''' </summary>
    ''' <param name="cbo">対象コントロール</param>
    ''' <param name="rendoValue">連動時の値</param>
    ''' <param name="uwagakiValue">上書き時の値</param>
    ''' <param name="shudoValue">手動入力時の値</param>
    ''' <param name="isUwagaki">上書きかどうか</param>
    ''' <param name="isShudo">手動入力かどうか</param>
    ''' <param name="isValueClear">値をクリアするかどうか（このタイミングで値をクリアするしかない場合(JalnorexResultCommand.ShowForm2が呼び出せない場合)に使う）</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetResultTextState(ByRef cbo As JalnorexResultComboEditor, ByVal rendoValue As Object, ByVal uwagakiValue As Object, ByVal shudoValue As Object, ByVal isUwagaki As Boolean, ByVal isShudo As Boolean, Optional ByVal isValueClear As Boolean = False)
        Try
            ' Only DropDownList combos are handled. The check sits inside the Try, so its
            ' exception is wrapped by the Catch below and reaches the caller with the control name
            ' added.
            If cbo.DropDownStyle <> ComboBoxStyle.DropDownList Then
                Throw New Pap05.Framework.Library.Pap05Exception("本SetResultTextStateでは、DropDownList以外の連動・上書設定には対応しておりません。必要な場合は本関数を強化してください。")
            End If

            Dim value As Object
            Dim UseOverWrite As Boolean
            Dim IsOverWrite As Boolean
            ' Same priority as the numeric overload: isShudo, then isUwagaki, then Rendo. The
            ' flags are computed directly because SetResultTextState(Control) does not accept this
            ' combo type.
            If isShudo Then
                ' 手動入力の場合は手動書き込み用の値を格納して、手動入力状態とする
                value = shudoValue
                UseOverWrite = False
                IsOverWrite = False
            Else
                If isUwagaki Then

                    ' 上書きの場合は上書き情報を格納して上書き状態とする
                    value = uwagakiValue
                    UseOverWrite = True
                    IsOverWrite = True
                Else
                    ' 連動の場合は連動情報を格納して連動状態とする
                    value = rendoValue
                    UseOverWrite = True
                    IsOverWrite = False
                End If
            End If

            ' UseOverWriteプロパティの設定 (連動や、上書になる場合、ドロップダウンが開いていた時に設定してはいけない)
            If cbo.UseOverWrite <> UseOverWrite Then
                ' The drop-down is closed before a flag changes, and only when the flag really
                ' changes, so an unchanged state leaves an open list alone.
                cbo.DroppedDown = False
                cbo.UseOverWrite = UseOverWrite
            End If

            ' IsOverWriteプロパティの設定  (連動や、上書になる場合、ドロップダウンが開いていた時に設定してはいけない)
            If cbo.IsOverWrite <> IsOverWrite Then
                cbo.DroppedDown = False
                cbo.IsOverWrite = IsOverWrite
            End If

            ' 状態がEssam上書き、 Essam手動入力の場合のみスピナーやプルダウンを有効にする
            If isShudo OrElse isUwagaki Then
                ' In Syudo and Uwagaki the drop-down and every item are enabled. In Rendo both are
                ' disabled, so the user cannot pick another value.
                cbo.DropDown.Enabled = True
                For Each item As GrapeCity.Win.Input.ComboItem In cbo.Items
                    item.Enabled = True
                Next
            Else
                cbo.DropDown.Enabled = False
                For Each item As GrapeCity.Win.Input.ComboItem In cbo.Items
                    item.Enabled = False
                Next
            End If

            ' 値を設定する
            If isValueClear Then
                ' isValueClear replaces the chosen value with DBNull. SetValue then leaves no
                ' selection, unless some item's value matches DBNull.
                value = DBNull.Value
            End If
            ' The value is written through the JalnorexComboEditor overload of SetValue, which
            ' selects an item by its value.
            SetValue(CType(cbo, JalnorexComboEditor), value)
        Catch e As Exception
            Throw New Pap05Exception(e.Message & " ControlName=" & cbo.Name, e)
        End Try
    End Sub

#End Region

#End Region

#Region "SetValue系 "

#Region "SetValue(ByRef ctrl As JalnorexNumericEditor, ByVal val As Object) "
    ''' <summary>
    ''' 値を設定します
    ''' </summary>
    ''' <param name="ctrl">入力コントロール</param>
    ''' <param name="val">設定する値</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetValue(ByRef ctrl As JalnorexNumericEditor, ByVal val As Object)
        ' Numeric input is cut to the control's MaxValue, MinValue and display digits through
        ' DecimalUtil.CutDecimal. DBNull becomes Nothing. Anything else, such as a non-numeric
        ' string, is written as it is.
        Try
            'Valueに設定する値が数値に変換できる場合は、
            'コントロールが持つMaxValue、MinValueの範囲に収まっているか判定
            'その後、設定する
            If IsNumeric(val) Then
                ' CDec runs only after IsNumeric has passed, so text such as "12.5" is converted
                ' to a Decimal before cutting.
                ctrl.Value = DecimalUtil.CutDecimal(CDec(val), ctrl.MaxValue, ctrl.MinValue, ctrl.DisplayFormat.Digit)

            ElseIf TypeOf val Is DBNull Then
                ctrl.Value = CType(Nothing, Object)

            Else
                ctrl.Value = val

            End If
        Catch e As Exception
            ' The failing value is added to the message through CStr.
            Throw New Pap05Exception(e.Message & " ControlName=" & ctrl.Name & " Value=" & CStr(val), e)
        End Try
    End Sub
#End Region

#Region "SetValue(ByRef ctrl As JalnorexResultNumericEditor, ByVal val As Object) "
    ''' <summary>
    ''' 値を設定します
    ''' </summary>
    ''' <param name="ctrl">入力コントロール</param>
    ''' <param name="val">設定する値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetValue(ByRef ctrl As JalnorexResultNumericEditor, ByVal val As Object)
        Try
            'Valueに設定する値が数値に変換できる場合は、
            'コントロールが持つMaxValue、MinValueの範囲に収まっているか判定
            'その後、設定する
            If IsNumeric(val) Then
                ' Same rules as the JalnorexNumericEditor overload: numeric input is cut to
                ' the control's range and digits, and DBNull becomes Nothing.
                ctrl.Value = DecimalUtil.CutDecimal(CDec(val), ctrl.MaxValue, ctrl.MinValue, ctrl.DisplayFormat.Digit)

            ElseIf TypeOf val Is DBNull Then
                ' DBNull becomes Nothing, matching the JalnorexNumericEditor overload.
                ctrl.Value = CType(Nothing, Object)

            Else
                ' 上記のいずれにも当てはまらない場合(文字列のデータをセットした場合なとを想定)
                ctrl.Value = val

            End If
        Catch e As Exception
            ' Same error wrapping as the other SetValue overloads.
            Throw New Pap05Exception(e.Message & " ControlName=" & ctrl.Name & " Value=" & CStr(val), e)
        End Try
    End Sub
#End Region


#Region "SetValue(ByRef cbo As JalnorexComboEditor, ByVal value As Object) "
    ''' <summary>
    ''' 値を設定します
    ''' </summary>
    ''' <param name="cbo">入力コントロール</param>
    ''' <param name="value">設定する値</param>
    ''' <param name="nullValueWhen">nullの場合の値 省略した場合は設定しない nullの場合設定できないがこの値なら設定できる場合に使用</param>
    ''' <remarks></remarks>
    Public Overloads Shared Sub SetValue(ByRef cbo As JalnorexComboEditor, ByVal value As Object, Optional ByVal nullValueWhen As Object = Nothing)
        ' DropDownList combos are set by matching an item's value; other styles take the value
        ' directly through DBValue.
        Try
            If cbo.DropDownStyle = ComboBoxStyle.DropDownList Then
                Dim matched As Boolean = False
                ' nullValueWhen replaces DBNull only when it is supplied, so an item whose value
                ' represents no data can be selected.
                If IsDBNull(value) AndAlso Not nullValueWhen Is Nothing Then
                    value = nullValueWhen
                End If
                For Each item As GrapeCity.Win.Input.ComboItem In cbo.Items
                    ' Both sides go through NullReplace.NStr, so an Integer 2 and an item value
                    ' "2" match when NStr gives the same text for both. The first matching item
                    ' wins.
                    If NullReplace.NStr(item.Value) = NullReplace.NStr(value) Then
                        cbo.SelectedItem = item
                        matched = True
                        Exit For
                    End If
                Next
                If Not matched Then
                    ' When no item matches, the selection is cleared instead of keeping the
                    ' previous item.
                    cbo.SelectedIndex = -1
                End If
            Else
                ' For editable styles DBValue receives the value unchanged, DBNull included.
                cbo.DBValue = value
            End If
        Catch e As Exception
            Throw New Pap05Exception(e.Message & " ControlName=" & cbo.Name & " Value=" & CStr(value), e)
        End Try
    End Sub
#End Region

#Region "SetValue(ByRef sheet As JalnorexSheet, ByVal col As Integer, ByVal row As Integer, ByVal val As Object) "
    ''' <summary>
    ''' 値を設定します
    ''' </summary>
    ''' <param name="sheet">シート</param>
    ''' <param name="col">列</param>
    ''' <param name="row">行</param>
    ''' <param name="val">値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetValue(ByRef sheet As JalnorexSheet, ByVal col As Integer, ByVal row As Integer, ByVal val As Object)
        ' The editor of the target cell decides the handling; note that Item takes col before row.
        Try
            ' Number cells get the same cutting to MaxValue, MinValue and digits as the numeric
            ' editor overloads. Other cells only turn DBNull into Nothing.
            If TypeOf sheet.Item(col, row).Editor Is Editors.NumberEditor Then
                If IsNumeric(val) Then
                    'Valueに設定する値が数値に変換できる場合は、
                    'コントロールが持つMaxValue、MinValueの範囲に収まっているか判定
                    'その後、設定する()
                    Dim NumericEditor As Editors.NumberEditor = CType(sheet.Item(col, row).Editor, Editors.NumberEditor)
                    sheet.Item(col, row).Value = DecimalUtil.CutDecimal(CDec(val), NumericEditor.MaxValue, NumericEditor.MinValue, NumericEditor.DisplayFormat.Digit)

                ElseIf TypeOf val Is DBNull Then
                    sheet.Item(col, row).Value = CType(Nothing, Object)

                Else
                    ' 上記のいずれにも当てはまらない場合(文字列のデータをセットした場合なとを想定)
                    sheet.Item(col, row).Value = val
                End If
            Else
                If TypeOf val Is DBNull Then
                    sheet.Item(col, row).Value = CType(Nothing, Object)
                Else
                    sheet.Item(col, row).Value = val
                End If
            End If
        Catch e As Exception
            ' The position and value are added to the message before rethrowing.
            Throw New Pap05Exception(e.Message & " col=" & col & " row=" & row & " Value=" & CStr(val), e)
        End Try
    End Sub
#End Region
#Region "SetValue(ByRef sheet As JalnorexMultiRowSheet, ByVal idx As Integer, ByVal col As Integer, ByVal row As Integer, ByVal val As Object) "
    ''' <summary>
    ''' 値を設定します
    ''' </summary>
    ''' <param name="sheet">シート</param>
    ''' <param name="idx">行cellのセット位置</param>
    ''' <param name="col">列</param>
    ''' <param name="row">行</param>
    ''' <param name="val">値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetValue(ByRef sheet As JalnorexMultiRowSheet, ByVal idx As Integer, ByVal col As Integer, ByVal row As Integer, ByVal val As Object)
        Try

            ' Unlike the JalnorexSheet overload, DBNull is not turned into Nothing here; it is
            ' written to the cell as it is.
            If TypeOf sheet.Item(idx, col, row).Editor Is Editors.NumberEditor Then
                If IsNumeric(val) Then
                    'Valueに設定する値が数値に変換できる場合は、
                    'コントロールが持つMaxValue、MinValueの範囲に収まっているか判定
                    'その後、設定する()
                    Dim NumericEditor As Editors.NumberEditor = CType(sheet.Item(idx, col, row).Editor, Editors.NumberEditor)
                    ' Numeric values are cut to the cell editor's range and digits. Anything else,
                    ' DBNull included, is written unchanged.
                    sheet.Item(idx, col, row).Value = DecimalUtil.CutDecimal(CDec(val), NumericEditor.MaxValue, NumericEditor.MinValue, NumericEditor.DisplayFormat.Digit)


                Else
                    '⇒IsDBNull条件がNumericEditor内部でOFFだったためNumeric-DBNull値は、
                    'そのまま値をセットする
                    sheet.Item(idx, col, row).Value = val
                End If
            Else
                '⇒IsDBNull条件がNumericEditor内部でOFFだったためNumeric-DBNull値は、
                'そのまま値をセットする
                sheet.Item(idx, col, row).Value = val
            End If
        Catch e As Exception
            ' idx, col, row and the value are added to the message.
            Throw New Pap05Exception(e.Message & " idx=" & idx & " col=" & col & " row=" & row & " Value=" & CStr(val), e)
        End Try
    End Sub
#End Region

#Region "GetValue(ByVal cbo As JalnorexComboEditor) "
    ''' <summary>
    ''' 値を取得します
    ''' </summary>
    ''' <param name="cbo">入力コントロール</param>
    ''' <remarks></remarks>
    Public Shared Function GetValue(ByVal cbo As JalnorexComboEditor) As Object

        ' DropDownList combos report the selected item's Value, or DBNull when nothing is
        ' selected. Other styles return DBValue.
        If cbo.DropDownStyle = ComboBoxStyle.DropDownList Then
            If cbo.SelectedItem Is Nothing Then
                Return System.DBNull.Value
            Else
                Return CType(cbo.SelectedItem, GrapeCity.Win.Input.ComboItem).Value
            End If
        End If

        ' Reached only for styles other than DropDownList.
        Return cbo.DBValue
    End Function
#End Region

#End Region

#Region "Sheet系 "

#Region "SetSheetValue(ByRef sht As JalnorexSheet, ByVal col As Integer, ByVal row As Integer, ByVal value As Object) "
    ''' <summary>
    ''' Casts to the grid's base Sheet so that every sheet type shares one implementation in
    ''' SetCellValue.
    ''' </summary>
    Public Overloads Shared Sub SetSheetValue(ByRef sht As JalnorexSheet, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        Call SetSheetValue(CType(sht, GrapeCity.Win.ElTabelle.Sheet), col, row, value)
    End Sub
#End Region
#Region "SetSheetValue(ByRef sht As JalnorexSheetEx, ByVal col As Integer, ByVal row As Integer, ByVal value As Object) "
    ''' <summary>
    ''' Same forwarding for JalnorexSheetEx.
    ''' </summary>
    Public Overloads Shared Sub SetSheetValue(ByRef sht As JalnorexSheetEx, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        Call SetSheetValue(CType(sht, GrapeCity.Win.ElTabelle.Sheet), col, row, value)
    End Sub
#End Region
#Region "SetSheetValue(ByRef sht As GrapeCity.Win.ElTabelle.Sheet, ByVal col As Integer, ByVal row As Integer, ByVal value As Object) "
    ''' <summary>
    ''' シートに値を設定する
    ''' </summary>
    ''' <param name="sht">シートオブジェクト</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <param name="value">値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetSheetValue(ByRef sht As GrapeCity.Win.ElTabelle.Sheet, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        ' SetCellValue does the editor-specific conversion. This wrapper only adds sheet name,
        ' position and value to any error.
        Try
            'Cellオブジェクト.Editorオブジェクト.Textプロパティを編集することでメソッド外でも編集可能
            Call SetCellValue(sht.Item(col, row), value)

        Catch e As Exception
            Throw New Pap05Exception(e.Message & " ControlName=" & sht.Name & " Col=" & col & " Row=" & row & " Value=" & NullReplace.NStr(value), e)
        End Try
    End Sub
#End Region
#Region "SetSheetValue(ByRef mSht As JalnorexMultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer, ByVal value As Object) "
    ''' <summary>
    ''' シートに値を設定する
    ''' </summary>
    ''' <param name="mSht">シートオブジェクト</param>
    ''' <param name="mRow">MRow</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <param name="value">値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetSheetValue(ByRef mSht As JalnorexMultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        ' Forwards to the MultiRowSheet base overload.
        Call SetSheetValue(CType(mSht, GrapeCity.Win.ElTabelle.MultiRowSheet), mRow, col, row, value)
    End Sub
#End Region
#Region "SetSheetValue(ByRef mSht As JalnorexMultiRowSheetEx, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer, ByVal value As Object) "
    ''' <summary>
    ''' シートに値を設定する
    ''' </summary>
    ''' <param name="mSht">シートオブジェクト</param>
    ''' <param name="mRow">MRow</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <param name="value">値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetSheetValue(ByRef mSht As JalnorexMultiRowSheetEx, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        ' Same forwarding for JalnorexMultiRowSheetEx.
        Call SetSheetValue(CType(mSht, GrapeCity.Win.ElTabelle.MultiRowSheet), mRow, col, row, value)
    End Sub
#End Region
#Region "SetSheetValue(ByRef mSht As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer, ByVal value As Object) "
    ''' <summary>
    ''' シートに値を設定する
    ''' </summary>
    ''' <param name="mSht">シートオブジェクト</param>
    ''' <param name="mRow">MRow</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <param name="value">値</param>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Sub SetSheetValue(ByRef mSht As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer, ByVal value As Object)
        ' Wraps errors with sheet name, record, column, row and value.
        Try
            'Cellオブジェクト.Editorオブジェクト.Textプロパティを編集することでメソッド外でも編集可能
            Call SetCellValue(mSht.Item(mRow, col, row), value)

        Catch e As Exception
            Throw New Pap05Exception(e.Message & " ControlName=" & mSht.Name & " mRow=" & mRow & " Col=" & col & " Row=" & row & " Value=" & NullReplace.NStr(value), e)
        End Try
    End Sub
#End Region
    ''' <summary>
    ''' Cellオブジェクトの値を設定する
    ''' </summary>
    ''' <param name="myCell">設定するCellオブジェクト</param>
    ''' <param name="value">設定する値</param>
    ''' <remarks></remarks>
    Private Shared Sub SetCellValue(ByRef myCell As Object, ByVal value As Object)
        ' Converts value to suit the cell's editor, then writes it as Text for editable combos and
        ' as Value otherwise. GetCellValue performs the reverse conversion.
        Dim cellValue As Object = Nothing
        Dim ed As GrapeCity.Win.ElTabelle.Editors.GridEditor
        ' Cell and MCell are handled; any other object throws.
        If TypeOf myCell Is GrapeCity.Win.ElTabelle.Cell Then
            ed = CType(myCell, GrapeCity.Win.ElTabelle.Cell).Editor
        ElseIf TypeOf myCell Is GrapeCity.Win.ElTabelle.MCell Then
            ed = CType(myCell, GrapeCity.Win.ElTabelle.MCell).Editor
        Else
            Throw New Pap05Exception("未対応のセル形式：クラス名 " & myCell.GetType.Name)
        End If

        ' IsText marks the one case where the cell's Text is written instead of its Value.
        Dim IsText As Boolean = False
        ' DBNull clears every kind of cell.
        If IsDBNull(value) Then
            cellValue = Nothing
        ElseIf TypeOf ed Is GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor Then
            Dim cbo As GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor = CType(ed, GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor)
            ' An editable combo may hold free text, so the value is written as Text.
            If cbo.Editable Then
                cellValue = value
                IsText = True
            Else
                ' A fixed-list combo stores the matching item's Content, not its Value. With an
                ' item (Value 1, Content "A"), passing 1 writes "A", and GetCellValue maps "A"
                ' back to 1. A value that matches no item clears the cell.
                Dim matched As Boolean = False
                For Each item As GrapeCity.Win.ElTabelle.Editors.ComboItem In cbo.Items
                    If NullReplace.NStr(item.Value) = NullReplace.NStr(value) Then
                        cellValue = item.Content
                        matched = True
                        Exit For
                    End If
                Next
                If Not matched Then
                    cellValue = Nothing
                End If
            End If
        ElseIf TypeOf ed Is GrapeCity.Win.ElTabelle.Editors.NumberEditor Then
            Dim ned As GrapeCity.Win.ElTabelle.Editors.NumberEditor = CType(ed, GrapeCity.Win.ElTabelle.Editors.NumberEditor)
            ' Number cells get range and digit cutting. A non-numeric value, text included, clears
            ' the cell instead of being written.
            If IsNumeric(value) Then
                cellValue = DecimalUtil.CutDecimal(CDec(value), ned.MaxValue, ned.MinValue, ned.DisplayFormat.Digit)
            Else
                cellValue = Nothing
            End If
        Else
            ' All other editors receive the value unchanged.
            cellValue = value
        End If

        If TypeOf myCell Is GrapeCity.Win.ElTabelle.Cell Then
            Dim mc As GrapeCity.Win.ElTabelle.Cell = CType(myCell, GrapeCity.Win.ElTabelle.Cell)
            ' NStr turns the chosen value into the text written for editable combos.
            If IsText Then
                mc.Text = NullReplace.NStr(cellValue)
            Else
                mc.Value = cellValue
            End If
        ElseIf TypeOf myCell Is GrapeCity.Win.ElTabelle.MCell Then

            Dim mc As GrapeCity.Win.ElTabelle.MCell = CType(myCell, GrapeCity.Win.ElTabelle.MCell)
            If IsText Then
                mc.Text = NullReplace.NStr(cellValue)
            Else
                mc.Value = cellValue
            End If
        End If
    End Sub

#Region "GetSheetValue(ByVal sht As JalnorexSheet, ByVal col As Integer, ByVal row As Integer) "
    ''' <summary>
    ''' シートの値を取得する
    ''' </summary>
    ''' <param name="sht">シートオブジェクト</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <returns>セルの値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function GetSheetValue(ByVal sht As JalnorexSheet, ByVal col As Integer, ByVal row As Integer) As Object
        ' Forwards to the Sheet base overload.
        Return GetSheetValue(CType(sht, GrapeCity.Win.ElTabelle.Sheet), col, row)
    End Function
#End Region
#Region "GetSheetValue(ByVal sht As JalnorexSheetEx, ByVal col As Integer, ByVal row As Integer) "
    ''' <summary>
    ''' シートの値を取得する
    ''' </summary>
    ''' <param name="sht">シートオブジェクト</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <returns>セルの値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function GetSheetValue(ByVal sht As JalnorexSheetEx, ByVal col As Integer, ByVal row As Integer) As Object
        ' Same forwarding for JalnorexSheetEx.
        Return GetSheetValue(CType(sht, GrapeCity.Win.ElTabelle.Sheet), col, row)
    End Function
#End Region
#Region "GetSheetValue(ByVal sht As GrapeCity.Win.ElTabelle.Sheet, ByVal col As Integer, ByVal row As Integer) "
    ''' <summary>
    ''' シートの値を取得する
    ''' </summary>
    ''' <param name="sht">シートオブジェクト</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <returns>セルの値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function GetSheetValue(ByVal sht As GrapeCity.Win.ElTabelle.Sheet, ByVal col As Integer, ByVal row As Integer) As Object
        ' GetCellValue does the conversion; this wrapper adds sheet name and position to any
        ' error.
        Try
            Return GetCellValue(sht.Item(col, row))

        Catch e As Exception
            Throw New Pap05Exception(e.Message & " ControlName=" & sht.Name & " Col=" & col & " Row=" & row, e)
        End Try
    End Function
#End Region
#Region "GetSheetValue(ByVal mSht As JalnorexMultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer) "
    ''' <summary>
    ''' シートの値を取得する
    ''' </summary>
    ''' <param name="mSht">MultiRowSheetオブジェクト</param>
    ''' <param name="mRow">mRow</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <returns>セルの値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function GetSheetValue(ByVal mSht As JalnorexMultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer) As Object
        ' Forwards to the MultiRowSheet base overload.
        Return GetSheetValue(CType(mSht, GrapeCity.Win.ElTabelle.MultiRowSheet), mRow, col, row)
    End Function
#End Region
#Region "GetSheetValue(ByVal mSht As JalnorexMultiRowSheetEx, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer) "
    ''' <summary>
    ''' シートの値を取得する
    ''' </summary>
    ''' <param name="mSht">MultiRowSheetオブジェクト</param>
    ''' <param name="mRow">mRow</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <returns>セルの値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function GetSheetValue(ByVal mSht As JalnorexMultiRowSheetEx, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer) As Object
        ' Same forwarding for JalnorexMultiRowSheetEx.
        Return GetSheetValue(CType(mSht, GrapeCity.Win.ElTabelle.MultiRowSheet), mRow, col, row)
    End Function
#End Region
#Region "GetSheetValue(ByVal mSht As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer) "
    ''' <summary>
    ''' シートの値を取得する
    ''' </summary>
    ''' <param name="mSht">MultiRowSheetオブジェクト</param>
    ''' <param name="mRow">mRow</param>
    ''' <param name="col">Col</param>
    ''' <param name="row">Row</param>
    ''' <returns>セルの値</returns>
    ''' <remarks>
    ''' </remarks>
    Public Overloads Shared Function GetSheetValue(ByVal mSht As GrapeCity.Win.ElTabelle.MultiRowSheet, ByVal mRow As Integer, ByVal col As Integer, ByVal row As Integer) As Object
        ' Adds sheet name, record, column and row to any error.
        Try
            Return GetCellValue(mSht.Item(mRow, col, row))

        Catch e As Exception
            Throw New Pap05Exception(e.Message & " ControlName=" & mSht.Name & " mRow= " & mRow & " Col=" & col & " Row=" & row, e)
        End Try
    End Function
#End Region
    ''' <summary>
    ''' Cellオブジェクトの値を取得する
    ''' </summary>
    ''' <param name="myCell">取得するCellオブジェクト</param>
    ''' <returns>設定されている値</returns>
    ''' <remarks></remarks>
    Public Shared Function GetCellValue(ByVal myCell As Object) As Object
        ' Reads editor, Value and Text from either a Cell or an MCell, then reverses the
        ' conversion done by SetCellValue. Empty cells come back as DBNull, not Nothing.
        Dim cellEditor As GrapeCity.Win.ElTabelle.Editors.GridEditor
        Dim cellValue As Object
        Dim cellText As String

        ' Any other object throws, and the message includes its type name.
        If TypeOf myCell Is GrapeCity.Win.ElTabelle.Cell Then
            cellEditor = CType(myCell, GrapeCity.Win.ElTabelle.Cell).Editor
            cellValue = CType(myCell, GrapeCity.Win.ElTabelle.Cell).Value
            cellText = CType(myCell, GrapeCity.Win.ElTabelle.Cell).Text
        ElseIf TypeOf myCell Is GrapeCity.Win.ElTabelle.MCell Then
            cellEditor = CType(myCell, GrapeCity.Win.ElTabelle.MCell).Editor
            cellValue = CType(myCell, GrapeCity.Win.ElTabelle.MCell).Value
            cellText = CType(myCell, GrapeCity.Win.ElTabelle.MCell).Text
        Else
            Throw New Pap05Exception("未対応のセル形式：クラス名 " & myCell.GetType.Name)
        End If

        ' For combo cells, an editable combo returns its Text, or DBNull when its Value is
        ' Nothing. A fixed-list combo returns the Value of the first item whose Content equals the
        ' cell's Text.
        If TypeOf cellEditor Is GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor Then
            Dim cbo As GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor = CType(cellEditor, GrapeCity.Win.ElTabelle.Editors.SuperiorComboEditor)
            If cbo.Editable Then
                If cellValue Is Nothing Then
                    Return System.DBNull.Value
                Else
                    Return cellText
                End If
            Else
                For Each item As GrapeCity.Win.ElTabelle.Editors.ComboItem In cbo.Items
                    If NullReplace.NStr(item.Content) = cellText Then
                        Return item.Value
                    End If
                Next
            End If
            ' A fixed-list combo whose text matches no item, an empty one included, returns
            ' DBNull.
            Return System.DBNull.Value
        ElseIf cellValue Is Nothing Then
            ' For every other editor, Nothing becomes DBNull and any other value is returned as it
            ' is.
            Return System.DBNull.Value
        Else
            Return cellValue
        End If
    End Function

#End Region

#Region "Control系 "
    ''' <summary>
    ''' マウスが指定されたコントロールの上にいるかどうか
    ''' </summary>
    ''' <param name="ctrl">コントロール</param>
    ''' <returns>マウスが指定されたコントロールの上にいればTrue、異なればFalse</returns>
    ''' <remarks>存在しないコントロールに対してはFalseを返す</remarks>
    Public Shared Function IsMouseOnControl(ByVal ctrl As Control) As Boolean
        ' The screen cursor position is converted to this control's client coordinates and tested
        ' against ClientRectangle. The border and any non-client area count as outside, and
        ' overlapping windows are not considered.
        Dim ctrlRect As Drawing.Rectangle = ctrl.ClientRectangle
        Dim mousePos As Point = Control.MousePosition
        ' PointToClient gives coordinates relative to the top-left corner of the client area.
        Dim pointOnCtrl As Point = ctrl.PointToClient(mousePos)
        Return ctrlRect.Contains(pointOnCtrl)
    End Function

    ''' <summary>
    ''' MouseWheel動作によるスクロール処理
    ''' </summary>
    ''' <param name="sender">Sheet EssamxxxSheetを期待</param>
    ''' <param name="delta">MouseWheelイベントのDelta値 負の値:下、正の値:上</param>
    ''' <remarks></remarks>
    ''' <history Version="3.3.6.0">
    ''' 2014.02.21 Sheet.TemplateメソッドACTを解除する為に追加
    ''' </history>
    ''' <history Version="3.3.5.0">
    ''' 2014.02.12 readSheet.lastRowとreadSheet.Template.firstRowHeight出来ない問題を調整した
    ''' </history>
    ''' <history Version="3.3.2.0">
    ''' 2013.12.18
    ''' <para>MultiRowSheetを上にスクロールさせたときひとつ表示しきれてない</para>
    ''' </history>
    Public Overloads Shared Sub MouseWheelScroll(ByVal sender As Object, ByVal delta As Integer)
        ' SystemInformation.MouseWheelScrollLines is the user's setting for lines per wheel notch.
        ' Only the sign of delta is used, so one call moves that many rows however far the wheel
        ' turned.
        Call MouseWheelScroll(sender, delta, SystemInformation.MouseWheelScrollLines)
    End Sub
    ''' <summary>
    ''' distance is the number of rows, or MultiRowSheet records, moved per call. Only
    ''' JalnorexSheet, JalnorexSheetEx, JalnorexMultiRowSheet and JalnorexMultiRowSheetEx
    ''' senders are handled; any other sender is ignored without error. A positive delta scrolls
    ''' up, and any other delta, including 0, scrolls down.
    ''' </summary>
    Public Overloads Shared Sub MouseWheelScroll(ByVal sender As Object, ByVal delta As Integer, ByVal distance As Integer)
        Dim row As Integer
        Dim maxRow As Integer
        Dim vrows As Integer
        Dim sht As GrapeCity.Win.ElTabelle.Sheet
        ' Single-row sheets scroll by rows. vrows counts the rows from the top-left to the
        ' bottom-right visible cell, inclusive: TopLeft.Row 10 and BottomRight.Row 29 give vrows
        ' 20.
        If TypeOf sender Is JalnorexSheetEx OrElse TypeOf sender Is JalnorexSheet Then
            sht = CType(sender, GrapeCity.Win.ElTabelle.Sheet)
            row = sht.TopLeft.Row
            maxRow = sht.MaxRows
            vrows = sht.BottomRight.Row - sht.TopLeft.Row + 1
            If delta > 0 Then
                '上にスクロール
                If row > 0 Then
                    ' Upward scrolling never goes above row FreezeRows. Example: row 5, distance 3
                    ' and FreezeRows 4 give 2, which is raised to 4.
                    row = row - distance
                    If row < sht.FreezeRows Then
                        row = sht.FreezeRows
                    End If
                    sht.TopLeft = New GrapeCity.Win.ElTabelle.Position(sht.TopLeft.Column, row)
                End If
            Else
                '下にスクロール
                If row + vrows < maxRow Then
                    ' Downward scrolling stops at the last row. Example: MaxRows 100, vrows 20,
                    ' row 78 and distance 3 give 81. Since 81 + 20 exceeds 100, row becomes 80 and
                    ' rows 80 to 99 are shown.
                    row = row + distance
                    If row + vrows > maxRow Then
                        row = maxRow - vrows
                    End If
                    ' Only the row changes; the left column is kept.
                    sht.TopLeft = New GrapeCity.Win.ElTabelle.Position(sht.TopLeft.Column, row)
                End If
            End If
        ElseIf TypeOf sender Is JalnorexMultiRowSheetEx OrElse TypeOf sender Is JalnorexMultiRowSheet Then
            Dim msheet As GrapeCity.Win.ElTabelle.MultiRowSheet
            msheet = CType(sender, GrapeCity.Win.ElTabelle.MultiRowSheet)
            Dim mrow As Integer
            Dim maxMRow As Integer
            Dim vmrows As Integer
            mrow = msheet.TopLeft.MRow
            maxMRow = msheet.MaxMRows
            ' Multi-row sheets scroll whole records, counting visible records the same way rows
            ' are counted above.
            vmrows = msheet.BottomRight.MRow - msheet.TopLeft.MRow + 1
            If delta > 0 Then
                '上にスクロール
                If mrow > 0 Then

                    mrow = mrow - distance
                    ' Upward record scrolling stops at record 0. Unlike the single-row branch, no
                    ' frozen area is taken into account.
                    If mrow < 0 Then
                        mrow = 0
                    End If
                    ' The new top-left is the first row of the chosen record, and the current left
                    ' column is kept.
                    msheet.TopLeft = New GrapeCity.Win.ElTabelle.MPosition(mrow, msheet.TopLeft.Column, 0)
                End If
            Else
                '下にスクロール
                If mrow + vmrows < maxMRow Then
                    mrow = mrow + distance
                    If mrow + vmrows > maxMRow Then
                        ' Downward, the record is clamped so the last record stays at the bottom,
                        ' with the same arithmetic as the single-row branch.
                        mrow = maxMRow - vmrows
                    End If
                    msheet.TopLeft = New GrapeCity.Win.ElTabelle.MPosition(mrow, msheet.TopLeft.Column, 0)
                End If
            End If
        End If
    End Sub
#End Region

#Region "実行後の状況の取得 "


    ''' <summary>
    ''' Quotes one command-line argument so that it splits back into the same single argument under
    ''' the usual Windows backslash and quote rules. The argument is wrapped in double quotes, an
    ''' inner quote becomes \", and backslashes directly before any quote, the closing one included,
    ''' are doubled. Example: a"b becomes "a\"b", and c:\dir\ becomes "c:\dir\\".
    ''' </summary>
    Public Shared Function EscapeArg(ByVal arg As String) As String
        arg = """" & arg & """"

        ' The string is scanned backwards because whether a backslash must be doubled depends on
        ' what follows it.
        Dim chars As Char() = arg.ToCharArray()
        Dim ret As String = String.Empty

        '後ろから前に見ていく
        For i As Integer = arg.Length - 1 To 0 Step -1

            '"ならエスケープする
            If chars(i) = """"c Then

                ' The wrapping quotes at index 0 and at the end stay bare. For index 0, the inner
                ' loop below has nothing to scan.
                If i = 0 OrElse i = arg.Length - 1 Then
                    '最初と最後の文字ならエスケープしない
                    ret = chars(i) & ret
                Else
                    '\を後ろに付ける
                    ret = "\" & chars(i) & ret
                End If

                '後ろから前に見ていく
                For j As Integer = i - 1 To 0 Step -1

                    ' Backslashes are doubled only while they run straight up to the quote; the
                    ' first other character ends the run and is handled by the outer loop.
                    ' Backslashes elsewhere, such as the one in c:\dir, are copied once.
                    If chars(j) <> "\"c Then
                        '\以外ならループを抜ける
                        Exit For
                    Else
                        '\を2つ後ろに付ける
                        ret = "\\" & ret
                        ' Moving i to j makes the outer loop resume before the backslashes already
                        ' emitted, so none is written twice.
                        i = j
                    End If
                Next
            Else
                '通常文字はそのまま出力
                ret = chars(i) & ret
            End If
        Next

        ' The result was built by prepending, so it is in the original order.
        Return ret
    End Function

    ''' <summary>
    ''' 現在アクティブなフォームがEssamProgressForm(Reflesh不可)である場合、そのメイン・コントロールにRefleshを行う。
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Public Shared Sub RefreshActiveForm()
        ' Form.ActiveForm is Nothing when no form of this application is active, and nothing
        ' happens then.
        Dim activeForm As Form = Form.ActiveForm
        If Not activeForm Is Nothing Then
            If (TypeOf activeForm Is JalnorexProgressForm) = True Then
                ' A JalnorexProgressForm is refreshed through Invoke, which runs Refresh on the
                ' thread that owns the form and blocks until it is done. Other active forms are
                ' refreshed directly on the calling thread.
                activeForm.Invoke(New MethodInvoker(AddressOf activeForm.Refresh))
            Else
                activeForm.Refresh()
            End If
        End If
    End Sub

#End Region

#Region "文字列処理 "

#Region "ランダムパスワード生成 "
    ''' <summary>
    ''' 62 characters: the ten digits plus the lower- and upper-case Latin letters. Every generated
    ''' password therefore already passes the letters-and-digits check in PasswordCheck.
    ''' </summary>
    Shared passwordChars As Char() = "0123456789abcdefghijklmnopqrstuvwxyzABCDEFGHIJKLMNOPQRSTUVWXYZ".ToCharArray()

    ''' <summary>
    ''' ランダムなパスワースを生成するメソッド
    ''' </summary>
    ''' <param name="length">パスワード文字列長</param>
    ''' <param name="seed">乱数シード(省略の場合、暗号論的乱数を使用)</param>
    ''' <returns></returns>
    ''' <remarks>
    ''' パスワード条件に沿ったパスワードを生成する。
    ''' シードの指定がある場合、域となって同じものが生成される。
    ''' </remarks>
    Public Shared Function GeneratePassword(ByVal length As Integer, ByVal account As String, ByVal fullname As String, Optional ByVal seed As Integer = -1) As String

        ' Only one generator is created: a cryptographic one when seed is -1, otherwise a Random
        ' seeded with seed. The same seed, length, account and fullname then always produce the
        ' same password.
        Dim randomizer As Random = Nothing
        Dim secureRandom As System.Security.Cryptography.RandomNumberGenerator = Nothing
        Dim passwordBuilder As System.Text.StringBuilder

        'ランダム関数
        If seed = -1 Then
            secureRandom = System.Security.Cryptography.RandomNumberGenerator.Create()
        Else
            randomizer = New Random(seed)
        End If

        ' Candidates are drawn until PasswordCheck accepts one. After 100001 rejected candidates
        ' the method gives up and returns String.Empty.
        Dim kasanari As Integer = 0
        Do
            'パスワード文字列長分文字列を生成
            passwordBuilder = New System.Text.StringBuilder(length)

            ' One character is drawn per position. A length below 6 can never pass PasswordCheck,
            ' so such calls always end with String.Empty after all attempts.
            For i As Integer = 0 To length - 1
                Dim c As Char
                Dim idx As Integer
                If secureRandom Is Nothing Then
                    ' Random.Next(62) gives a value from 0 to 61.
                    idx = randomizer.Next(passwordChars.Length)
                Else
                    ' NextSecureIndex gives an unbiased index drawn from the cryptographic
                    ' generator.
                    idx = NextSecureIndex(secureRandom, passwordChars.Length)
                End If
                c = passwordChars(idx)
                passwordBuilder.Append(c)
            Next i

            'パスワードバリデーションチェックを行い
            If PasswordCheck(passwordBuilder.ToString(), account, fullname) = String.Empty Then
                'OKなら終了
                Return passwordBuilder.ToString()
            End If
            kasanari = kasanari + 1
        Loop Until kasanari > 100000

        ' String.Empty tells the caller that no acceptable password was found.
        Return String.Empty

    End Function

    ''' <summary>
    ''' Returns "" when password passes, and otherwise the message of the first rule it breaks. The
    ''' rules are checked in order: length, letters and digits only, no piece of the account, no
    ''' piece of the name, at least three character kinds. account and fullname must not be Nothing,
    ''' because Split is called on them.
    ''' </summary>
    Public Shared Function PasswordCheck(ByVal password As String, ByVal account As String, ByVal fullname As String) As String

        'パスワード仕様
        '6文字以上、英数大小、記号の内、３種類以上組み合わせた文字列
        '　UserIDは不可
        '　名称は不可

        '長さチェック
        If password.Length < 6 Then
            ' Six characters minimum, so "abc12" fails here.
            Return "パスワードは６文字以上を指定してください。"
        End If

        '半角英数字のみチェック
        If System.Text.RegularExpressions.Regex.IsMatch(password, "^[a-zA-Z0-9]+$") = False Then
            Return "パスワードは半角英数を指定してください。"
        End If

        ' Each piece of account between the listed separators, tab included, that has three or
        ' more characters is searched for anywhere in the password, ignoring case. Example:
        ' account "abc.defg" gives the pieces "abc" and "defg", so the password "xDEFG12a" is
        ' refused. "ab-cd" gives no piece long enough to check.
        Dim accounts As String() = Nothing
        For Each acc As String In account.Split(","c, "."c, "―"c, "-"c, "_"c, " "c, "#"c, ControlChars.Tab)
            'スペース区切りで文字を分割し、短すぎる者は除外する
            If acc.Length >= 3 AndAlso password.ToUpper.LastIndexOf(acc.ToUpper) > -1 Then
                Return "このパスワード文字列は、WindowsユーザIDに含まれているので使用できません。"
            End If
        Next

        ' Same rule for fullname, applied after account, so a piece found in both reports the
        ' account message.
        For Each nam As String In fullname.Split(","c, "."c, "―"c, "-"c, "_"c, " "c, "#"c, ControlChars.Tab)
            'スペース区切りで文字を分割し、短すぎる者は除外する
            If nam.Length >= 3 AndAlso password.ToUpper.LastIndexOf(nam.ToUpper) > -1 Then
                Return "このパスワード文字列は、名称に含まれているので使用できません。"
            End If
        Next

        ' cnt counts how many of four character kinds occur at least once.
        Dim cnt As Integer = 0
        '英小文字があればカウントアップ
        If (System.Text.RegularExpressions.Regex.IsMatch(password, "[a-z]")) = True Then
            cnt = cnt + 1
        End If

        '英大文字があればカウントアップ
        If (System.Text.RegularExpressions.Regex.IsMatch(password, "[A-Z]")) = True Then
            cnt = cnt + 1
        End If

        '数字があればカウントアップ
        If (System.Text.RegularExpressions.Regex.IsMatch(password, "[0-9]")) = True Then
            cnt = cnt + 1
        End If

        '記号があればカウントアップ
        If (System.Text.RegularExpressions.Regex.IsMatch(password, "[^a-zA-Z0-9]")) = True Then
            cnt = cnt + 1
        End If

        ' Only letters and digits can reach this point, so cnt reaches 3 only when a lower-case
        ' letter, an upper-case letter and a digit are all present. "abc123" counts 2 and is
        ' refused; "aB1234" counts 3 and passes.
        If cnt < 3 Then
            Return "英大文字、英小文字、数字、記号のうち３つ以上の組み合わせでパスワードを設定する必要があります。"
        Else
            Return String.Empty
        End If

    End Function


    ''' <summary>
    ''' 暗号論的乱数で0以上maxValue未満のインデックスを求める
    ''' </summary>
    ''' <param name="rng">乱数生成器</param>
    ''' <param name="maxValue">上限値(含まない)</param>
    ''' <returns>インデックス</returns>
    ''' <remarks>偏りを避けるため、範囲外の値は読み捨てる</remarks>
    Private Shared Function NextSecureIndex(ByVal rng As System.Security.Cryptography.RandomNumberGenerator, ByVal maxValue As Integer) As Integer
        ' Four random bytes form one unsigned 32-bit value.
        Dim buffer(3) As Byte
        ' limit is the largest multiple of maxValue not above UInteger.MaxValue. For maxValue =
        ' 62, UInteger.MaxValue Mod 62 is 3, so limit is 4294967292. Values from 4294967292 to
        ' 4294967295 are drawn again, which keeps each index from 0 to 61 equally likely. maxValue
        ' must be positive, since Mod by zero throws.
        Dim limit As UInteger = UInteger.MaxValue - (UInteger.MaxValue Mod CUInt(maxValue))
        Dim value As UInteger
        Do
            rng.GetBytes(buffer)
            value = BitConverter.ToUInt32(buffer, 0)
        Loop While value >= limit
        ' The remainder is below maxValue, so it fits an Integer and is a valid index.
        Return CInt(value Mod CUInt(maxValue))
    End Function
#End Region
#End Region

#Region "ePAP Icon"

    ''' <summary>
    ''' Shared icon for the main form. It is Nothing until SetePAPIcon has been called, and every
    ''' caller in the process shares the one stored reference.
    ''' </summary>
    Private Shared m_Icon As System.Drawing.Icon

    ''' <summary>
    ''' メインフォームのアイコン画像を取得します
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetePAPIcon() As Icon
        ' Returns the stored reference, which is Nothing before any call to SetePAPIcon.
        Return UIUtil.m_Icon
    End Function

    ''' <summary>
    ''' メインフォームのアイコン画像を設定します
    ''' </summary>
    ''' <param name="value"></param>
    ''' <remarks></remarks>
    <EditorBrowsable(EditorBrowsableState.Never)> _
    Friend Shared Sub SetePAPIcon(ByVal value As Icon)
        ' Friend limits callers to this assembly, and EditorBrowsable Never hides the method from
        ' code completion.
        m_Icon = value
    End Sub

#End Region

#Region "メッセージ系（改変）"

    ''' <summary>
    ''' Flags allows the members to be combined with Or. JalnorexBeep combines SND_ASYNC,
    ''' SND_NODEFAULT and SND_ALIAS into &amp;H10003.
    ''' </summary>
    <Flags()> _
    Public Enum PlaySoundFlags As Integer
        SND_SYNC = &H0 ' play synchronously (default) 
        SND_ASYNC = &H1 ' play asynchronously 
        SND_NODEFAULT = &H2 ' silence (!default) if sound not found 
        SND_MEMORY = &H4 ' pszSound points to a memory file
        SND_LOOP = &H8 ' loop the sound until next sndPlaySound 
        SND_NOSTOP = &H10 ' don't stop any currently playing sound 
        SND_NOWAIT = &H2000 ' don't wait if the driver is busy 
        ''' <summary>
        ''' SND_ALIAS_ID (&amp;H110000) contains the SND_ALIAS bit, and SND_RESOURCE (&amp;H40004)
        ''' contains the SND_MEMORY bit. A test for one of those single bits therefore also matches
        ''' the combined members.
        ''' </summary>
        SND_ALIAS = &H10000 ' name is a registry alias 
        SND_ALIAS_ID = &H110000 ' alias is a predefined ID
        SND_FILENAME = &H20000 ' name is file name 
        SND_RESOURCE = &H40004 ' name is resource name or atom 
        SND_PURGE = &H40 ' purge non-static events for task
        SND_APPLICATION = &H80 ' look for application specific association
    End Enum

    ''' <summary>
    ''' 上書き連動の状態
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum TextState As Integer
        ''' <summary>通常(手動入力)</summary>
        Syudo = 0
        ''' <summary>上書き</summary>
        Uwagaki = 1
        ''' <summary>連動</summary>
        Rendo = 2
        ''' <summary>通常(ReadOnly)</summary>
        RendoReadOnly = 3
    End Enum

    ''' <summary>
    ''' Declares the Win32 PlaySound function from winmm.dll; CharSet Auto passes the sound name as
    ''' Unicode on current Windows. The Boolean result reports whether the sound started, and
    ''' JalnorexBeep ignores it.
    ''' </summary>
    <DllImportAttribute("winmm.dll", EntryPoint:="PlaySound", CharSet:=Runtime.InteropServices.CharSet.Auto)> _
    Private Shared Function PlaySound(ByVal pszSound As String, ByVal hmod As IntPtr, ByVal fdwSound As PlaySoundFlags) As Boolean
    End Function

#Region "Pap05の共通メッセージボックス"

    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="MessageParam1">置換パラメータ1(省略可)</param>
    ''' <param name="MessageStr1">置換文字１</param>
    ''' <param name="MessageParam2">置換パラメータ2(省略可)</param>
    ''' <param name="MessageStr2">置換文字2</param>
    ''' <param name="MessageParam3">置換パラメータ3(省略可)</param>
    ''' <param name="MessageStr3">置換文字3</param>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' </remarks>
    ''' <history Version="INCロットF" Date="2013.10.16">
    '''     MessageDialogResult2のReturnCodeに対応（KNJB0080）
    ''' </history>
    Public Overloads Shared Function ShowMessage2(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                Optional ByVal MessageParam1 As String = "", Optional ByVal MessageStr1 As String = "", _
                Optional ByVal MessageParam2 As String = "", Optional ByVal MessageStr2 As String = "", _
                Optional ByVal MessageParam3 As String = "", Optional ByVal MessageStr3 As String = "") As MessageDialogResult2

        ' Same gap-free packing of up to three pairs as ShowMessage; Params stays Nothing when no
        ' names are given.
        Dim i As Integer = -1
        Dim Params As Pap05.Framework.Data.MessageParameter()

        If MessageParam1 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam1
            Params(i).ChangeString = MessageStr1
        End If
        If MessageParam2 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam2
            Params(i).ChangeString = MessageStr2
        End If
        If MessageParam3 <> "" Then
            i = i + 1
            ReDim Preserve Params(i)
            Params(i) = New Pap05.Framework.Data.MessageParameter
            Params(i).Parameter = MessageParam3
            Params(i).ChangeString = MessageStr3
        End If
        ' The array overload returns the window's MessageDialogResult2.
        Return UIUtil.ShowMessage2(UserContext, MessageID, Params)
    End Function

    ''' <summary>
    ''' メッセージをメッセージ表から取得して表示する関数Pap05の場合 
    ''' </summary>
    ''' <param name="UserContext">ユーザー情報</param>
    ''' <param name="MessageID">メッセージID</param>
    ''' <param name="Parameters">置換パラメータの配列</param>
    ''' <remarks>
    ''' 指定されたMessageIDの置換パラメータを文字列に置換して表示する
    ''' Parameterの存在するメッセージで使用する。例:エラーコード(&&1)は無効です
    ''' </remarks>
    ''' <history Version="INCロットF" Date="2013.10.16">
    '''     MessageDialogResult2のReturnCodeに対応（KNJB0080）
    ''' </history>
    Public Overloads Shared Function ShowMessage2(ByVal UserContext As Pap05.Framework.Data.UserContextData, ByVal MessageID As String, _
                ByVal Parameters() As Pap05.Framework.Data.MessageParameter) As MessageDialogResult2

        ' メッセージ基本情報を取得
        Dim MessageInfoLogic As New Pap05.Framework.UI.ServiceGateway.FwkMessageInfoLogicGW
        Dim infoData As Pap05.Framework.Data.MessageInfoData2
        ' Uses GetMessageInfoEX2, whose record also carries the custom button texts, HTML flag,
        ' output size and initial focus read below.
        infoData = MessageInfoLogic.GetMessageInfoEX2(UserContext, MessageID, Parameters)

        ' A missing message ID gets the same error-level fallback as ShowMessage. Its custom
        ' button texts stay unset, so it takes the standard-button path.
        If infoData Is Nothing Then

            '　存在しない場合
            infoData = New Pap05.Framework.Data.MessageInfoData2
            infoData.MessageID = MessageID
            infoData.MessageTitle = "エラー"
            infoData.MessageContents = "メッセージが存在しませんでした。MessageID=" & MessageID
            infoData.MessageLevel = MessageLevel.エラー

        End If
        'Pap05の共通メッセージボックス(frmFwkMessageInfo2)の表示可否
        Dim UseCommonMessageWindow As Boolean = False
        '「任意ボタン１～４」に表示する文字列が入力されていた場合、
        '共通メッセージボックス(frmFwkMessageInfo2)を使用する。
        If NullReplace.NStr(infoData.CustomBottomText1) <> "" Or _
        NullReplace.NStr(infoData.CustomBottomText2) <> "" Or _
        NullReplace.NStr(infoData.CustomBottomText3) <> "" Or _
        NullReplace.NStr(infoData.CustomBottomText4) <> "" Then
            UseCommonMessageWindow = True
        End If

        ' If any of the four custom button texts is non-empty, the custom-button window is used.
        ' MessageLevel then chooses only the icon, because the buttons come from the record handed
        ' to the window.
        If UseCommonMessageWindow Then
            ' Zero is MessageBoxIcon.None, used for a level not listed.
            Dim dialogIcon As MessageBoxIcon = CType(0, MessageBoxIcon)
            Select Case infoData.MessageLevel

                Case MessageLevel.エラー
                    dialogIcon = MessageBoxIcon.Error

                Case MessageLevel.ワーニング
                    ' MessageBoxIcon.Warning and MessageBoxIcon.Exclamation share one numeric
                    ' value, so these icons match the ones chosen on the standard path.
                    dialogIcon = MessageBoxIcon.Warning

                Case MessageLevel.インフォメーション
                    dialogIcon = MessageBoxIcon.Information

                Case MessageLevel.確認2択
                    dialogIcon = MessageBoxIcon.Question

                Case MessageLevel.確認3択
                    dialogIcon = MessageBoxIcon.Question

                Case MessageLevel.警告
                    dialogIcon = MessageBoxIcon.Warning

                Case MessageLevel.警告2
                    dialogIcon = MessageBoxIcon.Warning

            End Select
            ' UserContext.User must be set, because IsKomonsakiUser is read from it. The whole
            ' record is passed to the window.
            Dim DialogWindow As New frmFwkMessageInfo2(infoData.MessageTitle, infoData.MessageContents, _
                                                       dialogIcon, UserContext.User.IsKomonsakiUser, infoData)

            Dim ret As MessageDialogResult2

            ' メッセージウィンドウをダイアログ表示してボタン押下結果を受け取る
            DialogWindow.ShowDialog()
            ' The result comes from the window's MessageDialogResult property after it closes, not
            ' from the value ShowDialog returns.
            ret = DialogWindow.MessageDialogResult
            Return ret
        End If

        ' 表示するメッセージダイアログの設定を初期化する
        Dim dialogButtons As MessageBoxButtons = CType(0, MessageBoxButtons)
        ' Standard path: same level-to-button mapping as ShowMessage, and the record's HTML flag,
        ' output size and initial focus are passed on.
        Dim dialogIcon2 As MessageBoxIcon = CType(0, MessageBoxIcon)
        Dim showSupport As Boolean = False ' サポート用の詳細エリアは表示しない

        ' メッセージレベルに応じて使用するダイアログボタンとアイコンを設定する
        Select Case infoData.MessageLevel

            Case MessageLevel.エラー
                dialogButtons = MessageBoxButtons.OK
                dialogIcon2 = MessageBoxIcon.Error

            Case MessageLevel.ワーニング
                dialogButtons = MessageBoxButtons.OK
                dialogIcon2 = MessageBoxIcon.Exclamation

            Case MessageLevel.インフォメーション
                dialogButtons = MessageBoxButtons.OK
                dialogIcon2 = MessageBoxIcon.Information

            Case MessageLevel.確認2択
                dialogButtons = MessageBoxButtons.YesNo
                dialogIcon2 = MessageBoxIcon.Question

            Case MessageLevel.確認3択
                dialogButtons = MessageBoxButtons.YesNoCancel
                dialogIcon2 = MessageBoxIcon.Question

            Case MessageLevel.警告
                dialogButtons = MessageBoxButtons.YesNo
                dialogIcon2 = MessageBoxIcon.Exclamation

            Case MessageLevel.警告2
                dialogButtons = MessageBoxButtons.OKCancel
                dialogIcon2 = MessageBoxIcon.Exclamation

        End Select

        ' ダイアログウィンドウを作成する
        Dim DialogWindow2 As New frmFwkMessageInfo2(infoData.MessageTitle, infoData.MessageContents, _
                                                  dialogButtons, dialogIcon2, infoData.MessageIsHTML, infoData.OutputSize, infoData.ButtonInitFocus, _
                                                  UserContext.User.IsKomonsakiUser, showSupport)
        Dim ret2 As MessageDialogResult2
        ' メッセージウィンドウをダイアログ表示してボタン押下結果を受け取る
        DialogWindow2.ShowDialog()
        ' As on the custom path, the result is read from the window after it closes.
        ret2 = DialogWindow2.MessageDialogResult
        Return ret2
    End Function

#End Region

#Region "一般的なメッセージボックス表示処理"

#Region "インフォメーション用"

    ''' <summary>
    ''' インフォメーション用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowInfomationMessage2(ByVal UserContext As UserContextData, ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.OK, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2
        ' Forwards to the full overload with a Nothing exception.
        Return ShowInfomationMessage2(UserContext, text, Nothing, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, showSupport)
    End Function

    ''' <summary>
    ''' インフォメーション用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowInfomationMessage2(ByVal UserContext As UserContextData, ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Information, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.OK, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2

        ' UserContext and its User must not be Nothing, because IsKomonsakiUser is read here. The
        ' title is fixed; everything else comes from the arguments.
        Dim frm As New frmFwkMessageInfo2("インフォメーション", text, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, _
                                          UserContext.User.IsKomonsakiUser, showSupport, ex)
        Dim ret As MessageDialogResult2
        ' ret is first set to Nothing and then to the form's MessageDialogResult after ShowDialog
        ' returns; the value ShowDialog itself returns is not used.
        ret = Nothing
        frm.ShowDialog()
        ret = frm.MessageDialogResult
        Return ret
    End Function
#End Region

#Region "確認用"

    ''' <summary>
    ''' 確認用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowConfirmMessage2(ByVal UserContext As UserContextData, ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNo, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.No, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2
        ' Confirmation defaults the initial focus to No, while the other three kinds default to
        ' OK.
        Return ShowConfirmMessage2(UserContext, text, Nothing, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, showSupport)
    End Function

    ''' <summary>
    ''' 確認用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowConfirmMessage2(ByVal UserContext As UserContextData, ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.YesNo, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Question, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.No, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2

        ' Same construction as the information variant, with the confirmation title.
        Dim frm As New frmFwkMessageInfo2("確認", text, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, _
                                          UserContext.User.IsKomonsakiUser, showSupport, ex)
        Dim ret As MessageDialogResult2
        ret = Nothing
        frm.ShowDialog()
        ret = frm.MessageDialogResult
        Return ret
    End Function
#End Region

#Region "ワーニング用 "
    ''' <summary>
    ''' ワーニング用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowWarningMessage2(ByVal UserContext As UserContextData, ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.OK, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2
        ' The warning variants default to the exclamation icon.
        Return ShowWarningMessage2(UserContext, text, Nothing, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, showSupport)
    End Function

    ''' <summary>
    ''' ワーニング用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowWarningMessage2(ByVal UserContext As UserContextData, ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Exclamation, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.OK, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2

        ' Same construction, with the warning title.
        Dim frm As New frmFwkMessageInfo2("ワーニング", text, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, _
                                          UserContext.User.IsKomonsakiUser, showSupport, ex)
        Dim ret As MessageDialogResult2
        ret = Nothing
        frm.ShowDialog()
        ret = frm.MessageDialogResult
        Return ret
    End Function
#End Region

#Region "エラー用"
    ''' <summary>
    ''' エラー用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowErrorMessage2(ByVal UserContext As UserContextData, ByVal text As String, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.OK, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2
        ' Forwards with a Nothing exception.
        Return ShowErrorMessage2(UserContext, text, Nothing, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, showSupport)
    End Function

    ''' <summary>
    ''' エラー用メッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="ex">発生した例外クラス</param>
    ''' <param name="buttons">表示するボタンの種類</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowErrorMessage2(ByVal UserContext As UserContextData, ByVal text As String, ByVal ex As Exception, _
        Optional ByVal buttons As MessageBoxButtons = MessageBoxButtons.OK, _
        Optional ByVal icon As MessageBoxIcon = MessageBoxIcon.Error, _
        Optional ByVal HTMLMessageFlg As Boolean = False, _
        Optional ByVal OutputSize As OutputSize = Data.OutputSize.Small, _
        Optional ByVal ButtonInitFocus As MessageButtonInitFocus = MessageButtonInitFocus.OK, _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2

        ' Same construction, with the error title.
        Dim frm As New frmFwkMessageInfo2("エラー", text, buttons, icon, HTMLMessageFlg, OutputSize, ButtonInitFocus, _
                                          UserContext.User.IsKomonsakiUser, showSupport, ex)
        Dim ret As MessageDialogResult2
        ret = Nothing
        frm.ShowDialog()
        ret = frm.MessageDialogResult
        Return ret
    End Function
#End Region

#Region "独自文面用ボタン用"
    ''' <summary>
    ''' 独自文面ボタン付きメッセージボックスの表示処理
    ''' </summary>
    ''' <param name="UserContext">ユーザーコンテスト</param>
    ''' <param name="MessageTitle">タイトル名</param>
    ''' <param name="text">メッセージボックスのテキスト</param>
    ''' <param name="icon">表示するアイコンの種類</param>
    ''' <param name="HTMLMessageFlg">メッセージをＨＴＭＬで表示するかの識別子</param>
    ''' <param name="OutputSize">表示するウィンドウの大きさ</param>
    ''' <param name="CustomBottomText1">任意ボタン1ラベル</param>
    ''' <param name="CustomBottomBackColor1">任意ボタン1背景色（16進数)	FFFFFFの形</param>
    ''' <param name="CustomBottomTextColor1">任意ボタン1文字色（16進数）	FFFFFFの形</param>
    ''' <param name="CustomBottomText2">任意ボタン2ラベル</param>
    ''' <param name="CustomBottomBackColor2">任意ボタン2背景色（16進数)	FFFFFFの形</param>
    ''' <param name="CustomBottomTextColor2">任意ボタン2文字色（16進数）	FFFFFFの形</param>
    ''' <param name="CustomBottomText3">任意ボタン3ラベル</param>
    ''' <param name="CustomBottomBackColor3">任意ボタン3背景色（16進数)	FFFFFFの形</param>
    ''' <param name="CustomBottomTextColor3">任意ボタン3文字色（16進数）	FFFFFFの形</param>
    ''' <param name="CustomBottomText4">任意ボタン4ラベル</param>
    ''' <param name="CustomBottomBackColor4">任意ボタン4背景色（16進数)	FFFFFFの形</param>
    ''' <param name="CustomBottomTextColor4">任意ボタン4文字色（16進数）	FFFFFFの形</param>
    ''' <param name="CustomInitReturnCode">選択された時に返値となる数値。</param>
    ''' <param name="ButtonInitFocus">デフォルトに選択されているボタンを決定する</param>
    ''' <param name="showSupport">サポート用詳細エリアの有無</param>
    ''' <returns>ユーザーが押下したボタン情報</returns>
    Public Overloads Shared Function ShowCustomButtonMessage2(ByVal UserContext As UserContextData, _
    ByVal MessageTitle As String, _
    ByVal text As String, _
    ByVal icon As MessageBoxIcon, _
    ByVal HTMLMessageFlg As Boolean, _
    Optional ByVal OutputSize As OutputSize = Data.OutputSize.Normal, _
    Optional CustomBottomText1 As String = "", _
    Optional CustomBottomBackColor1 As String = "", _
    Optional CustomBottomTextColor1 As String = "", _
    Optional CustomBottomText2 As String = "", _
    Optional CustomBottomBackColor2 As String = "", _
    Optional CustomBottomTextColor2 As String = "", _
    Optional CustomBottomText3 As String = "", _
    Optional CustomBottomBackColor3 As String = "", _
    Optional CustomBottomTextColor3 As String = "", _
    Optional CustomBottomText4 As String = "", _
    Optional CustomBottomBackColor4 As String = "", _
    Optional CustomBottomTextColor4 As String = "", _
    Optional ByVal CustomInitReturnCode As MessageDialogResult2 = CType(0, MessageDialogResult2), _
    Optional ByVal ButtonInitFocus As MessageButtonInitFocus = CType(0, MessageButtonInitFocus), _
        Optional ByVal showSupport As Boolean = False) As MessageDialogResult2

        ' Builds the custom-button window directly from the arguments, with no message-table
        ' lookup. MessageTitle is used as given, and each of the four buttons takes a label and
        ' two colours written as hex strings. CustomInitReturnCode and ButtonInitFocus default to
        ' the zero value of their enums. OutputSize defaults to Normal here, unlike the Small
        ' default of the other *2 variants.
        Dim frm As New frmFwkMessageInfo2(MessageTitle, _
                                         text, _
                                         icon, _
                                         HTMLMessageFlg, _
                                         UserContext.User.IsKomonsakiUser, _
                                         OutputSize, _
                                         CustomBottomText1, _
                                         CustomBottomBackColor1, _
                                         CustomBottomTextColor1, _
                                         CustomBottomText2, _
                                         CustomBottomBackColor2, _
                                         CustomBottomTextColor2, _
                                         CustomBottomText3, _
                                         CustomBottomBackColor3, _
                                         CustomBottomTextColor3, _
                                         CustomBottomText4, _
                                         CustomBottomBackColor4, _
                                         CustomBottomTextColor4, _
                                         CustomInitReturnCode, _
                                         ButtonInitFocus, showSupport)
        Dim ret As MessageDialogResult2
        ret = Nothing
        frm.ShowDialog()
        ' The result is the window's MessageDialogResult, read after the window closes.
        ret = frm.MessageDialogResult
        Return ret
    End Function
#End Region

#End Region

#End Region

End Class
