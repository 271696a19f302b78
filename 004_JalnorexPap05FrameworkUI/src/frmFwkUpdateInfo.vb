Option Strict Off
Option Explicit On

Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library

''' <summary>
''' お知らせ情報画面（ログイン時・ステータスバーの緊急のお知らせから表示）
''' </summary>
''' <remarks>
''' e-PAPアップデート通知画面に、ダウンロードお知らせ情報（DwldUtil.CheckDwldInfo の DwldInfo）と
''' 重要なお知らせ（JuyoInfo）の一覧を加えたものです。
''' 「このままe-PAPにログインする」は OK を返し、「お知らせを見る」は IsNewsOpen を立てて OK を返します（ダイアログでない、クラウドのログイン時は、お知らせ画面 frmCmmInfo を開いて閉じます）。
''' </remarks>
Public Class frmFwkUpdateInfo
    Inherits frmUpdateInfo

    ''' <summary>
    ''' WithEvents is needed so that btnNews_Click can use Handles btnNews.Click.
    ''' </summary>
    Friend WithEvents txtInfo As System.Windows.Forms.TextBox
    Friend WithEvents btnNews As Framework.UI.JalnorexButton

    ''' <summary>ログインユーザーID</summary>
    Public Property UserID As String = String.Empty
    ''' <summary>ユーザーコンテキスト</summary>
    Public Property UserContext As UserContextData
    ''' <summary>未読のダウンロードお知らせ情報（ReadKbn, NoticeKbn, NoticeID, Contents, UpdateTime, PublicDate）</summary>
    Public Property DwldInfo As DataTable
    ''' <summary>重要なお知らせ</summary>
    Public Property JuyoInfo As InfoResultModel
    ''' <summary>ステータスバーの障害・緊急のお知らせから開かれたか</summary>
    Public Property IsStatusbarOpen As Boolean = False
    ''' <summary>「お知らせを見る」で閉じられたか</summary>
    Public Property IsNewsOpen As Boolean = False

    ''' <summary>
    ''' The extra controls are built in code on top of the base frmUpdateInfo layout, and the base
    ''' buttons are moved to make room.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        Me.txtInfo = New System.Windows.Forms.TextBox
        Me.btnNews = New Framework.UI.JalnorexButton
        Me.txtInfo.Multiline = True
        Me.txtInfo.ReadOnly = True
        Me.txtInfo.ScrollBars = ScrollBars.Vertical
        Me.txtInfo.BackColor = System.Drawing.Color.White
        Me.txtInfo.Location = New System.Drawing.Point(40, 112)
        Me.txtInfo.Size = New System.Drawing.Size(344, 120)
        Me.txtInfo.Name = "txtInfo"
        Me.btnNews.Location = New System.Drawing.Point(32, 288)
        Me.btnNews.Size = New System.Drawing.Size(176, 32)
        Me.btnNews.Name = "btnNews"
        Me.btnNews.Text = "お知らせを見る"
        ' A DialogResult on the button closes a modal dialog with OK by itself, so a caller tells
        ' "see news" from "log in" only through IsNewsOpen.
        Me.btnNews.DialogResult = System.Windows.Forms.DialogResult.OK
        ' Both base buttons move up to y=248 so the text box (112 to 232) and btnNews at y=288 fit
        ' in the 332-high client area.
        Me.btnUpdateOpen.Location = New System.Drawing.Point(32, 248)
        Me.btnLogin.Location = New System.Drawing.Point(216, 248)
        Me.btnLogin.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.ClientSize = New System.Drawing.Size(416, 332)
        Me.Controls.Add(Me.txtInfo)
        Me.Controls.Add(Me.btnNews)
        Me.Name = "frmFwkUpdateInfo"
        Me.Text = "お知らせ"
    End Sub

    ''' <summary>
    ''' Load reads the public properties, so UserContext, DwldInfo, JuyoInfo and IsStatusbarOpen
    ''' must be set before the form is shown.
    ''' </summary>
    Private Sub frmFwkUpdateInfo_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        Dim sb As New System.Text.StringBuilder
        ' Important notices come first, one line each with the publish date in yyyy/MM/dd format;
        ' ShogaiKbn True picks the system-failure wording, and False picks the general wording.
        If JuyoInfo IsNot Nothing AndAlso JuyoInfo.JuyoInfoList IsNot Nothing Then
            For Each j As JuyoInfoItem In JuyoInfo.JuyoInfoList
                sb.AppendLine(j.PublicDateFrom.ToString("yyyy/MM/dd") & " " & _
                              If(j.ShogaiKbn, "システム障害のお知らせがあります。", "重要なお知らせがあります。"))
            Next
        End If
        If DwldInfo IsNot Nothing Then
            ' Each download notice adds one line, its PublicDate then its Contents, both passed
            ' through NullReplace.NStr.
            For Each row As DataRow In DwldInfo.Rows
                sb.AppendLine(NullReplace.NStr(row("PublicDate")) & " " & NullReplace.NStr(row("Contents")))
            Next
        End If
        txtInfo.Text = sb.ToString
        ' When there are no download rows, only important notices can be listed, so the base
        ' label's message is replaced with the generic "there is news" text.
        If DwldInfo Is Nothing OrElse DwldInfo.Rows.Count = 0 Then
            lblMessage1.Text = "お知らせがあります。"
        End If
        ' When the form is opened from the status bar the user is already logged in, so the login
        ' button is relabelled as Close.
        If IsStatusbarOpen Then
            btnLogin.Text = "閉じる"
        End If
    End Sub

    ''' <summary>
    ''' IsNewsOpen is set first so that it is already True when a modal dialog is closed by the
    ''' button's DialogResult.
    ''' </summary>
    Private Sub btnNews_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btnNews.Click
        IsNewsOpen = True
        ' When shown modelessly, the DialogResult does not close the form, so it closes itself; in
        ' the cloud edition it first opens frmCmmInfo.
        If Not Modal Then
            If AccessController.Instance.isCloud Then FormController.Instance.OpenAppend("frmCmmInfo", Nothing, Nothing)
            Close()
        End If
    End Sub
End Class
