Imports System.IO

''' <summary>The "Base Functions" tab: the window, compaction of one or several files, the WebDAV form.</summary>
Public Class CompactionTests
    ''' <summary>
    ''' xUnit builds a new instance for each test, so each test gets its own empty temp folder and
    ''' never sees files from another test.
    ''' </summary>
    Private ReadOnly folder As String = Ui.NewFolder()

    ''' <summary>
    ''' The content "data of " plus the name lets later asserts tell from the text alone which
    ''' original ended up at a path after compaction moved files around.
    ''' </summary>
    Private Function Database(name As String) As String
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, "data of " & name)
        Return file
    End Function

    <Fact>
    Sub StartShowsTitleTabsImagesAndIcon()
        ' These are filled inside the timer tick on the UI thread and only asserted after
        ' OnUiThread has joined that thread.
        Dim title = "", tabs = "", images = False
        Ui.OnUiThread(Sub()
                          ' MyApplication.Run blocks in the message loop, so the timer is started
                          ' before it and polls every 50 ms until a visible Form1 exists; closing
                          ' that form ends Run and lets OnUiThread return.
                          Dim timer As New Windows.Forms.Timer With {.Interval = 50}
                          AddHandler timer.Tick,
                              Sub()
                                  Dim form = Application.OpenForms.OfType(Of ciArcTest.Form1).FirstOrDefault(Function(f) f.Visible)
                                  If form Is Nothing Then Return
                                  timer.Stop()
                                  title = form.Text
                                  tabs = form.TabPage1.Text & "|" & form.TabPage2.Text
                                  images = form.bnCompactSingle.Image IsNot Nothing AndAlso form.bnCompactMulti.Image IsNot Nothing AndAlso form.Icon IsNot Nothing
                                  form.Close()
                              End Sub
                          timer.Start()
                          Call New ciArcTest.My.MyApplication().Run({})
                      End Sub)
        Assert.StartsWith("CI-Archive Helper Tool --- Version: ", title)
        Assert.Equal("Base Functions|Extended Functions", tabs)
        Assert.True(images)
    End Sub

    <Theory>
    <InlineData(False)>
    <InlineData(True)>
    Sub CompactSingleReplacesTheFileWithItsCompactedCopy(useAccess As Boolean)
        Dim file = Database("index.cii")
        Dim run = Ui.Run(Sub(form)
                                         form.cbUseMSAccess.Checked = useAccess
                                         form.bnCompactSingle.PerformClick()
                                     End Sub, file)
        ' No message box or other window may open on success, in either mode of cbUseMSAccess.
        Assert.Empty(run.Shown)
        Assert.Contains("Finished Compacting Database!", run.Output)
        Assert.Contains("Backup File Deleted  - end here!", run.Output)
        ' Compaction copies bytes here, so the file must still hold its original text after it was
        ' replaced by its compacted copy.
        Assert.Equal("data of index.cii", IO.File.ReadAllText(file))
        ' The folder must hold only the original afterwards, so any comp_ or backup_ file made on
        ' the way has to be gone.
        Assert.Equal({file}, Directory.GetFiles(folder))
    End Sub

    <Fact>
    Sub CompactSingleStopsAtALeftoverCompactedFile()
        Dim file = Database("index.cii")
        ' A comp_ file already present must make the click stop before compacting.
        Database("comp_index.cii")
        Dim run = Ui.Run(Sub(form) form.bnCompactSingle.PerformClick(), file)
        Assert.EndsWith("comp_index.cii already exist. Exit now!", run.Output)
        ' Both files remain: the stop leaves the original and the leftover untouched.
        Assert.Equal(2, Directory.GetFiles(folder).Length)
    End Sub

    <Fact>
    Sub CompactMultiCompactsEachFileAndListsTheFailures()
        Dim good = Database("a.cii"), archive = Database("ci-archive.mdb"), failing = Database("b.cii")
        ' A backup_b.cii already present makes b.cii the one failing file among the three.
        Database("backup_b.cii")
        Dim errors = Path.Combine(Path.GetTempPath(), "compresserrors.txt")
        ' The error list lives in the shared temp folder and is deleted first, so the lines
        ' asserted below come only from this run.
        IO.File.Delete(errors)
        ' The three names go to one file dialog as a single multi-selection, which Ui.Run splits
        ' on "|" and quotes each.
        Dim run = Ui.Run(Sub(form) form.bnCompactMulti.PerformClick(), good & "|" & archive & "|" & failing)
        Assert.Equal({"fertig"}, run.Shown)
        Assert.Contains(good & " Compressed File Renamed - end here!", run.Output)
        Assert.Contains(archive & "Finished Compacting Database! MD", run.Output)
        Assert.Contains("ERROR: ", run.Output)
        Assert.Equal({"ERROR: " & failing}, IO.File.ReadAllLines(errors))
        Assert.Equal("data of ci-archive.mdb", IO.File.ReadAllText(archive))
        ' After a.cii succeeded, no backup of it may remain.
        Assert.False(IO.File.Exists(Path.Combine(folder, "backup_a.cii")))
    End Sub

    <Fact>
    Sub WebDavButtonOpensTheWebDavFormModally()
        Dim run = Ui.Run(Sub(form)
                             ' Selecting the second tab first makes Button5 visible, which
                             ' PerformClick needs before it raises Click.
                             form.TabControl1.SelectedTab = form.TabPage2
                             form.Button5.PerformClick()
                         End Sub)
        Assert.Equal({"WebDAV Form"}, run.Shown)
    End Sub
End Class
