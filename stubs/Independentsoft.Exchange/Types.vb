' Part of the replacement for the Independentsoft.Exchange client library: the folder, item, property
' and paging types that ciArcTest uses.
Imports System.Xml.Linq

Namespace Independentsoft.Exchange
    ''' <summary>
    ''' Only three versions are defined here; the library also names the earlier Exchange releases
    ''' it supports.
    ''' </summary>
    Public Enum RequestServerVersion
        Exchange2010SP1 = 4
        Exchange2013 = 5
        Exchange2013SP1 = 6
    End Enum

    ''' <summary>
    ''' Only three folders are defined here; the library names every distinguished folder, such as
    ''' SentItems and DeletedItems.
    ''' </summary>
    Public Enum StandardFolder
        Inbox
        Outbox
        AllItems
    End Enum

    ''' <summary>
    ''' Only HardDelete is defined here; the library also has SoftDelete and MoveToDeletedItems, as
    ''' EWS does.
    ''' </summary>
    Public Enum DeleteType
        HardDelete
    End Enum

    ''' <summary>
    ''' Only Ascending is defined here, so a descending order cannot be built with this stub, though
    ''' the library offers one.
    ''' </summary>
    Public Enum SortDirection
        Ascending
    End Enum

    Public Enum IndexBasePoint
        Beginning
    End Enum

    Public Enum StandardPropertySet
        PublicStrings
    End Enum

    Public Enum MapiPropertyType
        [String]
    End Enum

    Public Class Mailbox
        Public Property EmailAddress As String
        Public Property Name As String

        Public Sub New(emailAddress As String)
            Me.EmailAddress = emailAddress
        End Sub
    End Class

    Public Class StandardFolderId
        Private ReadOnly folder As StandardFolder
        Private ReadOnly mailbox As Mailbox

        Public Sub New(folder As StandardFolder, Optional mailbox As Mailbox = Nothing)
            Me.folder = folder
            Me.mailbox = mailbox
        End Sub

        Friend Function ToXml() As XElement
            Return New XElement(Service.T + "DistinguishedFolderId", New XAttribute("Id", folder.ToString().ToLowerInvariant()),
                If(mailbox Is Nothing, Nothing, New XElement(Service.T + "Mailbox", New XElement(Service.T + "EmailAddress", mailbox.EmailAddress))))
        End Function
    End Class

    Public Class ItemId
        Public ReadOnly Property Id As String

        Public Sub New(id As String)
            Me.Id = id
        End Sub
    End Class

    Public Class Item
        Public Property ItemId As ItemId
        Public Property Subject As String
        Public Property LastModifiedTime As Date
    End Class

    Public Class Message
        Inherits Item
        Public Property ReceivedTime As Date
        Public Property From As Mailbox
        Public Property MimeContent As MimeContent
    End Class

    Public Class MimeContent
        Public Property Text As String
    End Class

    ''' <summary>A property by its EWS FieldURI.</summary>
    Public Class PropertyPath
        Private ReadOnly fieldURI As String

        Friend Sub New(fieldURI As String)
            Me.fieldURI = fieldURI
        End Sub

        Friend Overridable Function ToXml() As XElement
            Return New XElement(Service.T + "FieldURI", New XAttribute("FieldURI", fieldURI))
        End Function
    End Class

    ''' <summary>A named extended property in a property set.</summary>
    Public Class PropertyName
        Inherits PropertyPath
        Private ReadOnly name As String
        Private ReadOnly propertySet As StandardPropertySet
        Private ReadOnly type As MapiPropertyType

        Public Sub New(name As String, propertySet As StandardPropertySet, type As MapiPropertyType)
            MyBase.New(Nothing)
            Me.name = name
            Me.propertySet = propertySet
            Me.type = type
        End Sub

        Friend Overrides Function ToXml() As XElement
            Return New XElement(Service.T + "ExtendedFieldURI", New XAttribute("DistinguishedPropertySetId", propertySet.ToString()),
                New XAttribute("PropertyName", name), New XAttribute("PropertyType", type.ToString()))
        End Function
    End Class

    Public NotInheritable Class ItemPropertyPath
        Public Shared ReadOnly Subject As New PropertyPath("item:Subject")
        Public Shared ReadOnly LastModifiedTime As New PropertyPath("item:LastModifiedTime")
        Public Shared ReadOnly ParentId As New PropertyPath("item:ParentFolderId")
        Public Shared ReadOnly ItemClass As New PropertyPath("item:ItemClass")
        Public Shared ReadOnly CreatedTime As New PropertyPath("item:DateTimeCreated")
    End Class

    Public NotInheritable Class MessagePropertyPath
        Public Shared ReadOnly InternetMessageId As New PropertyPath("message:InternetMessageId")
        Public Shared ReadOnly IsRead As New PropertyPath("message:IsRead")
        Public Shared ReadOnly Sender As New PropertyPath("message:Sender")
        Public Shared ReadOnly From As New PropertyPath("message:From")
        Public Shared ReadOnly ReceivedTime As New PropertyPath("item:DateTimeReceived")
        Public Shared ReadOnly SentTime As New PropertyPath("item:DateTimeSent")
        Public Shared ReadOnly AllPropertyPaths As IList(Of PropertyPath) = {ItemPropertyPath.Subject, ItemPropertyPath.LastModifiedTime,
            ItemPropertyPath.ParentId, ItemPropertyPath.ItemClass, ItemPropertyPath.CreatedTime, InternetMessageId, IsRead, Sender, From, ReceivedTime, SentTime}
    End Class

    Public Class PropertyOrder
        Private ReadOnly path As PropertyPath
        Private ReadOnly direction As SortDirection

        Public Sub New(path As PropertyPath, direction As SortDirection)
            Me.path = path
            Me.direction = direction
        End Sub

        Friend Function ToXml() As XElement
            Return New XElement(Service.T + "FieldOrder", New XAttribute("Order", direction.ToString()), path.ToXml())
        End Function
    End Class

    Public Class IndexedPageView
        Private ReadOnly offset As Integer
        Private ReadOnly basePoint As IndexBasePoint
        Private ReadOnly maxEntriesReturned As Integer

        Public Sub New(offset As Integer, basePoint As IndexBasePoint, maxEntriesReturned As Integer)
            Me.offset = offset
            Me.basePoint = basePoint
            Me.maxEntriesReturned = maxEntriesReturned
        End Sub

        Friend Function ToXml() As XElement
            Return New XElement(Service.M + "IndexedPageItemView", New XAttribute("MaxEntriesReturned", maxEntriesReturned),
                New XAttribute("Offset", offset), New XAttribute("BasePoint", basePoint.ToString()))
        End Function
    End Class
End Namespace
