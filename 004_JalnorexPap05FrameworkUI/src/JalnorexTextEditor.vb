' Text box control built on the GrapeCity Edit control that adds focus colors, an error state,
' space padding or equalized spacing of its text, zero-appending keys for numbers, its own context
' menu and item-help hooks. Most property setters, the Leave handler and writes through Text lead
' into SetText, which rewrites the base Text according to IsEqualizeText, IsSpaceAlign and the
' locally kept TextHAlign. Enter and Leave swap colors through the hold fields. SetError and
' ClearError write into those same fields while the control is focused, so that Leave restores the
' right colors. Item help goes through HelpController, either for this control or for the control
' given to SetHelpControl.
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports GrapeCity.Win.Input
Imports GrapeCity.Win.MultiRow
Imports System.Windows.Forms
Imports Jalnorex.Pap05.Framework.Library.Attribute

#If _FWK_VER_ = "10.0.2" Then
''' <summary>
'''     10.0.2版
''' </summary>
'''<!-- <version>10.0.2</version>
'''-->
<ClassVersion("10.0.2")> _
#End If
    <Designer(GetType(JalnorexTextEditor.Design))> _
    Partial Public Class JalnorexTextEditor
        Inherits GrapeCity.Win.Input.Edit
        Implements IJalnorexErrorControl
        Implements IJalnorexHelpControl


#Region "IMEイベント"

        ''' <summary>
        ''' Raised from WndProc when a Windows IME composition starts, before the base control
        ''' processes the message.
        ''' </summary>
        Public Event ImeStartComposition()

        Public Event ImeEndComposition()

        ''' <summary>
        ''' Win32 message numbers for IME composition start and end, compared against each message
        ''' in WndProc.
        ''' </summary>
        Private Const WM_IME_STARTCOMPOSITION As Integer = &H10D
        Private Const WM_IME_ENDCOMPOSITION As Integer = &H10E

#End Region

#Region "プロパティ"


#Region "継承プロパティ"
        ''' <summary>
        ''' Wraps the base property to attach a default of True that matches the constructor, so the
        ''' designer treats byte-counted length as the unchanged state.
        ''' </summary>
        <DefaultValue(True)> _
        Public Overloads Property LengthAsByte As Boolean
            Get
                Return MyBase.LengthAsByte
            End Get
            Set(ByVal value As Boolean)
                MyBase.LengthAsByte = value
            End Set
        End Property

        <DefaultValue(0)> _
        Overloads Property MaxLength() As Integer
            Get
                Return MyBase.MaxLength
            End Get
            Set(ByVal Value As Integer)
                ' Refuses a positive limit that is smaller than EqualizeLength: with
                ' EqualizeLength 12, a MaxLength of 10 throws, while 0 is always accepted (KeyDown
                ' treats 0 as no limit).
                If Value > 0 And m_EqualizeLength > Value Then
                    Throw New Jalnorex.Pap05.Framework.Library.Pap05ArgumentException("EqualizeLengthより小さい値が指定されています。")
                End If
                MyBase.MaxLength = Value
                ' Formatting is reapplied because both padding and equalizing with EqualizeLength
                ' 0 are measured against MaxLength.
                Call SetText()
            End Set
        End Property

        ''' <summary>
        ''' Assignments through Text are reformatted by SetText at once. Code that writes
        ''' MyBase.Text directly, such as DBValue, skips this step until SetText next runs, for
        ''' example on Leave.
        ''' </summary>
        Public Overrides Property Text() As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal Value As String)
                MyBase.Text = Value
                Call SetText()
            End Set
        End Property

        ''' <summary>
        ''' Always returns False and has no setter, so this type offers no way to switch it on.
        ''' </summary>
        ReadOnly Property AcceptsReturn() As Boolean
            Get
                Return False
            End Get
        End Property
#End Region

        ''' <summary>
        '''     フォーカスを受取った時のフォアカラーの色を選択する
        ''' </summary>
        ''' <returns>フォーカスを受取った時のフォアカラー</returns>
        ''' <remarks>
        ''' </remarks>
        <DefaultValue(GetType(Color), "WindowText"), Description("フォーカスを受取った時のフォアカラーの色を選択"), [Category]("Jalnorex")> _
        Public Property FocusForeColor() As System.Drawing.Color
            Get
                Return m_FocusForeColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                m_FocusForeColor = Value
            End Set
        End Property


        ''' <summary>
        '''     フォーカスを受取った時のバックカラーの色を選択する
        ''' </summary>
        ''' <returns>フォーカスを受取った時のバックカラー</returns>
        ''' <remarks>
        ''' </remarks>
        <DefaultValue(GetType(Color), "244,226,189"), [Category]("Jalnorex"), Description("フォーカスを受取った時のバックカラーの色を選択")> _
        Public Property FocusBackColor() As System.Drawing.Color
            Get
                Return m_FocusBackColor
            End Get
            Set(ByVal Value As System.Drawing.Color)
                m_FocusBackColor = Value
            End Set
        End Property

        ''' <summary>
        '''     Textを均等割にするか
        ''' </summary>
        ''' <returns>Textを均等割にする場合はTrueを返す。</returns>
        ''' <remarks>
        '''     格納された文字を均等割する場合はTrueを設定する。
        ''' </remarks>
        <Description("Textを均等割りにする場合はTrue、しない場合はFalse"), _
         DefaultValue(False), [Category]("Jalnorex")> _
        Public Property IsEqualizeText() As Boolean
            Get
                Return m_IsEqualizeText
            End Get
            Set(ByVal Value As Boolean)
                m_IsEqualizeText = Value
                ' Turning equalizing off passes the text through the library RemoveSpace call
                ' first; SetText then reformats it by the remaining settings.
                If Not m_IsEqualizeText Then MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.RemoveSpace(MyBase.Text)
                Call SetText()
            End Set
        End Property
        ''' <summary>
        '''     均等割の長さ
        ''' </summary>
        ''' <returns>均等割りを行う際の全体長</returns>
        ''' <remarks>
        '''     均等割の際の全体長を指定する(0の場合はMaxLengthを使用)
        ''' </remarks>
        <Description("均等割りを行う際の全体長を指定する。0の場合はMaxLengthを使用する。"), _
         DefaultValue(0), [Category]("Jalnorex")> _
        Public Property EqualizeLength() As Integer
            Get
                Return m_EqualizeLength
            End Get
            Set(ByVal value As Integer)
                ' Mirror of the check in MaxLength: a value above a positive MaxLength throws. The
                ' new length is not applied here but the next time SetText runs, and 0 makes
                ' SetText equalize to MaxLength.
                If MyBase.MaxLength > 0 And value > MyBase.MaxLength Then
                    Throw New Jalnorex.Pap05.Framework.Library.Pap05ArgumentException("MaxLengthより大きい値が指定されています。")
                End If

                m_EqualizeLength = value
            End Set
        End Property

        ''' <summary>
        '''     スペース埋めによる右・中央寄せを行うかを指定する
        ''' </summary>
        ''' <returns>スペース埋めによる右・中央寄せを行う場合はTrue、行わない場合はFalse</returns>
        ''' <remarks>
        ''' </remarks>
        <Category("Jalnorex"), DefaultValue(False), Description("True...スペース埋めによる、右寄せ・中央揃えを行う。" & vbCrLf & "False...TextAlignによる、右寄せ・中央揃えを行う。")> _
        Public Property IsSpaceAlign() As Boolean
            Get
                Return m_IsSpaceAlign
            End Get
            Set(ByVal Value As Boolean)
                m_IsSpaceAlign = Value
                ' Turning padding off trims the leading and trailing spaces an earlier SpaceAlign
                ' pass may have added, before SetText reformats.
                If Not m_IsSpaceAlign Then MyBase.Text = Trim(MyBase.Text)
                Call SetText()
            End Set
        End Property

        ''' <summary>
        '''     右・中央寄せを行った時に元に戻すかを制御する
        ''' </summary>
        ''' <returns>TextAlignをクリアする場合はTrueを返す。</returns>
        ''' <remarks>
        '''     コントロールがフォーカスを失った段階で右・中央寄せの設定をクリアする場合はTrueを設定する。
        '''     格納された文字を常に右・中央寄せで表示したい場合はFalseを設定する。
        ''' </remarks>
        <Description("スペース埋めによる右寄せ・中央揃えのメニューチェック状態制御" & vbCrLf & _
                        "コントロールがフォーカスを失った段階でクリアする場合True。" & vbCrLf & _
                        "チェックをクリアしない場合False。。"), _
        Category("Jalnorex"), DefaultValue(True)> _
        Public Property IsSpaceAlignCheckClear() As Boolean
            Get
                Return m_IsSpaceAlignCheckClear
            End Get
            Set(ByVal Value As Boolean)
                m_IsSpaceAlignCheckClear = Value
            End Set
        End Property


        ''' <summary>
        '''     TextAlignプロパティを書き換えます。 
        ''' </summary>
        ''' <returns>TextAlignの値を返す。</returns>
        ''' <remarks>
        '''     書き込み時に、均等割付属性を解除します。
        ''' </remarks>
        Public Overrides Property TextHAlign As GrapeCity.Win.Input.AlignHorizontal
            Get
                ' Returns the locally kept alignment, not the base one. While padding or
                ' equalizing is active, SetText holds the base alignment at -1 or Center, so this
                ' field is what SetText and the popup menu read.
                Return m_TextHAlign
            End Get
            Set(ByVal Value As AlignHorizontal)
                m_TextHAlign = Value
                ' Choosing an alignment always ends equalizing. That setter already runs
                ' RemoveSpace and SetText, and SetText then runs again here with the new
                ' alignment.
                Me.IsEqualizeText = False
                Call SetText()
            End Set
        End Property

        ''' <summary>
        '''     コンテキスト左寄せを有効にするかを指定する。
        ''' </summary>
        ''' <returns>コンテキスト左寄せを使えるならTrue</returns>
        ''' <remarks>
        '''     コンテキスト左寄せをメニューを使用可能にするならばTrueを設定する。
        ''' </remarks>
        <DefaultValue(False), [Category]("Jalnorex"), Description("コンテキスト左寄せを使用する場合はTrue、使用しない場合はFalse")> _
        Public Property MenuLeftEnabled() As Boolean
            Get
                ' There is no backing field: the menu item's own Enabled state is the value. The
                ' constructor disables all four alignment items, which is what makes False the
                ' real default.
                Return LeftMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                LeftMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        '''     コンテキスト右寄せを有効にするかを指定する。
        ''' </summary>
        ''' <returns>コンテキスト右寄せを使えるならTrue</returns>
        ''' <remarks>
        '''     コンテキスト右寄せをメニューを使用可能にするならばTrueを設定する。
        ''' </remarks>
        <[Category]("Jalnorex"), Description("コンテキスト右寄せを使用する場合はTrue、使用しない場合はFalse"), _
        DefaultValue(False)> _
        Public Property MenuRightEnabled() As Boolean
            Get
                Return RightMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                RightMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        '''     コンテキスト中央寄せを有効にするかを指定する。
        ''' </summary>
        ''' <returns>コンテキスト中央寄せを使えるならTrue</returns>
        ''' <remarks>
        '''     コンテキスト中央寄せをメニューを使用可能にするならばTrueを設定する。
        ''' </remarks>
        <DefaultValue(False), Description("コンテキスト中央寄せを使用する場合はTrue、使用しない場合はFalse"), [Category]("Jalnorex")> _
        Public Property MenuCenterEnabled() As Boolean
            Get
                Return CenterMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                CenterMenu.Enabled = Value
            End Set
        End Property

        ''' <summary>
        '''     コンテキスト均等割りを有効にするかを指定する。
        ''' </summary>
        ''' <returns>コンテキスト均等割りを使えるならTrue</returns>
        ''' <remarks>
        '''     コンテキスト均等割りをメニューを使用可能にするならばTrueを設定する。
        ''' </remarks>
        <DefaultValue(False), [Category]("Jalnorex"), Description("コンテキスト均等割りを使用する場合はTrue、使用しない場合はFalse")> _
        Public Property MenuEqualizeEnabled() As Boolean
            Get
                Return EqualizeMenu.Enabled
            End Get
            Set(ByVal Value As Boolean)
                EqualizeMenu.Enabled = Value
            End Set
        End Property


        '項目ヘルプ対応(START)2011/01/06
        ''' <summary>
        '''     コンテキストメニュー項目ヘルプ設定を行います
        ''' </summary>
        ''' <value>項目ヘルプ有効/無効</value>
        ''' <returns>項目ヘルプ有効/無効</returns>
        ''' <remarks></remarks>
        <Description("コンテキストメニューの項目ヘルプの有効有無を設定、もしくは取得します。"), [Category]("Jalnorex"), DefaultValue(True)> _
        Public Property MenuHelpEnabled() As Boolean
            Get
                Return m_MenuHelpEnabled
            End Get
            Set(ByVal Value As Boolean)
                m_MenuHelpEnabled = Value
            End Set
        End Property
        '項目ヘルプ対応(END)2011/01/06


        ''' <summary>
        '''     DBから値を取得する場合に使用する
        ''' </summary>
        ''' <value>DBに渡す値</value>
        ''' <returns>DBに渡す値</returns>
        <Category("Jalnorex"), Description("DBから値を取得する場合に使用する")> _
        Public Property DBValue() As Object
            Get
                ' Empty or Nothing text is returned as DBNull.Value. Any other text is returned
                ' unchanged, including padding spaces added by SetText.
                If MyBase.Text = "" Or MyBase.Text Is Nothing Then
                    Return DBNull.Value
                Else
                    Return MyBase.Text
                End If
            End Get
            Set(ByVal value As Object)

                ' DBNull clears the text, and any other value goes through CStr. Writing
                ' MyBase.Text bypasses the overridden Text setter, so no padding or equalizing is
                ' applied here, though a text change still clears an error through TextChanged.
                If value Is DBNull.Value Then
                    MyBase.Text = Nothing
                Else
                    MyBase.Text = CStr(value)
                End If

            End Set
        End Property

        ''' <summary>
        '''     エラーコントロールを設定する
        ''' </summary>
        ''' <returns>設定するテキストボックスコントロール</returns>
        ''' <remarks>
        ''' </remarks>
        <[Browsable](False), Description("コントロールがエラー状態の場合True、それ以外False"), [Category]("Jalnorex")> _
        Public ReadOnly Property IsError() As Boolean Implements IJalnorexErrorControl.IsError
            Get
                Return m_IsError
            End Get
        End Property

        ''' <summary>
        '''     0付加を行うかを設定する
        ''' </summary>
        ''' <returns>0付加を行う場合はTrue、しない場合はFalse</returns>
        ''' <remarks>
        '''     テキスト入力中に"*"を押下した時に00を自動的に付加する場合はTrue
        '''     付加しない場合はFalseを設定する。
        ''' </remarks>
        <Category("Jalnorex"), Description("*、/で00、000を付加する場合はTrue、付加しない場合はFalse"), DefaultValue(False)> _
        Public Property IsAddToZero() As Boolean
            Get
                Return m_IsAddToZero
            End Get
            Set(ByVal Value As Boolean)
                m_IsAddToZero = Value
            End Set
        End Property

#End Region

#Region "変数"

        ''' <summary>
        ''' Colors swapped in by the Enter handler; their initial values match the DefaultValue
        ''' attributes on FocusForeColor and FocusBackColor.
        ''' </summary>
        Private m_FocusForeColor As System.Drawing.Color = SystemColors.WindowText
        Private m_FocusBackColor As System.Drawing.Color = Color.FromArgb(244, 226, 189)

        '項目ヘルプ対応(START)2011/01/06
        Private m_MenuHelpEnabled As Boolean = True
        '項目ヘルプ対応(END)2011/01/06

        Private m_IsError As Boolean = False
        ''' <summary>
        ''' Formatting state read by SetText; an m_EqualizeLength of 0 means equalize to MaxLength.
        ''' </summary>
        Private m_IsEqualizeText As Boolean = False
        Private m_EqualizeLength As Integer = 0
        Private m_IsSpaceAlign As Boolean
        Private m_IsSpaceAlignCheckClear As Boolean = True
        ''' <summary>
        ''' -1 serves here, in SetText and in OnValidated as the "no alignment chosen" value. It
        ''' matches none of the Left, Center and Right cases tested in MyContext_Popup and SetText.
        ''' </summary>
        Private m_TextHAlign As GrapeCity.Win.Input.AlignHorizontal = CType(-1, AlignHorizontal)
        Private m_IsAddToZero As Boolean = False
        ''' <summary>
        ''' Colors saved on Enter and put back on Leave. While the control is focused, SetError and
        ''' ClearError overwrite them, so the colors that come back on Leave reflect the error
        ''' state.
        ''' </summary>
        Protected holdForeColor As System.Drawing.Color
        Protected holdBackColor As System.Drawing.Color
        ''' <summary>
        ''' Colors in effect before SetError, restored by ClearError.
        ''' </summary>
        Protected holdErrForeColor As System.Drawing.Color
        Protected holdErrBackColor As System.Drawing.Color
        ''' <summary>
        ''' TipInfo in effect before SetError, put back by ClearError.
        ''' </summary>
        Private holdErrTipInfo As TipInfo

        ''' <summary>
        ''' True between Enter and Leave. It decides whether error colors are shown at once or
        ''' queued in the hold fields.
        ''' </summary>
        Protected IsActived As Boolean = False

        ''' <summary>
        ''' When set, item help is shown for this control instead of for the editor itself.
        ''' </summary>
        Private m_HelpControl As System.Windows.Forms.Control

