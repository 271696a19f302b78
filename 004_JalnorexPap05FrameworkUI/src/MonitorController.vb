' Helpers over Screen.AllScreens for placing forms on multiple monitors. They detect more than one
' monitor, find the screen under a point or overlapping a form, and order the other monitors
' around a centre monitor. GetMonitor(form) uses ValueTest overlap checks only to decide whether
' to hand the form to Screen.FromControl. GetMonitorList builds a DataTable of centre-to-centre
' distances and lets DataTable.Select do the ordering. No state is kept; each call reads the
' current screen list.
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersion("10.0.1")> _
Public Class MonitorController

    '機能     複数モニター対応のためのクラス
    '機能説明
    '        マルチモニター対応は自動では行えず、開発者がコードを記述して実現する必要ある。
    '        原則的には開発者に考慮は必要なし。以下のAPIを使用すれば自動で解決する。
    '        このためのクラスを使用して障害が出た場合はこのクラスの問題となる。
    '
    '       マルチモニタ対応AP
    '       ・前提条件（複数モニター対応の設定されたPCのみ対応）
    '       ・Windowsでの既定では自動で適切な位置にフォームを表示。（スレーブモードの場合は別途設定を行う。別途対応が必要）
    '       ・ステータス表示　　フォームの中央にステータス表示がされる。
    '機能使用例
    '       '中央に表示したい場合は StartpositonをFormPositionのCenterScreen を設定
    '       'それ以外の場合はメインフォームの表示位置起点で表示起点が自動で決定され表示される。
    '       OwnerFormLocation=Windows.Form.formposition.centerscreen
    '       RefForm.StartPosition = OwnerFormLocation

    Public Shared Function IsMultiMonitor() As Boolean
        ' True only when two or more monitors are attached.
        If Screen.AllScreens.Length > 1 Then Return True
        Return False

    End Function

    ''' <summary>
    ''' 指定されたx座標,y座標を含む screen オブジェクトを返します。該当するモニタがない場合 nothing を返します。
    ''' </summary>
    Public Shared Function GetMonitor(ByVal targetPoint As Point) As Screen
        Dim currentMonitor As Screen = Nothing

        For Each targetMonitor As Screen In Screen.AllScreens
            ' Rectangle.Contains excludes the right and bottom edges, so a point exactly on a
            ' shared border belongs to the next screen. The first screen matching in AllScreens
            ' order wins, and Nothing is returned when the point is off every monitor.
            If targetMonitor.Bounds.Contains(targetPoint) Then
                currentMonitor = targetMonitor
                Exit For
            End If
        Next
        Return currentMonitor
    End Function

    ''' <summary>
    ''' 指定されたフォームを含むスクリーンを返します。
    '''     最も広い面積が含まれるモニタを返します
    ''' </summary>
    ''' <param name="form">対象フォーム</param>
    ''' <remarks>MultipleScreens.GetScreen</remarks>
    Public Shared Function GetMonitor(ByVal form As Form) As Screen
        ' This flag only chooses between Screen.FromControl and Nothing. A minimized form skips
        ' the loop and gets Nothing.
        Dim result As Boolean = False

        Select Case form.WindowState
            Case FormWindowState.Normal, FormWindowState.Maximized
                For Each sc As Screen In Screen.AllScreens
                    ' This matches when a corner of the form lies on the screen, with inclusive
                    ' edges. For example, a form whose Left is 1920 matches a screen spanning 0 to
                    ' 1920.
                    If (ValueTest(sc.Bounds.Left, sc.Bounds.Right, form.Left)) _
                        OrElse (ValueTest(sc.Bounds.Left, sc.Bounds.Right, form.Right)) Then    ' left / right
                        If (ValueTest(sc.Bounds.Top, sc.Bounds.Bottom, form.Top)) Then  ' top
                            result = True
                            Exit For
                        ElseIf (ValueTest(sc.Bounds.Top, sc.Bounds.Bottom, form.Bottom)) Then   ' buttom
                            result = True
                            Exit For
                        End If
                    End If

                    ' This reverse test matches when a corner of the screen lies inside the form,
                    ' which catches a form larger than the monitor it covers.
                    If ValueTest(form.Left, form.Right, sc.Bounds.Left) _
                        OrElse ValueTest(form.Left, form.Right, sc.Bounds.Right) Then    ' left / right
                        If ValueTest(form.Top, form.Bottom, sc.Bounds.Top) _
                            OrElse ValueTest(form.Top, form.Bottom, sc.Bounds.Bottom) Then     ' top / bottom
                            result = True
                            Exit For
                        End If
                    End If
                Next
        End Select

        If result Then
            ' The screen returned comes from Screen.FromControl, so it need not be the sc that
            ' satisfied the loop.
            Return Screen.FromControl(form)
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' 境界の範囲内かチェック
    ''' </summary>
    ''' <param name="min">最小値</param>
    ''' <param name="max">最大値</param>
    ''' <param name="checkValue">チェック値</param>
    ''' <returns>結果 範囲内=True</returns>
    Private Shared Function ValueTest(ByVal min As Integer, ByVal max As Integer, ByVal checkValue As Integer) As Boolean
        ' Both bounds are inclusive. If min exceeds max, the result is False.
        If min <= checkValue AndAlso checkValue <= max Then
            Return True
        End If
        Return False
    End Function

    ''' <summary>
    ''' フォームが主に表示されているモニターを返します（WinGrapeでは処理されている）
    ''' </summary>
    ''' <param name="form">処理対象のフォーム</param>
    Public Shared Function GetNearestMonitor(ByVal form As Form) As Screen
        ' Unlike GetMonitor(form), this does no overlap test and has no Nothing branch for
        ' minimized forms.
        Return Screen.FromControl(form)
    End Function

    ''' <summary>
    ''' 指定されたモニタの長方形を返します。
    ''' </summary>
    ''' <param name="centerMonitor">中心のモニタ</param>
    ''' <param name="sortOrder"> 0:右画面　１：左画面</param>
    Public Shared Function GetMonitorList(ByVal centerMonitor As Screen, ByVal sortOrder As Integer) As Screen()
        ' The centre monitor itself is left out, so with a single monitor the result is an empty
        ' array.
        Dim centerPoint As Point
        Dim monitorList() As Screen
        Dim sortString As String
        Dim workMonitorList() As DataRow

        Dim workTable As New DataTable("workTable")
        workTable.Columns.Add("horizontal", GetType(Integer))
        workTable.Columns.Add("vertical", GetType(Integer))
        workTable.Columns.Add("screen", GetType(Screen))
        workTable.Columns.Add("RL", GetType(Integer))

        Dim targetMonitor As Screen
        Dim targetMonitorCenterX As Integer
        Dim targetMonitorCenterY As Integer
        Dim rightLeft As Integer
        Dim workRow As DataRow
        Dim i As Integer

        'センターモニタの中心Pを取得
        centerPoint = New Point(centerMonitor.Bounds.Left + centerMonitor.Bounds.Width \ 2, centerMonitor.Bounds.Top + centerMonitor.Bounds.Height \ 2)

        'モニタの中心Pを取得して、ワークテーブルを作成
        For Each targetMonitor In Screen.AllScreens
            If Not targetMonitor.Equals(centerMonitor) Then
                targetMonitorCenterX = targetMonitor.Bounds.Left + targetMonitor.Bounds.Width \ 2
                targetMonitorCenterY = targetMonitor.Bounds.Top + targetMonitor.Bounds.Height \ 2

                ' A monitor whose centre has the same X as the centre monitor counts as right (0).
                rightLeft = IIf(targetMonitorCenterX >= centerPoint.X, 0, 1)

                workRow = workTable.NewRow
                ' Example: a centre at X 960 and a target centre at 2880 store a horizontal
                ' distance of 1920 and RL 0.
                workRow("horizontal") = Math.Abs(targetMonitorCenterX - centerPoint.X) '中心Pとのx軸距離
                workRow("vertical") = Math.Abs(targetMonitorCenterY - centerPoint.Y)   '中心Pとのy軸距離
                workRow("screen") = targetMonitor
                workRow("RL") = rightLeft   'left=1 right=0
                workTable.Rows.Add(workRow)
            End If
        Next


        '引数に応じて 左リスト 右リストを優先する様にソート順を決定
        '中心Pに近い順でソートする。
        Select Case sortOrder
            Case 0
                ' Monitors on the right come first; within each side, the nearest horizontally
                ' come first, and vertical distance breaks ties.
                sortString = "RL asc, horizontal asc, vertical asc"
            Case 1
                ' Monitors on the left come first, with the same distance ordering inside each
                ' side.
                sortString = "RL desc, horizontal asc, vertical asc"
            Case Else
                ' Any value other than 0 or 1 throws before the table is queried.
                Throw New Exception("引数：並び順 に不正な値が設定されました。", New Exception("MonitorController.GetMonitorListのSortOrderに｛0,1｝以外の値が設定されています。"))
        End Select

        'ソート
        workMonitorList = workTable.Select("", sortString)


        'ソート後のデータをスクリーン配列で返す
        ReDim monitorList(workMonitorList.Length - 1)
        ' The sorted rows are unwrapped back into Screen objects in the same order.
        For i = 0 To workMonitorList.Length - 1
            monitorList(i) = CType(workMonitorList(i).Item("screen"), Screen)
        Next

        Return monitorList

    End Function

End Class
