Partial Class JalnorexStatusBar
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents UltraStatusBar1 As Infragistics.Win.UltraWinStatusBar.UltraStatusBar

    Private Sub InitializeComponent()
        Dim UltraStatusPanel1 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel2 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel3 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance1 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel4 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance2 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel5 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim Appearance3 As Infragistics.Win.Appearance = New Infragistics.Win.Appearance()
        Dim UltraStatusPanel6 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel7 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Dim UltraStatusPanel8 As Infragistics.Win.UltraWinStatusBar.UltraStatusPanel = New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel()
        Me.UltraStatusBar1 = New Infragistics.Win.UltraWinStatusBar.UltraStatusBar()
        Me.SuspendLayout()
        '
        'UltraStatusBar1
        '
        Me.UltraStatusBar1.Location = New System.Drawing.Point(0, -1)
        Me.UltraStatusBar1.Name = "UltraStatusBar1"
        UltraStatusPanel1.Padding = New System.Drawing.Size(20, 0)
        UltraStatusPanel1.SizingMode = Infragistics.Win.UltraWinStatusBar.PanelSizingMode.Spring
        UltraStatusPanel2.AccessibleDescription = ""
        UltraStatusPanel2.MinWidth = 50
        UltraStatusPanel2.Padding = New System.Drawing.Size(6, 0)
        UltraStatusPanel2.Width = 200
        Appearance1.TextHAlign = Infragistics.Win.HAlign.Center
        UltraStatusPanel3.Appearance = Appearance1
        UltraStatusPanel3.Width = 80
        Appearance2.TextHAlign = Infragistics.Win.HAlign.Center
        UltraStatusPanel4.Appearance = Appearance2
        Appearance3.TextHAlign = Infragistics.Win.HAlign.Center
        UltraStatusPanel5.Width = 120
        UltraStatusPanel5.Appearance = Appearance3
        UltraStatusPanel6.Visible = False
        UltraStatusPanel7.Visible = False
        UltraStatusPanel8.Style = Infragistics.Win.UltraWinStatusBar.PanelStyle.ControlContainer
        Me.UltraStatusBar1.Panels.AddRange(New Infragistics.Win.UltraWinStatusBar.UltraStatusPanel() {UltraStatusPanel1, UltraStatusPanel2, UltraStatusPanel3, UltraStatusPanel4, UltraStatusPanel5, UltraStatusPanel6, UltraStatusPanel7, UltraStatusPanel8})
        Me.UltraStatusBar1.Size = New System.Drawing.Size(1015, 23)
        Me.UltraStatusBar1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.UltraStatusBar1.TabIndex = 0
        Me.UltraStatusBar1.TabStop = False
        '
        'JalnorexStatusBar
        '
        Me.Controls.Add(Me.UltraStatusBar1)
        Me.Name = "JalnorexStatusBar"
        Me.Size = New System.Drawing.Size(1015, 22)
        Me.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ResumeLayout(False)

    End Sub

End Class
