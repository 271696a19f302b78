' Shows a message dialog that displays plain text or HTML and returns the user's choice through
' MessageDialogResult. The dialog uses either MessageBox-style buttons or up to four custom
' buttons, each with its own caption and colors. The constructors store their arguments, lay out
' any custom buttons before sizing the window, and choose which body control is visible. Load then
' sets the default result, writes the message to a temp file, displays it and centers the form.
' After Shown, links clicked in the HTML body open in the system browser, the help viewer or an
' application file viewer rather than inside the dialog.
Imports Infragistics.Win.UltraWinTabControl
Imports Jalnorex.Pap05.Framework.Library
Imports System.Windows.Forms.WebBrowser

Public Class frmFwkMessageInfo2

    ''' <summary>
    ''' Result read by the caller after the form closes. Load overwrites this initial Cancel with a
    ''' default that depends on the buttons, and each button click overwrites it again, so closing
    ''' the window without a click returns the default chosen in Load.
    ''' </summary>
    Public Property MessageDialogResult As Data.MessageDialogResult2 = Data.MessageDialogResult2.Cancel

    Private myMessageTitle As String
    Private myMessageText As String
    Private myMessageButtons As MessageBoxButtons
    Private myMessageIcon As MessageBoxIcon
    ''' <summary>
    ''' Stored but never read in this class; the constructors drive btnTechnicalSupport directly
    ''' from their ShowSupport argument.
    ''' </summary>
    Private myShowSupport As Boolean
    ''' <summary>
    ''' Set only by the standard-button constructor. It stays Nothing on the custom-button path, so
    ''' neither ExceptionOut nor the support form receives an exception there.
    ''' </summary>
    Private myException As Exception
    '==============================
    Private CustomBottomFlg As Boolean = False
    ''' <summary>
    ''' Number of custom buttons that were given a caption, from 0 to 4. SizeChange uses it to
    ''' choose one or two rows of buttons, and Load uses it to choose between the single-button
    ''' result and myCustomInitReturnCode.
    ''' </summary>
    Private CustomBottomSuu As Integer = 0
    Private myCustomBottomText1, myCustomBottomText2, myCustomBottomText3, myCustomBottomText4 As String
    Private myCustomBottomBackColor1, myCustomBottomBackColor2, myCustomBottomBackColor3, myCustomBottomBackColor4 As String
    Private myCustomBottomTextColor1, myCustomBottomTextColor2, myCustomBottomTextColor3, myCustomBottomTextColor4 As String
    ''' <summary>
    ''' Result Load applies when two or more custom buttons are shown, so closing the window without
    ''' a click returns this value.
    ''' </summary>
    Private myCustomInitReturnCode As Data.MessageDialogResult2
    '==============================
    Private myButtonInitFocus As Data.MessageButtonInitFocus

    ''' <summary>
    ''' True when the message is HTML, in which case it is shown in txtBrowserMessageShow and the
    ''' message-show button passes the saved file path instead of the text.
    ''' </summary>
    Private myMessageIsHTML As Boolean = False
    ''' <summary>
    ''' Together with AccessController.isRemote, this blocks http links and keeps attachments closed
    ''' in the separate message window.
    ''' </summary>
    Private myIsKomonsakiUser As Boolean
    ''' <summary>
    ''' Checked by the NewWindow handler; while it stays True, requests to open a new browser window
    ''' are cancelled.
    ''' </summary>
    Private myHTMLDispKbn As Boolean = True
    ''' <summary>
    ''' Path of the GUID-named temp file that Load writes the message to; btnMessageShow_Click
    ''' passes it on for HTML messages.
    ''' </summary>
    Private MsgFilePath As String

    ''' <summary>
    ''' Standard-button overload with no exception to log or hand to the support form.
    ''' </summary>
    Public Sub New(ByVal MessageTitle As String, _
                   ByVal MessageText As String, _
                   ByVal MessageButtons As MessageBoxButtons, _
                   ByVal MessageIcon As MessageBoxIcon, _
                   ByVal MessageIsHTML As Boolean, _
                   ByVal OutputSize As Data.OutputSize, _
                   ByVal ButtonInitFocus As Data.MessageButtonInitFocus, _
                   ByVal IsKomonsakiUser As Boolean, _
                   ByVal ShowSupport As Boolean)
        ' Forwards to the full standard-button constructor with ex = Nothing, so Load skips
        ' ExceptionOut and the support form receives no exception.
        Me.new(MessageTitle, MessageText, MessageButtons, MessageIcon, MessageIsHTML, OutputSize, ButtonInitFocus, IsKomonsakiUser, ShowSupport, Nothing)

    End Sub

    ''' <summary>
    ''' Standard-button constructor. It stores all arguments and sizes the form. Because
    ''' CustomButtonSetting is never called on this path, CustomBottomSuu stays 0 and SizeChange
    ''' always takes its single-row branch.
    ''' </summary>
    Public Sub New(ByVal MessageTitle As String, _
               ByVal MessageText As String, _
               ByVal MessageButtons As MessageBoxButtons, _
               ByVal MessageIcon As MessageBoxIcon, _
               ByVal MessageIsHTML As Boolean, _
               ByVal OutputSize As Data.OutputSize,
               ByVal ButtonInitFocus As Data.MessageButtonInitFocus,
               ByVal IsKomonsakiUser As Boolean, _
               ByVal ShowSupport As Boolean,
               ByVal ex As Exception)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Every stored value is only read later, in Load and Shown, which run after the
        ' constructor and before the form is visible.
        myMessageTitle = MessageTitle
        myMessageText = MessageText
        myMessageButtons = MessageButtons
        myMessageIcon = MessageIcon
        myMessageIsHTML = MessageIsHTML
        myButtonInitFocus = ButtonInitFocus
        myShowSupport = ShowSupport
        myException = ex
        myIsKomonsakiUser = IsKomonsakiUser

        ' Runs after InitializeComponent, because it resizes designer-created controls and chooses
        ' between the HTML browser and the text box.
        SizeChange(MessageIsHTML, OutputSize)

        ' Support visibility is set in both directions here, whereas the custom-button constructor
        ' can only turn it on.
        If ShowSupport Then
            btnTechnicalSupport.Visible = True
        Else
            btnTechnicalSupport.Visible = False
        End If
        '================================

    End Sub
    '================================
    '連続メッセージから呼ぶ
    Public Sub New(ByVal MessageTitle As String, _
               ByVal MessageText As String, _
               ByVal MessageIcon As MessageBoxIcon, _
               ByVal IsKomonsakiUser As Boolean,
               ByVal MessageInfoData As Data.MessageInfoData2)

        ' Forwards to the custom-button constructor, taking every setting from MessageInfoData.
        ' Each caption and color passes through NullReplace.NStr first. ShowSupport is fixed at
        ' False, so the support button keeps its designer visibility.
        Me.new(MessageTitle, MessageText, MessageIcon,
                MessageInfoData.MessageIsHTML, IsKomonsakiUser, MessageInfoData.OutputSize,
                NullReplace.NStr(MessageInfoData.CustomBottomText1), NullReplace.NStr(MessageInfoData.CustomBottomBackColor1), NullReplace.NStr(MessageInfoData.CustomBottomTextColor1),
                NullReplace.NStr(MessageInfoData.CustomBottomText2), NullReplace.NStr(MessageInfoData.CustomBottomBackColor2), NullReplace.NStr(MessageInfoData.CustomBottomTextColor2),
                NullReplace.NStr(MessageInfoData.CustomBottomText3), NullReplace.NStr(MessageInfoData.CustomBottomBackColor3), NullReplace.NStr(MessageInfoData.CustomBottomTextColor3),
                NullReplace.NStr(MessageInfoData.CustomBottomText4), NullReplace.NStr(MessageInfoData.CustomBottomBackColor4), NullReplace.NStr(MessageInfoData.CustomBottomTextColor4),
                MessageInfoData.CustomInitReturnCode, MessageInfoData.ButtonInitFocus,
                False)
    End Sub
    '================================
    '複数ボタン版コンストラクタ
    Public Sub New(ByVal MessageTitle As String, _
               ByVal MessageText As String, _
               ByVal MessageIcon As MessageBoxIcon, _
               ByVal MessageIsHTML As Boolean, _
               ByVal IsKomonsakiUser As Boolean, _
               ByVal OutputSize As Data.OutputSize,
               ByVal CustomBottomText1 As String, ByVal CustomBottomBackColor1 As String, ByVal CustomBottomTextColor1 As String,
               ByVal CustomBottomText2 As String, ByVal CustomBottomBackColor2 As String, ByVal CustomBottomTextColor2 As String,
               ByVal CustomBottomText3 As String, ByVal CustomBottomBackColor3 As String, ByVal CustomBottomTextColor3 As String,
               ByVal CustomBottomText4 As String, ByVal CustomBottomBackColor4 As String, ByVal CustomBottomTextColor4 As String,
               ByVal CustomInitReturnCode As Data.MessageDialogResult2,
               ByVal ButtonInitFocus As Data.MessageButtonInitFocus,
               ByVal ShowSupport As Boolean)

        ' この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        ' Custom-button constructor. myMessageButtons is never assigned, so it keeps its default
        ' value, MessageBoxButtons.OK. Load then picks the OK default before the custom-button
        ' rules replace it.
        myMessageTitle = MessageTitle
        myMessageText = MessageText
        myMessageIcon = MessageIcon
        myMessageIsHTML = MessageIsHTML
        myButtonInitFocus = ButtonInitFocus
        myIsKomonsakiUser = IsKomonsakiUser

        myCustomBottomText1 = CustomBottomText1
        myCustomBottomBackColor1 = CustomBottomBackColor1
        myCustomBottomTextColor1 = CustomBottomTextColor1
        myCustomBottomText2 = CustomBottomText2
        myCustomBottomBackColor2 = CustomBottomBackColor2
        myCustomBottomTextColor2 = CustomBottomTextColor2
        myCustomBottomText3 = CustomBottomText3
        myCustomBottomBackColor3 = CustomBottomBackColor3
        myCustomBottomTextColor3 = CustomBottomTextColor3
        myCustomBottomText4 = CustomBottomText4
        myCustomBottomBackColor4 = CustomBottomBackColor4
        myCustomBottomTextColor4 = CustomBottomTextColor4
        ' Applied in Load only when two or more custom buttons end up with captions.
        myCustomInitReturnCode = CustomInitReturnCode

        ' The standard button panel is hidden and the custom panel shown before any buttons are
        ' configured.
        pnlMessageInfo.Visible = False
        pnlMessageInfoCustom.Visible = True

        ' Must run before SizeChange, because SizeChange reads CustomBottomSuu to decide how much
        ' height the button panel needs.
        CustomButtonSetting()

        SizeChange(MessageIsHTML, OutputSize)

        ' Only ever turns the button on; when ShowSupport is False the designer's visibility is
        ' left unchanged.
        If ShowSupport Then
            btnTechnicalSupport.Visible = True
        End If

    End Sub

    'ボタンの数分設定
    Private Sub CustomButtonSetting()

        ' Each of the four slots follows the same rule. A non-empty caption makes the button
        ' visible, adds one to the count and sets its colors. A slot with an empty caption stays
        ' hidden whatever colors it was given, and later slots can still be shown after an empty
        ' one.
        If NullReplace.NStr(myCustomBottomText1) <> "" Then
            CustomBottomFlg = True
            btn1.Visible = True
            btn1.Text = myCustomBottomText1
            CustomBottomSuu = CustomBottomSuu + 1
            '-----------------------
            If myCustomBottomBackColor1 = "" Then
                btn1.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#E0E0E0")
            Else
                ' ToUpper lets "b" and "B" choose the same preset. One-letter codes B, R, G and Y
                ' select fixed background colors; any other text goes straight to
                ' ColorTranslator.FromHtml, so it must be a value that method can parse.
                Select Case myCustomBottomBackColor1.ToUpper
                    Case "B"
                        btn1.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#87CEFA")
                    Case "R"
                        btn1.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#FFC0CB")
                    Case "G"
                        btn1.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#9ACD32")
                    Case "Y"
                        btn1.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#F0E68C")
                    Case Else
                        btn1.Appearance.BackColor = Drawing.ColorTranslator.FromHtml(myCustomBottomBackColor1)
                End Select
            End If
            '-----------------------
            If myCustomBottomTextColor1 = "" Then
                btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#000000")
            Else
                Select Case myCustomBottomTextColor1.ToUpper
                    Case "B"
                        btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#0000CD")
                    Case "R"
                        btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FF0000")
                    Case "G"
                        btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#006400")
                    Case "Y"
                        btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#B8860B")
                    Case "W"
                        btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FFFFFF")
                    Case Else
                        btn1.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml(myCustomBottomTextColor1)
                End Select
            End If
            '-----------------------
        End If

        ' Second slot, with the same caption, count and color rules as the first.
        If NullReplace.NStr(myCustomBottomText2) <> "" Then
            CustomBottomFlg = True
            btn2.Visible = True
            btn2.Text = myCustomBottomText2
            CustomBottomSuu = CustomBottomSuu + 1
            '-----------------------
            If myCustomBottomBackColor2 = "" Then
                btn2.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#E0E0E0")
            Else
                Select Case myCustomBottomBackColor2.ToUpper
                    Case "B"
                        btn2.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#87CEFA")
                    Case "R"
                        btn2.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#FFC0CB")
                    Case "G"
                        btn2.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#9ACD32")
                    Case "Y"
                        btn2.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#F0E68C")
                    Case Else
                        btn2.Appearance.BackColor = Drawing.ColorTranslator.FromHtml(myCustomBottomBackColor2)
                End Select
            End If
            '-----------------------
            If myCustomBottomTextColor2 = "" Then
                btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#000000")
            Else
                Select Case myCustomBottomTextColor2.ToUpper
                    Case "B"
                        btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#0000CD")
                    Case "R"
                        btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FF0000")
                    Case "G"
                        btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#006400")
                    Case "Y"
                        btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#B8860B")
                    Case "W"
                        btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FFFFFF")
                    Case Else
                        btn2.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml(myCustomBottomTextColor2)
                End Select
            End If
            '-----------------------
        End If

        ' Third slot. Once a third caption is counted, CustomBottomSuu exceeds 2, so SizeChange
        ' reserves space for a second row of buttons.
        If NullReplace.NStr(myCustomBottomText3) <> "" Then
            CustomBottomFlg = True
            btn3.Visible = True
            btn3.Text = myCustomBottomText3
            CustomBottomSuu = CustomBottomSuu + 1
            '-----------------------
            If myCustomBottomBackColor3 = "" Then
                btn3.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#E0E0E0")
            Else
                Select Case myCustomBottomBackColor3.ToUpper
                    Case "B"
                        btn3.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#87CEFA")
                    Case "R"
                        btn3.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#FFC0CB")
                    Case "G"
                        btn3.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#9ACD32")
                    Case "Y"
                        btn3.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#F0E68C")
                    Case Else
                        btn3.Appearance.BackColor = Drawing.ColorTranslator.FromHtml(myCustomBottomBackColor3)
                End Select
            End If
            '-----------------------
            If myCustomBottomTextColor3 = "" Then
                btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#000000")
            Else
                Select Case myCustomBottomTextColor3.ToUpper
                    Case "B"
                        btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#0000CD")
                    Case "R"
                        btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FF0000")
                    Case "G"
                        btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#006400")
                    Case "Y"
                        btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#B8860B")
                    Case "W"
                        btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FFFFFF")
                    Case Else
                        btn3.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml(myCustomBottomTextColor3)
                End Select
            End If
            '-----------------------
        End If

        ' Fourth slot; the same rules as the other three apply.
        If NullReplace.NStr(myCustomBottomText4) <> "" Then
            CustomBottomFlg = True
            btn4.Visible = True
            btn4.Text = myCustomBottomText4
            CustomBottomSuu = CustomBottomSuu + 1
            '-----------------------
            If myCustomBottomBackColor4 = "" Then
                btn4.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#E0E0E0")
            Else
                Select Case myCustomBottomBackColor4.ToUpper
                    Case "B"
                        btn4.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#87CEFA")
                    Case "R"
                        btn4.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#FFC0CB")
                    Case "G"
                        btn4.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#9ACD32")
                    Case "Y"
                        btn4.Appearance.BackColor = Drawing.ColorTranslator.FromHtml("#F0E68C")
                    Case Else
                        btn4.Appearance.BackColor = Drawing.ColorTranslator.FromHtml(myCustomBottomBackColor4)
                End Select
            End If
            '-----------------------
            If myCustomBottomTextColor4 = "" Then
                btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#000000")
            Else
                Select Case myCustomBottomTextColor4.ToUpper
                    Case "B"
                        btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#0000CD")
                    Case "R"
                        btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FF0000")
                    Case "G"
                        btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#006400")
                    Case "Y"
                        btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#B8860B")
                    Case "W"
                        btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml("#FFFFFF")
                    Case Else
                        btn4.Appearance.ForeColor = Drawing.ColorTranslator.FromHtml(myCustomBottomTextColor4)
                End Select
            End If
            '-----------------------
        End If

    End Sub

    '画面大きさ、テキストエリアサイズ変更
    Private Sub SizeChange(ByVal MessageIsHTML As Boolean, ByVal OutputSize As Data.OutputSize)

        Select Case OutputSize

            '小
            Case Data.OutputSize.Small
                ' Small example with three custom buttons: the form is 465x360, pnlMsg is 391x165
                ' and the button panel sits at (58, 222). With one or two buttons, pnlMsg becomes
                ' 391x211 and the panel moves down to (58, 269).
                Me.Width = 465
                Me.Height = 360
                If CustomBottomSuu > 2 Then
                    pnlMsg.Width = 391 '-65 20+45
                    pnlMsg.Height = 165 '-63 20+43
                    pnlMessageInfoCustom.Location = New Point(58, 222) '53+8 53+5+43+6
                Else
                    pnlMsg.Width = 391 '-65 20+45
                    pnlMsg.Height = 211 '-63 20+43
                    pnlMessageInfoCustom.Location = New Point(58, 269) '53+8 53+5+43+6
                End If

                '中
            Case Data.OutputSize.Medium, Data.OutputSize.Unspecified
                ' Medium and Unspecified keep the designer's form size and change only the font
                ' and the panels. pnlMsg is set to 548x276 before the branch, and the single-row
                ' branch then raises its height to 328.
                txtMessageShow.Font = New Font("MS Gothic", 12)
                pnlMsg.Width = 548
                pnlMsg.Height = 276
                If CustomBottomSuu > 2 Then
                    pnlMsg.Width = 548
                    pnlMsg.Height = 276
                    pnlMessageInfoCustom.Location = New Point(58, 333)
                Else
                    pnlMsg.Width = 548
                    pnlMsg.Height = 328
                    pnlMessageInfoCustom.Location = New Point(58, 386)
                End If

                '大
            Case Data.OutputSize.Large
                ' Large enlarges the form to 775x600; with more than two buttons the message panel
                ' loses 43 pixels of height and the button panel moves up 47.
                txtMessageShow.Font = New Font("MS Gothic", 12)
                Me.Width = 775
                Me.Height = 600

                If CustomBottomSuu > 2 Then
                    pnlMsg.Width = 701
                    pnlMsg.Height = 405
                    pnlMessageInfoCustom.Location = New Point(58, 462)
                Else
                    pnlMsg.Width = 701
                    pnlMsg.Height = 448
                    pnlMessageInfoCustom.Location = New Point(58, 509)
                End If

        End Select
        '========================================
        If MessageIsHTML Then
            txtBrowserMessageShow.Visible = True
            txtMessageShow.Visible = False
        Else
            txtBrowserMessageShow.Visible = False
            txtMessageShow.Visible = True
        End If
        '========================================

    End Sub

    ''' <summary>
    ''' Runs before the form is first displayed. It logs any exception, chooses the default result
    ''' and the visible standard buttons, writes and displays the message, sets the icon, beeps and
    ''' centers the form.
    ''' </summary>
    Private Sub frmFwkMessageInfo2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Logging happens first, so the trace is written even if a later step in Load throws.
        If myException IsNot Nothing Then
            ExceptionOut(myException)
        End If


        ' The result set for each button set is what a caller receives if the window closes
        ' without a click. For example, a YesNo dialog closed from the title bar returns No, and
        ' AbortRetryIgnore returns Ignore.
        Select Case myMessageButtons

            Case MessageBoxButtons.AbortRetryIgnore
                btnAbort.Visible = True
                btnRetry.Visible = True
                btnIgnore.Visible = True
                MessageDialogResult = Data.MessageDialogResult2.Ignore

            Case MessageBoxButtons.OK
                btnOK.Visible = True
                MessageDialogResult = Data.MessageDialogResult2.OK

            Case MessageBoxButtons.OKCancel
                btnOK.Visible = True
                btnCancel.Visible = True
                MessageDialogResult = Data.MessageDialogResult2.Cancel

            Case MessageBoxButtons.RetryCancel
                btnRetry.Visible = True
                btnCancel.Visible = True
                MessageDialogResult = Data.MessageDialogResult2.Cancel

            Case MessageBoxButtons.YesNo
                btnYes.Visible = True
                btnNo.Visible = True
                MessageDialogResult = Data.MessageDialogResult2.No

            Case MessageBoxButtons.YesNoCancel
                btnYes.Visible = True
                btnNo.Visible = True
                btnCancel.Visible = True
                MessageDialogResult = Data.MessageDialogResult2.Cancel

        End Select

        '================================
        If CustomBottomFlg = True Then
            ' With exactly one custom button, the result starts at None and then takes the code of
            ' whichever of btn1 to btn4 reports Visible, so closing the window counts as that
            ' button.
            If CustomBottomSuu = 1 Then
                MessageDialogResult = Data.MessageDialogResult2.None '全てのボタン使えびない
                If btn1.Visible Then
                    MessageDialogResult = Data.MessageDialogResult2.Button11
                End If

                If btn2.Visible Then
                    MessageDialogResult = Data.MessageDialogResult2.Button12
                End If

                If btn3.Visible Then
                    MessageDialogResult = Data.MessageDialogResult2.Button13
                End If

                If btn4.Visible Then
                    MessageDialogResult = Data.MessageDialogResult2.Button14
                End If

            Else '2コ以上
                ' With two or more custom buttons, the caller chooses the close-without-click
                ' result explicitly.
                MessageDialogResult = myCustomInitReturnCode
            End If
        End If
        '================================
        Me.Text = myMessageTitle

        Dim iconType As Integer
        Dim MsgFolderPath As String


        ' The folder sits under the user's roaming ApplicationData. CreateDirectory does nothing
        ' if the folder already exists, so repeated dialogs reuse it.
        MsgFolderPath = System.Environment.GetFolderPath(System.Environment.SpecialFolder.ApplicationData) + "\JalnorexSoftware\ePAP\Temp\Work\"
        System.IO.Directory.CreateDirectory(MsgFolderPath)

        If myMessageIsHTML Then
            ' A new GUID for each dialog keeps concurrent or repeated dialogs from overwriting
            ' each other's files; the .html extension lets the browser render the file as HTML.
            MsgFilePath = System.IO.Path.Combine(MsgFolderPath, System.Guid.NewGuid.ToString() & ".html")
            'テキスト書き出し
            Dim stwr As IO.StreamWriter
            ' The second argument False truncates any existing file instead of appending. Close
            ' flushes the text before Navigate reads the file.
            stwr = New IO.StreamWriter(MsgFilePath, False, System.Text.Encoding.GetEncoding("utf-8"))
            stwr.Write(myMessageText)
            stwr.Close()

            ' This first navigation happens before Shown sets isShown, so the Navigating handler
            ' lets it load instead of diverting it.
            txtBrowserMessageShow.Navigate(MsgFilePath)
            ' If the browser control reports it cannot display the page, the dialog falls back to
            ' the text box and shows a plain-text version of the HTML.
            If CannotShow(txtBrowserMessageShow) Then
                txtBrowserMessageShow.Visible = False
                txtMessageShow.Visible = True
                txtMessageShow.Text = HtmlToText(myMessageText)
            End If
        Else
            ' Plain text is also written to a temp file, but btnMessageShow_Click reads the text
            ' from txtMessageShow for non-HTML messages.
            MsgFilePath = System.IO.Path.Combine(MsgFolderPath, System.Guid.NewGuid.ToString() & ".txt")
            'テキスト書き出し
            Dim stwr As IO.StreamWriter
            stwr = New IO.StreamWriter(MsgFilePath, False, System.Text.Encoding.GetEncoding("utf-8"))
            stwr.Write(myMessageText)
            stwr.Close()

            txtMessageShow.Text = myMessageText
        End If


        ' MessageBoxIcon.Information, Warning, Hand and Stop share values with Asterisk,
        ' Exclamation and Error, so they select the same images. A value that matches no case
        ' leaves iconType at 0.
        Select Case myMessageIcon
            Case MessageBoxIcon.Asterisk
                iconType = 3
            Case MessageBoxIcon.Error
                iconType = 0
            Case MessageBoxIcon.Exclamation
                iconType = 1
            Case MessageBoxIcon.Question
                iconType = 2
        End Select
        picIconShow.Image = ImageList1.Images(iconType)
        UIUtil.JalnorexBeep()

        ' Centers the dialog on the working area of the monitor nearest the last active form. For
        ' example, with a working area from 1920 to 3840 and a 465-pixel-wide form, x = (1920 +
        ' 3840 - 465) / 2 = 2647.5, which VB rounds to 2648 when converting to Integer.
        If FormController.LastActivateForm IsNot Nothing AndAlso Not FormController.LastActivateForm.IsDisposed() Then
            Dim nearestmonitor As Windows.Forms.Screen = MonitorController.GetNearestMonitor(FormController.LastActivateForm)
            If nearestmonitor IsNot Nothing Then
                ' Manual start position is required; otherwise the form's StartPosition would
                ' override the Location set here when the form is shown.
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Point((nearestmonitor.WorkingArea.Left + nearestmonitor.WorkingArea.Right - Me.Size.Width) / 2, _
                    (nearestmonitor.WorkingArea.Top + nearestmonitor.WorkingArea.Bottom - Me.Size.Height) / 2)
            End If
        End If
        Activate()
    End Sub

    ''' <summary>
    ''' Reactivates the previous form and then disposes this one when it was shown modeless; a
    ''' modal one is left to its caller, since a form disposed while closing never ends Mono's modal
    ''' loop. Callers read the result through the MessageDialogResult property.
    ''' </summary>
    Private Sub frmFwkMessageInfo2_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        FormController.Instance.ActivateLastForm()
        If Not Me.Modal Then Me.Dispose()
    End Sub

    ''' <summary>メッセージを別画面に表示し作業するボタン押下時の処理です</summary>
    ''' <remarks></remarks>
    Private Sub btnMessageShow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMessageShow.Click
        Dim AlwaysReplaceFormFlg As Boolean
        Try
            AlwaysReplaceFormFlg = LocalSettings.Instance.AlwaysReplaceForm
            LocalSettings.Instance.AlwaysReplaceForm = False

            Dim holder As New MessageBoxDataHolder
            holder.MessageIsHTML = myMessageIsHTML

            '対象顧問先が添付ファイルへのリモートアクセスを許可している(True)場合は顧問先ユーザでもOpen可にする
            If AccessController.Instance.isRemote() And myIsKomonsakiUser Then
                holder.HTMLDispKbn = False
            Else
                holder.HTMLDispKbn = True '添付ファイルをOpen可にする
            End If

            ' An HTML message goes by its temp file path. For text, the holder gets the text box
            ' contents, which are the text Load displayed.
            If myMessageIsHTML Then
                holder.MsgFilePath = MsgFilePath
            Else
                holder.MsgText = txtMessageShow.Text
            End If
            Dim form As UIForm = FormController.Instance.Open("frmFwkMsgOutput", FormController.Instance.RootNode.Form, True, holder)

        Catch ex As Exception
            ' A failure to open the output form is reported to the user rather than thrown, and
            ' the Finally block still restores the setting.
            UIUtil.ShowErrorMessage("起動時にエラーが発生しました。", ex, MessageBoxButtons.OK, MessageBoxIcon.Error, False)
        Finally
            LocalSettings.Instance.AlwaysReplaceForm = AlwaysReplaceFormFlg

        End Try
    End Sub

    ''' <summary>
    ''' Shows the support form as a modal child of this dialog and passes it the stored exception,
    ''' which can be Nothing. The support form is disposed in Finally whether or not ShowDialog
    ''' succeeded.
    ''' </summary>
    Private Sub btnTechnicalSupport_Click(sender As Object, e As EventArgs) Handles btnTechnicalSupport.Click
        Dim technicalSuport As TechnicalSupport.UI.frmTechnicalSupport = Nothing
        Try
            technicalSuport = New TechnicalSupport.UI.frmTechnicalSupport
            technicalSuport.setException(myException)
            technicalSuport.ShowDialog(Me)
        Catch ex As Exception
            MsgBox("テクニカルサポート画面が表示できませんでした。")
        Finally
            If technicalSuport IsNot Nothing Then
                technicalSuport.Dispose()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Each result button first stores its code in MessageDialogResult and then closes the form.
    ''' The value is therefore in place before the FormClosed handler runs and the caller reads it.
    ''' </summary>
    Private Sub btnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnOK.Click
        MessageDialogResult = Data.MessageDialogResult2.OK
        Me.Close()
    End Sub

    Private Sub btnCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        MessageDialogResult = Data.MessageDialogResult2.Cancel
        Me.Close()
    End Sub

    Private Sub btnAbort_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnAbort.Click
        MessageDialogResult = Data.MessageDialogResult2.Abort
        Me.Close()
    End Sub

    Private Sub btnRetry_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnRetry.Click
        MessageDialogResult = Data.MessageDialogResult2.Retry
        Me.Close()
    End Sub

    Private Sub btnIgnore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnIgnore.Click
        MessageDialogResult = Data.MessageDialogResult2.Ignore
        Me.Close()
    End Sub

    Private Sub btnYes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnYes.Click
        MessageDialogResult = Data.MessageDialogResult2.Yes
        Me.Close()
    End Sub

    Private Sub btnNo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnNo.Click
        MessageDialogResult = Data.MessageDialogResult2.No
        Me.Close()
    End Sub
    '========================================================
    Private Sub btn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn1.Click
        MessageDialogResult = Data.MessageDialogResult2.Button11
        Me.Close()
    End Sub

    Private Sub btn2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn2.Click
        MessageDialogResult = Data.MessageDialogResult2.Button12
        Me.Close()
    End Sub

    Private Sub btn3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn3.Click
        MessageDialogResult = Data.MessageDialogResult2.Button13
        Me.Close()
    End Sub

    Private Sub btn4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btn4.Click
        MessageDialogResult = Data.MessageDialogResult2.Button14
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sizes every custom button to half the panel width after subtracting four horizontal gaps,
    ''' which places two buttons per row. For example, width 400 with gap 5 gives wid 380 and
    ''' 190-pixel buttons; with odd wid, wid / 2 is rounded to even when converted to Integer, so
    ''' 381 gives 190.
    ''' </summary>
    Private Sub pnlMessageInfoCustom_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pnlMessageInfoCustom.SizeChanged
        Dim wid As Integer
        wid = pnlMessageInfoCustom.Width - (JalnorexFlowLayoutManager2.HorizontalGap * 4)
        btn1.Width = wid / 2
        btn2.Width = wid / 2
        btn3.Width = wid / 2
        btn4.Width = wid / 2
    End Sub

    ''' <summary>
    ''' Intercepts link clicks in the HTML body. The browser's StatusText, the link under the
    ''' pointer, is checked first: http links are blocked for remote client-office users, and the
    ''' navigation is cancelled.
    ''' </summary>
    Private Sub txtBrowserMessageShow_Navigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles txtBrowserMessageShow.Navigating
        If DirectCast(sender, Jalnorex.Pap05.Framework.UI.JalnorexBrowser).StatusText.ToLower.StartsWith("http") Then
            If AccessController.Instance.isRemote() And myIsKomonsakiUser Then
                MsgBox("RS顧問先ユーザでは表示できません。", MsgBoxStyle.Information, "情報")
                e.Cancel = True
                Exit Sub
            End If
        End If

        Try
            ' Before Shown, the only navigation is Load opening the message file. Diverting it
            ' would leave the body empty, so everything else in this handler waits until isShown
            ' is True.
            If isShown Then '初回は暴発しないように無視する
                Dim spl As String()

                Dim text As String = DirectCast(sender, Jalnorex.Pap05.Framework.UI.JalnorexBrowser).StatusText
                If text.ToLower.StartsWith("file:///") And text.IndexOf(".chm") > 0 Then
                    spl = DirectCast(sender, Jalnorex.Pap05.Framework.UI.JalnorexBrowser).StatusText.Split("*")
                End If

                ' No split, or no "*" in the text, means the target is taken from e.Url instead of
                ' the status text.
                If spl Is Nothing OrElse spl.Length = 1 Then
                    Dim path As String
                    path = e.Url.AbsoluteUri
                    ' http and https addresses open in the system's default handler, and the
                    ' embedded browser does not navigate.
                    If IsWebUrl(path) Then
                        System.Diagnostics.Process.Start(path)
                        e.Cancel = True
                    Else
                        ' A path containing Application2 is treated as an application file. Under
                        ' the executable checked next, the path is unescaped, converted to
                        ' backslashes, and its cache prefix under the install position is replaced
                        ' by the configured Application2 folder.
                        If path.IndexOf("Application2") > 0 Then
                            If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" Then
                                Dim app2cachepath As String = System.IO.Path.Combine(RegUtil.GetSettingString("ePAPFolder", "SystemInfo"), "Application2/")
                                path = Replace(System.Uri.UnescapeDataString(path), "file:///", "")
                                path = Replace(path, "/", "\")
                                Dim cacheapp2path As String = Replace(System.IO.Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud/Cache/Application2/"), "/", "\")
                                ' VB Replace is case-sensitive by default, so the cache prefix is
                                ' swapped only when its case matches the clicked path exactly.
                                path = Replace(path, cacheapp2path, app2cachepath)
                            End If
                            UIController.Instance.ShowApp2File(Me, path)
                            e.Cancel = True
                        Else
                            ' Any other local link is opened as help; under the same executable
                            ' check, a cached help path is remapped to the path from
                            ' PathInfo.GetHelpChmPath.
                            If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" Then
                                Dim help11 As String = PathInfo.GetHelpChmPath(False)
                                path = Replace(System.Uri.UnescapeDataString(path), "file:///", "")
                                path = Replace(path, "/", "\")
                                Dim cachehelppath As String = Replace(System.IO.Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud/Cache/Help/"), "/", "\")
                                path = Replace(path, cachehelppath, help11)
                            End If
                            HelpController.Instance.ShowHelp(Me, path, Nothing)
                            e.Cancel = True
                        End If
                    End If
                Else
                    ' For a split help link, only spl(0) has its cache prefix remapped. Unlike the
                    ' single-path branch, it is not URL-unescaped first.
                    If System.IO.Path.GetFileName(System.Environment.GetCommandLineArgs()(0)).ToUpper = "EPAPCLOUD.EXE" Then
                        Dim help11 As String = PathInfo.GetHelpChmPath(False)
                        spl(0) = Replace(spl(0), "file:///", "")
                        spl(0) = Replace(spl(0), "/", "\")
                        Dim cachehelppath As String = Replace(System.IO.Path.Combine(RegUtil.GetSettingString("InstallPosition", "InstallInfo"), "ePAPCloud/Cache/Help/"), "/", "\")
                        spl(0) = Replace(spl(0), cachehelppath, help11)
                    End If
                    ' spl(1) is passed as the topic; any further "*"-separated parts are ignored.
                    HelpController.Instance.ShowHelp(Me, spl(0), spl(1))
                    e.Cancel = True
                End If

            End If
        Catch ex2 As Exception
            ' Any failure in the redirect logic is shown as the full exception text instead of
            ' being thrown out of the browser event.
            MsgBox(ex2.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Cancels popup windows requested by the HTML body while myHTMLDispKbn is True.
    ''' </summary>
    Private Sub WebBrowser1_NewWindow(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles txtBrowserMessageShow.NewWindow
        If myHTMLDispKbn Then
            e.Cancel = True '画面を開かない
        End If
    End Sub

    ''' <summary>
    ''' Handles a request to open a link in a new window. Web addresses go to the system browser,
    ''' and the request is then cancelled so no browser window opens from the dialog.
    ''' </summary>
    Private Sub txtBrowserMessageShow_NewWindow3(sender As Object, e As WebBrowserNewWindow3EventArgs) Handles txtBrowserMessageShow.NewWindow3
        If e.bstrUrl.ToLower.StartsWith("http") Then
            ' For remote client-office users, an http link shows a notice and the handler returns
            ' before reaching the e.Cancel below.
            If AccessController.Instance.isRemote() And myIsKomonsakiUser Then
                MsgBox("RS顧問先ユーザでは表示できません。", MsgBoxStyle.Information, "情報")
                Exit Sub
            End If
        End If

        If IsWebUrl(e.bstrUrl) Then
            System.Diagnostics.Process.Start(e.bstrUrl)
        End If
        e.Cancel = True
    End Sub

    Private Shared Function IsWebUrl(ByVal url As String) As Boolean
        Dim parsed As System.Uri = Nothing
        Return System.Uri.TryCreate(url, System.UriKind.Absolute, parsed) AndAlso _
            (parsed.Scheme = System.Uri.UriSchemeHttp OrElse parsed.Scheme = System.Uri.UriSchemeHttps)
    End Function

    ''' <summary>
    ''' Starts False and is set once in Shown. The Navigating handler uses it to let Load's own
    ''' navigation through.
    ''' </summary>
    Private isShown As Boolean = False
    ''' <summary>
    ''' Runs once, after Load and the first display. It unlocks link handling and then moves focus
    ''' to the requested button.
    ''' </summary>
    Private Sub frmFwkMessageInfo2_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        isShown = True
        ' Focus moves only to a visible button, so asking for a button from the other button set,
        ' or a custom slot without a caption, leaves the default focus. None leaves it unchanged
        ' too.
        Select Case myButtonInitFocus
            Case Data.MessageButtonInitFocus.None
            Case Data.MessageButtonInitFocus.ButtonOK
                If btnOK.Visible Then
                    btnOK.Focus()
                End If
            Case Data.MessageButtonInitFocus.ButtonCancel
                If btnCancel.Visible Then
                    btnCancel.Focus()
                End If
            Case Data.MessageButtonInitFocus.ButtonAbort
                If btnAbort.Visible Then
                    btnAbort.Focus()
                End If
            Case Data.MessageButtonInitFocus.ButtonRetry
                If btnRetry.Visible Then
                    btnRetry.Focus()
                End If
            Case Data.MessageButtonInitFocus.ButtonIgnore
                If btnIgnore.Visible Then
                    btnIgnore.Focus()
                End If
            Case Data.MessageButtonInitFocus.ButtonYes
                If btnYes.Visible Then
                    btnYes.Focus()
                End If
            Case Data.MessageButtonInitFocus.ButtonNo
                If btnNo.Visible Then
                    btnNo.Focus()
                End If

            Case Data.MessageButtonInitFocus.Button11
                If btn1.Visible Then
                    btn1.Focus()
                End If
            Case Data.MessageButtonInitFocus.Button12
                If btn2.Visible Then
                    btn2.Focus()
                End If
            Case Data.MessageButtonInitFocus.Button13
                If btn3.Visible Then
                    btn3.Focus()
                End If
            Case Data.MessageButtonInitFocus.Button14
                If btn4.Visible Then
                    btn4.Focus()
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Writes a trace entry at TraceError level made of three parts: the assembly-qualified type
    ''' that declared the failing method, the dialog's message text and the full exception text.
    ''' </summary>
    Private Sub ExceptionOut(ex As Exception)
        '書き出し変数定義
        Dim strExceptionMsg As String
        Try
            ' TargetSite or ReflectedType can be Nothing, for example on an exception that was
            ' never thrown. The error is swallowed and the header line is skipped.
            strExceptionMsg = ex.TargetSite.ReflectedType.AssemblyQualifiedName + vbNewLine
        Catch ex1 As Exception
        End Try
        ' If the header was skipped, strExceptionMsg is still Nothing; VB string concatenation
        ' treats Nothing as "", so the message and exception text are still logged.
        strExceptionMsg = strExceptionMsg + myMessageText + vbCrLf
        strExceptionMsg = strExceptionMsg + ex.ToString()
        Logger.Instance.WriteTrace(LogLevel.TraceError, strExceptionMsg)
    End Sub
End Class
