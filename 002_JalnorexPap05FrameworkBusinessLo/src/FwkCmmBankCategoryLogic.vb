' Reads bank categories and banks, and builds a flat table that lists, for each category, every
' bank whose BankKyodoCode lies inside that category's from–to range. GetData passes the category
' table straight through from FwkCmmBankCategoryDac. GetCategoryAndBankData loads the full
' category and bank tables once and then matches ranges in memory with DataTable.Select, so no
' query is issued per category.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.DataAccess
Imports Jalnorex.Pap05.Framework.Library
Imports Jalnorex.Pap05.Framework.Library.Attribute

<ClassVersionAttribute("10.0.0")> _
Public Class FwkCmmBankCategoryLogic
    Inherits BusinessLogicBase


#Region "[ 公開メソッド ]"

    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     全データを取得します。</summary>
    '' <returns>
    ''     Data取得結果データセット</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetData(userContext As UserContextData) As FwkCmmBankCategoryData

        Dim dac As New FwkCmmBankCategoryDac()
        Return dac.GetData(userContext)

    End Function

    ''-------------------------------------------------------------------------------
    '' <summary>
    ''     区分及び金融機関コード範囲指定金融機関データを取得します。</summary>
    '' <returns>
    ''     Data取得結果データセット</returns>
    ''-------------------------------------------------------------------------------
    Public Function GetCategoryAndBankData(userContext As UserContextData) As DataSet

        Dim row As System.Data.DataRow
        Dim dac As New FwkCmmBankCategoryDac()
        Dim bankDac As New FwkCmmBankDac()
        Dim categoryData As FwkCmmBankCategoryData
        ' Both tables are loaded in full before the loop. The category rows set the output order,
        ' and each category row filters the in-memory bank rows.
        categoryData = dac.GetData(userContext)
        Dim bankData As FwkCmmBankData
        bankData = bankDac.GetData(userContext)

        Dim filterKyodoCdString As String
        Dim selectBank As System.Data.DataRow()
        'データセット設定
        Dim returnCategoryBankDataset As DataSet = New DataSet()
        returnCategoryBankDataset.Tables.Add("M_CmmBankCategory")
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("CategoryNumber", GetType(String))
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("DisplayNumber", GetType(String))
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("BankCategory", GetType(String))
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("BankKyodoCodeFrom", GetType(String))
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("BankKyodoCodeTo", GetType(String))
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("BankName", GetType(String))
        returnCategoryBankDataset.Tables("M_CmmBankCategory").Columns.Add("BankKyodoCode", GetType(String))
        filterKyodoCdString = ""
        Dim categoryNumber As Integer = 1
        Dim displayNumber As Integer = 1
        ' CategoryNumber counts categories from 1 in the order the category table returns them,
        ' and DisplayNumber restarts at 1 within each category. For example, category A with two
        ' banks and category B with one bank give the rows (1,1), (1,2) and (2,1).
        For Each categoryRow As System.Data.DataRow In categoryData.CmmBankCategoryDs.Tables("M_CmmBankCategory").Rows
            displayNumber = 1
            ' Both bounds are inclusive: a category ranging from '0001' to '0005' selects the
            ' banks coded 0001 and 0005 as well as those in between.
            filterKyodoCdString = String.Format("'{0}' <= BankKyodoCode AND BankKyodoCode <= '{1}'", NullReplace.NStr(categoryRow("BankKyodoCodeFrom")), NullReplace.NStr(categoryRow("BankKyodoCodeTo")))
            selectBank = bankData.CmmBankDs.Tables("M_CmmBank").Select(filterKyodoCdString)

            For Each bankRow As System.Data.DataRow In selectBank
                row = returnCategoryBankDataset.Tables("M_CmmBankCategory").NewRow()
                row("CategoryNumber") = categoryNumber
                row("DisplayNumber") = displayNumber
                row("BankCategory") = NullReplace.NStr(categoryRow("BankCategory"))
                row("BankKyodoCodeFrom") = NullReplace.NStr(categoryRow("BankKyodoCodeFrom"))
                row("BankKyodoCodeTo") = NullReplace.NStr(categoryRow("BankKyodoCodeTo"))
                row("BankName") = NullReplace.NStr(bankRow("BankName"))
                row("BankKyodoCode") = NullReplace.NStr(bankRow("BankKyodoCode"))
                returnCategoryBankDataset.Tables("M_CmmBankCategory").Rows.Add(row)
                displayNumber += 1
            Next
            ' The counter advances even when no bank matched, so a category with no banks leaves a
            ' gap in CategoryNumber.
            categoryNumber += 1
        Next

        Return returnCategoryBankDataset
    End Function

#End Region

End Class
