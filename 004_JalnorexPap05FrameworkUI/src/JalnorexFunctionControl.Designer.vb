<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexFunctionControl
    Inherits System.Windows.Forms.UserControl

    'UserControl はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            If Not (Timer1 Is Nothing) Then
                Timer1.Stop()
                Timer1.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    '注意: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    Friend WithEvents UltraGridBagLayoutManager1 As Infragistics.Win.Misc.UltraGridBagLayoutManager
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents btnFunctionKey2 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey3 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey4 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey5 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey6 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey7 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey8 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey9 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey10 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey11 As JalnorexFunctionButton
    Friend WithEvents btnFunctionKey12 As JalnorexFunctionButton
    Friend WithEvents FunctionImageList As System.Windows.Forms.ImageList
    Friend WithEvents btnFunctionKey1 As JalnorexFunctionButton
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Timer1 As System.Timers.Timer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(JalnorexFunctionControl))
        Me.UltraGridBagLayoutManager1 = New Infragistics.Win.Misc.UltraGridBagLayoutManager(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.btnFunctionKey1 = New JalnorexFunctionButton
        Me.btnFunctionKey12 = New JalnorexFunctionButton
        Me.btnFunctionKey11 = New JalnorexFunctionButton
        Me.btnFunctionKey10 = New JalnorexFunctionButton
        Me.btnFunctionKey9 = New JalnorexFunctionButton
        Me.btnFunctionKey8 = New JalnorexFunctionButton
        Me.btnFunctionKey7 = New JalnorexFunctionButton
        Me.btnFunctionKey6 = New JalnorexFunctionButton
        Me.btnFunctionKey5 = New JalnorexFunctionButton
        Me.btnFunctionKey4 = New JalnorexFunctionButton
        Me.btnFunctionKey3 = New JalnorexFunctionButton
        Me.btnFunctionKey2 = New JalnorexFunctionButton
        Me.FunctionImageList = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Timer1 = New System.Timers.Timer
        CType(Me.UltraGridBagLayoutManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'UltraGridBagLayoutManager1
        '
        Me.UltraGridBagLayoutManager1.ExpandToFitWidth = True
        Me.UltraGridBagLayoutManager1.Margins.Bottom = 1
        Me.UltraGridBagLayoutManager1.Margins.Left = 4
        Me.UltraGridBagLayoutManager1.Margins.Right = 4
        Me.UltraGridBagLayoutManager1.Margins.Top = -8
        '
        'GroupBox1
        '
        Me.GroupBox1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey1)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey12)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey11)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey10)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey9)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey8)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey7)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey6)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey5)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey4)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey3)
        Me.GroupBox1.Controls.Add(Me.btnFunctionKey2)
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(688, 40)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'btnFunctionKey1
        '
        Me.btnFunctionKey1.AcceptsFocus = False
        Me.btnFunctionKey1.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey1.FunctionButtonText = Nothing
        Me.btnFunctionKey1.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey1.Location = New System.Drawing.Point(7, 8)
        Me.btnFunctionKey1.Name = "btnFunctionKey1"
        Me.btnFunctionKey1.ShiftButtonText = Nothing
        Me.btnFunctionKey1.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey1.ShowFocusRect = False
        Me.btnFunctionKey1.ShowOutline = False
        Me.btnFunctionKey1.Size = New System.Drawing.Size(56, 28)
        Me.btnFunctionKey1.TabIndex = 1
        Me.btnFunctionKey1.TabStop = False
        Me.btnFunctionKey1.Tag = "F1"
        Me.btnFunctionKey1.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey12
        '
        Me.btnFunctionKey12.AcceptsFocus = False
        Me.btnFunctionKey12.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey12.FunctionButtonText = Nothing
        Me.btnFunctionKey12.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey12.Location = New System.Drawing.Point(625, 8)
        Me.btnFunctionKey12.Name = "btnFunctionKey12"
        Me.btnFunctionKey12.ShiftButtonText = Nothing
        Me.btnFunctionKey12.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey12.ShowFocusRect = False
        Me.btnFunctionKey12.ShowOutline = False
        Me.btnFunctionKey12.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey12.TabIndex = 12
        Me.btnFunctionKey12.TabStop = False
        Me.btnFunctionKey12.Tag = "F12"
        Me.btnFunctionKey12.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey11
        '
        Me.btnFunctionKey11.AcceptsFocus = False
        Me.btnFunctionKey11.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey11.FunctionButtonText = Nothing
        Me.btnFunctionKey11.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey11.Location = New System.Drawing.Point(569, 8)
        Me.btnFunctionKey11.Name = "btnFunctionKey11"
        Me.btnFunctionKey11.ShiftButtonText = Nothing
        Me.btnFunctionKey11.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey11.ShowFocusRect = False
        Me.btnFunctionKey11.ShowOutline = False
        Me.btnFunctionKey11.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey11.TabIndex = 11
        Me.btnFunctionKey11.TabStop = False
        Me.btnFunctionKey11.Tag = "F11"
        Me.btnFunctionKey11.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey10
        '
        Me.btnFunctionKey10.AcceptsFocus = False
        Me.btnFunctionKey10.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey10.FunctionButtonText = Nothing
        Me.btnFunctionKey10.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey10.Location = New System.Drawing.Point(513, 8)
        Me.btnFunctionKey10.Name = "btnFunctionKey10"
        Me.btnFunctionKey10.ShiftButtonText = Nothing
        Me.btnFunctionKey10.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey10.ShowFocusRect = False
        Me.btnFunctionKey10.ShowOutline = False
        Me.btnFunctionKey10.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey10.TabIndex = 10
        Me.btnFunctionKey10.TabStop = False
        Me.btnFunctionKey10.Tag = "F10"
        Me.btnFunctionKey10.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey9
        '
        Me.btnFunctionKey9.AcceptsFocus = False
        Me.btnFunctionKey9.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey9.FunctionButtonText = Nothing
        Me.btnFunctionKey9.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey9.Location = New System.Drawing.Point(457, 8)
        Me.btnFunctionKey9.Name = "btnFunctionKey9"
        Me.btnFunctionKey9.ShiftButtonText = Nothing
        Me.btnFunctionKey9.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey9.ShowFocusRect = False
        Me.btnFunctionKey9.ShowOutline = False
        Me.btnFunctionKey9.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey9.TabIndex = 9
        Me.btnFunctionKey9.TabStop = False
        Me.btnFunctionKey9.Tag = "F9"
        Me.btnFunctionKey9.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey8
        '
        Me.btnFunctionKey8.AcceptsFocus = False
        Me.btnFunctionKey8.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey8.FunctionButtonText = Nothing
        Me.btnFunctionKey8.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey8.Location = New System.Drawing.Point(401, 8)
        Me.btnFunctionKey8.Name = "btnFunctionKey8"
        Me.btnFunctionKey8.ShiftButtonText = Nothing
        Me.btnFunctionKey8.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey8.ShowFocusRect = False
        Me.btnFunctionKey8.ShowOutline = False
        Me.btnFunctionKey8.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey8.TabIndex = 8
        Me.btnFunctionKey8.TabStop = False
        Me.btnFunctionKey8.Tag = "F8"
        Me.btnFunctionKey8.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey7
        '
        Me.btnFunctionKey7.AcceptsFocus = False
        Me.btnFunctionKey7.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey7.FunctionButtonText = Nothing
        Me.btnFunctionKey7.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey7.Location = New System.Drawing.Point(344, 8)
        Me.btnFunctionKey7.Name = "btnFunctionKey7"
        Me.btnFunctionKey7.ShiftButtonText = Nothing
        Me.btnFunctionKey7.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey7.ShowFocusRect = False
        Me.btnFunctionKey7.ShowOutline = False
        Me.btnFunctionKey7.Size = New System.Drawing.Size(56, 28)
        Me.btnFunctionKey7.TabIndex = 7
        Me.btnFunctionKey7.TabStop = False
        Me.btnFunctionKey7.Tag = "F7"
        Me.btnFunctionKey7.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey6
        '
        Me.btnFunctionKey6.AcceptsFocus = False
        Me.btnFunctionKey6.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey6.FunctionButtonText = Nothing
        Me.btnFunctionKey6.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey6.Location = New System.Drawing.Point(288, 8)
        Me.btnFunctionKey6.Name = "btnFunctionKey6"
        Me.btnFunctionKey6.ShiftButtonText = Nothing
        Me.btnFunctionKey6.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey6.ShowFocusRect = False
        Me.btnFunctionKey6.ShowOutline = False
        Me.btnFunctionKey6.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey6.TabIndex = 6
        Me.btnFunctionKey6.TabStop = False
        Me.btnFunctionKey6.Tag = "F6"
        Me.btnFunctionKey6.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey5
        '
        Me.btnFunctionKey5.AcceptsFocus = False
        Me.btnFunctionKey5.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey5.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.btnFunctionKey5.FunctionButtonText = Nothing
        Me.btnFunctionKey5.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey5.Location = New System.Drawing.Point(232, 8)
        Me.btnFunctionKey5.Name = "btnFunctionKey5"
        Me.btnFunctionKey5.ShiftButtonText = Nothing
        Me.btnFunctionKey5.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey5.ShowFocusRect = False
        Me.btnFunctionKey5.ShowOutline = False
        Me.btnFunctionKey5.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey5.TabIndex = 5
        Me.btnFunctionKey5.TabStop = False
        Me.btnFunctionKey5.Tag = "F5"
        Me.btnFunctionKey5.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey4
        '
        Me.btnFunctionKey4.AcceptsFocus = False
        Me.btnFunctionKey4.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey4.FunctionButtonText = Nothing
        Me.btnFunctionKey4.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey4.Location = New System.Drawing.Point(176, 8)
        Me.btnFunctionKey4.Name = "btnFunctionKey4"
        Me.btnFunctionKey4.ShiftButtonText = Nothing
        Me.btnFunctionKey4.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey4.ShowFocusRect = False
        Me.btnFunctionKey4.ShowOutline = False
        Me.btnFunctionKey4.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey4.TabIndex = 4
        Me.btnFunctionKey4.TabStop = False
        Me.btnFunctionKey4.Tag = "F4"
        Me.btnFunctionKey4.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey3
        '
        Me.btnFunctionKey3.AcceptsFocus = False
        Me.btnFunctionKey3.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey3.FunctionButtonText = Nothing
        Me.btnFunctionKey3.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey3.Location = New System.Drawing.Point(120, 8)
        Me.btnFunctionKey3.Name = "btnFunctionKey3"
        Me.btnFunctionKey3.ShiftButtonText = Nothing
        Me.btnFunctionKey3.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey3.ShowFocusRect = False
        Me.btnFunctionKey3.ShowOutline = False
        Me.btnFunctionKey3.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey3.TabIndex = 3
        Me.btnFunctionKey3.TabStop = False
        Me.btnFunctionKey3.Tag = "F3"
        Me.btnFunctionKey3.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'btnFunctionKey2
        '
        Me.btnFunctionKey2.AcceptsFocus = False
        Me.btnFunctionKey2.BackColorInternal = System.Drawing.SystemColors.ControlLight
        Me.btnFunctionKey2.FunctionButtonText = Nothing
        Me.btnFunctionKey2.FunctionImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey2.Location = New System.Drawing.Point(64, 8)
        Me.btnFunctionKey2.Name = "btnFunctionKey2"
        Me.btnFunctionKey2.ShiftButtonText = Nothing
        Me.btnFunctionKey2.ShiftImage = New System.Drawing.Bitmap(16, 16)
        Me.btnFunctionKey2.ShowFocusRect = False
        Me.btnFunctionKey2.ShowOutline = False
        Me.btnFunctionKey2.Size = New System.Drawing.Size(55, 28)
        Me.btnFunctionKey2.TabIndex = 2
        Me.btnFunctionKey2.TabStop = False
        Me.btnFunctionKey2.Tag = "F2"
        Me.btnFunctionKey2.UseHotTracking = Infragistics.Win.DefaultableBoolean.[True]
        '
        'FunctionImageList
        '
        Me.FunctionImageList.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.FunctionImageList.ImageSize = New System.Drawing.Size(16, 16)
        Me.FunctionImageList.TransparentColor = System.Drawing.Color.Transparent
        '
        'ImageList1
        '
        Me.ImageList1.ColorDepth = System.Windows.Forms.ColorDepth.Depth8Bit
        Me.ImageList1.ImageSize = New System.Drawing.Size(16, 16)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.SynchronizingObject = Me
        '
        'JalnorexFunctionControl
        '
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "JalnorexFunctionControl"
        Me.Size = New System.Drawing.Size(688, 40)
        CType(Me.UltraGridBagLayoutManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.Timer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
