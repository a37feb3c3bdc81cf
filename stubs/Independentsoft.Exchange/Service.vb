' Replacement for the Independentsoft.Exchange client library, which no registry here serves: an EWS
' client that posts SOAP requests over HTTP to the server URL with the given credential and builds its
' results from the server's replies. It holds only the types and members that ciArcTest calls.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Namespace Independentsoft.Exchange
    Public Class Service
        Friend Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
        Friend Shared ReadOnly T As XNamespace = "http://schemas.microsoft.com/exchange/services/2006/types"
        Friend Shared ReadOnly M As XNamespace = "http://schemas.microsoft.com/exchange/services/2006/messages"

        Private ReadOnly url As String
        Private ReadOnly credential As NetworkCredential

        Public Property RequestServerVersion As RequestServerVersion = RequestServerVersion.Exchange2010SP1

        Public Sub New(url As String, credential As NetworkCredential)
            Me.url = url
            Me.credential = credential
        End Sub

        Public Function FindItem(folder As StandardFolder, properties As IList(Of PropertyPath), Optional restriction As Restriction = Nothing, Optional order As PropertyOrder = Nothing, Optional view As IndexedPageView = Nothing) As FindItemResponse
            Return FindItem(New StandardFolderId(folder), properties, restriction, order, view)
        End Function

        Public Function FindItem(folder As StandardFolderId, properties As IList(Of PropertyPath), Optional restriction As Restriction = Nothing, Optional order As PropertyOrder = Nothing, Optional view As IndexedPageView = Nothing) As FindItemResponse
            Dim reply = Send(New XElement(M + "FindItem", New XAttribute("Traversal", "Shallow"),
                New XElement(M + "ItemShape", New XElement(T + "BaseShape", "IdOnly"),
                    New XElement(T + "AdditionalProperties", From p In properties Select p.ToXml())),
                view?.ToXml(),
                If(restriction Is Nothing, Nothing, New XElement(M + "Restriction", restriction.ToXml())),
                If(order Is Nothing, Nothing, New XElement(M + "SortOrder", order.ToXml())),
                New XElement(M + "ParentFolderIds", folder.ToXml())))
            Dim root = reply.Element(M + "RootFolder")
            Return New FindItemResponse With {
                .Items = (From e In root.Element(T + "Items").Elements() Select ToItem(e)).ToList(),
                .TotalItemsInView = CInt(root.Attribute("TotalItemsInView")),
                .IndexedPagingOffset = CInt(root.Attribute("IndexedPagingOffset"))}
        End Function

        Public Function GetMessage(id As String) As Message
            Dim reply = Send(New XElement(M + "GetItem",
                New XElement(M + "ItemShape", New XElement(T + "BaseShape", "AllProperties"), New XElement(T + "IncludeMimeContent", "true")),
                New XElement(M + "ItemIds", New XElement(T + "ItemId", New XAttribute("Id", id)))))
            Return ToItem(reply.Element(M + "Items").Elements().First())
        End Function

        Public Sub DeleteItem(id As ItemId, type As DeleteType)
            Send(New XElement(M + "DeleteItem", New XAttribute("DeleteType", type.ToString()),
                New XElement(M + "ItemIds", New XElement(T + "ItemId", New XAttribute("Id", id.Id)))))
        End Sub

        ''' <summary>Posts one operation and returns its response message; an Error reply raises ServiceRequestException.</summary>
        Private Function Send(operation As XElement) As XElement
            Dim envelope = New XElement(Soap + "Envelope",
                New XAttribute(XNamespace.Xmlns + "soap", Soap), New XAttribute(XNamespace.Xmlns + "t", T), New XAttribute(XNamespace.Xmlns + "m", M),
                New XElement(Soap + "Header", New XElement(T + "RequestServerVersion", New XAttribute("Version", RequestServerVersion.ToString().Replace("SP", "_SP")))),
                New XElement(Soap + "Body", operation))
            Dim body = Encoding.UTF8.GetBytes(envelope.ToString(SaveOptions.DisableFormatting))
            Dim request = CType(WebRequest.Create(url), HttpWebRequest)
            request.Method = "POST"
            request.ContentType = "text/xml; charset=utf-8"
            request.Credentials = credential
            Using stream = request.GetRequestStream()
                stream.Write(body, 0, body.Length)
            End Using
            Dim reply As XDocument
            Using response = request.GetResponse(), stream = response.GetResponseStream()
                reply = XDocument.Load(stream)
            End Using
            Dim message = reply.Descendants().First(Function(e) e.Name.LocalName.EndsWith("ResponseMessage"))
            If CStr(message.Attribute("ResponseClass")) = "Error" Then
                Throw New ServiceRequestException(CStr(message.Element(M + "MessageText")), reply.ToString())
            End If
            Return message
        End Function

        ''' <summary>
        ''' Fills only the id, subject, modified and received times, From and the MIME text; any
        ''' other properties the server returns, such as ItemClass, IsRead or Sender, are dropped,
        ''' whereas the library's items carry them.
        ''' </summary>
        Private Shared Function ToItem(e As XElement) As Item
            Dim item = If(e.Name = T + "Message", New Message(), New Item())
            item.ItemId = New ItemId(CStr(e.Element(T + "ItemId")?.Attribute("Id")))
            item.Subject = CStr(e.Element(T + "Subject"))
            item.LastModifiedTime = ToLocal(e.Element(T + "LastModifiedTime"))
            Dim message = TryCast(item, Message)
            If message IsNot Nothing Then
                message.ReceivedTime = ToLocal(e.Element(T + "DateTimeReceived"))
                Dim from = e.Element(T + "From")?.Element(T + "Mailbox")
                If from IsNot Nothing Then message.From = New Mailbox(CStr(from.Element(T + "EmailAddress"))) With {.Name = CStr(from.Element(T + "Name"))}
                Dim mime = e.Element(T + "MimeContent")
                If mime IsNot Nothing Then
                    Dim charset = If(CStr(mime.Attribute("CharacterSet")), "UTF-8")
                    message.MimeContent = New MimeContent With {.Text = Encoding.GetEncoding(charset).GetString(Convert.FromBase64String(mime.Value))}
                End If
            End If
            Return item
        End Function

        Private Shared Function ToLocal(e As XElement) As Date
            Return If(e Is Nothing, Date.MinValue, CType(e, Date).ToLocalTime())
        End Function
    End Class

    ''' <summary>An EWS reply whose ResponseClass is Error: Message is its MessageText, XmlMessage the whole reply.</summary>
    Public Class ServiceRequestException
        Inherits Exception

        Public ReadOnly Property XmlMessage As String

        Public Sub New(message As String, xmlMessage As String)
            MyBase.New(message)
            Me.XmlMessage = xmlMessage
        End Sub
    End Class

    Public Class FindItemResponse
        Public Property Items As IList(Of Item)
        Public Property TotalItemsInView As Integer
        Public Property IndexedPagingOffset As Integer
    End Class
End Namespace
