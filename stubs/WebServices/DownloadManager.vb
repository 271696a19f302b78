' Stand-in for the DownloadManager SOAP service of the data download service
' (<DownloadWebServiceURL>NetNavi/DownloadService/webService/DownloadManager.asmx): the operations
' DownloadLibrary calls, answered from data/news.xml (notice rows C_DwldNewsShow, window rows C_DwldWindow).
Imports <xmlns="http://tempuri.org/">

Module DownloadManager
    Function Answer(op As String, req As XElement) As Object
        Select Case op
            Case "IsConnect"
                Return <r><%= Success() %></r>
            Case "GetWindowContextCloud"
                Dim rows = Data("news.xml", GetXmlNamespace()).<C_DwldWindow>.Where(Function(e) e.<GroupKbn>.Value = req.<groupKbn>.Value)
                Return <r><ResultData><%= Success() %></ResultData><Ds><%= DsXml(Table("C_DwldWindow", rows)) %></Ds></r>
            Case "GetNewsInfoCloud"
                ' published notices (all of them in test mode) for every group or the caller's, newest first, at most count
                Dim testMode = req.<context>.<Local>.<TestMode>.Value = "true"
                Dim groupKbn = req.<groupKbn>.Value
                Dim rows = Data("news.xml", GetXmlNamespace()).<C_DwldNewsShow>.
                    Where(Function(e) (testMode OrElse CDate(e.<PublicDate>.Value) <= Date.Today) AndAlso (e.<GroupKbn>.Value = "" OrElse e.<GroupKbn>.Value = groupKbn)).
                    OrderByDescending(Function(e) CDate(e.<UpdateTime>.Value)).Take(CInt(req.<count>.Value))
                Return <r><ResultData><%= Success() %></ResultData><Ds><%= DsXml(Table("C_DwldNewsShow", rows)) %></Ds></r>
        End Select
        Throw New NotSupportedException(op)
    End Function

    Private Function Success() As XElement()
        Return {<IsSuccess>true</IsSuccess>, <ErrCode/>, <ErrMessage/>}
    End Function

    ''' <summary>Rows of news.xml as a DataSet table (less the GroupKbn they were picked by), dates typed as dates.</summary>
    Private Function Table(name As String, rows As IEnumerable(Of XElement)) As DataSet
        Dim columns = Data("news.xml", GetXmlNamespace()).Elements(GetXmlNamespace() + name).First().Elements().
            Select(Function(c) c.Name.LocalName).Where(Function(c) c <> "GroupKbn").ToList()
        Dim dt As New DataTable(name)
        For Each c In columns
            dt.Columns.Add(c, If(c.EndsWith("Time") OrElse c.EndsWith("Date"), GetType(Date), GetType(String)))
        Next
        For Each e In rows
            dt.Rows.Add(columns.Select(Function(c) CObj(e.Element(GetXmlNamespace() + c).Value)).ToArray())
        Next
        Dim ds As New DataSet
        ds.Tables.Add(dt)
        Return ds
    End Function
End Module
