' Extends the Infragistics color picker so it recolors itself while focused, moves focus with
' Enter and Shift+Enter, toggles its dropdown with Alt+Up and Alt+Down, and takes part in item
' help through HelpController. The AfterDropDown and AfterCloseUp handlers keep isDropDown
' current. ProcessDialogKey reads it to decide whether Enter moves focus or goes to the open list.
' Enter saves the current appearance colors into holdForeColor and holdBackColor before applying
' the focus colors, and Leave restores them, so the two handlers must stay paired.
Imports Infragistics.Win.UltraWinEditors

#Region " JalnorexColorPickerクラス "
''' <summary>JalnorexColorPickerクラス概要説明</summary>
Public Class JalnorexColorPicker
    Inherits Infragistics.Win.UltraWinEditors.UltraColorPicker
    Implements IJalnorexHelpControl

#Region " 変数設定 "
    Private m_FocusForeColor As Color
    Private m_FocusBackColor As Color
    ''' <summary>
    ''' Protected so derived pickers can read the colors saved on Enter; they hold meaningful values
    ''' only between Enter and Leave.
    ''' </summary>
    Protected holdForeColor As Color
    Protected holdBackColor As Color
    ''' <summary>
    ''' True while the color dropdown is open; set and cleared by the dropdown event handlers below.
    ''' </summary>
    Private isDropDown As Boolean
    Private m_HelpControl As Control
    Private WithEvents myContext As ContextMenu
    Private WithEvents HelpMenu As MenuItem
#End Region

#Region " プロパティ設定 "
    ''' <summary>フォーカスを受取った時の文字の色を設定</summary>
    ''' <value>cr</value>
    ''' <return>cr</return>
    <System.ComponentModel.DefaultValue(GetType(Color), "WindowText")> _
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.Description("フォーカスを受取った時のフォアカラーの色を選択")> _
    Public Property FocusForeColor() As System.Drawing.Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusForeColor = Value
        End Set
    End Property

    ''' <summary>フォーカスを受取った時の背景色を設定</summary>
    ''' <value>cr</value>
    ''' <return>cr</return>
    <System.ComponentModel.Category("Jalnorex")> _
    <System.ComponentModel.DefaultValue(GetType(Color), "244,226,189")> _
    <System.ComponentModel.Description("フォーカスを受取った時のバックカラーの色を選択")> _
    Public Property FocusBackColor() As System.Drawing.Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusBackColor = Value
        End Set
    End Property
