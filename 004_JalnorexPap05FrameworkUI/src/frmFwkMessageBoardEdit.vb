' Provides a dialog for creating or editing one message-board entry. The caller sets IsRegister,
' and for edits MessageBoardGUID, Title, Contents and JimushoNameAddKbn, before the form loads;
' Load copies them into the controls. OK validates the title, then either inserts through
' FwkMessageBoardLogicGW and keeps the returned GUID, or updates the existing entry and writes the
' saved values back to the properties, so the caller can read them after a DialogResult of OK.
' Setting IsKomonsakiUser switches the layout to a read-only view. Failures are logged and
' reported, and the dialog stays open.
Imports Jalnorex.Pap05.Framework.Library

<Jalnorex.Pap05.Framework.Library.Attribute.ClassVersionAttribute("3.40.7")> _
Partial Public Class frmFwkMessageBoardEdit
    Inherits FormBase

    '' 顧問先職員側のユーザーかどうか
    Private m_IsKomonsakiUser As Boolean = False

    '''' <summary>
    '''' 顧問先職員側のユーザーかどうかを示す値を取得します。
    '''' </summary>
    '''' <value>
    '''' 顧問先職員側のユーザーの場合にTrue、それ以外はFalseを示します。
    '''' </value>
    '''' <remarks>
    '''' </remarks>
    Public Property IsKomonsakiUser() As Boolean
        Get
            Return Me.m_IsKomonsakiUser
        End Get
        Set(ByVal Value As Boolean)
            ' Setting this switches the controls between two layouts, so the designer must already
            ' have created the controls. True hides the office-name checkbox and Cancel, moves OK
            ' to x=256, and grows the contents box from 128 to 160 high with MaxLength 418 instead
            ' of 334. It also makes the title and contents read-only.
            Me.m_IsKomonsakiUser = Value

            If (Me.m_IsKomonsakiUser = True) Then
                Me.chkJimushoName.Visible = False
                Me.btnCancel.Visible = False
                Me.btnOK.Location = New Point(256, 264)
                Me.txtContents.MaxLength = 418
                Me.txtContents.Size = New System.Drawing.Size(328, 160)
                Me.txtContents.ReadOnly = True
                Me.txtTitle.ReadOnly = True
            Else
                Me.chkJimushoName.Visible = True
                Me.btnCancel.Visible = True
                Me.btnOK.Location = New Point(152, 264)
                Me.txtContents.MaxLength = 334
                Me.txtContents.Size = New System.Drawing.Size(328, 128)
                Me.txtContents.ReadOnly = False
                Me.txtTitle.ReadOnly = False
            End If
        End Set
    End Property

    '' 伝言を新規登録するかどうか
    Private m_IsRegister As Boolean = False

    '''' <summary>
    '''' 伝言を新規登録するかどうかを示す値を取得します。
    '''' </summary>
    '''' <value>
    '''' 伝言を新規登録する場合にTrue、それ以外はFalseを示します。
    '''' </value>
    '''' <remarks>
    '''' </remarks>
    Public Property IsRegister() As Boolean
        Get
            Return Me.m_IsRegister
        End Get
        Set(ByVal Value As Boolean)
            Me.m_IsRegister = Value
        End Set
    End Property

    '' メッセージGUID
    Private m_MessageBoardGUID As String = ""

    '''' <summary>
    '''' メッセージGUIDを取得します。
    '''' </summary>
    '''' <value>
    ''''  メッセージGUIDを示す値を取得します。
    '''' </value>
    '''' <remarks>
    '''' </remarks>
    Public Property MessageBoardGUID() As String
        Get
            Return Me.m_MessageBoardGUID
        End Get
        Set(ByVal Value As String)
            ' Only UpdateData uses this to identify the entry; RegisterData overwrites it with the
            ' GUID returned from InsertBoard.
            Me.m_MessageBoardGUID = Value
        End Set
    End Property

    '' タイトル
    Private m_Title As String = ""

    '''' <summary>
    '''' タイトルを取得します。
    '''' </summary>
    '''' <value>
    ''''  タイトルを示す値を取得します。
    '''' </value>
    '''' <remarks>
    '''' </remarks>
    Public Property Title() As String
        Get
            Return Me.m_Title
        End Get
        Set(ByVal Value As String)
            ' Holds the value last loaded or saved; btnOK_Click compares it with the textbox to
            ' detect edits.
            Me.m_Title = Value
        End Set
    End Property

    '' 内容
    Private m_Contents As String = ""

    '''' <summary>
    '''' 内容を取得します。
    '''' </summary>
    '''' <value>
    ''''  内容を示す値を取得します。
    '''' </value>
    '''' <remarks>
    '''' </remarks>
    Public Property Contents() As String
        Get
            Return Me.m_Contents
        End Get
        Set(ByVal Value As String)
            Me.m_Contents = Value
        End Set
    End Property

    '' 事務所名称追加フラグ(True=付ける/False=付けない)
    Private m_JimushoNameAddKbn As Boolean = False

    '''' <summary>
    '''' 事務所名称追加フラグを取得します。
    '''' </summary>
    '''' <value>
    ''''  事務所名称追加フラグ(Boolean)を取得します。
    '''' </value>
    '''' <remarks>
    '''' </remarks>
    Public Property JimushoNameAddKbn() As Boolean
        Get
            Return Me.m_JimushoNameAddKbn
        End Get
        Set(ByVal Value As Boolean)
            Me.m_JimushoNameAddKbn = Value
        End Set
    End Property

    Private Sub frmFwkMessageBoardEdit_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Skips filling the controls at design time.
        If (Me.DesignMode) Then
            Exit Sub
        End If

        ' In register mode any preset Title, Contents or flag is ignored: the fields start empty
        ' and the office-name box starts checked.
        If (Me.IsRegister) Then
            Me.txtTitle.Text = ""
            Me.txtContents.Text = ""
            Me.chkJimushoName.Checked = True
        Else
            Me.txtTitle.Text = Me.Title
            Me.txtContents.Text = Me.Contents
            Me.chkJimushoName.Checked = Me.JimushoNameAddKbn
        End If
    End Sub

    ''' <summary>
    ''' イベント処理(OKボタンを押されたとき)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            ' Only the title is validated; a failed check leaves the form open with no
            ' DialogResult set.
            If Not InputCheck() Then
                Exit Sub
            End If

            ' The edit branch tests the logged-in user's flag from UserContext, not this form's
            ' IsKomonsakiUser. When that user is on the client side, nothing is saved and the
            ' dialog still returns OK.
            If (Me.IsRegister) Then
                ' 伝言を新規登録
                RegisterData()
            ElseIf (Not UserContext.User.IsKomonsakiUser) Then
                '事業所職員側
                '変更が無い場合は更新せずに画面を閉じる
                If ((Me.m_Title = Me.txtTitle.Text) AndAlso (Me.m_Contents = Me.txtContents.Text) AndAlso (Me.m_JimushoNameAddKbn = Me.chkJimushoName.Checked)) Then
                    Me.DialogResult = Windows.Forms.DialogResult.Cancel
                    CloseMe()
                    Exit Sub
                End If
                UpdateData()
            End If

            ' Reached after a successful insert or update, and on the client-side path where
            ' nothing is saved.
            Me.DialogResult = Windows.Forms.DialogResult.OK
            CloseMe()
        Catch ex As Exception
            ' Any failure from the gateway lands here; the full exception is logged at Debug
            ' level, and the dialog stays open with its inputs intact.
            Logger.Instance.WriteLine(LogLevel.Debug, ex.ToString())
            ' 伝言(デッドロック時の処理)
            CheckDeadLock(ex)
            Exit Sub
        End Try

    End Sub

    ''' <summary>
    ''' 入力検証
    ''' </summary>
    ''' <returns>入力検証成否</returns>
    ''' <remarks></remarks>
    Private Function InputCheck() As Boolean
        ' タイトル未入力の場合
        If txtTitle.Text.Trim = String.Empty Then
            ' A title of only spaces, such as "   ", trims to empty and is rejected. The control
            ' is marked, a message is shown by its key, and focus returns to the title.
            txtTitle.SetError()
            UIUtil.ShowMessage(UserContext, "Fwk_Err_NoInputTitleMessageBoardEdit", "", "", "", "", "", "")
            txtTitle.Focus()
            Return False
        End If

        Return True

    End Function

    ''' <summary>
    ''' 新規登録
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RegisterData()
        Dim logicGW As ServiceGateway.FwkMessageBoardLogicGW = New ServiceGateway.FwkMessageBoardLogicGW()

        ' The properties are set from the controls before the insert. If InsertBoard throws, they
        ' already hold the new text, while MessageBoardGUID keeps its old value.
        Me.Title = txtTitle.Text
        Me.Contents = txtContents.Text
        Me.JimushoNameAddKbn = chkJimushoName.Checked

        Me.MessageBoardGUID = logicGW.InsertBoard(UserContext, Me.Title, Me.Contents, Me.JimushoNameAddKbn)
    End Sub

    ''' <summary>
    ''' 更新
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub UpdateData()
        Dim logicGW As ServiceGateway.FwkMessageBoardLogicGW = New ServiceGateway.FwkMessageBoardLogicGW()

        ' The service is called before the properties change. If UpdateBoard throws, Title,
        ' Contents and JimushoNameAddKbn still hold the last saved values, and the unchanged check
        ' keeps comparing against them.
        logicGW.UpdateBoard(UserContext, Me.MessageBoardGUID, txtTitle.Text, txtContents.Text, chkJimushoName.Checked)

        Me.Title = txtTitle.Text
        Me.Contents = txtContents.Text
        Me.JimushoNameAddKbn = chkJimushoName.Checked

    End Sub

    ''' <summary>
    ''' デッドロックかどうかチェックします。
    ''' </summary>
    ''' <param name="ex">例外</param>
    ''' <remarks></remarks>
    Private Sub CheckDeadLock(ByVal ex As Exception)

        ' GetBaseException unwraps to the innermost exception, so a wrapped SqlException is still
        ' recognised.
        Dim baseEx As Exception = ex.GetBaseException()
        If TypeOf baseEx Is System.Data.SqlClient.SqlException Then
            Dim sqlEx As System.Data.SqlClient.SqlException = DirectCast(baseEx, System.Data.SqlClient.SqlException)
            ' Only these two error numbers get the dedicated message and return early; every other
            ' exception, SQL or not, falls through to the generic error box.
            If sqlEx.Number = -2 OrElse sqlEx.Number = 1205 Then
                UIUtil.ShowMessage(UserContext, "Fwk_Err_DeadLockMessageBoardEdit", "", "", "", "", "", "")
                Exit Sub
            End If
        End If

        UIUtil.ShowErrorMessage("伝言編集画面「OK」ボタン押下時にエラー発生しました。", MessageBoxButtons.OK, MessageBoxIcon.Hand, False)

    End Sub

    ''' <summary>
    ''' イベント処理(キャンセルボタンを押されたとき)
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        ' Cancel discards edits in the controls; the properties keep their loaded values.
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        CloseMe()
    End Sub

End Class
