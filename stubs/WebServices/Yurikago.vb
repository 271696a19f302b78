' Stand-in for the Yurikago (cradle club) SOAP services YurikagoUtil calls under <YurikagoWebServiceUrl>:
' - login/attestation.asmx, a sign-in service: a plain stand-in that issues a key to the member configured in
'   data/yurikago.xml and refuses any other ID or password;
' - chargeprovider/chargeProvider.asmx, billing: every product answers no contract (VALUE 0) unless a test's
'   own call to /control/contract has set one;
' - clientoperator/clientOperator.asmx: the office's linkage status and the client rows that setClient was
'   sent (T_CAF_CLIENT_M), kept in memory per member and read back by getClientList.
Imports <xmlns:at="http://tempuri.org/login/attestation">
Imports <xmlns:cp="http://tempuri.org/chargeprovider/chargeProvider">
Imports <xmlns:co="http://www2.service.example/webservice/clientoperator/clientOperator">

Module Yurikago
    Private ReadOnly Keys As New Dictionary(Of String, String)
    Private ReadOnly Contracts As New Dictionary(Of String, String)
    Private ReadOnly Offices As New Dictionary(Of String, String)
    Private ReadOnly Clients As New Dictionary(Of String, DataTable)
    Private lastClientID As Integer

    Sub SetContract(productCd As String, value As String)
        SyncLock Gate
            Contracts(productCd) = value
        End SyncLock
    End Sub

    Function Answer(service As String, op As String, req As XElement) As Object
        Dim p = Function(name As String) req.Elements().First(Function(e) e.Name.LocalName = name)
        SyncLock Gate
            If op = "getAttestationKey" Then
                Dim member = Server.Data("yurikago.xml", XNamespace.None).<Member>.FirstOrDefault(Function(m) m.<MemberID>.Value = p("memberId").Value AndAlso m.<Password>.Value = p("password").Value)
                If member Is Nothing Then Return <r><at:AttestationKey/><at:ErrorCode>LOGIN_ERROR</at:ErrorCode></r>
                Dim key = Guid.NewGuid().ToString("N")
                Keys(key) = member.<MemberID>.Value
                Return <r><at:AttestationKey><%= key %></at:AttestationKey><at:ErrorCode/></r>
            End If
            Dim memberID As String = Nothing
            Dim keyError = If(Keys.TryGetValue(p("attestationKey").Value, memberID), "", "ATTESTATION_ERROR")
            Select Case op
                Case "checkAttestationKey"
                    Return keyError
                Case "getContract"
                    If keyError <> "" Then Return <r><cp:ErrorCode><%= keyError %></cp:ErrorCode></r>
                    Dim charge As New DataTable("MEMBER_CHARGE")
                    charge.Columns.Add("PRODUCT_CD")
                    charge.Columns.Add("VALUE")
                    Dim value As String = Nothing
                    charge.Rows.Add(p("productCd").Value, If(Contracts.TryGetValue(p("productCd").Value, value), value, "0"))
                    Return <r><cp:MemberCharge><%= DsXml(Wrap(charge)) %></cp:MemberCharge><cp:ErrorCode/></r>
                Case "linkageOffice"
                    If keyError = "" Then Offices(memberID) = p("status").Value
                    Return keyError
                Case "getClientList"
                    If keyError <> "" Then Return <r><co:ErrorCode><%= keyError %></co:ErrorCode></r>
                    Dim stored As DataTable = Nothing
                    Return <r><co:Data><%= DsXml(Wrap(If(Clients.TryGetValue(memberID, stored), stored.Copy(), New DataTable("T_CAF_CLIENT_M")))) %></co:Data><co:ErrorCode/></r>
                Case "setClient"
                    If keyError <> "" Then Return <r><co:ErrorCode><%= keyError %></co:ErrorCode></r>
                    Return SetClient(memberID, ReadDs(p("data")).Tables("T_CAF_CLIENT_M"))
            End Select
        End SyncLock
        Throw New NotSupportedException(service & "." & op)
    End Function

    ''' <summary>
    ''' Adds (A, a new CLIENT_ID), updates (U, by CLIENT_ID) or deletes (D, by EXTERNAL_ID) the member's clients;
    ''' a row that names no client, or an A/U row without CLIENT_NAME, is refused in ERROR_RECORD.
    ''' </summary>
    Private Function SetClient(memberID As String, sent As DataTable) As XElement
        Dim stored As DataTable = Nothing
        If Not Clients.TryGetValue(memberID, stored) Then
            stored = sent.Clone()
            Clients(memberID) = stored
        End If
        stored.Merge(sent.Clone(), True, MissingSchemaAction.Add)
        Dim added As New DataTable("ADDITIONAL_RESULT")
        added.Columns.Add("EXTERNAL_ID")
        added.Columns.Add("CLIENT_ID")
        Dim errors As New DataTable("ERROR_RECORD")
        errors.Columns.Add("PROCESS_ORDER", GetType(Integer))
        errors.Columns.Add("TARGET_FIELD")
        errors.Columns.Add("ERROR_VALUE")
        For Each row As DataRow In sent.Rows
            Dim kbn = row("PROCESS_KBN").ToString()
            Dim key = If(kbn = "D", "EXTERNAL_ID", "CLIENT_ID")
            Dim target = stored.Rows.Cast(Of DataRow)().FirstOrDefault(Function(r) r(key).ToString() = row(key).ToString())
            If kbn <> "D" AndAlso row("CLIENT_NAME").ToString() = "" Then
                errors.Rows.Add(row("PROCESS_ORDER"), "CLIENT_NAME", "")
            ElseIf kbn = "A" Then
                lastClientID += 1
                row("CLIENT_ID") = lastClientID.ToString()
                stored.ImportRow(row)
                added.Rows.Add(row("EXTERNAL_ID"), row("CLIENT_ID"))
            ElseIf target Is Nothing Then
                errors.Rows.Add(row("PROCESS_ORDER"), key, row(key))
            ElseIf kbn = "U" Then
                For Each c As DataColumn In sent.Columns
                    target(c.ColumnName) = row(c)
                Next
            Else
                stored.Rows.Remove(target)
            End If
        Next
        stored.AcceptChanges()
        Return <r><co:Data><%= DsXml(Wrap(added)) %></co:Data><co:ErrorRecord><%= DsXml(Wrap(errors)) %></co:ErrorRecord><co:ErrorCode/></r>
    End Function

    Private Function Wrap(table As DataTable) As DataSet
        Dim ds As New DataSet
        ds.Tables.Add(table)
        Return ds
    End Function
End Module
