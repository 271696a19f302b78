' Implements a user control with four quick-help buttons inside a group box. Designer-visible
' properties store each button's caption and enabled state and copy them onto the buttons, and the
' group box colours likewise. On Load the stored values are applied again, buttons with blank
' captions are disabled, and the layout is set. After that every resize either scales the buttons
' from baseline sizes captured by Init or snaps everything back to one fixed layout. A click on
' any button hands that button to the shared HelpController instance.
Imports System.ComponentModel
Public Class JalnorexQuickHelp

    ''' <summary>
    ''' Baseline sizes recorded by Init; ResizeLayout divides the group box's current size by
    ''' myDefaultControlSize and multiplies each button size by that ratio.
    ''' </summary>
    Private myDefaultControlSize As System.Drawing.Size
    Private myDefaultButton1Size As System.Drawing.Size
    Private myDefaultButton2Size As System.Drawing.Size
    Private myDefaultButton3Size As System.Drawing.Size
    Private myDefaultButton4Size As System.Drawing.Size
    ''' <summary>
    ''' Stays False until Load finishes, so resizes during construction and designer setup do no
    ''' layout; the Resize handler also clears it while laying out, because ResizeOldLayout sets
    ''' Me.Size and would otherwise re-enter itself.
    ''' </summary>
    Private resizeFlg As Boolean = False

    Public Event Q1Down()
    Public Event Q2Down()
    Public Event Q3Down()
    Public Event Q4Down()

    Private m_Q1Enabled As Boolean = True
    Private m_Q2Enabled As Boolean = True
    Private m_Q3Enabled As Boolean = True
    Private m_Q4Enabled As Boolean = True
    Private m_Q1Text As String = ""
    Private m_Q2Text As String = ""
    Private m_Q3Text As String = ""
    Private m_Q4Text As String = ""
    Private m_CenterEreaBackColer As Color = System.Drawing.Color.LightSteelBlue
    Private m_CenterEreaBorderColer As Color = System.Drawing.Color.Blue
    Private m_IsResizeItems As Boolean = False
    Private Help As HelpController

    Private WithEvents m_MyParentForm As FormBase

    Private WithEvents m_MyparentControl As Control

    Public Sub New()
        InitializeComponent()
        ' Pushes the colour field defaults onto the group box so its look matches the property
        ' values before any property is set; Init then captures the designer sizes as the first
        ' scaling baseline.
        Me.JalnorexGroupBox1.ContentAreaAppearance.BackColor = m_CenterEreaBackColer
        Me.JalnorexGroupBox1.ContentAreaAppearance.BorderColor = m_CenterEreaBorderColer
        Init()
    End Sub

    ''' <summary>
    ''' Each Text setter stores the value and updates the button at once; Load copies the field onto
    ''' the button again, so the caption holds whenever it was set.
    ''' </summary>
    <Description("QA1ボタンに表示する文字列"), Category("Jalnorex"), DefaultValue("")> _
    Public Property Q1Text() As String
        Get
            Return m_Q1Text
        End Get
        Set(ByVal Value As String)
            m_Q1Text = Value
            btnQuickHelp1.Text = m_Q1Text
            btnQuickHelp1.Invalidate()
        End Set
    End Property

    <Description("QA2ボタンに表示する文字列"), Category("Jalnorex"), DefaultValue("")> _
    Public Property Q2Text() As String
        Get
            Return m_Q2Text
        End Get
        Set(ByVal Value As String)
            m_Q2Text = Value
            Me.btnQuickHelp2.Text = m_Q2Text
            Me.btnQuickHelp2.Invalidate()
        End Set
    End Property

    <Description("QA3ボタンに表示する文字列"), Category("Jalnorex"), DefaultValue("")> _
    Public Property Q3Text() As String
        Get
            Return m_Q3Text
        End Get
        Set(ByVal Value As String)
            m_Q3Text = Value
            Me.btnQuickHelp3.Text = m_Q3Text
            Me.btnQuickHelp3.Invalidate()
        End Set
    End Property

    <Description("QA4ボタンに表示する文字列"), Category("Jalnorex"), DefaultValue("")> _
    Public Property Q4Text() As String
        Get
            Return m_Q4Text
        End Get
        Set(ByVal Value As String)
            m_Q4Text = Value
            Me.btnQuickHelp4.Text = m_Q4Text
            Me.btnQuickHelp4.Invalidate()
        End Set
    End Property


    ''' <summary>
    ''' The stored flag can stay True while the button is disabled, because Load disables any button
    ''' whose caption is blank or only spaces.
    ''' </summary>
    <Description("QA1ボタンが有効であるかを設定 または取得する"), Category("Jalnorex"), DefaultValue(True)> _
    Public Property Q1Enabled() As Boolean
        Get
            Return m_Q1Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Q1Enabled = Value
            Me.btnQuickHelp1.Enabled = m_Q1Enabled
            Me.btnQuickHelp1.Invalidate()
        End Set
    End Property

    <Description("QA2ボタンが有効であるかを設定 または取得する"), Category("Jalnorex"), DefaultValue(True)> _
    Public Property Q2Enabled() As Boolean
        Get
            Return m_Q2Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Q2Enabled = Value
            Me.btnQuickHelp2.Enabled = m_Q2Enabled
            Me.btnQuickHelp2.Invalidate()
        End Set
    End Property

    <Description("QA3ボタンが有効であるかを設定 または取得する"), Category("Jalnorex"), DefaultValue(True)> _
    Public Property Q3Enabled() As Boolean
        Get
            Return m_Q3Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Q3Enabled = Value
            Me.btnQuickHelp3.Enabled = m_Q3Enabled
            Me.btnQuickHelp3.Invalidate()
        End Set
    End Property

    <Description("QA4ボタンが有効であるかを設定 または取得する"), Category("Jalnorex"), DefaultValue(True)> _
    Public Property Q4Enabled() As Boolean
        Get
            Return m_Q4Enabled
        End Get
        Set(ByVal Value As Boolean)
            m_Q4Enabled = Value
            Me.btnQuickHelp4.Enabled = m_Q4Enabled
            Me.btnQuickHelp4.Invalidate()
        End Set
    End Property
    ''' <summary>
    ''' The DefaultValue strings equal the field initialisers, so the designer only serialises a
    ''' colour that has been changed.
    ''' </summary>
    <Description("グループの背景色の設定または取得"), Category("Jalnorex"), DefaultValue(GetType(Color), "LightSteelBlue")> _
     Public Property CenterEreaBackColer() As Color
        Get
            Return m_CenterEreaBackColer
        End Get
        Set(ByVal Value As Color)
            m_CenterEreaBackColer = Value
            Me.JalnorexGroupBox1.ContentAreaAppearance.BackColor = m_CenterEreaBackColer
        End Set
    End Property

    <Description("グループの背景色の設定または取得"), Category("Jalnorex"), DefaultValue(GetType(Color), "Blue")> _
     Public Property CenterEreaBorderColer() As Color
        Get
            Return m_CenterEreaBorderColer
        End Get
        Set(ByVal Value As Color)
            m_CenterEreaBorderColer = Value
            Me.JalnorexGroupBox1.ContentAreaAppearance.BorderColor = m_CenterEreaBorderColer
        End Set
    End Property

    ''' <summary>
    ''' The setter calls Init first, so the sizes present at that moment become the new baseline for
    ''' later proportional scaling; setting False forces the fixed 658x72 layout straight away.
    ''' </summary>
    <Description("コントロールリサイズ時にボタンの配置をするか否かを設定または取得する"), Category("Jalnorex"), DefaultValue(False)> _
    Public Property IsResizeItems() As Boolean
        Get
            Return m_IsResizeItems
        End Get

        Set(ByVal Value As Boolean)
            m_IsResizeItems = Value
            Init()
            If Value = True Then
                Call ResizeLayout()
            Else
                Call ResizeOldLayout()
            End If
        End Set
    End Property

    Private Sub JalnorexQuickHelp_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' No handlers for these WithEvents fields appear in this class.
        m_MyparentControl = Me.Parent
        m_MyParentForm = CType(Me.ParentForm, FormBase)

        ' Order matters: captions and flags are applied first, then blank-caption buttons are
        ' switched off, overriding a True Q?Enabled.
        Call SetQAText()
        Call SetQAEnabled()

        If Trim(btnQuickHelp1.Text) = "" Then
            btnQuickHelp1.Enabled = False
        End If
        If Trim(btnQuickHelp2.Text) = "" Then
            btnQuickHelp2.Enabled = False
        End If
        If Trim(btnQuickHelp3.Text) = "" Then
            btnQuickHelp3.Enabled = False
        End If
        If Trim(btnQuickHelp4.Text) = "" Then
            btnQuickHelp4.Enabled = False
        End If

        If IsResizeItems = True Then
            Call ResizeLayout()
        Else
            Call ResizeOldLayout()
        End If
        ' Only from here on does the Resize handler do layout work.
        resizeFlg = True
    End Sub

    ''' <summary>
    ''' Both helpers copy every stored field onto its button and then repaint all four.
    ''' </summary>
    Private Sub SetQAText()
        btnQuickHelp1.Text = m_Q1Text
        btnQuickHelp2.Text = m_Q2Text
        btnQuickHelp3.Text = m_Q3Text
        btnQuickHelp4.Text = m_Q4Text
        BtnInvalidate()
    End Sub

    Private Sub SetQAEnabled()
        btnQuickHelp1.Enabled = m_Q1Enabled
        btnQuickHelp2.Enabled = m_Q2Enabled
        btnQuickHelp3.Enabled = m_Q3Enabled
        btnQuickHelp4.Enabled = m_Q4Enabled
        BtnInvalidate()
    End Sub

    Private Sub BtnInvalidate()
        btnQuickHelp1.Invalidate()
        btnQuickHelp2.Invalidate()
        btnQuickHelp3.Invalidate()
        btnQuickHelp4.Invalidate()

    End Sub

    ''' <summary>
    ''' Each click handler passes its own button to HelpController.Instance.ShowQuickHelp.
    ''' </summary>
    Private Sub btnQuickHelp1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuickHelp1.Click
        HelpController.Instance.ShowQuickHelp(btnQuickHelp1)
    End Sub

    Private Sub btnQuickHelp2_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuickHelp2.Click
        HelpController.Instance.ShowQuickHelp(btnQuickHelp2)
    End Sub

    Private Sub btnQuickHelp3_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuickHelp3.Click
        HelpController.Instance.ShowQuickHelp(btnQuickHelp3)
    End Sub

    Private Sub btnQuickHelp4_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnQuickHelp4.Click
        HelpController.Instance.ShowQuickHelp(btnQuickHelp4)
    End Sub

    ''' <summary>
    ''' Records the group box and button sizes as they are now; ResizeLayout later scales from
    ''' these, not from the previous resize, so rounding does not build up over repeated resizes.
    ''' </summary>
    Private Sub Init()
        myDefaultControlSize = JalnorexGroupBox1.Size
        myDefaultButton1Size = btnQuickHelp1.Size
        myDefaultButton2Size = btnQuickHelp2.Size
        myDefaultButton3Size = btnQuickHelp3.Size
        myDefaultButton4Size = btnQuickHelp4.Size

    End Sub


    ''' <summary>
    ''' Clearing the flag around the layout call drops nested Resize events raised by the layout
    ''' itself; the flag is set back afterwards.
    ''' </summary>
    Private Sub JalnorexQuickHelp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If resizeFlg = True Then
            resizeFlg = False
            If IsResizeItems = True Then
                Call ResizeLayout()
            Else
                Call ResizeOldLayout()
            End If
            resizeFlg = True
        End If
    End Sub

    ''' <summary>
    ''' Widths and heights scale independently from the baseline, and buttons 2 to 4 are placed left
    ''' to right 6 pixels after the previous button's right edge, keeping their Y; button 1 keeps
    ''' its location.
    ''' </summary>
    Private Sub ResizeLayout()
        ' Avoids dividing by a zero baseline, which arises if Init ran while the group box had no
        ' size.
        If myDefaultControlSize.Width <= 0 OrElse myDefaultControlSize.Height <= 0 Then
            Return
        End If

        ' Example: baseline width 652, group box now 978, ratio 1.5; a 151-wide button becomes
        ' CInt(226.5), which rounds to even 226.
        Dim cell_width As Double = Me.JalnorexGroupBox1.Width / myDefaultControlSize.Width
        Dim cell_height As Double = Me.JalnorexGroupBox1.Height / myDefaultControlSize.Height
        Dim new_size As Size
        Dim new_pos As Point


        new_size.Width = CInt(myDefaultButton1Size.Width * cell_width)
        new_size.Height = CInt(myDefaultButton1Size.Height * cell_height)
        btnQuickHelp1.Size = new_size

        new_size.Width = CInt(myDefaultButton2Size.Width * cell_width)
        new_size.Height = CInt(myDefaultButton2Size.Height * cell_height)
        btnQuickHelp2.Size = new_size

        new_size.Width = CInt(myDefaultButton3Size.Width * cell_width)
        new_size.Height = CInt(myDefaultButton3Size.Height * cell_height)
        btnQuickHelp3.Size = new_size

        new_size.Width = CInt(myDefaultButton4Size.Width * cell_width)
        new_size.Height = CInt(myDefaultButton4Size.Height * cell_height)
        btnQuickHelp4.Size = new_size

        ' Continuing the example: with button 1 at X 15 and width 226, button 2 moves to 15 + 226
        ' + 6 = 247.
        new_pos = btnQuickHelp2.Location
        new_pos.X = Me.btnQuickHelp1.Location.X + btnQuickHelp1.Size.Width + 6
        btnQuickHelp2.Location = new_pos

        new_pos = btnQuickHelp3.Location
        new_pos.X = Me.btnQuickHelp2.Location.X + btnQuickHelp2.Size.Width + 6
        btnQuickHelp3.Location = new_pos

        new_pos = btnQuickHelp4.Location
        new_pos.X = Me.btnQuickHelp3.Location.X + btnQuickHelp3.Size.Width + 6
        btnQuickHelp4.Location = new_pos

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Fixed layout: buttons 151x28 at Y 25, with X values 158 apart (15, 173, 331, 489), inside a
    ''' 652x68 group box on a 658x72 control; it replaces any size the container gave the control.
    ''' </summary>
    Private Sub ResizeOldLayout()
        Me.Size = New System.Drawing.Size(658, 72)
        Me.JalnorexGroupBox1.Size = New System.Drawing.Size(652, 68)
        With Me.btnQuickHelp1
            .Size = New System.Drawing.Size(151, 28)
            .Location = New System.Drawing.Point(15, 25)
        End With
        With Me.btnQuickHelp2
            .Size = New System.Drawing.Size(151, 28)
            .Location = New System.Drawing.Point(173, 25)
        End With
        With Me.btnQuickHelp3
            .Size = New System.Drawing.Size(151, 28)
            .Location = New System.Drawing.Point(331, 25)
        End With
        With Me.btnQuickHelp4
            .Size = New System.Drawing.Size(151, 28)
            .Location = New System.Drawing.Point(489, 25)
        End With
        Me.Refresh()
    End Sub
End Class
