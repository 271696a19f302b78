Option Explicit On

Imports Jalnorex.Pap05.Framework.Library.Attribute

''' <summary>
''' FlowLayoutコントロール
''' </summary>
''' <remarks>
''' <pre>
''' 【履歴】
''' Ver     | 年月日      | 内容
''' 9.70    | 2010/03/27  | 新規作成
''' </pre>
''' </remarks>
<ClassVersionAttribute("10.0.0")> _
Public Class JalnorexFlowLayoutManager
    Inherits Infragistics.Win.Misc.UltraFlowLayoutManager
End Class
