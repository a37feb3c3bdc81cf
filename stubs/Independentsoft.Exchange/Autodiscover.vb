' Autodiscover part of the client replacement: only what ciArcTest's autodiscover functions name, which
' nothing calls. This replacement does not talk to an autodiscover service.
Imports System.Net

Namespace Independentsoft.Exchange.Autodiscover
    Public Class AutodiscoverService
        ''' <summary>
        ''' Both arguments are ignored in this stub, whereas the library's service uses them to
        ''' reach an autodiscover endpoint.
        ''' </summary>
        Public Sub New(url As String, credential As NetworkCredential)
        End Sub

        ''' <summary>
        ''' Always throws here, as GetUserSettings does too; the library returns the settings read
        ''' from the server.
        ''' </summary>
        Public Function AutodiscoverOutlookProvider(mailbox As String) As OutlookProvider
            Throw New AutodiscoverException("Autodiscover is not part of this client.")
        End Function

        Public Function GetUserSettings(mailbox As String, settings As List(Of UserSettingName)) As GetUserSettingsResponse
            Throw New AutodiscoverException("Autodiscover is not part of this client.")
        End Function
    End Class

    Public Class AutodiscoverException
        Inherits Exception

        Public Sub New(message As String)
            MyBase.New(message)
        End Sub
    End Class

    Public Class OutlookProvider
        Public Property User As User
        Public Property Account As Account
    End Class

    Public Class User
        Public Property DisplayName As String
        Public Property DeploymentId As String
        Public Property LegacyDN As String
    End Class

    Public Class Account
        Public Property ExchangeProtocol As ExchangeProtocol
        Public Property WebProtocol As WebProtocol
    End Class

    Public Class ExchangeProtocol
        Public Property Server As String
        Public Property ServerDN As String
        Public Property ServerVersion As String
        Public Property ActiveDirectory As String
        Public Property AuthenticationPackage As String
        Public Property MailboxDatabaseLegacyDN As String
        Public Property AvailabilityServiceUrl As String
        Public Property ExchangeWebServiceUrl As String
        Public Property OfflineAddressBookUrl As String
        Public Property OutOfOfficeUrl As String
        Public Property UnifiedMessagingServiceUrl As String
    End Class

    Public Class WebProtocol
        Public Property InternalAccess As WebAccess
        Public Property ExternalAccess As WebAccess
    End Class

    Public Class WebAccess
        Public Property OutlookWebAccessUrls As IList(Of OutlookWebAccessUrl)
    End Class

    Public Class OutlookWebAccessUrl
        Public Property Url As String
        Public Property AuthenticationMethods As IList(Of String)
    End Class

    Public Enum UserSettingName
        CasVersion
        EwsSupportedSchemas
        ExternalEwsUrl
        ExternalMailboxServer
        PublicFolderServer
        UserDeploymentId
        UserDisplayName
        UserDN
    End Enum

    Public Class GetUserSettingsResponse
        Public Property UserResponses As IList(Of UserResponse)
    End Class

    Public Class UserResponse
        Public Property UserSettings As IDictionary(Of UserSettingName, UserSetting)
    End Class

    Public Class UserSetting
        Public Property Value As String
    End Class
End Namespace
