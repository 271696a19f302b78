' Stand-in for the Oazukari SOAP service of the Hiroba storage (ShareBox): the operations YurikagoUtil calls
' (Login_V2_L, GetFolderList_V2_L, GetFileList_V2_L, Restore_V2_L), answered from data/sharebox.xml (members,
' their customers' folders, the files in them) and data/sharebox/ (the files' contents). Restore puts the file
' in the FTP root, where the client fetches it with the FTP account that Login handed out in FtpInfo.
Imports <xmlns="http://tempuri.org/oazukariwebservice">

Module Oazukari
    ''' <summary>Tickets issued by Login: ticket → the member's customer row.</summary>
    Private ReadOnly Tickets As New Dictionary(Of String, XElement)

    Function Answer(op As String, req As XElement) As Object
        Dim data = Server.Data("sharebox.xml", GetXmlNamespace())
        If op = "Login_V2_L" Then
            Dim member = data.<Member>.FirstOrDefault(Function(m) m.<MemberID>.Value = req.<memberID>.Value AndAlso m.<Password>.Value = req.<password>.Value)
            If member Is Nothing Then Return Refused("ERR_MISS_LOGIN")
            Dim customer = data.<Customer>.FirstOrDefault(Function(c) c.<MemberID>.Value = member.<MemberID>.Value AndAlso c.<CustomerId>.Value = req.<customerId>.Value)
            If customer Is Nothing Then Return Refused("ERR_NOT_FOUND_CUSTOMER_ID")
            Dim ticket = Guid.NewGuid().ToString("N")
            SyncLock Gate
                Tickets(ticket) = customer
            End SyncLock
            Return <r><MessageType>0</MessageType><Ticket><%= ticket %></Ticket><MemberName><%= member.<MemberName>.Value %></MemberName>
                       <FtpInfo><%= FtpInfo %></FtpInfo><InternalId><%= member.<InternalId>.Value %></InternalId><Timeout><%= member.<Timeout>.Value %></Timeout></r>
        End If

        Dim customerRow As XElement = Nothing
        Dim ticketOf = If(op = "GetFileList_V2_L", req.<fileSearchRequest>.<Ticket>.Value, req.<ticket>.Value)
        SyncLock Gate
            If Not Tickets.TryGetValue(ticketOf, customerRow) Then Return Refused("ERR_MISS_TICKET")
        End SyncLock
        Select Case op
            Case "GetFolderList_V2_L"
                Return <r><MessageType>0</MessageType><FolderDetails>
                               <FolderDetailEx><FolderID><%= customerRow.<FolderID>.Value %></FolderID><FolderName><%= customerRow.<FolderName>.Value %></FolderName><FolderKbn><%= customerRow.<FolderKbn>.Value %></FolderKbn></FolderDetailEx>
                           </FolderDetails></r>
            Case "GetFileList_V2_L"
                Dim folderID = req.<fileSearchRequest>.<FolderID>.Value
                If folderID <> customerRow.<FolderID>.Value Then Return Refused("ERR_NOTEXIST_FOLDER")
                Return <r><MessageType>0</MessageType><FileDetails>
                               <%= From f In data.<File> Where f.<FolderID>.Value = folderID Select
                                   <FileDetailEx><FileID><%= f.<FileID>.Value %></FileID><FileTitle><%= f.<FileTitle>.Value %></FileTitle><FileName><%= f.<FileName>.Value %></FileName>
                                       <PublicKbn><%= f.<PublicKbn>.Value %></PublicKbn><Comment><%= f.<Comment>.Value %></Comment><RegisterName><%= f.<RegisterName>.Value %></RegisterName>
                                       <FileSize><%= New FileInfo(Stored(f)).Length %></FileSize><Date_Update><%= f.<Date_Update>.Value %></Date_Update>
                                       <CustomerBoxCustomerId><%= customerRow.<CustomerId>.Value %></CustomerBoxCustomerId></FileDetailEx> %>
                           </FileDetails></r>
            Case "Restore_V2_L"
                Dim file = data.<File>.FirstOrDefault(Function(f) f.<FolderID>.Value = req.<folderID>.Value AndAlso f.<FileID>.Value = req.<fileID>.Value)
                If file Is Nothing OrElse req.<folderID>.Value <> customerRow.<FolderID>.Value Then Return Refused("ERR_FILE_NOTFOUND")
                Dim ftpName = ticketOf & "_" & file.<FileID>.Value & Path.GetExtension(file.<FileName>.Value)
                Directory.CreateDirectory(Path.Combine(StateDir, "ftp"))
                IO.File.Copy(Stored(file), Path.Combine(StateDir, "ftp", ftpName), True)
                Return <r><MessageType>0</MessageType><FileName><%= file.<FileName>.Value %></FileName><FileNameFTP><%= ftpName %></FileNameFTP>
                           <Date_Update><%= file.<Date_Update>.Value %></Date_Update></r>
        End Select
        Throw New NotSupportedException(op)
    End Function

    ''' <summary>An answer with MessageType 1 (error) and the code the client tells the user about.</summary>
    Private Function Refused(code As String) As XElement
        Return <r><MessageType>1</MessageType><MessageCode><%= code %></MessageCode></r>
    End Function

    Private Function Stored(file As XElement) As String
        Return Path.Combine(DataDir, "sharebox", file.<FileName>.Value)
    End Function
End Module