#End Region

    ''' <summary>
    ''' コンストラクタ
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' These values match the DefaultValue attributes, so the designer treats untouched
        ' properties as unchanged.
        m_FocusForeColor = SystemColors.WindowText
        m_FocusBackColor = Color.FromArgb(244, 226, 189)
        isDropDown = False
        Me.Appearance.BorderColor = Color.SteelBlue
        EditContextMenu()
    End Sub

    ''' <summary>種別のドロップダウンリスト表示後にマーク</summary>
    Private Sub JalnorexColorPicker_AfterDropDown(ByVal sender As Object, ByVal e As EventArgs) Handles Me.AfterDropDown
        isDropDown = True
    End Sub

    ''' <summary>種別のドロップダウンリスト表示後にマーク解除</summary>
    Private Sub JalnorexColorPicker_AfterCloseUp(ByVal sender As Object, ByVal e As EventArgs) Handles Me.AfterCloseUp
        isDropDown = False
    End Sub

    ''' <summary>フォーカスを受取った時の状態を変更</summary>
    Private Sub JalnorexCombo_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Enter
        holdForeColor = Me.Appearance.ForeColor
        holdBackColor = Me.Appearance.BackColor

        ' A change to FocusForeColor or FocusBackColor made while focused shows only at the next
        ' Enter.
        Me.Appearance.ForeColor = Me.FocusForeColor
        Me.Appearance.BackColor = Me.FocusBackColor

    End Sub

    ''' <summary>フォーカスを失った時の状態を変更</summary>
    Private Sub JalnorexCombo_Leave(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Leave
        Me.Appearance.ForeColor = holdForeColor
        Me.Appearance.BackColor = holdBackColor
    End Sub

    ''' <summary>Enterキー判定</summary>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As System.Windows.Forms.Keys) As Boolean
        Select Case keyData
            Case Keys.Enter
                ' With the list closed, Enter moves focus forward and the base then receives
                ' Keys.None, so the Enter itself is not processed; with the list open, Enter goes
                ' to the base unchanged so the list handles it.
                If Not (isDropDown) Then
                    Me.FindForm().SelectNextControl(Me, True, True, True, True)
                    keyData = Keys.None
                    Return MyBase.ProcessDialogKey(keyData)
                Else
                    Return MyBase.ProcessDialogKey(keyData)
                End If
            Case Keys.Shift Or Keys.Enter
                If Not (isDropDown) Then
                    Me.FindForm().SelectNextControl(Me, False, True, True, True)
                    keyData = Keys.None
                    Return MyBase.ProcessDialogKey(keyData)
                Else
                    Return MyBase.ProcessDialogKey(keyData)
                End If
            ' Alt+Up and Alt+Down open the list when it is closed and close it when it is open;
            ' neither branch calls the base, and the function returns its default False.
            Case Keys.Alt Or Keys.Up, Keys.Alt Or Keys.Down
                If Not (isDropDown) Then
                    DropDown()
                Else
                    CloseUp()
                    Exit Function
                End If
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function

#Region " Private Sub mycontext_popup "
    Private Sub mycontext_popup(ByVal sender As Object, ByVal e As EventArgs) Handles myContext.Popup
        ' Enabling the item only when the form is a FormBase keeps HelpMenu_Click's cast to
        ' FormBase from being reached on any other form.
        If TypeOf Me.FindForm() Is FormBase Then
            HelpMenu.Enabled = True
        Else
            HelpMenu.Enabled = False
        End If
    End Sub
#End Region
#Region " Private Sub HelpMenu_Click "
    ''' <summary>
    ''' Enters item-help mode for the owning form, then shows help for the substitute control if one
    ''' is set, else for this picker.
    ''' </summary>
    Private Sub HelpMenu_Click(ByVal sender As Object, ByVal e As EventArgs) Handles HelpMenu.Click
        ' ヘルプコントローラのヘルプモードをLOADする
        HelpController.Instance.SetItemHelpMode(CType(Me.FindForm(), FormBase))
        If m_HelpControl Is Nothing Then
            ' ヘルプコントローラの項目ヘルプを起動
            HelpController.Instance.ShowItemHelp(Me)
        Else
            ' ヘルプコントローラの項目ヘルプを起動
            HelpController.Instance.ShowItemHelp(m_HelpControl)
        End If
    End Sub
#End Region
#Region " Protected Overrides Sub OnClick "

    Protected Overrides Sub OnClick(ByVal e As System.EventArgs)
        ' During item help the click is swallowed so Click handlers don't run.
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If

        MyBase.OnClick(e)
    End Sub

#End Region
#Region " Protected Overrides Sub OnMouseDown "

    Protected Overrides Sub OnMouseDown(ByVal e As System.Windows.Forms.MouseEventArgs)
        ' In item-help mode a press shows help and skips the base, so it never reaches the
        ' picker's own mouse handling.
        If HelpController.Instance.IsItemHelp Then
            If m_HelpControl Is Nothing Then
                ' ヘルプコントローラの項目ヘルプを起動
                HelpController.Instance.ShowItemHelp(Me)
            Else
                ' ヘルプコントローラの項目ヘルプを起動
                HelpController.Instance.ShowItemHelp(m_HelpControl)
            End If
            Return
        End If
        MyBase.OnMouseDown(e)
    End Sub

#End Region
#Region " Private Sub EditContextMenu "
    Private Sub EditContextMenu()
        myContext = New System.Windows.Forms.ContextMenu
        HelpMenu = New MenuItem("項目ヘルプ")
        myContext.MenuItems.Add(HelpMenu)
        ContextMenu = myContext
    End Sub
#End Region
#Region " IHelpControl実装 "
    Public Sub SetHelpControl(ByVal HelpControl As System.Windows.Forms.Control) Implements IJalnorexHelpControl.SetHelpControl
        m_HelpControl = HelpControl
    End Sub

    Public Function GetHelpControl() As System.Windows.Forms.Control Implements IJalnorexHelpControl.GetHelpControl
        Return m_HelpControl
    End Function

    Public Sub SetHelpCursor() Implements IJalnorexHelpControl.SetHelpCursor
        If HelpController.Instance.IsItemHelp = True Then
            Return
        End If
        Me.Cursor = Cursors.Arrow ' cursorがヘルプに設定されている場合にプロパティのSHIFT_F1を実行すると,プロパティが2連続で起動してしまう問題対応
        Me.Cursor = Cursors.Help
    End Sub

    Public Sub ClearHelpCursor() Implements IJalnorexHelpControl.ClearHelpCursor
        If HelpController.Instance.IsItemHelp = False Then
            Return
        End If
        ' Returns the cursor to the inherited default through ResetCursor instead of a saved
        ' value, and only while help mode is still active.
        MyBase.ResetCursor()
    End Sub
#End Region

End Class
#End Region
