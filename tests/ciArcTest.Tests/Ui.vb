Imports System.IO
Imports System.Reflection
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Runs clicks on a fresh Form1 on a UI thread of its own and answers the dialogs that they open.</summary>
Public Class Ui
    ''' <summary>TextBox1 after the clicks.</summary>
    Public Output As String
    ''' <summary>Every other window that opened, in order: a message box by its message, a form by its title.</summary>
    Public ReadOnly Shown As New List(Of String)

    ''' <summary>Runs the clicks; each file dialog gets the next of files (names separated by "|").</summary>
    Public Shared Function Run(clicks As Action(Of ciArcTest.Form1), ParamArray files() As String) As Ui
        Dim result As New Ui
        OnUiThread(
            Sub()
                Using form As New ciArcTest.Form1
                    form.Show()
                    Dim answers As New Queue(Of String)(files)
                    Dim answered As New List(Of Form)
                    Dim timer As New Windows.Forms.Timer With {.Interval = 50}
                    AddHandler timer.Tick,
                        Sub()
                            Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) f IsNot form AndAlso f.Visible AndAlso Not answered.Contains(f))
                            If dialog Is Nothing Then Return
                            answered.Add(dialog)
                            If dialog.Text = "Open" AndAlso answers.Count > 0 Then
                                Dim names = answers.Dequeue().Split("|"c)
                                Dim fileName = dialog.Controls.OfType(Of ComboBox).First(Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown)
                                fileName.Text = If(names.Length = 1, names(0), String.Join(" ", names.Select(Function(n) """" & n & """")))
                                CType(dialog.AcceptButton, Button).PerformClick()
                            Else
                                Dim message = dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                result.Shown.Add(If(message Is Nothing, dialog.Text, CStr(message.GetValue(dialog))))
                                dialog.Close()
                            End If
                        End Sub
                    timer.Start()
                    clicks(form)
                    timer.Stop()
                    result.Output = form.TextBox1.Text
                End Using
            End Sub)
        Return result
    End Function

    ''' <summary>Runs work on a new UI thread, with an empty standard input for Console.Read.</summary>
    Public Shared Sub OnUiThread(work As Action)
        Dim failure As Exception = Nothing
        Dim thread As New Thread(
            Sub()
                Try
                    Console.SetIn(New StringReader(""))
                    work()
                Catch ex As Exception
                    failure = ex
                End Try
            End Sub)
        thread.SetApartmentState(ApartmentState.STA)
        thread.Start()
        If Not thread.Join(600000) Then Throw New TimeoutException("The clicks did not end.")
        If failure IsNot Nothing Then Throw New Exception("The clicks failed.", failure)
    End Sub

    ''' <summary>A new empty folder for one test.</summary>
    Public Shared Function NewFolder() As String
        Dim folder = Path.Combine(Path.GetTempPath(), "ciArcTest-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function
End Class
