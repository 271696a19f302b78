' Builds a bank lookup guide. Bank and bank-category rows are fetched through
' FwkCmmBankCategoryLogicGW and copied into a flat GuideInfo table. The inherited guide machinery
' then shows that table in JalnorexBankSearchForm, with the category as the narrowing key. The
' container constructor resolves the owning FormBase and its user context, then runs
' InitializeGuide, which loads the data through MakeGuideDS and sets the column layout and guide
' options. ShowGuide repeats that initialization on every call, so each display reloads the data
' before the created form is adjusted.
Imports Jalnorex.Pap05.Framework.Data
Imports Jalnorex.Pap05.Framework.UI.ServiceGateway
Imports Jalnorex.Pap05.Framework.Library.Attribute

<System.ComponentModel.Designer(GetType(JalnorexBankSearch.MyDesigner))> _
<ClassVersion("10.0.0")> _
Public Class JalnorexBankSearch
    Inherits JalnorexGuide2


    Private WithEvents myGuideForm As JalnorexBankSearchForm

    Private bankDS As DataSet
    Private bankDV As DataView

    Private guideDS As DataSet

    Private _UserContext As UserContextData
    Public Property UserContext() As UserContextData
        Get
            Return _UserContext
        End Get
        Set(ByVal value As UserContextData)
            _UserContext = value
        End Set
    End Property
    Public Sub New()
        Me.UserContext = New UserContextData
    End Sub

    Public Sub New(ByVal container As ContainerControl)
        Dim form As Form
        Me.UserContext = New UserContextData

        ' A FormBase container is used directly, and a TreePageBase2 page contributes its
        ' ParentForm. That form's user context then replaces the fresh one set above.
        If TypeOf (container) Is FormBase Then
            form = CType(container, Form)
        ElseIf TypeOf (container) Is TreePageBase2 Then
            form = CType(container, TreePageBase2).ParentForm
        End If
        Me.ParentForm = CType(form, FormBase)
        Me.UserContext = ParentForm.UserContext
        InitializeGuide()
    End Sub

    Private Sub InitializeGuide()

        Dim logic As New FwkCmmBankCategoryLogicGW
        bankDS = logic.GetCategoryAndBankData(UserContext)
        bankDS.AcceptChanges()

        bankDV = bankDS.Tables("M_CmmBankCategory").DefaultView
        MakeGuideDS()
        ' These indices address GuideInfo columns in the order MakeGuideDS adds them: 0
        ' NarrowCode, 1 NarrowName, 2 Code, 3 Name.
        Me.DataIndexNarrowCode = 0
        Me.DataIndexNarrowName = 1
        Me.DataIndexTargetCode = 2
        Me.DataIndexTargetName = 3
        ' An upper bound of 4 gives five entries, one per GuideInfo column. Only Code (width 70)
        ' and Name (width 200) are visible, while the narrowing columns and BankCode stay hidden
        ' at width 0.
        Dim cols(4) As GuideColumnFormat
        Me.ColumnFormats = cols
        Me.ColumnFormats(0).Name = ""
        Me.ColumnFormats(0).ColumnWidth = 0
        Me.ColumnFormats(0).Visible = False
        Me.ColumnFormats(1).Name = ""
        Me.ColumnFormats(1).ColumnWidth = 0
        Me.ColumnFormats(1).Visible = False
        Me.ColumnFormats(2).Name = "コード"
        Me.ColumnFormats(2).ColumnWidth = 70
        Me.ColumnFormats(2).Visible = True
        Me.ColumnFormats(3).Name = "銀行名"
        Me.ColumnFormats(3).ColumnWidth = 200
        Me.ColumnFormats(3).Visible = True
        Me.ColumnFormats(4).Name = "銀行コード"
        Me.ColumnFormats(4).ColumnWidth = 0
        Me.ColumnFormats(4).Visible = False

        ' The type is resolved by full name from this assembly, so renaming or moving
        ' JalnorexBankSearchForm makes GetType return Nothing.
        Me.GuideFormType = Me.GetType().Assembly.GetType("Jalnorex.Pap05.Framework.UI.JalnorexBankSearchForm")
        Me.GuideTitle = "銀行検索"
        Me.IsNarrow = True
        Me.NarrowLock = False
        Me.IsAddGuide = False
    End Sub

    Private Sub MakeGuideDS()
        ' Nothing is built without a bank view or inside the designer, and guideDS is left as it
        ' was.
        If bankDV Is Nothing Then Return
        If DesignMode Then Return
        Dim myRow As DataRow
        Dim myView As DataRowView
        guideDS = New DataSet("GuideDS")
        guideDS.Tables.Add("GuideInfo")
        guideDS.Tables("GuideInfo").Columns.Add("NarrowCode", GetType(System.String))
        guideDS.Tables("GuideInfo").Columns.Add("NarrowName", GetType(System.String))
        guideDS.Tables("GuideInfo").Columns.Add("Code", GetType(System.String))
        guideDS.Tables("GuideInfo").Columns.Add("Name", GetType(System.String))
        guideDS.Tables("GuideInfo").Columns.Add("BankCode", GetType(System.String))

        ' Each bank row becomes one guide row: CategoryNumber and BankCategory feed the narrowing
        ' columns, DisplayNumber and BankName the shown code and name, and BankKyodoCode the
        ' hidden BankCode.
        For Each myView In bankDV
            myRow = guideDS.Tables("GuideInfo").NewRow
            myRow("NarrowCode") = myView("CategoryNumber")
            myRow("NarrowName") = myView("BankCategory")
            myRow("Code") = myView("DisplayNumber")
            myRow("Name") = myView("BankName")
            myRow("BankCode") = myView("BankKyodoCode")

            guideDS.Tables("GuideInfo").Rows.Add(myRow)
        Next
        guideDS.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Shadows replaces the base ShowGuide only for calls made through a JalnorexBankSearch
    ''' reference; a call through a JalnorexGuide2 reference runs the base version.
    ''' </summary>
    Public Shadows Sub ShowGuide()

        If HelpController.Instance.IsItemHelp Then Exit Sub

        DeleteGuide()

        ' When JimushoID is empty, the context is taken from the parent form before
        ' InitializeGuide fetches data with it.
        If Me.UserContext.JimushoID = "" Then
            Me.UserContext = Me.ParentForm.UserContext
        End If

        InitializeGuide()

        DisplayGuide(guideDS)

        ' The cast relies on DisplayGuide having created the form from GuideFormType.
        myGuideForm = CType(Me.m_GuideForm, JalnorexBankSearchForm)

        If Me.IsBigGuide = True Then
            Me.myGuideForm.lblBankCategory.Visible = False
        End If

        ' Removes the first row of the view bound to the narrowing combo, so that view must hold
        ' at least one row here.
        Dim myView As DataView = CType(myGuideForm.cmbNarrow.DataSource, DataView)
        myView.Delete(0)

    End Sub

    Friend Class MyDesigner
        Inherits System.ComponentModel.Design.ComponentDesigner

        ''' <summary>
        ''' Drops these entries from the designer property grid before the base filter runs. Several
        ''' of them are assigned in InitializeGuide, which would overwrite any designer value.
        ''' </summary>
        Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
            properties.Remove("GuideTitle")
            properties.Remove("ColumnFormats")
            properties.Remove("DataIndexTargetCode")
            properties.Remove("DataIndexTargetName")
            properties.Remove("DataIndexNarrowCode")
            properties.Remove("DataIndexNarrowName")
            properties.Remove("GuideViewName")
            properties.Remove("IsAddGuide")
            properties.Remove("IsBigGuide")
            properties.Remove("IsNarrow")
            properties.Remove("IsViewConnect")
            properties.Remove("NarrowControl")
            properties.Remove("NarrowLock")
            properties.Remove("NarrowMRowSheet")
            properties.Remove("NarrowMRowSheetPosition")
            properties.Remove("NarrowWorkSheet")
            properties.Remove("NarrowWorkSheetPosition")
            MyBase.PostFilterProperties(properties)
        End Sub

        Public Overrides Sub OnSetComponentDefaults()
            MyBase.OnSetComponentDefaults()
        End Sub
    End Class

End Class
