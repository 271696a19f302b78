Imports Infragistics.Win.Misc
Imports System.Runtime.InteropServices
Imports System.ComponentModel
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway

Public Class JalnorexKinokyokaInfoButton

    Public WithEvents TergetControl As System.Windows.Forms.Control

    ''' <summary>
    ''' Holds the login settings fetched on the most recent click. It is reloaded on every click and
    ''' read only inside infoButton_Click.
    ''' </summary>
    Private HirobaData As Data.HirobaLoginData
    Private m_Usercontext As UserContextData
    Private m_SubSystemID As String
    ''' <summary>
    ''' The three revision numbers go with SubSystemID, FormID and ControlID into each
    ''' SetKinoKyokaDispManageInfo call, so all six must be set before the context menu is used.
    ''' </summary>
    Private m_Revision1 As Integer
    Private m_Revision2 As Integer
    Private m_Revision3 As Integer
    Private m_FormID As String
    Private m_ControlID As String
    ''' <summary>
    ''' When InfoKbn is "1" this is a template whose {#userid} and {#password} tokens are replaced
    ''' before launch. For any other InfoKbn it is started exactly as given.
    ''' </summary>
    Private m_LinkURL As String
    Private m_InfoKbn As String
    Private m_LocationX As Integer
    Private m_LocationY As Integer
    Private m_ToolTipText As String

    Public Property Usercontext() As UserContextData
        Get
            Return Me.m_Usercontext
        End Get
        Set(ByVal Value As UserContextData)
            Me.m_Usercontext = Value
        End Set
    End Property

    Public Property SubSystemID() As String
        Get
            Return Me.m_SubSystemID
        End Get
        Set(ByVal Value As String)
            Me.m_SubSystemID = Value
        End Set
    End Property

    Public Property Revision1() As Integer
        Get
            Return Me.m_Revision1
        End Get
        Set(ByVal Value As Integer)
            Me.m_Revision1 = Value
        End Set
    End Property

    Public Property Revision2() As Integer
        Get
            Return Me.m_Revision2
        End Get
        Set(ByVal Value As Integer)
            Me.m_Revision2 = Value
        End Set
    End Property

    Public Property Revision3() As Integer
        Get
            Return Me.m_Revision3
        End Get
        Set(ByVal Value As Integer)
            Me.m_Revision3 = Value
        End Set
    End Property

    Public Property FormID() As String
        Get
            Return Me.m_FormID
        End Get
        Set(ByVal Value As String)
            Me.m_FormID = Value
        End Set
    End Property

    Public Property ControlID() As String
        Get
            Return Me.m_ControlID
        End Get
        Set(ByVal Value As String)
            Me.m_ControlID = Value
        End Set
    End Property

    Public Property LinkURL() As String
        Get
            Return Me.m_LinkURL
        End Get
        Set(ByVal Value As String)
            Me.m_LinkURL = Value
        End Set
    End Property

    Public Property InfoKbn() As String
        Get
            Return Me.m_InfoKbn
        End Get
        Set(ByVal Value As String)
            Me.m_InfoKbn = Value
        End Set
    End Property

    Public Property LocationX() As Integer
        Get
            Return Me.m_LocationX
        End Get
        Set(ByVal Value As Integer)
            Me.m_LocationX = Value
        End Set
    End Property

    Public Property LocationY() As Integer
        Get
            Return Me.m_LocationY
        End Get
        Set(ByVal Value As Integer)
            Me.m_LocationY = Value
        End Set
    End Property

    <Category("Jalnorex")> _
    <DefaultValue("")> _
    <Description("設定してください")> _
    Public Property ToolTipText() As String
        Get
            Return Me.m_ToolTipText
        End Get
        Set(ByVal Value As String)
            Me.m_ToolTipText = Value
        End Set
    End Property

    ''' <summary>
    ''' String fields start as "" rather than Nothing, so the InfoKbn comparison and the Replace
    ''' calls on LinkURL work even when a property was never assigned.
    ''' </summary>
    Public Sub New()
        m_SubSystemID = ""
        m_FormID = ""
        m_ControlID = ""
        m_LinkURL = ""
        m_InfoKbn = ""
        m_ToolTipText = ""
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' FwkToolTipから流用。改行モード追加
    ''' </summary>
    ''' <param name="control">コントロール</param>
    ''' <param name="text">ツールチップに表示する内容</param>
    ''' <remarks></remarks>
    Public Sub ToolTipSetting(ByVal control As Control, ByVal text As String)
        ' Splits text on the marker "[NEWLINE]" and joins the pieces with Environment.NewLine. The
        ' search runs on ToUpper, so any letter case of the marker matches, but pieces are cut
        ' from the original text, so their own case is kept.
        Dim tipText As String = ""
        Dim toolTip1 As Infragistics.Win.UltraWinToolTip.UltraToolTipInfo
        Dim targetString As String = "[NEWLINE]"
        Dim offset As Integer = 0
        ' Holds the length of the next piece, counted from offset. It starts as the first marker's
        ' index because the first piece begins at 0.
        Dim toolTipLine As Integer = 0
        If text.ToUpper.IndexOf(targetString) >= 0 Then

            Dim newlineIndex As Integer = text.ToUpper.IndexOf(targetString)
            toolTipLine = newlineIndex
            ' Example: "AB[newline]CD" finds the marker at 2, appends "AB" and a newline, moves
            ' offset to 11, finds no further marker and appends "CD", giving two lines. For
            ' "AB[NEWLINE]" the offset reaches the end of the text, so the loop exits and leaves a
            ' trailing newline.
            While newlineIndex >= 0

                tipText = tipText & text.Substring(offset, toolTipLine)
                tipText = tipText & Environment.NewLine

                Dim lineStart As Integer = newlineIndex + targetString.Length
                offset = lineStart
                If lineStart >= text.Length Then
                    Exit While
                End If

                newlineIndex = text.ToUpper.IndexOf(targetString, lineStart)
                If newlineIndex >= 0 Then
                    ' Converts the absolute index of the next marker into a length relative to
                    ' offset, which is what Substring needs.
                    toolTipLine = newlineIndex - offset
                Else
                    ' Appends the tail after the last marker. newlineIndex stays negative here,
                    ' which ends the loop.
                    tipText = tipText & text.Substring(lineStart, text.Length - offset)
                End If

            End While
            ' ツールチップ設定
            toolTip1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo
            toolTip1.ToolTipText = tipText
            toolTip1.Appearance.FontData.SizeInPoints = 14
            ' Both branches build the same 14-point tip; only the text differs.
            UltraToolTipManager1.SetUltraToolTip(control, toolTip1)
        Else
            toolTip1 = New Infragistics.Win.UltraWinToolTip.UltraToolTipInfo
            toolTip1.ToolTipText = text
            toolTip1.Appearance.FontData.SizeInPoints = 14
            UltraToolTipManager1.SetUltraToolTip(control, toolTip1)
        End If
    End Sub

    Private Sub ToolStripMenuItem1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' The first menu item behaves exactly like clicking the button.
        Me.infoButton_Click(sender, e)
    End Sub

    Private Sub ToolStripMenuItem2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem2.Click
        Dim kinokyokaGW As New Framework.UI.ServiceGateway.FwkHelpLogicGW
        ' Records the display setting for this mark with True, then disposes the button so it
        ' disappears from its form at once.
        kinokyokaGW.SetKinoKyokaDispManageInfo(m_Usercontext, m_SubSystemID, m_Revision1, m_Revision2, m_Revision3, m_FormID, m_ControlID, True)
        Me.Dispose()
    End Sub

    Private Sub ToolStripMenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem3.Click
        ' Asks for confirmation with Cancel as both the default result and the initial focus. Only
        ' an explicit OK records the setting with False, which the dialog text describes as hiding
        ' the mark from the next start, and then removes the button.
        If UIUtil.ShowCustomButtonMessage2(Usercontext, "確認", "この機能強化ポイントマークを非表示にします。" + ControlChars.CrLf + _
                                                    "次回起動時より、この機能強化ポイントマークは表示されなくなります。" + ControlChars.CrLf + _
                                                    "設定を実施しますか？" + ControlChars.CrLf + _
                                                    ControlChars.CrLf + _
                                                    "　 ＯＫ 　・・・ 設定を実施（次回より非表示）" + ControlChars.CrLf + _
                                                    "キャンセル・・・ 処理をキャンセル", MessageBoxIcon.Question, False, Data.OutputSize.MSS, "ＯＫ", "", "", "キャンセル", "", "", "", "", "", "", "", "", Data.MessageDialogResult2.BTN_CANCEL, Data.MessageButtonInitFocus.BTN_CANCEL, False) = Data.MessageDialogResult2.BTN_OK Then
            Dim kinokyokaGW As New Framework.UI.ServiceGateway.FwkHelpLogicGW
            kinokyokaGW.SetKinoKyokaDispManageInfo(m_Usercontext, m_SubSystemID, m_Revision1, m_Revision2, m_Revision3, m_FormID, m_ControlID, False)
            Me.Dispose()
        End If

    End Sub

    Private Sub infoButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Click
        ' Clicks do nothing for a remote session whose user has IsKomonsakiUser set.
        If AccessController.Instance.isRemote() And (Me.Usercontext.User.IsKomonsakiUser) Then
            Return
        End If
        ' "1" selects the login-link path. Any other value, including "", opens LinkURL directly.
        If m_InfoKbn = "1" Then
            Try
                Dim HirobaGW As New FwkHirobaLogicGW
                ' The settings are fetched for the current user ID on every click rather than kept
                ' between clicks.
                HirobaData = HirobaGW.GetLoginSetting(Me.Usercontext, Me.Usercontext.User.UserID)
                Dim hirobaid As String = NullReplace.NStr(HirobaData.HirobaUserID)
                Dim hirobaanswer As String = NullReplace.NStr(HirobaData.HirobaPassword)

                ' Two separate messages distinguish an unregistered member setting from one whose
                ' ID or password is blank. Both point the user to the same settings screen.
                If NullReplace.NStr(HirobaData.HirobaMemberSetting) = "1" Then
                    If hirobaid <> "" AndAlso hirobaanswer <> "" Then
                        Dim hirobacurrenturl As String = m_LinkURL
                        hirobacurrenturl = hirobacurrenturl.Replace("{#userid}", hirobaid)
                        ' Only the password is escaped, so characters such as "&" become "%26" and
                        ' do not break the query. The user ID is inserted as is.
                        hirobacurrenturl = hirobacurrenturl.Replace("{#password}", Uri.EscapeDataString(hirobaanswer))
                        Using p As New Process
                            ' The shared Process.Start opens the finished URL with the shell's
                            ' default handler.
                            Process.Start(hirobacurrenturl)
                        End Using
                    Else
                        UIUtil.ShowInfomationMessage("ミドリIDが正しく登録されていません。" + ControlChars.CrLf + "[トップメニュー]-[22 システム設定]-[05 サービス連携設定]でミドリIDを確認してください。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
                    End If
                Else
                    UIUtil.ShowInfomationMessage("ミドリIDが登録されていません。" + ControlChars.CrLf + "[トップメニュー]-[22 システム設定]-[05 サービス連携設定]でミドリIDを確認してください。", MessageBoxButtons.OK, MessageBoxIcon.Asterisk, False)
                End If
            Catch ex As Exception
                ' Any failure, whether in the lookup or the launch, is only logged; the user sees
                ' no message.
                Logger.Instance.WriteLine(LogLevel.Mssg, ex.ToString)
            End Try
        Else
            Try
                ' Disposing the Process object at the end of Using releases its handle but does
                ' not close the program it started.
                Using p As New Process
                    p.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                    p.StartInfo.FileName = m_LinkURL
                    p.Start()
                End Using
            Catch ex As Exception
                Logger.Instance.WriteLine(LogLevel.Mssg, ex.ToString)
            End Try
        End If
    End Sub

End Class
