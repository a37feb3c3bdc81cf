' Stand-in Exchange server for ciArcTest: answers the EWS SOAP operations that the client replacement sends
' (FindItem, GetItem with MimeContent, DeleteItem) over HTTP on 127.0.0.1, with Basic authentication for one
' user. The mail folder holds a folder per mailbox (the user's own under the user name, others under their
' address) with a subfolder per standard folder (inbox, outbox, ...) of .eml files, read with MimeKit.
' An item's id is its path in the mail folder. The named property ci-archive:ArchiveMessage (any named
' property N) is carried by the MIME header "X-" & N with ":" as "-", here X-ci-archive-ArchiveMessage.
' Start: EwsServer.exe PORT MAILFOLDER USER PASSWORD
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Threading
Imports System.Xml
Imports System.Xml.Linq
Imports MimeKit

Public Module Program
    Sub Main(args As String())
        Dim server As New EwsServer(args(1), args(2), args(3))
        server.Start(CInt(args(0)))
        Console.WriteLine("EWS stand-in for " & args(2) & " at http://127.0.0.1:" & args(0) & "/ews/Exchange.asmx")
        Thread.Sleep(Timeout.Infinite)
    End Sub
End Module

''' <summary>An EWS error reply: ResponseClass Error with this ResponseCode and MessageText.</summary>
Friend Class EwsError
    Inherits Exception
    Public ReadOnly Property Code As String

    Public Sub New(code As String, text As String)
        MyBase.New(text)
        Me.Code = code
    End Sub
End Class

Public Class EwsServer
    Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Shared ReadOnly T As XNamespace = "http://schemas.microsoft.com/exchange/services/2006/types"
    Shared ReadOnly M As XNamespace = "http://schemas.microsoft.com/exchange/services/2006/messages"

    Private ReadOnly root As String
    Private ReadOnly user As String
    Private ReadOnly authorization As String
    Private ReadOnly listener As New HttpListener

    Public Sub New(mailFolder As String, user As String, password As String)
        root = Path.GetFullPath(mailFolder)
        Me.user = user
        authorization = "Basic " & Convert.ToBase64String(Encoding.UTF8.GetBytes(user & ":" & password))
    End Sub

    Public Sub Start(port As Integer)
        listener.Prefixes.Add("http://127.0.0.1:" & port & "/")
        listener.Start()
        Dim worker As New Thread(AddressOf Serve) With {.IsBackground = True}
        worker.Start()
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve()
        While listener.IsListening
            Dim context As HttpListenerContext
            Try
                context = listener.GetContext()
            Catch ex As Exception When Not listener.IsListening
                Return
            End Try
            Try
                Answer(context)
                context.Response.Close()
            Catch ex As Exception
                context.Response.Abort()
            End Try
        End While
    End Sub

    Private Sub Answer(context As HttpListenerContext)
        ' Only Basic authorization for the one configured user is accepted, and the header must
        ' match the expected text exactly; a real EWS server also offers other schemes such as
        ' NTLM and checks real accounts.
        If context.Request.Headers("Authorization") <> authorization Then
            context.Response.StatusCode = 401
            context.Response.AddHeader("WWW-Authenticate", "Basic realm=""EWS""")
            Return
        End If
        ' If the body is not XML or has no SOAP Body, this line throws, and Serve then aborts the
        ' connection; a real EWS server answers such a request with a SOAP fault.
        Dim operation = XDocument.Load(context.Request.InputStream).Descendants(Soap + "Body").Elements().First()
        Dim name = operation.Name.LocalName
        Dim message As XElement
        Try
            message = New XElement(M + (name & "ResponseMessage"), New XAttribute("ResponseClass", "Success"),
                New XElement(M + "ResponseCode", "NoError"), Reply(operation))
        Catch ex As EwsError
            message = New XElement(M + (name & "ResponseMessage"), New XAttribute("ResponseClass", "Error"),
                New XElement(M + "MessageText", ex.Message), New XElement(M + "ResponseCode", ex.Code))
        End Try
        Dim envelope = New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap),
            New XAttribute(XNamespace.Xmlns + "t", T), New XAttribute(XNamespace.Xmlns + "m", M),
            New XElement(Soap + "Body", New XElement(M + (name & "Response"), New XElement(M + "ResponseMessages", message))))
        Dim body = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(body, 0, body.Length)
    End Sub

    ''' <summary>The content of the response message for one operation.</summary>
    Private Function Reply(operation As XElement) As Object
        Select Case operation.Name.LocalName
            Case "FindItem"
                Return FindItem(operation)
            Case "GetItem"
                ' GetItem ignores the requested ItemShape and always returns the MIME content plus
                ' four fixed fields, whereas EWS returns what the shape asks for.
                Dim item = Load(ItemPath(operation))
                Dim fields = From f In {"item:Subject", "item:DateTimeReceived", "item:LastModifiedTime", "message:From"} Select Field(item, f)
                Return New XElement(M + "Items", New XElement(T + "Message", New XElement(T + "ItemId", New XAttribute("Id", item.Id)),
                    New XElement(T + "MimeContent", New XAttribute("CharacterSet", "UTF-8"), Convert.ToBase64String(File.ReadAllBytes(item.File))), fields))
            Case "DeleteItem"
                ' The DeleteType attribute is ignored and the file is removed outright, whereas
                ' EWS moves the item to Deleted Items for MoveToDeletedItems or SoftDelete.
                File.Delete(ItemPath(operation))
                Return Nothing
            Case Else
                Throw New EwsError("ErrorInvalidOperation", "The operation " & operation.Name.LocalName & " is not served.")
        End Select
    End Function

    Private Function FindItem(operation As XElement) As XElement
        Dim folderId = operation.Element(M + "ParentFolderIds").Elements().First()
        Dim mailboxName = If(CStr(folderId.Element(T + "Mailbox")?.Element(T + "EmailAddress")), user)
        Dim mailbox = Path.Combine(root, mailboxName)
        If mailboxName = "" OrElse Not Directory.Exists(mailbox) Then
            Throw New EwsError("ErrorNonExistentMailbox", "The mailbox '" & mailboxName & "' does not exist.")
        End If
        Dim folderName = CStr(folderId.Attribute("Id"))
        ' An unknown folder name gives an empty result here rather than the error EWS returns for
        ' an invalid distinguished folder.
        Dim folders = If(folderName = "allitems", Directory.GetDirectories(mailbox), {Path.Combine(mailbox, folderName)})
        Dim items = (From folder In folders Where Directory.Exists(folder)
                     From file In Directory.GetFiles(folder, "*.eml") Select Load(file)).ToList()

        Dim restriction = operation.Element(M + "Restriction")
        If restriction IsNot Nothing Then items = items.Where(Function(i) Matches(restriction.Elements().First(), i)).ToList()
        Dim order = operation.Element(M + "SortOrder")?.Elements().First()
        If order IsNot Nothing Then
            Dim key As Func(Of MailItem, Object) = Function(i) Value(i, order.Elements().First())
            items = If(CStr(order.Attribute("Order")) = "Descending", items.OrderByDescending(key), items.OrderBy(key)).ToList()
        End If

        Dim total = items.Count
        Dim view = operation.Element(M + "IndexedPageItemView")
        ' BasePoint is ignored, so the offset always counts from the first item; EWS counts from
        ' the last item when BasePoint is End.
        Dim offset = If(view Is Nothing, 0, CInt(view.Attribute("Offset")))
        Dim page = items.Skip(offset).Take(If(view Is Nothing, total, CInt(view.Attribute("MaxEntriesReturned")))).ToList()
        Dim wanted = From f In operation.Element(M + "ItemShape").Descendants(T + "FieldURI") Select CStr(f.Attribute("FieldURI"))
        Return New XElement(M + "RootFolder", New XAttribute("IndexedPagingOffset", offset + page.Count), New XAttribute("TotalItemsInView", total),
            New XAttribute("IncludesLastItemInRange", offset + page.Count >= total),
            New XElement(T + "Items", From i In page Select New XElement(T + "Message", New XElement(T + "ItemId", New XAttribute("Id", i.Id)),
                From f In wanted Select Field(i, f))))
    End Function

    ''' <summary>True when the item meets the EWS restriction element.</summary>
    Private Function Matches(restriction As XElement, item As MailItem) As Boolean
        Dim parts = restriction.Elements().ToList()
        Select Case restriction.Name.LocalName
            Case "And"
                Return parts.All(Function(r) Matches(r, item))
            Case "Not"
                Return Not Matches(parts(0), item)
            Case "Exists"
                Return Value(item, parts(0)) IsNot Nothing
            Case "Contains"
                Dim text = CStr(Value(item, parts(0)))
                Dim constant = CStr(parts(1).Attribute("Value"))
                Dim comparison = If(CStr(restriction.Attribute("ContainmentComparison")) = "IgnoreCase", StringComparison.OrdinalIgnoreCase, StringComparison.Ordinal)
                If text Is Nothing Then Return False
                Select Case CStr(restriction.Attribute("ContainmentMode"))
                    Case "Prefixed"
                        Return text.StartsWith(constant, comparison)
                    Case "Substring"
                        Return text.IndexOf(constant, comparison) >= 0
                    Case Else
                        Return text.Equals(constant, comparison)
                End Select
            Case "IsGreaterThanOrEqualTo", "IsLessThanOrEqualTo"
                Dim actual = Value(item, parts(0))
                If actual Is Nothing Then Return False
                Dim constant = CStr(parts(1).Element(T + "Constant").Attribute("Value"))
                Dim compared = If(TypeOf actual Is Date, CDate(actual).CompareTo(XmlConvert.ToDateTime(constant, XmlDateTimeSerializationMode.Utc)),
                    String.Compare(CStr(actual), constant, StringComparison.OrdinalIgnoreCase))
                Return If(restriction.Name.LocalName = "IsGreaterThanOrEqualTo", compared >= 0, compared <= 0)
            Case Else
                ' Or, IsEqualTo and the other restrictions EWS supports end here with
                ' ErrorUnsupportedQueryFilter.
                Throw New EwsError("ErrorUnsupportedQueryFilter", "The restriction " & restriction.Name.LocalName & " is not served.")
        End Select
    End Function

    ''' <summary>The value of a FieldURI or ExtendedFieldURI on an item, Nothing where the item has none; times in UTC.</summary>
    Private Function Value(item As MailItem, field As XElement) As Object
        If field.Name = T + "ExtendedFieldURI" Then
            Return item.Mime.Headers("X-" & CStr(field.Attribute("PropertyName")).Replace(":", "-"))
        End If
        Select Case CStr(field.Attribute("FieldURI"))
            Case "item:Subject"
                Return item.Mime.Subject
            Case "item:DateTimeReceived", "item:DateTimeSent"
                ' Both the received and the sent time come from the MIME Date header, whereas
                ' Exchange records the time of receipt separately from the sent time.
                Return item.Mime.Date.UtcDateTime
            Case "item:LastModifiedTime"
                Return File.GetLastWriteTimeUtc(item.File)
            Case "item:DateTimeCreated"
                Return File.GetCreationTimeUtc(item.File)
            Case "message:From", "message:Sender"
                Return item.Mime.From.Mailboxes.FirstOrDefault()
            Case "message:InternetMessageId"
                Return item.Mime.MessageId
            Case "item:ItemClass"
                ' Every item reports IPM.Note as its class here, and IsRead below is always false,
                ' whatever the message.
                Return "IPM.Note"
            Case "item:ParentFolderId"
                Return Path.GetFileName(Path.GetDirectoryName(item.File))
            Case "message:IsRead"
                Return False
            Case Else
                Return Nothing
        End Select
    End Function

    ''' <summary>The item's element for one FieldURI, named as EWS names it.</summary>
    Private Function Field(item As MailItem, fieldURI As String) As XElement
        Dim element = T + fieldURI.Substring(fieldURI.IndexOf(":"c) + 1)
        Dim v = Value(item, New XElement(T + "FieldURI", New XAttribute("FieldURI", fieldURI)))
        If v Is Nothing Then Return Nothing
        If TypeOf v Is MailboxAddress Then
            Dim address = CType(v, MailboxAddress)
            Return New XElement(element, New XElement(T + "Mailbox", New XElement(T + "Name", address.Name), New XElement(T + "EmailAddress", address.Address)))
        End If
        If fieldURI = "item:ParentFolderId" Then Return New XElement(element, New XAttribute("Id", v))
        If TypeOf v Is Date Then v = XmlConvert.ToString(CDate(v), XmlDateTimeSerializationMode.Utc)
        Return New XElement(element, v)
    End Function

    ''' <summary>The file of the item named by the operation's ItemId, or ErrorItemNotFound.</summary>
    Private Function ItemPath(operation As XElement) As String
        Dim id = CStr(operation.Element(M + "ItemIds").Element(T + "ItemId").Attribute("Id"))
        Dim fullName = Path.GetFullPath(Path.Combine(root, id))
        If Not fullName.StartsWith(root & Path.DirectorySeparatorChar) OrElse Not File.Exists(fullName) Then
            Throw New EwsError("ErrorItemNotFound", "The item '" & id & "' was not found in the store.")
        End If
        Return fullName
    End Function

    Private Function Load(file As String) As MailItem
        Return New MailItem With {.File = file, .Id = file.Substring(root.Length + 1).Replace("\"c, "/"c), .Mime = MimeMessage.Load(file)}
    End Function
End Class

''' <summary>One .eml file of the mail folder.</summary>
Friend Class MailItem
    Public File As String
    Public Id As String
    Public Mime As MimeMessage
End Class
