''' <summary>
''' Shows the client rows of the DataSet in kmnDS in a grid and lets the user pick some of them; the
''' caller must set kmnDS before the form loads. On execute, rows of the first table whose NaibuID
''' is not among the picked grid rows are removed and the dialog returns OK, so the caller reads
''' back the narrowed DataSet. On cancel, kmnDS is set to Nothing. Fiscal-year cells are written
''' with the era letters built by CreateGengoRyakuList.
''' </summary>
Public Class frmKomonsakiSelect
    Property kmnDS As DataSet

    Private Sub frmKomonsakiSelect_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            ' A missing table or column shows up here as a message box, and any grid rows added
            ' before the failure stay on screen.
            SetKmnList()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

    End Sub

    Private Sub btnExecution_Click(sender As Object, e As EventArgs) Handles btnExecution.Click
        Try
            Dim lst As New List(Of Integer)
            For Each selRow As DataGridViewRow In Me.dgvKomonsakiList.SelectedRows
                ' The value in cell index 5 is what gets matched against NaibuID below, so that
                ' grid column must keep its position.
                lst.Add(selRow.Cells(5).Value)
            Next
            ' Select() returns a separate array, which lets rows be removed from the table while
            ' the loop runs.
            For Each row As DataRow In Me.kmnDS.Tables(0).Select()
                If Not lst.Contains(row("NaibuID")) Then
                    Me.kmnDS.Tables(0).Rows.Remove(row)
                End If
            Next
            Me.DialogResult = Windows.Forms.DialogResult.OK
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Try
            ' Clearing the property, along with the Cancel result, tells the caller that nothing
            ' was chosen.
            Me.kmnDS = Nothing
            Me.DialogResult = Windows.Forms.DialogResult.Cancel
            Me.Close()
        Catch ex As Exception
            MessageBox.Show(ex.Message, "例外エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    Private Sub SetKmnList()
        Dim gengouRyakuList As Dictionary(Of String, String) = Me.CreateGengoRyakuList()
        Dim jigyoNendoSuffixList As New List(Of String) From {"From", "To"}
        Dim jigyoNendoFromTo As String
        Dim jigyoNendoDate As DateTime
        Dim jpCal As New Globalization.JapaneseCalendar
        Dim setText As String
        Me.dgvKomonsakiList.AllowUserToAddRows = False
        Me.dgvKomonsakiList.Rows.Clear()
        '顧問先一覧
        For Each kmnRow As DataRow In kmnDS.Tables(0).Select()
            Me.dgvKomonsakiList.Rows.Add()
            'データグリッドビューの行単位でセルから順に値を設定
            For Each col As DataGridViewTextBoxColumn In Me.dgvKomonsakiList.Columns
                setText = ""
                If col.Name.Contains("JigyoNendo") Then
                    For Each jigyoNendoSuffix As String In jigyoNendoSuffixList
                        ' For a column named JigyoNendo, this reads FromJigyoNendo and then
                        ' ToJigyoNendo.
                        jigyoNendoDate = kmnRow(jigyoNendoSuffix & col.Name)
                        If setText.Length > 0 Then
                            setText = setText & "～"
                        End If
                        ' Example: a date in era 4, era year 6, on 1 April gives the letter mapped
                        ' to "4" followed by 06.04.01, and the two dates are joined as From～To.
                        setText = setText _
                            & gengouRyakuList(jpCal.GetEra(jigyoNendoDate).ToString) _
                            & jpCal.GetYear(jigyoNendoDate).ToString("00") & "." _
                            & jigyoNendoDate.Month.ToString("00") & "." _
                            & jigyoNendoDate.Day.ToString("00")
                    Next
                Else
                    setText = kmnRow(col.Name).ToString
                End If
                ' The row just added is the last one, because AllowUserToAddRows is off and no
                ' new-row placeholder follows it.
                Me.dgvKomonsakiList.Rows(Me.dgvKomonsakiList.Rows.Count - 1).Cells(col.Index).Value = setText
            Next
        Next
    End Sub
    Private Function CreateGengoRyakuList(Optional keyFlag As Integer = 0) As Dictionary(Of String, String)

        Dim culture As New System.Globalization.CultureInfo("ja-JP", False)
        Dim eraList As New Dictionary(Of String, String)
        culture.DateTimeFormat.Calendar = New System.Globalization.JapaneseCalendar

        Dim eraNum As Int32

        ' Tries each ASCII capital from A to Z as an era abbreviation. GetEra returns -1 for a
        ' letter the culture does not recognise, so only the matching letters are kept.
        For i As Integer = 65 To 90
            Dim gengou As String = ChrW(i)
            eraNum = culture.DateTimeFormat.GetEra(gengou)
            If eraNum > 0 Then
                ' The default keyFlag of 0 maps era number text to its letter, which is what
                ' SetKmnList looks up. Any other value reverses the mapping.
                Select Case keyFlag
                    Case Is = 0
                        eraList.Add(eraNum.ToString, gengou)
                    Case Else
                        eraList.Add(gengou, eraNum.ToString)
                End Select
            End If
        Next
        Return eraList
    End Function
End Class
