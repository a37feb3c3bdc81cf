' A Windows Forms test bench for two jobs: Exchange Web Services calls made through the
' Independentsoft Exchange client, and compaction of Jet/Access database files. Each Exchange
' handler builds its own Service from the user, password and server URL text boxes, runs one
' request kind (list a folder, save messages as .eml, delete by id, page through a filtered
' search, or autodiscover), and writes its results to TextBox1. The two compaction handlers write
' a comp_ copy next to each chosen file, then swap it in through a backup_ rename. The only state
' shared between handlers is myCancel, which the Inbox and Outbox list loops poll between
' Application.DoEvents calls.
Imports Independentsoft
Imports Independentsoft.Exchange
Imports System.Net
Imports System.Text
Public Class Form1
    ''' <summary>
    ''' Set by the Cancel button and cleared when a list or delete run starts. It is checked only by
    ''' the Inbox and Outbox list loops and by their Catch blocks.
    ''' </summary>
    Dim myCancel As Boolean = False
    ''' <summary>
    ''' Lists messages in the Inbox of the mailbox the credentials log on to, since no Mailbox is
    ''' passed. It fetches all items first, then filters them on the client by subject prefix.
    ''' StartsWith here is case-sensitive: with tbSubject "Inv", a subject "Invoice 7" is shown, but
    ''' "invoice 7" and "Re: Invoice 7" are hidden.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' The credential and the service URL come straight from the form, so every click uses
        ' whatever is typed at that moment.
        Dim credential As New NetworkCredential(tbuser.Text, tbPass.Text)

        Dim service As New Independentsoft.Exchange.Service(tbServer.Text, credential)

        Try
            ' Clearing first means each run shows only its own results or nothing, since errors go
            ' to message boxes rather than TextBox1.
            TextBox1.Text = ""
            Dim response As FindItemResponse = service.FindItem(StandardFolder.Inbox, MessagePropertyPath.AllPropertyPaths)

            ' The count covers every returned item, including non-message items that the loop
            ' below skips, so it can be larger than the number of entries printed.
            TextBox1.Text = "Objekte: " & response.Items.Count & Environment.NewLine
            For i = 0 To response.Items.Count - 1
                ' Only items of the Message type are cast and shown; any other item kind in the
                ' Inbox is skipped.
                If TypeOf response.Items(i) Is Independentsoft.Exchange.Message Then

                    Dim message As Independentsoft.Exchange.Message = response.Items(i)
                    Dim blnShow = True
                    If Not String.IsNullOrEmpty(tbSubject.Text) Then
                        ' OrElse stops before StartsWith when Subject is Nothing, so a message
                        ' without a subject is hidden while a filter is set instead of throwing.
                        If message.Subject Is Nothing OrElse Not message.Subject.StartsWith(tbSubject.Text) Then
                            blnShow = False
                        End If
                    End If
                    If blnShow = True Then
                        TextBox1.Text &= "Subject = " + message.Subject & Environment.NewLine
                        TextBox1.Text &= "ReceivedTime = " + message.ReceivedTime & Environment.NewLine
                        TextBox1.Text &= "DateLastModified = " + message.LastModifiedTime & Environment.NewLine
                        ' From can be Nothing, so the sender line is written only when it is
                        ' present.
                        If Not message.From Is Nothing Then
                            TextBox1.Text &= "From = " + message.From.Name & Environment.NewLine
                        End If
                        TextBox1.Text &= "----------------------------------------------------------------" + Environment.NewLine
                    End If

                End If
            Next i

            Console.Read()

        Catch ex As Independentsoft.Exchange.ServiceRequestException

            ' Two boxes are shown: first the client-side message, then the XML message text that
            ' the exception carries from the server response.
            MessageBox.Show("Error: " + ex.Message)

            MessageBox.Show("Error: " + ex.XmlMessage)

        Catch ex As System.Net.WebException

            ' A WebException covers transport and HTTP failures such as a bad server URL or
            ' rejected credentials, which surface before any item is listed.
            MessageBox.Show("Error: " + ex.Message)


        End Try



    End Sub

    ''' <summary>
    ''' Compacts one chosen .cii or .mdb file into a comp_ copy in the same folder, then moves the
    ''' original to backup_, moves the copy onto the original name and deletes the backup. The
    ''' password used depends on the file name, and the engine depends on cbUseMSAccess.
    ''' </summary>
    Private Sub bnCompactSingle_Click(sender As Object, e As EventArgs) Handles bnCompactSingle.Click
        Dim myOpen As New OpenFileDialog
        TextBox1.Text &= "Start..."
        With myOpen

            .InitialDirectory = "C:\"
            ' With "C:\" the check never adds anything; it only matters if the start directory is
            ' changed to a path without a trailing backslash.
            If Not (.InitialDirectory.EndsWith("\")) Then
                .InitialDirectory &= "\"
            End If

            .Filter = "CI-Index files (*.cii)|*.cii|MDB files (*.mdb)|*.mdb"
            ' FilterIndex is 1-based, so the dialog opens on the .cii entry.
            .FilterIndex = 1
            .RestoreDirectory = True
            .Multiselect = False
            If .ShowDialog() = DialogResult.OK Then
                Dim OrgFileName = .FileName
                ' The folder part is the full path minus the bare file name. For C:\data\x.cii,
                ' SafeFileName is x.cii, the cut leaves C:\data\ and the result is
                ' C:\data\comp_x.cii.
                Dim CompFileName = .FileName.Substring(0, .FileName.Length - .SafeFileName.Length) & "comp_" & .SafeFileName
                ' An existing comp_ file, for example one left by an earlier failed run, blocks
                ' the run until it is removed, so it is never overwritten.
                If IO.File.Exists(CompFileName) Then
                    TextBox1.Text &= "File " & CompFileName & " already exist. Exit now!"
                    Exit Sub
                End If
                Try
                    ' Only names ending in ci-archive.mdb, in any letter case because of ToLower,
                    ' use the second password; every other file, including all .cii files, uses
                    ' the first. The test is on the full path, which has the same ending as the
                    ' bare name.
                    If Not .FileName.ToLower.EndsWith("ci-archive.mdb") Then
                        ' The checkbox decides between clsAccess.CompressByAccess and the JRO
                        ' JetEngine path below.
                        If cbUseMSAccess.Checked Then
                            Try
                                ' The inner Catch shows the error and ends the run before the
                                ' rename steps below.
                                clsAccess.CompressByAccess(OrgFileName, CompFileName, "<ARCHIVE_DB_PASSWORD>")
                                TextBox1.Text &= Environment.NewLine & OrgFileName & " Finished Compacting Database!"
                            Catch ex As Exception
                                MessageBox.Show(ex.ToString)
                                Exit Sub
                            End Try
                        Else
                            ' JRO errors are not caught locally: they reach the outer Catch, which
                            ' also skips the rename steps, so the original file stays untouched.
                            Dim jetEngine As New JRO.JetEngine
                            ' The source string opens the file with its password; the destination
                            ' string makes the compacted copy encrypted with the same password and
                            ' sets the engine type of the new file.
                            jetEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<ARCHIVE_DB_PASSWORD>;Data Source=" & OrgFileName,
                                        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CompFileName & ";Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<ARCHIVE_DB_PASSWORD>;Jet OLEDB:Engine Type=5")
                            TextBox1.Text &= Environment.NewLine & "Finished Compacting Database!"

                        End If

                    Else
                        ' Same two engine choices as above; only the password differs.
                        If cbUseMSAccess.Checked Then
                            Try
                                clsAccess.CompressByAccess(OrgFileName, CompFileName, "<AM_DB_PASSWORD>")
                                TextBox1.Text &= Environment.NewLine & OrgFileName & " Finished Compacting Database!"
                            Catch ex As Exception
                                MessageBox.Show(ex.ToString)
                                Exit Sub
                            End Try
                        Else
                            Dim jetEngine As New JRO.JetEngine
                            jetEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<AM_DB_PASSWORD>;Data Source=" & OrgFileName,
                                        "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CompFileName & ";Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<AM_DB_PASSWORD>;Jet OLEDB:Engine Type=5")
                            TextBox1.Text &= Environment.NewLine & "Finished Compacting Database!"
                        End If

                    End If
                    ' The backup path uses the same folder formula as the comp_ name, with a
                    ' backup_ prefix.
                    Dim backUpName As String = .FileName.Substring(0, .FileName.Length - .SafeFileName.Length) & "backup_" & .SafeFileName
                    ' The original must move out first, because File.Move will not replace an
                    ' existing destination. A leftover backup_ file makes this move throw, and
                    ' then the comp_ copy stays beside an untouched original.
                    IO.File.Move(OrgFileName, backUpName)
                    TextBox1.Text &= Environment.NewLine & "Backup File Created!"
                    ' If this move fails, the original now sits under the backup_ name and nothing
                    ' sits under the original name until it is renamed back by hand.
                    IO.File.Move(CompFileName, OrgFileName)
                    TextBox1.Text &= Environment.NewLine & "Compressed File Renamed"
                    ' The backup is removed only after both moves have succeeded, so at every
                    ' earlier step one full copy of the data still exists.
                    If IO.File.Exists(backUpName) Then
                        IO.File.Delete(backUpName)
                        TextBox1.Text &= Environment.NewLine & "Backup File Deleted  - end here!"
                    End If


                Catch ex As Exception
                    ' Any failure from JRO or the file moves ends here; the files stay in whatever
                    ' step the run had reached, as described at the moves above.
                    MessageBox.Show(ex.ToString)
                End Try

            End If
        End With

    End Sub

    ''' <summary>
    ''' Lists the Inbox of the mailbox address typed in TextBox2. Subject filtering happens twice:
    ''' once on the server as a case-insensitive prefix match, then again on the client as a
    ''' case-sensitive prefix match. The per-item "id" output is the value that Button8 expects in
    ''' tbId.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Dim credential As New NetworkCredential(tbuser.Text, tbPass.Text)
        Dim service As New Independentsoft.Exchange.Service(tbServer.Text, credential)
        TextBox1.Clear()
        myCancel = False
        Try
            ' Each Start stamp is followed by DoEvents, so the text box repaints and shows how far
            ' a slow request got.
            TextBox1.Text &= "Start1 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            Dim mailbox As New Mailbox(TextBox2.Text)
            TextBox1.Text &= "Start2 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            ' Pairing the folder with a Mailbox targets that mailbox's Inbox rather than the
            ' logged-on user's own.
            Dim f As New StandardFolderId(StandardFolder.Inbox, mailbox)
            TextBox1.Text &= "Start3 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            ' The restriction is built every time but passed to FindItem only when TextBox3 is not
            ' empty.
            Dim Filter As New Independentsoft.Exchange.Contains(ItemPropertyPath.Subject, TextBox3.Text, ContainmentMode.Prefixed, ContainmentComparison.IgnoreCase)
            Dim response As FindItemResponse
            If Not String.IsNullOrEmpty(TextBox3.Text) Then
                response = service.FindItem(f, MessagePropertyPath.AllPropertyPaths, Filter)
            Else
                response = service.FindItem(f, MessagePropertyPath.AllPropertyPaths)
            End If

            ' One Start4 stamp is written per item, whether or not that item is shown.
            For i = 0 To response.Items.Count - 1
                TextBox1.Text &= "Start4 ... " & Now.ToString & Environment.NewLine
                Application.DoEvents()
                ' A Cancel click during this run, handled by DoEvents, stops the list here.
                If myCancel Then
                    TextBox1.Text &= "USER-CANCEL"
                    Exit Sub
                End If
                Application.DoEvents()
                If TypeOf response.Items(i) Is Independentsoft.Exchange.Message Then

                    Dim message As Independentsoft.Exchange.Message = response.Items(i)
                    Dim blnShow = True
                    If Not String.IsNullOrEmpty(TextBox3.Text) Then
                        ' The server matched without regard to case, but this check does not, so
                        ' items can be dropped here. With TextBox3 "inv", the server returns
                        ' "Invoice 7", and StartsWith("inv") then hides it.
                        If Not message.Subject.StartsWith(TextBox3.Text) Then
                            blnShow = False
                        End If
                    End If
                    If blnShow = True Then
                        TextBox1.Text &= "Subject = " + message.Subject & Environment.NewLine
                        TextBox1.Text &= "ReceivedTime = " + message.ReceivedTime & Environment.NewLine
                        TextBox1.Text &= "DateLastModified = " + message.LastModifiedTime & Environment.NewLine
                        ' The printed Id can be copied into tbId to hard-delete that item with
                        ' Button8.
                        TextBox1.Text &= "id = " + message.ItemId.Id & Environment.NewLine
                        If Not message.From Is Nothing Then
                            TextBox1.Text &= "From = " + message.From.Name & Environment.NewLine
                        End If

                        TextBox1.Text &= "----------------------------------------------------------------" + Environment.NewLine
                    End If

                End If
            Next i

            Console.Read()

        Catch ex As Independentsoft.Exchange.ServiceRequestException
            ' The error lines are appended without line breaks. The cancel note is added only when
            ' a cancel was requested before the failure.
            TextBox1.Text &= "ServiceRequestException"
            TextBox1.Text &= "Error Message: " & ex.Message
            TextBox1.Text &= "Error XmlMessage: " & ex.XmlMessage
            If myCancel = True Then
                TextBox1.Text &= "USER-CANCEL"
                Exit Sub
            End If
        Catch ex As System.Net.WebException
            TextBox1.Text &= "WebException"
            TextBox1.Text &= "Error: " & ex.Message
            If myCancel = True Then
                TextBox1.Text &= "USER-CANCEL"
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Sets the shared cancel flag. It has an effect only while a list loop is running and pumping
    ''' messages through DoEvents.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        myCancel = True
    End Sub

    ''' <summary>
    ''' Searches the logged-on user's Inbox on the server for subjects that start with a fixed word,
    ''' ignoring case, lists each match and saves its full MIME content as an .eml file under C:\.
    ''' </summary>
    Private Sub bnDownload_Click(sender As Object, e As EventArgs) Handles bnDownload.Click
        Dim credential As New NetworkCredential(tbuser.Text, tbPass.Text)

        'In the Service constructor, pass Exchange web service uri and credential.
        Dim service As New Independentsoft.Exchange.Service(tbServer.Text, credential)
        TextBox1.Clear()
        Try


            ' The search word is fixed in the code; the subject text boxes on the form are not
            ' used here.
            Dim Filter As New Independentsoft.Exchange.Contains(ItemPropertyPath.Subject, "mustermann", ContainmentMode.Prefixed, ContainmentComparison.IgnoreCase)
            Dim response As FindItemResponse = service.FindItem(StandardFolder.Inbox, MessagePropertyPath.AllPropertyPaths, Filter)

            For i = 0 To response.Items.Count - 1
                If TypeOf response.Items(i) Is Independentsoft.Exchange.Message Then

                    Dim message As Independentsoft.Exchange.Message = response.Items(i)

                    TextBox1.Text &= "Subject = " + message.Subject & Environment.NewLine
                    TextBox1.Text &= "ReceivedTime = " + message.ReceivedTime & Environment.NewLine
                    TextBox1.Text &= "DateLastModified = " + message.LastModifiedTime & Environment.NewLine
                    If Not message.From Is Nothing Then
                        TextBox1.Text &= "From = " + message.From.Name & Environment.NewLine
                    End If
                    TextBox1.Text &= "----------------------------------------------------------------" + Environment.NewLine
                    ' Each match costs a second request: the message is loaded again by its id,
                    ' and its MimeContent supplies the raw message text written below.
                    Dim mail As Independentsoft.Exchange.Message = service.GetMessage(message.ItemId.Id)

                    Dim Mime As String = mail.MimeContent.Text

                    ' The MIME text is saved as UTF-8 bytes.
                    Dim contentBytes As [Byte]() = Encoding.UTF8.GetBytes(Mime)

                    ' The file name uses the loop index over all returned items. With i = 3 the
                    ' file is c:\message3.eml, and skipped non-message items leave gaps in the
                    ' numbering.
                    Dim path As String = ("c:\message" + (i & ".eml"))
                    ' FileMode.Create overwrites an existing file of the same name, so a second
                    ' run replaces the files from the first.
                    Dim fs As New System.IO.FileStream(path, System.IO.FileMode.Create)
                    Using fs
                        fs.Write(contentBytes, 0, contentBytes.Length)
                    End Using
                End If
            Next i


        Catch ex As Independentsoft.Exchange.ServiceRequestException

            TextBox1.Text &= "Error: " + ex.Message & Environment.NewLine
            TextBox1.Text &= "Error: " + ex.XmlMessage & Environment.NewLine

            Console.Read()

        Catch ex As System.Net.WebException

            TextBox1.Text &= "Error: " + ex.Message & Environment.NewLine
            Console.Read()

        Catch ex As UnauthorizedAccessException
            TextBox1.Text &= "Error: " + ex.Message & Environment.NewLine
        End Try
    End Sub

    ''' <summary>
    ''' Compacts several chosen files one by one with the same comp_/backup_ swap as the single-file
    ''' handler. A failure on one file is logged and the loop goes on with the next. The names of
    ''' failed files are written to compresserrors.txt in the temp folder, and a final message box
    ''' appears after every run.
    ''' </summary>
    Private Sub bnCompactMulti_Click(sender As Object, e As EventArgs) Handles bnCompactMulti.Click
        Dim colErrors As New Generic.List(Of String)
        Dim myOpen As New OpenFileDialog
        With myOpen
            .InitialDirectory = "C:\"
            If Not (.InitialDirectory.EndsWith("\")) Then
                .InitialDirectory &= "\"
            End If
            .Filter = "CI-Index files (*.cii)|*.cii|MDB files (*.mdb)|*.mdb"
            .FilterIndex = 1
            .RestoreDirectory = True
            .Multiselect = True
            If .ShowDialog() = DialogResult.OK Then
                For i = 0 To .FileNames.Length - 1
                    Dim OrgFileName = .FileNames(i)
                    ' FileNames and SafeFileNames are parallel arrays, so index i gives the full
                    ' path and the bare name of the same file; the comp_ path is built the same
                    ' way as in the single-file handler.
                    Dim CompFileName = .FileNames(i).Substring(0, .FileNames(i).Length - .SafeFileNames(i).Length) & "comp_" & .SafeFileNames(i)
                    TextBox1.Text &= Environment.NewLine & .FileNames(i) & " --- Start"
                    ' An existing comp_ file skips only this file. It is reported in the text box
                    ' but not added to colErrors.
                    If IO.File.Exists(CompFileName) Then
                        TextBox1.Text &= Environment.NewLine & .FileNames(i) & " --- File " & CompFileName & " already exist. Exit now!"
                    Else
                        Try
                            ' This test uses the bare name; it picks the same password as the
                            ' full-path test in the single-file handler.
                            If Not .SafeFileNames(i).ToLower.EndsWith("ci-archive.mdb") Then
                                If cbUseMSAccess.Checked Then
                                    Try
                                        clsAccess.CompressByAccess(OrgFileName, CompFileName, "<ARCHIVE_DB_PASSWORD>")
                                        TextBox1.Text &= Environment.NewLine & .FileNames(i) & "Finished Compacting Database!"
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                        ' Rethrowing, instead of Exit Sub as in the single-file
                                        ' handler, sends the error to the per-file Catch below, so
                                        ' the file is logged and the loop continues.
                                        Throw
                                    End Try
                                Else
                                    Dim jetEngine As New JRO.JetEngine
                                    jetEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<ARCHIVE_DB_PASSWORD>;Data Source=" & OrgFileName,
                                                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CompFileName & ";Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<ARCHIVE_DB_PASSWORD>;Jet OLEDB:Engine Type=5")
                                    TextBox1.Text &= Environment.NewLine & .FileNames(i) & "Finished Compacting Database!"
                                End If
                            Else
                                If cbUseMSAccess.Checked Then
                                    Try
                                        clsAccess.CompressByAccess(OrgFileName, CompFileName, "<AM_DB_PASSWORD>")
                                        TextBox1.Text &= Environment.NewLine & .FileNames(i) & "Finished Compacting Database!"
                                    Catch ex As Exception
                                        MessageBox.Show(ex.ToString)
                                        Throw
                                    End Try

                                Else
                                    Dim jetEngine As New JRO.JetEngine
                                    jetEngine.CompactDatabase("Provider=Microsoft.Jet.OLEDB.4.0;Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<AM_DB_PASSWORD>;Data Source=" & OrgFileName,
                                                "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & CompFileName & ";Jet OLEDB:Encrypt Database=True;Jet OLEDB:Database Password=<AM_DB_PASSWORD>;Jet OLEDB:Engine Type=5")
                                    TextBox1.Text &= Environment.NewLine & .FileNames(i) & "Finished Compacting Database! MD"
                                End If

                            End If
                            Dim backUpName As String = .FileNames(i).Substring(0, .FileNames(i).Length - .SafeFileNames(i).Length) & "backup_" & .SafeFileNames(i)
                            IO.File.Move(OrgFileName, backUpName)
                            TextBox1.Text &= Environment.NewLine & .FileNames(i) & " Backup File Created!"
                            IO.File.Move(CompFileName, OrgFileName)
                            TextBox1.Text &= Environment.NewLine & .FileNames(i) & " Compressed File Renamed - end here!"
                            ' File.Delete does not throw when the file is already gone, so no
                            ' existence check is needed here.
                            IO.File.Delete(backUpName)

                            ' Lets the text box repaint between files during a long batch.
                            Application.DoEvents()
                        Catch ex As Exception
                            TextBox1.Text &= Environment.NewLine & "ERROR: " & ex.Message & " - " & .FileNames(i)
                            ' Only the file name goes into the error list; the exception message
                            ' appears only in TextBox1.
                            colErrors.Add("ERROR: " & .FileNames(i))
                        End Try
                    End If
                Next
                ' The file is written only when this run had failures, so an older
                ' compresserrors.txt from an earlier run remains after a run without errors.
                If colErrors.Count > 0 Then
                    ' The StreamWriter constructor with a path replaces any earlier content of the
                    ' file.
                    Using writer As System.IO.StreamWriter = New System.IO.StreamWriter(System.IO.Path.Combine(System.IO.Path.GetTempPath, "compresserrors.txt"))
                        For Each item In colErrors
                            writer.WriteLine(item)
                        Next

                        writer.Flush()
                        writer.Close()
                    End Using

                End If

                MessageBox.Show("fertig")

            End If
        End With


    End Sub

    ''' <summary>
    ''' Queries the autodiscover endpoint of Server for the Outlook provider settings of mailbox and
    ''' prints the user, Exchange protocol and Outlook Web Access data it finds. It returns the
    ''' AvailabilityServiceUrl, or an empty string when no Exchange protocol block came back. When
    ''' one of the caught exceptions occurs, no Return runs, so the function yields Nothing.
    ''' </summary>
    Private Function GetAutoDiscoverOutlookInfo(credential As NetworkCredential, Server As String, mailbox As String) As String

        TextBox1.Text &= "---Autodiscover Outlook START ---"
        ' Only the host name is supplied; the https scheme and the standard autodiscover path are
        ' fixed in the format string.
        Dim autoDiscoverUrl As String = String.Format("https://{0}/autodiscover/autodiscover.xml", Server)
        Dim myRetValue = String.Empty
        Dim service As New Independentsoft.Exchange.Autodiscover.AutodiscoverService(autoDiscoverUrl, credential)

        Try

            Dim response As Independentsoft.Exchange.Autodiscover.OutlookProvider = service.AutodiscoverOutlookProvider(mailbox)

            ' User and Account are each optional in the response, so each section is printed only
            ' when present.
            If response.User IsNot Nothing Then
                Dim user As Independentsoft.Exchange.Autodiscover.User = response.User
                TextBox1.Text &= "DisplayName = " & user.DisplayName
                TextBox1.Text &= "DeploymentId = " & user.DeploymentId
                TextBox1.Text &= "LegacyDN = " & user.LegacyDN


            End If

            If response.Account IsNot Nothing Then
                Dim account As Independentsoft.Exchange.Autodiscover.Account = response.Account
                Dim exchangeProtocol As Independentsoft.Exchange.Autodiscover.ExchangeProtocol = account.ExchangeProtocol
                Dim webProtocol As Independentsoft.Exchange.Autodiscover.WebProtocol = account.WebProtocol

                ' Only this block sets the return value; without it the result stays the empty
                ' string set at the start.
                If (
                    exchangeProtocol IsNot Nothing) Then
                    TextBox1.Text &= "Server = " & exchangeProtocol.Server
                    TextBox1.Text &= "ServerDN = " & exchangeProtocol.ServerDN
                    TextBox1.Text &= "ServerVersion = " & exchangeProtocol.ServerVersion
                    TextBox1.Text &= "ActiveDirectory = " & exchangeProtocol.ActiveDirectory
                    TextBox1.Text &= "AuthenticationPackage = " & exchangeProtocol.AuthenticationPackage
                    TextBox1.Text &= "MailboxDatabaseLegacyDN = " & exchangeProtocol.MailboxDatabaseLegacyDN

                    myRetValue = exchangeProtocol.AvailabilityServiceUrl
                    TextBox1.Text &= "AvailabilityServiceUrl = " & exchangeProtocol.AvailabilityServiceUrl
                    TextBox1.Text &= "ExchangeWebServiceUrl = " & exchangeProtocol.ExchangeWebServiceUrl
                    TextBox1.Text &= "OfflineAddressBookUrl = " & exchangeProtocol.OfflineAddressBookUrl
                    TextBox1.Text &= "OutOfOfficeUrl = " & exchangeProtocol.OutOfOfficeUrl
                    TextBox1.Text &= "UnifiedMessagingServiceUrl = " & exchangeProtocol.UnifiedMessagingServiceUrl

                End If

                If (
                    webProtocol IsNot Nothing) Then
                    If (
                        webProtocol.InternalAccess IsNot Nothing) Then
                        ' Internal OWA URLs are printed with each of their authentication methods.
                        Dim internalUrls As IList(Of Independentsoft.Exchange.Autodiscover.OutlookWebAccessUrl) = webProtocol.InternalAccess.OutlookWebAccessUrls
                        For i = 0 To internalUrls.Count - 1
                            TextBox1.Text &= "OWA Url = " & internalUrls(i).Url
                            For j = 0 To internalUrls(i).AuthenticationMethods.Count - 1
                                TextBox1.Text &= "OWA Authentication = " & internalUrls(i).AuthenticationMethods(j).ToString
                            Next

                        Next


                    End If
                    If (
                        webProtocol.ExternalAccess IsNot Nothing) Then
                        Dim externalUrls As IList(Of Independentsoft.Exchange.Autodiscover.OutlookWebAccessUrl) = webProtocol.ExternalAccess.OutlookWebAccessUrls
                        For i = 0 To externalUrls.Count - 1
                            ' External URLs are written to the console, while their authentication
                            ' methods go to TextBox1.
                            Console.WriteLine("OWA Url = " & externalUrls(i).Url)
                            For j = 0 To externalUrls(i).AuthenticationMethods.Count - 1
                                TextBox1.Text &= "OWA Authentication = " & externalUrls(i).AuthenticationMethods(j).ToString
                            Next
                        Next

                    End If
                End If

            End If

            Console.Read()
            TextBox1.Text &= "---Autodiscover Outlook END --- Return value: " & myRetValue

            Return myRetValue

        Catch ex As Autodiscover.AutodiscoverException

            TextBox1.Text &= "Error: " + ex.Message

        Catch ex As System.Net.WebException

            TextBox1.Text &= "Error: " + ex.Message

        End Try

    End Function
    ''' <summary>
    ''' Asks the autodiscover service for eight named user settings of one mailbox and prints each
    ''' one that comes back. Only the first user response is read, and the output goes to TextBox1
    ''' only.
    ''' </summary>
    Private Function GetAutoDiscoverUserInfo(credential As NetworkCredential, Server As String, mailbox As String) As String

        TextBox1.Text &= "---Autodiscover User START ---"
        Dim autoDiscoverUrl As String = String.Format("https://{0}/autodiscover/autodiscover.xml", Server)

        Dim service As New Independentsoft.Exchange.Autodiscover.AutodiscoverService(autoDiscoverUrl, credential)

        Try


            ' Only settings named in this list are requested; the lookups below use the same
            ' names, so adding an output line also needs an entry here.
            Dim settings As New List(Of Independentsoft.Exchange.Autodiscover.UserSettingName)()
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.CasVersion)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.EwsSupportedSchemas)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.ExternalEwsUrl)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.ExternalMailboxServer)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.PublicFolderServer)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.UserDeploymentId)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.UserDisplayName)
            settings.Add(Independentsoft.Exchange.Autodiscover.UserSettingName.UserDN)

            Dim response As Independentsoft.Exchange.Autodiscover.GetUserSettingsResponse = service.GetUserSettings(mailbox, settings)

            ' An empty response prints nothing between the start and end markers.
            If (response.UserResponses.Count > 0) Then

                Dim user_response As Independentsoft.Exchange.Autodiscover.UserResponse = response.UserResponses(0)
                ' Each setting is looked up by name and checked for Nothing before printing, so a
                ' setting the server leaves out is simply skipped.
                Dim casVersion As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.CasVersion)
                If (casVersion IsNot Nothing) Then
                    TextBox1.Text &= "CasVersion=" & casVersion.Value

                End If

                Dim ewsSupportedSchemas As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.EwsSupportedSchemas)
                If (ewsSupportedSchemas IsNot Nothing) Then
                    TextBox1.Text &= "EwsSupportedSchemas=" & ewsSupportedSchemas.Value

                End If

                Dim externalEwsUrl As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.ExternalEwsUrl)
                If (externalEwsUrl IsNot Nothing) Then
                    TextBox1.Text &= "ExternalEwsUrl=" & externalEwsUrl.Value

                End If

                Dim externalMailboxServer As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.ExternalMailboxServer)
                If (externalMailboxServer IsNot Nothing) Then
                    TextBox1.Text &= "ExternalMailboxServer=" & externalMailboxServer.Value

                End If

                Dim publicFolderServer As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.PublicFolderServer)
                If (publicFolderServer IsNot Nothing) Then
                    TextBox1.Text &= "PublicFolderServer=" & publicFolderServer.Value

                End If

                Dim userDeploymentId As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.UserDeploymentId)
                If (userDeploymentId IsNot Nothing) Then
                    TextBox1.Text &= "UserDeploymentId=" & userDeploymentId.Value

                End If

                Dim userDisplayName As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.UserDisplayName)
                If (userDisplayName IsNot Nothing) Then
                    TextBox1.Text &= "UserDisplayName=" & userDisplayName.Value

                End If

                Dim userDN As Independentsoft.Exchange.Autodiscover.UserSetting = user_response.UserSettings(Independentsoft.Exchange.Autodiscover.UserSettingName.UserDN)
                If (userDN IsNot Nothing) Then
                    TextBox1.Text &= "UserDN=" & userDN.Value

                End If

            End If

            Console.Read()
            TextBox1.Text &= "---Autodiscover User END ---"
        Catch ex As Independentsoft.Exchange.ServiceRequestException
            TextBox1.Text &= "Error: " & ex.Message
            TextBox1.Text &= "Error: " & ex.XmlMessage

        Catch ex As System.Net.WebException
            TextBox1.Text &= "Error: " & ex.Message

        End Try
    End Function

    ''' <summary>
    ''' Opens the WebDAV form modally; this form waits until it is closed.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim myform = New WebDavForm
        myform.ShowDialog()
    End Sub

    ''' <summary>
    ''' Pages through every item in StandardFolder.AllItems whose last-modified time lies between
    ''' two form-entered bounds, both inclusive, and that does not carry a named public-strings
    ''' property. Each item id is printed once, even if it comes back on more than one page. Nothing
    ''' is changed on the server; the handler only lists.
    ''' </summary>
    Private Sub bnPurges_Click(sender As Object, e As EventArgs) Handles bnPurges.Click
        Dim credential As New NetworkCredential(tbuser.Text, tbPass.Text)

        'In the Service constructor, pass Exchange web service uri and credential.
        Dim service As New Independentsoft.Exchange.Service(tbServer.Text, credential)

        TextBox1.Text = Now.ToString & Environment.NewLine
        ' Set up request
        service.RequestServerVersion = CInt(TextBox14.Text)

        Dim andFilters As New Generic.List(Of Independentsoft.Exchange.Restriction)

        Dim myDatePropPath As Independentsoft.Exchange.PropertyPath = ItemPropertyPath.LastModifiedTime
        Dim packageProps As New Generic.List(Of Independentsoft.Exchange.PropertyPath)
        ' Only this short list of properties is requested per item, which keeps each 500-item page
        ' smaller than asking for all properties.
        packageProps.Add(MessagePropertyPath.InternetMessageId)
        packageProps.Add(ItemPropertyPath.ParentId)
        packageProps.Add(MessagePropertyPath.IsRead)
        packageProps.Add(ItemPropertyPath.ItemClass)
        packageProps.Add(ItemPropertyPath.Subject)
        packageProps.Add(MessagePropertyPath.Sender)
        packageProps.Add(MessagePropertyPath.From)
        packageProps.Add(ItemPropertyPath.LastModifiedTime)
        packageProps.Add(ItemPropertyPath.CreatedTime)
        packageProps.Add(MessagePropertyPath.ReceivedTime)
        packageProps.Add(MessagePropertyPath.SentTime)

        Try
            myDatePropPath = ItemPropertyPath.LastModifiedTime

            ' Set up sort order.
            Dim sortOrder As Independentsoft.Exchange.PropertyOrder = Nothing
            ' Results come back oldest-modified first.
            sortOrder = New PropertyOrder(ItemPropertyPath.LastModifiedTime, SortDirection.Ascending)

            Dim dFrom As Date
            ' Year, month and day come from TextBox4 to TextBox6 and hour and minute from TextBox7
            ' and TextBox8. Seconds are fixed at 0. Date and time are joined by a space as text
            ' and converted back to a Date, so non-numeric or invalid entries throw into the outer
            ' Catch.
            dFrom = (DateSerial(TextBox4.Text, TextBox5.Text, TextBox6.Text) & Chr(32) & TimeSerial(TextBox7.Text, TextBox8.Text, 0))
            andFilters.Add(New Independentsoft.Exchange.IsGreaterThanOrEqualTo(myDatePropPath, dFrom))
            Dim dTo As Date
            ' Because the seconds are 0, an item changed later within the upper bound's minute
            ' falls outside the range.
            dTo = (DateSerial(TextBox9.Text, TextBox10.Text, TextBox11.Text) & Chr(32) & TimeSerial(TextBox12.Text, TextBox13.Text, 0))
            andFilters.Add(New Independentsoft.Exchange.IsLessThanOrEqualTo(myDatePropPath, dTo))

            Dim mypropName As New Independentsoft.Exchange.PropertyName("ci-archive:ArchiveMessage", StandardPropertySet.PublicStrings, MapiPropertyType.String)
            ' Not Exists removes every item that has the property at all, whatever its value.
            andFilters.Add(New Independentsoft.Exchange.[Not](New Independentsoft.Exchange.Exists(mypropName)))

            ' The restrictions are echoed first, so the printed search can be checked before any
            ' results appear.
            For Each fil In andFilters
                TextBox1.Text &= $"Search restriction:{fil}" & Environment.NewLine
            Next
            Dim finalFilter As Independentsoft.Exchange.[And] = Nothing
            finalFilter = New Independentsoft.Exchange.[And](andFilters)

            ' Maps each item id to the number of times it was returned. The first sighting prints
            ' the item; repeats only raise the count.
            Dim _lookupHash As New Dictionary(Of String, Integer)

            Try

                ' Pages are read 500 items at a time, counted from the beginning of the result
                ' set, starting at offset 0.
                Dim pageSize As Integer = 500
                Dim offset As Integer = 0
                Dim c As Integer = 0

                Do
                    Dim ourView As New Independentsoft.Exchange.IndexedPageView(offset, Independentsoft.Exchange.IndexBasePoint.Beginning, pageSize)
                    ' Searches StandardFolder.AllItems and requests only the properties in
                    ' packageProps, not every property.
                    Dim findResults As FindItemResponse = service.FindItem(StandardFolder.AllItems,
                                        packageProps,
                                        finalFilter,
                                        sortOrder,
                                        ourView)

                    Dim lastItemIn As Boolean = False
                    ' The total in view is printed once per page; it is the full match count, not
                    ' the page size.
                    TextBox1.Text &= findResults.TotalItemsInView & Environment.NewLine
                    For Each itm In findResults.Items
                        c += 1
                        ' Items with an empty id are counted in c but neither printed nor tracked.
                        If Not String.IsNullOrEmpty(itm.ItemId.Id) Then
                            If Not _lookupHash.ContainsKey(itm.ItemId.Id) Then
                                _lookupHash.Add(itm.ItemId.Id, 1)
                                TextBox1.Text &= "DLM: " & itm.LastModifiedTime.ToString & " Subject: " & itm.Subject & Environment.NewLine
                            Else
                                _lookupHash(itm.ItemId.Id) += 1
                            End If

                        End If
                        lastItemIn = True
                    Next
                    ' The response supplies the offset of the next page. With 1200 matches the
                    ' offsets run 0, 500, 1000; after the third page the next offset is 1200,
                    ' which is not below 1200, so the loop ends.
                    If findResults.IndexedPagingOffset < findResults.TotalItemsInView Then
                        offset = findResults.IndexedPagingOffset
                    Else
                        Exit Do
                    End If

                Loop

            Catch ex As Exception
                ' Paging errors show the full exception, while errors in building the dates or
                ' filter reach the outer Catch and show only the message.
                MessageBox.Show(ex.ToString)
            End Try
        Catch ex As Exception
            MessageBox.Show("Error: " + ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Same as the Inbox list handler, but for the Outbox of the mailbox in TextBox2, with the same
    ''' two-stage subject filter and the same cancel check.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim credential As New NetworkCredential(tbuser.Text, tbPass.Text)
        Dim service As New Independentsoft.Exchange.Service(tbServer.Text, credential)
        TextBox1.Clear()
        myCancel = False
        Try
            TextBox1.Text &= "Start1 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            Dim mailbox As New Mailbox(TextBox2.Text)
            TextBox1.Text &= "Start2 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            ' The only difference from the Inbox handler is the Outbox folder.
            Dim f As New StandardFolderId(StandardFolder.Outbox, mailbox)
            TextBox1.Text &= "Start3 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            Dim Filter As New Independentsoft.Exchange.Contains(ItemPropertyPath.Subject, TextBox3.Text, ContainmentMode.Prefixed, ContainmentComparison.IgnoreCase)
            Dim response As FindItemResponse
            If Not String.IsNullOrEmpty(TextBox3.Text) Then
                response = service.FindItem(f, MessagePropertyPath.AllPropertyPaths, Filter)
            Else
                response = service.FindItem(f, MessagePropertyPath.AllPropertyPaths)
            End If

            For i = 0 To response.Items.Count - 1
                TextBox1.Text &= "Start4 ... " & Now.ToString & Environment.NewLine
                Application.DoEvents()
                ' A Cancel click handled by the DoEvents call above stops the listing before the
                ' next item.
                If myCancel Then
                    TextBox1.Text &= "USER-CANCEL"
                    Exit Sub
                End If
                Application.DoEvents()
                If TypeOf response.Items(i) Is Independentsoft.Exchange.Message Then

                    Dim message As Independentsoft.Exchange.Message = response.Items(i)
                    Dim blnShow = True
                    If Not String.IsNullOrEmpty(TextBox3.Text) Then
                        If Not message.Subject.StartsWith(TextBox3.Text) Then
                            blnShow = False
                        End If
                    End If
                    If blnShow = True Then
                        TextBox1.Text &= "Subject = " + message.Subject & Environment.NewLine
                        TextBox1.Text &= "ReceivedTime = " + message.ReceivedTime & Environment.NewLine
                        TextBox1.Text &= "DateLastModified = " + message.LastModifiedTime & Environment.NewLine
                        TextBox1.Text &= "id = " + message.ItemId.Id & Environment.NewLine
                        If Not message.From Is Nothing Then
                            TextBox1.Text &= "From = " + message.From.Name & Environment.NewLine
                        End If

                        TextBox1.Text &= "----------------------------------------------------------------" + Environment.NewLine
                    End If

                End If
            Next i

            Console.Read()

        Catch ex As Independentsoft.Exchange.ServiceRequestException
            TextBox1.Text &= "ServiceRequestException"
            TextBox1.Text &= "Error Message: " & ex.Message
            TextBox1.Text &= "Error XmlMessage: " & ex.XmlMessage
            If myCancel = True Then
                TextBox1.Text &= "USER-CANCEL"
                Exit Sub
            End If
        Catch ex As System.Net.WebException
            TextBox1.Text &= "WebException"
            TextBox1.Text &= "Error: " & ex.Message
            If myCancel = True Then
                TextBox1.Text &= "USER-CANCEL"
                Exit Sub
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Adds the application's product version to the window caption once, when the form loads.
    ''' </summary>
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.Text &= " --- Version: " & Application.ProductVersion.ToString
    End Sub

    ''' <summary>
    ''' Permanently deletes the single item whose id is typed in tbId, for example an id printed by
    ''' one of the list handlers. HardDelete removes the item instead of moving it to Deleted Items.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Dim credential As New NetworkCredential(tbuser.Text, tbPass.Text)
        Dim service As New Independentsoft.Exchange.Service(tbServer.Text, credential)
        TextBox1.Clear()
        myCancel = False
        Try
            TextBox1.Text &= "Start1 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            Dim mailbox As New Mailbox(TextBox2.Text)
            TextBox1.Text &= "Start2 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            Dim f As New StandardFolderId(StandardFolder.Outbox, mailbox)
            TextBox1.Text &= "Start3 ... " & Now.ToString & Environment.NewLine
            Application.DoEvents()
            ' The delete is addressed only by item id, so it acts on that item in whatever folder
            ' holds it.
            service.DeleteItem(New ItemId(tbId.Text), DeleteType.HardDelete)
            TextBox1.Text &= "Deleted ... " & Now.ToString & Environment.NewLine
        Catch ex As Independentsoft.Exchange.ServiceRequestException
            TextBox1.Text &= "ServiceRequestException"
            TextBox1.Text &= "Error Message: " & ex.Message
            TextBox1.Text &= "Error XmlMessage: " & ex.XmlMessage
            If myCancel = True Then
                TextBox1.Text &= "USER-CANCEL"
                Exit Sub
            End If
        Catch ex As System.Net.WebException
            TextBox1.Text &= "WebException"
            TextBox1.Text &= "Error: " & ex.Message
            If myCancel = True Then
                TextBox1.Text &= "USER-CANCEL"
                Exit Sub
            End If
        End Try
    End Sub
End Class
