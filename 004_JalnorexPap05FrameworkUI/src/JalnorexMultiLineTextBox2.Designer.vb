<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class JalnorexMultiLineTextBox2
    Inherits JalnorexMultiLineTextBox

#Region " Windows フォーム デザイナで生成されたコード "

    'コンポーネント デザイナで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは、Windows フォーム デザイナで必要です。
    'Windows フォーム デザイナを使用して変更してください。  
    'コード エディタを使って変更しないでください。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    ''' <summary>
    ''' Windows フォーム デザイナで必要です。
    ''' </summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'JalnorexMultiLineTextBox2
        '
        Me.SuspendLayout()
        Me.Font = New System.Drawing.Font("ＭＳ ゴシック", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Name = "JalnorexMultiLineTextBox2"
        Me.SingleBorderColor = System.Drawing.Color.FromArgb(CType(CType(10, Byte), Integer), CType(CType(80, Byte), Integer), CType(CType(161, Byte), Integer))
        Me.ResumeLayout(False)
        Me.PerformLayout()


    End Sub

#End Region

End Class
