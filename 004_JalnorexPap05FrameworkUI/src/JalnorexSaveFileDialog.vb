' Sets the shared file dialog up for saving: a file that does not exist is accepted, and
' isSaveDialog is turned on.
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("2.70.0")> _
Partial Public Class JalnorexSaveFileDialog
    Inherits JalnorexFileDialog


    Public Sub New()
        MyBase.New()
        'この呼び出しは、Windows フォーム デザイナで必要です。
        InitializeComponent()

        '初期化以降の処理は InitializeComponent() 呼び出しの後で行ってください。
        CheckFileExists = False
        isSaveDialog = True
    End Sub

End Class