#End Region

#Region "コンストラクタ"
        ''' <summary>
        '''     コンストラクタ
        ''' </summary>
        ''' <remarks>
        '''     既定値の設定、コンテキストメニューの作成、ショートカットキーの設定を行う。
        ''' </remarks>
        Public Sub New()
            MyBase.New()

            ' These values match the DefaultValue attributes here and in the Design class, so a
            ' fresh control reports no changed properties in the designer.
            MyBase.LengthAsByte = True
            MyBase.MaxLength = 0
            MyBase.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
            MyBase.SingleBorderColor = Color.SteelBlue

            ' The menu items have to exist before the Enabled assignments that follow.
            Call EditContextMenu()

            LeftMenu.Enabled = False
            RightMenu.Enabled = False
            CenterMenu.Enabled = False
            EqualizeMenu.Enabled = False

            ' Return moves focus to the next control and Shift+Return to the previous one, and F2
            ' is taken out of the shortcut table.
            Shortcuts.Remove(Keys.F2)
            Shortcuts.Add(Keys.Return, KeyActions.NextControl)
            Shortcuts.Add(Keys.Shift Or Keys.Return, KeyActions.PreviousControl)

            DropDown.Enabled = False
        End Sub
#End Region

#Region "イベント"
        ''' <summary>
        '''      GotFocusイベント発生時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''   チップが表示されてない場合は表示し、フォーカスをもらった時の文字色、背景色を
        '''   設定する。 
        ''' </remarks>
        Private Sub JalnorexEdit_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Enter

            'フォーカスをもらった時にチップ表示
            '２回目以降のフォーカスイン時にチップを表示する
            If Me.TipInfo.Caption <> "" Then
                ' A tip appears only when its caption is set; that includes an error caption put
                ' in by SetError with a caption.
                Me.ShowTip()
            End If

            ' Current colors are saved before the focus colors go in. If an error was set while
            ' unfocused, these are the error colors, so Leave brings them back.
            holdForeColor = ForeColor
            holdBackColor = BackColor
            ForeColor = FocusForeColor
            BackColor = FocusBackColor

            IsActived = True

        End Sub

        ''' <summary>
        '''      LostFocusイベント発生時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''   指定された文字にスペース埋めもしくは、均等割付する。フォーカスを失う時に、
        '''   スペース埋め・均等割フラグがTrueの場合
        '''   文字を右寄せ・中央寄せ・均等割して表示し、フォーカスを失う時に
        '''   スペース埋め・均等割フラグがFalseの場合
        '''   文字を元の文字に戻す。
        ''' </remarks>

        Private Sub JalnorexEdit_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Leave

            ' Colors come back from the hold fields, which SetError or ClearError may have changed
            ' while focused. SetText then pads or equalizes the text; if that changes the text,
            ' TextChanged fires and clears any error.
            CloseTip()
            ForeColor = holdForeColor
            BackColor = holdBackColor
            IsActived = False
            Call SetText()

        End Sub

        Private Sub JalnorexEdit_KeyDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown

            Dim Data As Decimal

            ' Zero appending needs the feature on, an editable control and text that IsNumeric
            ' accepts; otherwise the key passes through untouched.
            If Not m_IsAddToZero Then Exit Sub
            If Me.ReadOnly Then Exit Sub
            If Not IsNumeric(Me.Text) Then Exit Sub
            'データ型の誤り 2013/07/12
            Data = CDec(Me.Text)

            '付加後の計算時LengthがMaxLengthの時操作処理を行わない
            With e
                ' The keypad multiply key multiplies the value by 100 and divide multiplies it by
                ' 1000, but only if the resulting string fits MaxLength. Example: with text 12 and
                ' MaxLength 4, multiply gives 1200, while divide would give 12000 (five
                ' characters) and so does nothing. Writing Me.Text also runs SetText.
                Select Case e.KeyCode
                    Case Keys.Multiply
                        If Me.MaxLength = 0 Or _
                            Me.MaxLength >= CStr(Data * 100).Length Then
                            Me.Text = CStr(Data * 100)
                            Me.SelectionStart = Me.Text.Length
                            e.Handled = True
                            '*操作時に00の付加処理がModifiedプロパティにセットされないため追加 2013/06/13
                            Me.Modified = True
                        End If

                    Case Keys.Divide
                        If Me.MaxLength = 0 Or _
                            Me.MaxLength >= CStr(Data * 1000).Length Then
                            Me.Text = CStr(Data * 1000)
                            Me.SelectionStart = Me.Text.Length
                            e.Handled = True
                            '/操作時に000の付加処理がModifiedプロパティにセットされないため追加 2013/06/13
                            Me.Modified = True
                        End If
                End Select
            End With
        End Sub


#End Region

#Region "コマンド"
        ''' <summary>
        '''     マウスがクリックされた時に呼ばれる。
        ''' </summary>
        ''' <param name="e">イベントデータを含む EventArgs</param>
        ''' <remarks>
        ''' </remarks>
        Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
            ' In item-help mode a mouse-down shows help for this control, or for the target set by
            ' SetHelpControl. The base OnMouseDown is skipped, so the press gets none of its
            ' normal handling.
            If HelpController.Instance.IsItemHelp Then
                '項目ヘルプ対応(START)2011/01/10
                If m_HelpControl Is Nothing Then
                    HelpController.Instance.ShowItemHelp(Me)
                Else
                    HelpController.Instance.ShowItemHelp(m_HelpControl)
                End If
                '項目ヘルプ対応(END)2011/01/10
            Else
                MyBase.OnMouseDown(e)
            End If

        End Sub

        ''' <summary>
        '''     クリックされた時に呼ばれる。
        ''' </summary>
        ''' <param name="e">イベントデータを含む EventArgs</param>
        ''' <remarks>
        '''     項目ヘルプモードの処理時は何もさせないよう上書き
        ''' </remarks>
        Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
            ' Click is swallowed entirely while item help is active, matching OnMouseDown.
            If HelpController.Instance.IsItemHelp Then
            Else
                MyBase.OnClick(e)
            End If
        End Sub


        ''' <summary>
        '''     テキスト変更時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        ''' </remarks>
        Private Sub JalnorexTextEditor_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.TextChanged
            ' Any text change drops the error state, whether it comes from the user or from code
            ' such as SetText or DBValue.
            Call ClearError()
        End Sub

        ''' <summary>
        '''     コントロールのエラー属性をクリアする
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub ClearError() Implements IJalnorexErrorControl.ClearError

            ' Does nothing when no error is set. While focused, the pre-error colors go into the
            ' hold fields, so the colors on screen stay until Leave and then the pre-error ones
            ' return. When not focused, the pre-error colors are applied at once.
            If IsError Then

                If IsActived Then
                    '保持している色を戻す
                    holdForeColor = holdErrForeColor
                    holdBackColor = holdErrBackColor
                Else
                    ForeColor = holdErrForeColor
                    BackColor = holdErrBackColor
                End If

                Me.TipInfo = holdErrTipInfo
                m_IsError = False
            End If

        End Sub


        ''' <summary>
        '''     エラーコントロールを設定する
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub SetError() Implements IJalnorexErrorControl.SetError

            ' Only the first call in an error-free state takes effect, so later calls cannot
            ' overwrite the saved pre-error colors and tip. While focused, the focus colors stay
            ' on screen and the error colors wait in the hold fields for Leave. Otherwise the
            ' error colors are shown now.
            If Not IsError Then

                If IsActived Then
                    '前の色に戻ることを考え、値を保持しておく
                    holdErrForeColor = holdForeColor
                    holdErrBackColor = holdBackColor
                    holdForeColor = Color.White
                    holdBackColor = Color.FromArgb(255, 48, 48)
                Else
                    '前の色に戻ることを考え、値を保持しておく
                    holdErrForeColor = ForeColor
                    holdErrBackColor = BackColor
                    ForeColor = Color.White
                    BackColor = Color.FromArgb(255, 48, 48)
                End If

                holdErrTipInfo = New TipInfo
                ' The overload that takes a caption assigns a fresh TipInfo to the control rather
                ' than changing the one held here.
                holdErrTipInfo = Me.TipInfo
                'チップの強制表示は行わない

                m_IsError = True

            End If

        End Sub

        ''' <summary>
        '''     エラーコントロールを設定する
        ''' </summary>
        ''' <param name="ErrorCaption">エラーキャプション文字列</param>
        ''' <param name="ErrorText">エラーテキスト文字列</param>
        ''' <remarks>
        '''     キャプションがNullstr("")以外ならばキャプションとテキストをチップに設定する
        ''' </remarks>
        Public Sub SetError(ByVal ErrorCaption As String, ByVal ErrorText As String) Implements IJalnorexErrorControl.SetError

            SetError()

            ' An empty caption leaves the existing tip in place, so only the colors change. A new
            ' tip is not forced open; Enter shows it the next time focus arrives.
            If ErrorCaption <> "" Then
                Me.TipInfo = New TipInfo()
                Me.TipInfo.Caption = ErrorCaption
                Me.TipInfo.Text = ErrorText
                Me.TipInfo.Icon = IconType.Error
                'チップの強制表示は行わせない
            End If

        End Sub

#End Region

#Region "メソッド"

#Region "コンテキストメニュー作成処理"

        ''' <summary>
        ''' The fields are WithEvents so the Click handlers below attach through Handles clauses.
        ''' PasteMenu and HelpMenu are Protected, and their Click handlers are Overridable.
        ''' </summary>
        Private WithEvents MyContext As ContextMenu
        Private WithEvents UndoMenu As MenuItem
        Private WithEvents CutMenu As MenuItem
        Private WithEvents CopyMenu As MenuItem
        Protected WithEvents PasteMenu As MenuItem
        Private WithEvents SelectAllMenu As MenuItem
        Private WithEvents LeftMenu As MenuItem
        Private WithEvents RightMenu As MenuItem
        Private WithEvents CenterMenu As MenuItem
        Private WithEvents EqualizeMenu As MenuItem
        Protected WithEvents HelpMenu As MenuItem

        ''' <summary>
        '''     コンテキストメニューの作成
        ''' </summary>
        ''' <remarks>
        '''     テキストボックスのコンテキストメニューを作成する。
        ''' </remarks>
        Private Sub EditContextMenu()
            ' The items are built and the menu is assigned to ContextMenu. The order is: alignment
            ' items, equalize, undo, cut/copy/paste, select all, then item help, with each "-"
            ' entry added as a separator.
            MyContext = New ContextMenu()
            UndoMenu = New MenuItem("元に戻す(&U)")
            CutMenu = New MenuItem("切り取り(&T)")
            CopyMenu = New MenuItem("コピー(&C)")
            PasteMenu = New MenuItem("貼り付け(&P)")
            SelectAllMenu = New MenuItem("すべて選択(&A)")
            LeftMenu = New MenuItem("左寄せ")
            RightMenu = New MenuItem("右寄せ")
            CenterMenu = New MenuItem("中央寄せ")
            EqualizeMenu = New MenuItem("均等割り")
            '項目ヘルプ対応(START)2011/01/06
            HelpMenu = New MenuItem("項目ヘルプ")
            '項目ヘルプ対応(END)2011/01/06

            MyContext.MenuItems.Add(LeftMenu)
            MyContext.MenuItems.Add(RightMenu)
            MyContext.MenuItems.Add(CenterMenu)
            MyContext.MenuItems.Add("-")
            MyContext.MenuItems.Add(EqualizeMenu)
            MyContext.MenuItems.Add("-")

            MyContext.MenuItems.Add(UndoMenu)
            MyContext.MenuItems.Add("-")
            MyContext.MenuItems.Add(CutMenu)
            MyContext.MenuItems.Add(CopyMenu)
            MyContext.MenuItems.Add(PasteMenu)
            MyContext.MenuItems.Add("-")
            MyContext.MenuItems.Add(SelectAllMenu)
            MyContext.MenuItems.Add("-")
            '項目ヘルプ対応(START)2011/01/06
            MyContext.MenuItems.Add(HelpMenu)
            '項目ヘルプ対応(END)2011/01/06
            Me.ContextMenu = MyContext

        End Sub

        ''' <summary>
        '''     ポップアップの発生時にメニューを作成
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''   メニューの活性、不活性を判断する
        ''' </remarks>
        Private Sub MyContext_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyContext.Popup


            Focus()

            ' All four checks are cleared first, so at most one ends up checked. Equalizing takes
            ' priority over alignment, and the -1 "no alignment" value checks none.
            EqualizeMenu.Checked = False
            LeftMenu.Checked = False
            CenterMenu.Checked = False
            RightMenu.Checked = False

            If Me.IsEqualizeText Then
                EqualizeMenu.Checked = True
            Else
                Select Case TextHAlign
                    Case AlignHorizontal.Left
                        LeftMenu.Checked = True
                    Case AlignHorizontal.Center
                        CenterMenu.Checked = True
                    Case AlignHorizontal.Right
                        RightMenu.Checked = True
                End Select
            End If

            UndoMenu.Enabled = CanUndo

            If Me.SelectedText.Length = 0 Then
                CutMenu.Enabled = False
                CopyMenu.Enabled = False
            Else
                CutMenu.Enabled = True
                CopyMenu.Enabled = True
            End If

            ' Paste is enabled whenever the clipboard holds any data object, without looking at
            ' what format it is in.
            If Clipboard.GetDataObject() Is Nothing Then
                PasteMenu.Enabled = False
            Else
                PasteMenu.Enabled = True
            End If

            If Me.Text.Length = 0 Then
                SelectAllMenu.Enabled = False
            Else
                SelectAllMenu.Enabled = True
            End If

            '項目ヘルプ対応(START)2011/02/23
            'ヘルプメニュー対応
            If TypeOf Me.FindForm Is FormBase Then
                ' Item help needs a FormBase, because HelpMenu_Click casts the form to that type.
                ' On any other form, or with no form, the item stays disabled.
                HelpMenu.Enabled = MenuHelpEnabled
            Else
                HelpMenu.Enabled = False
            End If
            '項目ヘルプ対応(END)2011/02/23

        End Sub

        ''' <summary>
        '''     切り取りメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''      選択されている文字列を切り取り
        ''' </remarks>
        Private Sub CutMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CutMenu.Click
            Cut()
        End Sub

        ''' <summary>
        '''     コピーメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''      選択されている文字列をコピー
        ''' </remarks>
        Private Sub CopyMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CopyMenu.Click
            Copy()
        End Sub

        ''' <summary>
        '''     貼り付けメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''      選択されている文字列に書き込みを行います
        ''' </remarks>
        Protected Overridable Sub PasteMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PasteMenu.Click
            Paste()
        End Sub

        ''' <summary>
        '''     すべて選択メニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''      内容すべてを選択
        ''' </remarks>
        Private Sub SelectAllMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SelectAllMenu.Click
            SelectAll()
        End Sub

        ''' <summary>
        '''     元に戻すメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''     文字を元に戻す。
        ''' </remarks>
        Private Sub UndoMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles UndoMenu.Click
            Undo()
        End Sub


        ''' <summary>
        '''      左寄せメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''      均等割付属性を解除して左寄せ
        ''' </remarks>
        Private Sub LeftMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles LeftMenu.Click
            ' Goes through the TextHAlign setter, as do the Right and Center handlers, so
            ' equalizing ends and the text is reformatted.
            TextHAlign = AlignHorizontal.Left
        End Sub

        ''' <summary>
        '''      右寄せメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''      均等割付属性を解除して右寄せ
        ''' </remarks>
        Private Sub RightMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RightMenu.Click
            TextHAlign = AlignHorizontal.Right
        End Sub

        ''' <summary>
        '''     中央寄せメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''     均等割付属性を解除して中央寄せ
        ''' </remarks>
        Private Sub CenterMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CenterMenu.Click
            TextHAlign = AlignHorizontal.Center
        End Sub

        ''' <summary>
        '''     均等割りメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''     均等割付
        ''' </remarks>
        Private Sub EqualizeMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles EqualizeMenu.Click
            ' Turns equalizing on and reformats through SetText, which also forces the base
            ' alignment to Center.
            IsEqualizeText = True
        End Sub


#End Region

        ''' <summary>
        '''     項目ヘルプメニュークリック時の処理
        ''' </summary>
        ''' <param name="sender">イベントハンドラ</param>
        ''' <param name="e">イベントハンドラ引数</param>
        ''' <remarks>
        '''     該当コントロールの項目ヘルプに遷移する
        ''' </remarks>
        Protected Overridable Sub HelpMenu_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles HelpMenu.Click

            '項目ヘルプ対応(START)2011/01/14
            HelpController.Instance.SetItemHelpMode(CType(Me.FindForm, FormBase))
            '項目ヘルプ対応(END)2011/01/14

            If m_HelpControl Is Nothing Then
                ' Item-help mode is entered for the containing form first; help then opens for
                ' this control or its redirect target.
                HelpController.Instance.ShowItemHelp(Me)
            Else
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If


        End Sub

        ''' <summary>
        '''     項目ヘルプ用のコントロールを設定する
        ''' </summary>
        ''' <param name="HelpControl">項目ヘルプ設定を行うコントロール</param>
        ''' <remarks>
        '''     指定されたコントロールの項目ヘルプ画面へ遷移する
        ''' </remarks>
        Public Sub SetHelpControl(ByVal HelpControl As Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
            ' Nothing restores the default, which is to show this control's own help.
            m_HelpControl = HelpControl
        End Sub

        ''' <summary>
        '''     項目ヘルプ用に設定されているコントロールを取得する
        ''' </summary>
        ''' <returns>コントロール</returns>
        ''' <remarks>
        ''' </remarks>
        Public Function GetHelpControl() As Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
            Return m_HelpControl
        End Function

        ''' <summary>
        '''     項目ヘルプ用のカーソル表示処理
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
            If HelpController.Instance.IsItemHelp Then
                '項目ヘルプ実行中はカーソルの設定をしない
                Return
            End If

            'カーソルの設定が正常に行われないため
            '、再設定を行う
            Me.Cursor = Cursors.Arrow
            Me.Cursor = Cursors.Help
        End Sub

        ''' <summary>
        '''     項目ヘルプ用のカーソル表示クリア時の処理
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
            '項目ヘルプ時のキャンセルで空白として表示されるためコントロールの条件追加
            '項目ヘルプ用のカーソル解除処理
            If Not HelpController.Instance.IsItemHelp Then
                ' The cursor is reset only while item help is active; outside it, the cursor is
                ' left as it is.
                Return
            End If

            Me.ResetCursor()
        End Sub

        ''' <summary>
        '''     属性にあったテキスト設定を行う
        ''' </summary>
        ''' <remarks>
        ''' </remarks>
        Private Sub SetText()

            ' Equalizing takes priority over padding. With EqualizeLength 0 the text is equalized
            ' to MaxLength. Otherwise it is equalized only if its Shift_JIS byte count fits, where
            ' a full-width character counts two bytes: with length 10, three full-width characters
            ' (6 bytes) are equalized, while six (12 bytes) are left alone. The base alignment is
            ' then forced to Center.
            If IsEqualizeText Then
                If m_EqualizeLength = 0 Then
                    MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.EqualizeText(MyBase.Text, MyBase.MaxLength)
                Else
                    If System.Text.Encoding.GetEncoding("Shift_Jis").GetBytes(MyBase.Text).Length <= m_EqualizeLength Then
                        MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.EqualizeText(MyBase.Text, m_EqualizeLength)
                    End If
                End If
                MyBase.TextHAlign = AlignHorizontal.Center
            ElseIf IsSpaceAlign Then
                ' Pads to MaxLength in the chosen direction, then sets the base alignment to -1,
                ' so the spaces alone place the text. With the -1 value no case matches and the
                ' text stays as it is.
                Select Case TextHAlign
                    Case AlignHorizontal.Left
                        MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.SpaceAlign(MyBase.Text, MyBase.MaxLength, Jalnorex.Pap05.Framework.Data.FwkConst.TextHAlign.left)
                    Case AlignHorizontal.Right
                        MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.SpaceAlign(MyBase.Text, MyBase.MaxLength, Jalnorex.Pap05.Framework.Data.FwkConst.TextHAlign.right)
                    Case AlignHorizontal.Center
                        MyBase.Text = Jalnorex.Pap05.Framework.Library.Strings.SpaceAlign(MyBase.Text, MyBase.MaxLength, Jalnorex.Pap05.Framework.Data.FwkConst.TextHAlign.center)
                End Select
                MyBase.TextHAlign = CType(-1, AlignHorizontal)
            Else
                ' With neither mode on, the locally kept alignment is passed straight to the base
                ' control.
                MyBase.TextHAlign = TextHAlign
            End If


        End Sub

        ''' <summary>
        ''' When padding is on and IsSpaceAlignCheckClear is set, the chosen alignment is reset to
        ''' -1 after validation while the padded text is kept. The TextHAlign setter turns
        ''' equalizing off, which runs RemoveSpace on the text, so the text captured beforehand is
        ''' written back. SetText, now with -1, then leaves that text unchanged, and the next popup
        ''' shows no alignment checked.
        ''' </summary>
        Protected Overrides Sub OnValidated(ByVal e As System.EventArgs)


            ' スペース埋めによるプロパティ操作を解除する場合、
            If Me.m_IsSpaceAlign And m_IsSpaceAlignCheckClear Then

                Dim preText As String = Text

                TextHAlign = CType(-1, AlignHorizontal)
                Text = preText
            End If

            MyBase.OnValidated(e)

        End Sub

        Protected Overrides Sub OnCreateControl()

            ' When ControlEffect is Item2, the border is set back to FixedSingle with SteelBlue
            ' before the base creates the control. The ControlEffect setter does the same, so both
            ' creation and later changes give this border.
            If ControlEffect = GrapeCity.Win.Input.ControlEffect.Item2 Then
                MyBase.BorderStyle = BorderStyle.FixedSingle
                MyBase.SingleBorderColor = Color.SteelBlue
            End If

            MyBase.OnCreateControl()
        End Sub

        Public Overrides Property ControlEffect As ControlEffect
            Get
                Return MyBase.ControlEffect
            End Get
            Set(value As ControlEffect)
                MyBase.ControlEffect = value
                If MyBase.ControlEffect = GrapeCity.Win.Input.ControlEffect.Item2 Then
                    MyBase.BorderStyle = BorderStyle.FixedSingle
                    MyBase.SingleBorderColor = Color.SteelBlue
                End If
            End Set
        End Property
#End Region

#Region "Method"
        'IME変換の開始・終了を通知する
        Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

            ' Both events are raised before the base handles the message, and every message is
            ' then passed on to the base unchanged.
            If m.Msg = WM_IME_STARTCOMPOSITION Then
                RaiseEvent ImeStartComposition()
            ElseIf m.Msg = WM_IME_ENDCOMPOSITION Then
                RaiseEvent ImeEndComposition()
            End If

            MyBase.WndProc(m)
        End Sub
#End Region
    End Class
