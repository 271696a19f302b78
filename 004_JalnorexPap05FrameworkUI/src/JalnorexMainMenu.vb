' Main menu that paints chosen items itself, using per-item colours, font and icon held in
' JalnorexMainMenuData entries. DesingSetting must be called once the menu items exist: it copies
' the entry array and walks the menu tree, switching each item that has an entry to owner draw and
' wiring myMeasureItem and myDrawItem to it. Both handlers find the item's entry again by
' reference in the copied array, and they size and paint top-level items differently from dropdown
' items. JalnorexMainMenuData holds one item's settings and fills in default colours and font for
' values passed in empty.
Partial Public Class JalnorexMainMenu
    Inherits System.Windows.Forms.MainMenu

    ''' <summary>
    ''' Shallow copy of the array given to DesingSetting: replacing slots in the caller's array
    ''' later has no effect, but the entries are shared, so changing an entry's properties shows on
    ''' the next measure or paint.
    ''' </summary>
    Private SettingData() As JalnorexMainMenuData
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The container is disposed only when one was created.
        If disposing AndAlso Not components Is Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " コンポーネント デザイナで生成されたコード "

    '重要: コンポーネント デザイナで使用されます。
    'コード エディタなど、コンポーネント デザイナを使用して
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'JalnorexMainMenu
        '
    End Sub
#End Region

    '=========================================================================
    ' 初期設定メソッド
    '=========================================================================
    Public Sub DesingSetting(ByVal data() As JalnorexMainMenuData)
        ' data must not be Nothing; the clone fixes which entries are matched from this call on.
        SettingData = CType(data.Clone, JalnorexMainMenuData())

        ' Starts the recursive walk at the top-level items.
        Me.DesingSetting_Main(MyBase.MenuItems)
    End Sub


    '=========================================================================
    ' メニュー項目のオーナードロー設定
    '=========================================================================

    Private Sub DesingSetting_Main(ByVal mi As Menu.MenuItemCollection)
        ' A leaf item has an empty collection, which ends the recursion.
        If mi Is Nothing Then Return
        If mi.Count = 0 Then Return
        Dim Item As MenuItem

        For Each Item In mi
            ' Items whose text is "-" (separators) stay system-drawn, and their children are
            ' not visited. Other items without an entry in the settings also stay system-drawn.
            If Item.Text <> "-" Then
                ' Only items with an entry become owner-drawn, so both handlers can count on the
                ' lookup finding one for their sender.
                If Me.GetTargetMenuData(Item) IsNot Nothing Then
                    AddHandler Item.MeasureItem, AddressOf myMeasureItem
                    AddHandler Item.DrawItem, AddressOf myDrawItem
                    Item.OwnerDraw = True
                End If

                '再帰
                DesingSetting_Main(Item.MenuItems)
            End If
        Next

    End Sub

    Private Function GetTargetMenuData(ByVal TargetMenu As MenuItem) As JalnorexMainMenuData
        ' Linear search using Object.Equals on each entry's TargetItem; when two entries name the
        ' same item the first wins, and Nothing is returned when none matches.
        For Each targetData As JalnorexMainMenuData In SettingData
            If Object.Equals(targetData.TargetItem, TargetMenu) Then
                Return targetData
            End If
        Next
        Return Nothing
    End Function

    Private Function IsTopLevel(ByVal TargetMenu As MenuItem) As Boolean
        ' An item counts as top level when it appears directly in its main menu's MenuItems;
        ' submenu items are not found there and give False.
        For Each tempItem As MenuItem In TargetMenu.GetMainMenu.MenuItems
            If Object.Equals(tempItem, TargetMenu) Then Return True
        Next
        Return False
    End Function

#Region "measureitem event"

    Private Sub myMeasureItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MeasureItemEventArgs)
        Dim targetData As JalnorexMainMenuData = Me.GetTargetMenuData(CType(sender, MenuItem))

        Dim offset As Integer
        Dim g As Graphics = e.Graphics
        Dim StrFormat As StringFormat = New StringFormat()

        ' With HotkeyPrefix.Show the '&' is not counted, matching how DrawString renders the text;
        ' the Int32.MaxValue width keeps the text on one line.
        StrFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
        ' Extra width on top of the text: 16 for a top-level item, 23 for a dropdown item, which
        ' also carries the icon margin. For example, a dropdown text measuring 52.4 pixels gives
        ' 52.4 + 23 = 75.4, which CInt rounds to 75.
        offset = 16
        If Not Me.IsTopLevel(targetData.TargetItem) Then
            offset = offset + 7
        End If

        'サイズ設定
        e.ItemWidth = CInt(g.MeasureString(targetData.TargetItem.Text, targetData.Font, Int32.MaxValue, StrFormat).Width + offset)
        StrFormat.Dispose()


        ' Every item, top level or not, gets the system menu height.
        e.ItemHeight = SystemInformation.MenuHeight
    End Sub
#End Region

#Region "drawitem event"

    ''' <summary>
    ''' Paints an item with the colours of its entry: the focus pair while it is selected, the
    ''' disabled pairs while it is disabled. A dropdown item shows its icon, if any, in the left
    ''' margin; the text is drawn with its hot-key prefix underlined.
    ''' </summary>
    Private Sub myDrawItem(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        Dim targetData As JalnorexMainMenuData = Me.GetTargetMenuData(CType(sender, MenuItem))
        ' Selected is tested with a bit mask because State can combine several flags.
        Dim isSelected As Boolean = (e.State And DrawItemState.Selected) = DrawItemState.Selected
        ' Enabled is read from the item at paint time, so enabling or disabling the item switches
        ' its colours without touching the entry.
        Dim isEnabled As Boolean = targetData.TargetItem.Enabled
        Dim backColor As Color
        Dim foreColor As Color
        If isSelected Then
            backColor = If(isEnabled, targetData.FocusBackColor, targetData.FocusDisabledBackColor)
            foreColor = If(isEnabled, targetData.FocusForeColor, targetData.FocusDisabledForeColor)
        Else
            backColor = If(isEnabled, targetData.BackColor, targetData.DisabledBackColor)
            foreColor = If(isEnabled, targetData.ForeColor, targetData.DisabledForeColor)
        End If
        Using backBrush As New SolidBrush(backColor)
            ' The whole item rectangle is filled first, so the chosen back colour covers the
            ' entire item.
            e.Graphics.FillRectangle(backBrush, e.Bounds)
        End Using

        ' Top-level text starts 8 pixels in.
        Dim textLeft As Integer = e.Bounds.Left + 8
        If Not Me.IsTopLevel(targetData.TargetItem) Then
            ' The icon is a square 4 pixels smaller than the item height, placed 2 pixels in from
            ' the top-left. With a 19-pixel item it is 15 by 15 and text begins at Left + 15 + 7 =
            ' Left + 22; the gap stays even when Icon is Nothing, so dropdown texts line up.
            Dim iconSize As Integer = e.Bounds.Height - 4
            If targetData.Icon IsNot Nothing Then
                e.Graphics.DrawIcon(targetData.Icon, New Rectangle(e.Bounds.Left + 2, e.Bounds.Top + 2, iconSize, iconSize))
            End If
            textLeft = e.Bounds.Left + iconSize + 7
        End If
        Using StrFormat As New StringFormat(), foreBrush As New SolidBrush(foreColor)
            StrFormat.HotkeyPrefix = System.Drawing.Text.HotkeyPrefix.Show
            ' Text is centred vertically in a rectangle running from textLeft to the item's right
            ' edge.
            StrFormat.LineAlignment = StringAlignment.Center
            e.Graphics.DrawString(targetData.TargetItem.Text, targetData.Font, foreBrush, _
                                  New RectangleF(textLeft, e.Bounds.Top, e.Bounds.Right - textLeft, e.Bounds.Height), StrFormat)
        End Using
    End Sub
#End Region

End Class


'##############################################################################
' メニュー項目の表示設定データ
'##############################################################################
Public Class JalnorexMainMenuData

    '=========================================================================
    ' メンバー変数
    '=========================================================================
    Private m_TargetItem As MenuItem
    ''' <summary>
    ''' Colours, font and icon that JalnorexMainMenu uses to paint TargetItem.
    ''' </summary>
    Private m_BackColor As System.Drawing.Color
    Private m_ForeColor As System.Drawing.Color
    Private m_DisabledBackColor As System.Drawing.Color
    Private m_DisabledForeColor As System.Drawing.Color
    Private m_FocusBackColor As System.Drawing.Color
    Private m_FocusForeColor As System.Drawing.Color
    Private m_FocusDisabledBackColor As System.Drawing.Color
    Private m_FocusDisabledForeColor As System.Drawing.Color
    Private m_Font As System.Drawing.Font
    Private m_Icon As System.Drawing.Icon

    '=========================================================================
    ' コンストラクタ
    '=========================================================================
    Public Sub New(ByVal TargetItem As MenuItem, _
    ByVal t_BackColor As System.Drawing.Color, _
    ByVal t_ForeColor As System.Drawing.Color, _
    ByVal t_DisabledBackColor As System.Drawing.Color, _
    ByVal t_DisabledForeColor As System.Drawing.Color, _
    ByVal t_FocusBackColor As System.Drawing.Color, _
    ByVal t_FocusForeColor As System.Drawing.Color, _
    ByVal t_FocusDisabledBackColor As System.Drawing.Color, _
    ByVal t_FocusDisabledForeColor As System.Drawing.Color, _
    ByVal t_Font As System.Drawing.Font, _
    ByVal t_Icon As System.Drawing.Icon)

        ' Stored as given; the menu matches entries to items by this reference.
        m_TargetItem = TargetItem

        ' Only Color.Empty selects the default; a transparent colour or any other value is kept.
        ' Normal, disabled and focus-disabled back colours all fall back to the same light grey.
        If t_BackColor.Equals(Color.Empty) Then
            m_BackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer))
        Else
            m_BackColor = t_BackColor
        End If

        If t_ForeColor.Equals(Color.Empty) Then
            m_ForeColor = System.Drawing.SystemColors.WindowText
        Else
            m_ForeColor = t_ForeColor
        End If

        If t_DisabledBackColor.Equals(Color.Empty) Then
            m_DisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer))
        Else
            m_DisabledBackColor = t_DisabledBackColor
        End If


        ' Disabled text defaults to DarkGray whether the item is selected or not.
        If t_DisabledForeColor.Equals(Color.Empty) Then
            m_DisabledForeColor = Color.DarkGray
        Else
            m_DisabledForeColor = t_DisabledForeColor
        End If

        ' A selected, enabled item falls back to the system highlight pair.
        If t_FocusBackColor.Equals(Color.Empty) Then
            m_FocusBackColor = SystemColors.Highlight
        Else
            m_FocusBackColor = t_FocusBackColor
        End If

        If t_FocusForeColor.Equals(Color.Empty) Then
            m_FocusForeColor = SystemColors.HighlightText
        Else
            m_FocusForeColor = t_FocusForeColor
        End If


        If t_FocusDisabledBackColor.Equals(Color.Empty) Then
            m_FocusDisabledBackColor = System.Drawing.Color.FromArgb(CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer), CType(CType(220, Byte), Integer))
        Else
            m_FocusDisabledBackColor = t_FocusDisabledBackColor
        End If


        If t_FocusDisabledForeColor.Equals(Color.Empty) Then
            m_FocusDisabledForeColor = Color.DarkGray
        Else
            m_FocusDisabledForeColor = t_FocusDisabledForeColor
        End If

        ' A missing font is replaced by a new 9-point regular font created here for this entry.
        If t_Font Is Nothing Then
            m_Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, FontStyle.Regular, System.Drawing.GraphicsUnit.Point)
        Else
            m_Font = t_Font
        End If

        ' There is no default icon; Nothing means myDrawItem leaves the icon margin blank.
        m_Icon = t_Icon
    End Sub

    '=========================================================================
    ' プロパティ
    '=========================================================================
    Public Property TargetItem() As MenuItem
        Get
            Return m_TargetItem
        End Get
        Set(ByVal Value As MenuItem)
            ' Changing the target changes which item this entry is found for, but owner draw and
            ' handlers are assigned only in DesingSetting, so a new target is painted by this
            ' entry only after that runs again.
            m_TargetItem = Value
        End Set
    End Property

    Public Property BackColor() As System.Drawing.Color
        Get
            Return m_BackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            ' Setters take values as given and apply none of the constructor's defaults, so
            ' Color.Empty assigned here stays Empty.
            m_BackColor = Value
        End Set
    End Property

    Public Property ForeColor() As System.Drawing.Color
        Get
            Return m_ForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_ForeColor = Value
        End Set
    End Property

    Public Property DisabledBackColor() As System.Drawing.Color
        Get
            Return m_DisabledBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_DisabledBackColor = Value
        End Set
    End Property

    Public Property DisabledForeColor() As System.Drawing.Color
        Get
            Return m_DisabledForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_DisabledForeColor = Value
        End Set
    End Property

    Public Property FocusBackColor() As System.Drawing.Color
        Get
            Return m_FocusBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusBackColor = Value
        End Set
    End Property

    Public Property FocusForeColor() As System.Drawing.Color
        Get
            Return m_FocusForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusForeColor = Value
        End Set
    End Property

    Public Property FocusDisabledBackColor() As System.Drawing.Color
        Get
            Return m_FocusDisabledBackColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusDisabledBackColor = Value
        End Set
    End Property

    Public Property FocusDisabledForeColor() As System.Drawing.Color
        Get
            Return m_FocusDisabledForeColor
        End Get
        Set(ByVal Value As System.Drawing.Color)
            m_FocusDisabledForeColor = Value
        End Set
    End Property

    Public Property Font() As System.Drawing.Font
        Get
            Return m_Font
        End Get
        Set(ByVal Value As System.Drawing.Font)
            ' Nothing assigned here is not replaced by the default font; both menu handlers pass
            ' this font straight to MeasureString and DrawString.
            m_Font = Value
        End Set
    End Property

    Public Property Icon() As System.Drawing.Icon
        Get
            Return m_Icon
        End Get
        Set(ByVal Value As System.Drawing.Icon)
            m_Icon = Value
        End Set
    End Property

End Class
