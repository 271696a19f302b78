Imports GrapeCity.Win.MultiRow
Imports GrapeCity.Win.ElTabelle
Imports Jalnorex.Pap05.Framework.Library
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormBase
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
        If disposing Then
            If RegUtil.GetSettingString("DisableAutoDispose", Nothing) <> "Y" Then
                Dim asyncMethod As New ReleaseObjectDelegate(AddressOf RelaaseObject)
                asyncMethod.BeginInvoke(Nothing, Nothing)
            End If
        End If
    End Sub

    'Windows フォーム デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更できます。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SuspendLayout()
        '
        'FormBase
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 12)
        Me.AutoScroll = True
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(237, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1016, 696)
        Me.KeyPreview = True
        Me.Name = "FormBase"
        Me.Text = "FormBase"
        Me.ResumeLayout(False)

    End Sub

End Class
