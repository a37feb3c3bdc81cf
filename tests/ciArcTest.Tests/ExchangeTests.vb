Imports System.IO
Imports System.Net

''' <summary>The "Extended Functions" tab against the stand-in EWS server on a free loopback port.</summary>
Public Class ExchangeTests
    Implements IDisposable
    ''' <summary>
    ''' The folder is the mail store, laid out as mailbox/folder/name.eml; j.doe and secret match
    ''' the sign-in that Click types into the form.
    ''' </summary>
    Private ReadOnly root As String = Ui.NewFolder()
    Private ReadOnly server As New EwsServer(root, "j.doe", "secret")
    Private ReadOnly url As String

    Public Sub New()
        ' Port 0 makes the system pick a free loopback port; the listener is stopped right away so
        ' the server can bind that port itself.
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        server.Start(port)
        url = "http://127.0.0.1:" & port & "/ews/Exchange.asmx"
    End Sub

    ''' <summary>
    ''' xUnit disposes each test's instance, so every test stops its own server.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        server.Stop()
    End Sub

    ''' <summary>Writes mailbox/folder/name.eml and returns its text.</summary>
    Private Function Mail(mailbox As String, folder As String, name As String, subject As String, Optional modified As Date? = Nothing, Optional header As String = "") As String
        Dim file = Path.Combine(root, mailbox, folder, name & ".eml")
        Directory.CreateDirectory(Path.GetDirectoryName(file))
        ' header is placed before Content-Type and must bring its own vbCrLf, as the archived mail
        ' in the purge test does.
        Dim text = "From: ""Max Mustermann"" <max@company.com>" & vbCrLf & "Subject: " & subject & vbCrLf &
            "Date: Mon, 01 Aug 2016 11:00:00 +0200" & vbCrLf & header & "Content-Type: text/plain" & vbCrLf & vbCrLf & "Text of " & name & vbCrLf
        IO.File.WriteAllText(file, text)
        ' The write time is set only after writing, because writing resets it; the purge test
        ' selects mails by this date.
        If modified.HasValue Then IO.File.SetLastWriteTime(file, modified.Value)
        Return text
    End Function

    ''' <summary>Signs in on the form, lets setup fill the other fields, then clicks the buttons in turn.</summary>
    Private Function Click(setup As Action(Of ciArcTest.Form1), ParamArray buttons() As Func(Of ciArcTest.Form1, Button)) As Ui
        Return Ui.Run(Sub(form)
                          ' Sign-in and server are filled before setup, so a setup can override
                          ' them, as the wrong-password test does with tbPass.
                          form.tbuser.Text = "j.doe"
                          form.tbPass.Text = "secret"
                          form.tbServer.Text = url
                          form.TabControl1.SelectedTab = form.TabPage2
                          setup(form)
                          ' Each button is picked by a function called just before its click, so a
                          ' function can read the form between clicks, as the cancel test reads
                          ' TextBox1.
                          For Each button In buttons
                              button(form).PerformClick()
                          Next
                      End Sub)
    End Function

    Private Shared Function Count(text As String, part As String) As Integer
        ' Removing every occurrence and dividing the lost length by the part's length counts
        ' non-overlapping matches: two "Subject = " (10 chars) remove 20, giving 2; an empty part
        ' would divide by zero.
        Return (text.Length - text.Replace(part, "").Length) \ part.Length
    End Function

    <Fact>
    Sub StartListsTheOwnInboxBySubjectPrefix()
        Mail("j.doe", "inbox", "1", "Mustermann Angebot")
        Mail("j.doe", "inbox", "2", "mustermann klein")
        Mail("j.doe", "inbox", "3", "Status report")
        ' A mail without a Subject header must still be counted and must not break the list.
        IO.File.WriteAllText(Path.Combine(root, "j.doe", "inbox", "4.eml"), "From: max@company.com" & vbCrLf & vbCrLf & "No subject" & vbCrLf)
        Dim run = Click(Sub(form) form.tbSubject.Text = "Muster", Function(form) form.Button1)
        ' All four inbox items are counted, but only the one whose subject starts with "Muster" in
        ' the same case is listed; "mustermann klein" is not.
        Assert.StartsWith("Objekte: 4", run.Output)
        Assert.Equal(1, Count(run.Output, "Subject = "))
        Assert.Contains("Subject = Mustermann Angebot", run.Output)
        Assert.Contains("From = Max Mustermann", run.Output)
    End Sub

    <Fact>
    Sub ListInboxFiltersTheOtherMailboxOnTheServerAndInTheForm()
        Mail("user@company.com", "inbox", "1", "Invoice 4711")
        Mail("user@company.com", "inbox", "2", "invoice reminder")
        Mail("user@company.com", "inbox", "3", "Order 1")
        Mail("j.doe", "inbox", "1", "invoice of j.doe")
        Dim run = Click(Sub(form)
                            form.TextBox2.Text = "user@company.com"
                            form.TextBox3.Text = "invoice"
                        End Sub, Function(form) form.Button3)
        Assert.Equal(2, Count(run.Output, "Start4"))
        ' Only the other mailbox's "invoice reminder" is listed: neither "Invoice 4711", which
        ' differs in case, nor j.doe's own invoice mail.
        Assert.Equal(1, Count(run.Output, "Subject = "))
        Assert.Contains("Subject = invoice reminder", run.Output)
        Assert.Contains("id = user@company.com/inbox/2.eml", run.Output)
    End Sub

    <Fact>
    Sub OutboxListsTheOtherMailboxsOutbox()
        Mail("user@company.com", "outbox", "1", "Sent question")
        Mail("user@company.com", "inbox", "1", "Received answer")
        Dim run = Click(Sub(form) form.TextBox2.Text = "user@company.com", Function(form) form.Button6)
        ' The same mailbox's inbox mail must not show up in its outbox list.
        Assert.Equal(1, Count(run.Output, "Subject = "))
        Assert.Contains("Subject = Sent question", run.Output)
        Assert.Contains("id = user@company.com/outbox/1.eml", run.Output)
    End Sub

    <Fact>
    Sub CancelStopsTheRunningListAndNotTheNextOne()
        Mail("user@company.com", "inbox", "1", "Invoice 4711")
        Dim cancelled = ""
        Dim run = Click(Sub(form)
                            form.TextBox2.Text = "user@company.com"
                            ' BeginInvoke only queues the Button4 click, so it runs when the
                            ' message loop is next pumped, which the test expects to happen while
                            ' Button3's list is running.
                            form.BeginInvoke(Sub() form.Button4.PerformClick())
                        End Sub, Function(form) form.Button3,
                        Function(form)
                            ' TextBox1 is read before the second Button3 click, capturing the
                            ' cancelled run; the second run must then finish with no cancel left
                            ' over.
                            cancelled = form.TextBox1.Text
                            Return form.Button3
                        End Function)
        Assert.EndsWith("USER-CANCEL", cancelled)
        Assert.DoesNotContain("Subject = ", cancelled)
        Assert.Contains("Subject = Invoice 4711", run.Output)
        Assert.DoesNotContain("USER-CANCEL", run.Output)
    End Sub

    <Fact>
    Sub DownloadWritesTheMustermannMessagesAsEml()
        ' Mail returns each written text, so the downloads are compared by content; sorting both
        ' sides ignores file names and order.
        Dim wanted = {Mail("j.doe", "inbox", "1", "Mustermann Angebot"), Mail("j.doe", "inbox", "2", "MUSTERMANN groß")}
        Mail("j.doe", "inbox", "3", "Status report")
        Dim before = Environment.CurrentDirectory
        ' The download writes relative to the current folder, so it is moved to an empty one and
        ' restored in Finally even when an assert fails.
        Environment.CurrentDirectory = Ui.NewFolder()
        Try
            Dim run = Click(Sub(form)
                            End Sub, Function(form) form.bnDownload)
            Assert.Equal(2, Count(run.Output, "Subject = "))
            Dim written = Directory.GetFiles(".").Select(Function(f) IO.File.ReadAllText(f)).OrderBy(Function(t) t)
            Assert.Equal(wanted.OrderBy(Function(t) t), written)
            ' Copies are also expected at c:\message0.eml and c:\message1.eml, one per downloaded
            ' mail by its index.
            Assert.True(IO.File.Exists("c:\message0.eml") AndAlso IO.File.Exists("c:\message1.eml"))
            ' A folder in the way refuses the file with access denied, as a drive root without write rights does.
            IO.File.Delete("c:\message0.eml")
            Directory.CreateDirectory("c:\message0.eml")
            Dim refused = Click(Sub(form)
                                End Sub, Function(form) form.bnDownload)
            ' The refusal must appear in the form's own output rather than escape as an exception
            ' from the clicks.
            Assert.Contains("Error: Access to the path", refused.Output)
        Finally
            Environment.CurrentDirectory = before
        End Try
    End Sub

    <Fact>
    Sub PurgesListsEachUnarchivedItemModifiedInTheRangeOncePageByPage()
        ' 500 in-range inbox mails plus "Last in range" make 501 matches; one DLM line per match
        ' shows that no item is repeated or dropped across pages.
        For i = 1 To 500
            Mail("j.doe", "inbox", CStr(i), "Old " & i, #8/1/2016 12:00:00 PM#)
        Next
        Mail("j.doe", "outbox", "1", "Last in range", #8/2/2016 10:00:00 AM#)
        ' The two outbox mails one minute apart bracket the end of the searched range: the first
        ' is listed, the second is not.
        Mail("j.doe", "outbox", "2", "After range", #8/2/2016 10:01:00 AM#)
        ' This header must surface as the ci-archive:ArchiveMessage property that the Not Exists
        ' restriction leaves out.
        Mail("j.doe", "outbox", "3", "Archived", #8/1/2016 12:00:00 PM#, "X-ci-archive-ArchiveMessage: yes" & vbCrLf)
        ' Another mailbox's mail in the range must not raise the count above 501.
        Mail("user@company.com", "inbox", "1", "Other mailbox", #8/1/2016 12:00:00 PM#)
        Dim run = Click(Sub(form)
                        End Sub, Function(form) form.bnPurges)
        Assert.Empty(run.Shown)
        Assert.Contains("Search restriction:<t:IsGreaterThanOrEqualTo", run.Output)
        Assert.Contains("Search restriction:<t:Not xmlns:t=""http://schemas.microsoft.com/exchange/services/2006/types""><t:Exists><t:ExtendedFieldURI DistinguishedPropertySetId=""PublicStrings"" PropertyName=""ci-archive:ArchiveMessage""", run.Output)
        Assert.Equal(2, Count(run.Output, Environment.NewLine & "501" & Environment.NewLine))
        Assert.Equal(501, Count(run.Output, "DLM: "))
        Assert.Contains("Subject: Last in range", run.Output)
        Assert.DoesNotContain("After range", run.Output)
        Assert.DoesNotContain("Archived", run.Output)
    End Sub

    <Fact>
    Sub DeleteItemRemovesTheItemFromTheNextList()
        Mail("user@company.com", "outbox", "1", "Sent question")
        Mail("user@company.com", "outbox", "2", "Sent answer")
        Dim run = Click(Sub(form)
                            form.TextBox2.Text = "user@company.com"
                            form.tbId.Text = "user@company.com/outbox/1.eml"
                        End Sub, Function(form) form.Button8, Function(form) form.Button6)
        Assert.Contains("Subject = Sent answer", run.Output)
        Assert.DoesNotContain("Sent question", run.Output)
        Assert.False(IO.File.Exists(Path.Combine(root, "user@company.com", "outbox", "1.eml")))
    End Sub

    <Fact>
    Sub ServerErrorsEndInTheFormsOwnOutput()
        Mail("j.doe", "inbox", "1", "Mustermann Angebot")
        Dim wrongPassword = Click(Sub(form) form.tbPass.Text = "wrong", Function(form) form.Button1, Function(form) form.Button3)
        Assert.Contains("WebExceptionError: The remote server returned an error: (401) Unauthorized.", wrongPassword.Output)
        ' Both clicks fail with 401, yet exactly one error message box carrying 401 is expected.
        Assert.Single(wrongPassword.Shown, Function(m) m.StartsWith("Error: ") AndAlso m.Contains("401"))
        ' An empty mailbox name must yield the server's ErrorNonExistentMailbox response in the
        ' output.
        Dim noMailbox = Click(Sub(form) form.TextBox2.Text = "", Function(form) form.Button6)
        Assert.Contains("ServiceRequestException", noMailbox.Output)
        Assert.Contains("<m:ResponseCode>ErrorNonExistentMailbox</m:ResponseCode>", noMailbox.Output)
        Dim unknownId = Click(Sub(form) form.tbId.Text = "j.doe/inbox/9.eml", Function(form) form.Button8)
        Assert.Contains("Error Message: The item 'j.doe/inbox/9.eml' was not found", unknownId.Output)
        Assert.Contains("<m:ResponseCode>ErrorItemNotFound</m:ResponseCode>", unknownId.Output)
        ' With the server stopped nothing listens on the port, so the list must end in a
        ' WebException shown in the output.
        server.Stop()
        Dim stopped = Click(Sub(form)
                            End Sub, Function(form) form.Button3)
        Assert.Contains("WebException", stopped.Output)
    End Sub
End Class
