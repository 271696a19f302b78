''' <summary>
''' A simple input dialog whose public properties pass straight through to its controls: the title
''' is stored as the window text, the message in lblMessage, and the answer and row limit in
''' txtInputArea. Both constructors call InitializeComponent before setting any property, because
''' every property reads or writes a control created there. Setting MaxRow also resizes the form and
''' text box through MultiLineChange.
''' </summary>
Public Class frmFwkInputBox

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        Me.BoxMessage = ""
        Me.BoxTitle = ""
        Me.MaxRow = 4
        Me.InputText = ""
    End Sub

    'Stringに変更
    Public Sub New(ByVal Prompt As String, Optional ByVal Title As String = "" _
                       , Optional ByVal DefaultResponse As String = "" _
                       , Optional ByVal MaxRow As Integer = 4)
        'デザイナー サポートに必要です。
        InitializeComponent()
        '①それぞれDefault値が必要な場合に記載する

        '表題
        Me.BoxMessage = Prompt
        'タイトルバー
        Me.BoxTitle = Title
        '行数
        If MaxRow < 1 Then
            ' Any value below 1 is raised to 1, so 0 or -3 gives a one-line box and
            ' MultiLineChange always takes one of its two branches. The property itself does not
            ' clamp.
            MaxRow = 1
        End If
        Me.MaxRow = MaxRow
        '既出の値
        Me.InputText = DefaultResponse
    End Sub

    <System.ComponentModel.Category("Jalnorex"), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Description("タイトルを設定・取得します。")> _
    Public Property BoxTitle() As String
        Get
            Return Me.Text
        End Get
        Set(ByVal Value As String)
            Me.Text = Value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Description("説明文を設定・取得します。")> _
    Public Property BoxMessage() As String
        Get
            Return Me.lblMessage.Text
        End Get
        Set(ByVal Value As String)
            Me.lblMessage.Text = Value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
        System.ComponentModel.DefaultValue(""), _
        System.ComponentModel.Description("入力エリアの内容を返します。")> _
    Public Property InputText() As String
        Get
            Return Me.txtInputArea.Text
        End Get
        Set(ByVal Value As String)
            Me.txtInputArea.Text = Value
        End Set
    End Property

    <System.ComponentModel.Category("Jalnorex"), _
        System.ComponentModel.DefaultValue(4), _
        System.ComponentModel.Description("入力の入力可能行数を設定・取得します。")> _
    Public Property MaxRow() As Integer
        Get
            Return Me.txtInputArea.MaxRow
        End Get
        Set(ByVal Value As Integer)
            Me.txtInputArea.MaxRow = Value
            ' The resize follows the new limit, so changing MaxRow after the form is built also
            ' changes the layout.
            MultiLineChange()
        End Set
    End Property

    Private Sub MultiLineChange()
        ' Layout is suspended so both size changes are applied together when ResumeLayout(True)
        ' runs.
        Me.SuspendLayout()
        ' Only the heights change and the widths are kept. One row gives a form 128 high and a box
        ' 20 high. Two or more rows give 168 and 60. A value below 1 set directly through the
        ' property leaves both sizes as they were.
        If Me.txtInputArea.MaxRow = 1 Then
            Me.Size = New System.Drawing.Size(Me.Size.Width, 128)
            Me.txtInputArea.Size = New System.Drawing.Size(Me.txtInputArea.Size.Width, 20)
        ElseIf Me.txtInputArea.MaxRow > 1 Then
            Me.Size = New System.Drawing.Size(Me.Size.Width, 168)
            Me.txtInputArea.Size = New System.Drawing.Size(Me.txtInputArea.Size.Width, 60)
        End If
        Me.ResumeLayout(True)
    End Sub
End Class
