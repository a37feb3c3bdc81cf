Option Explicit On
Imports System.Windows
Public Class clsAccess

    Public Acc As Object
    Sub AccessObject()
        On Error GoTo CreateNew
        ' Fails when no instance is running; the error jumps to CreateNew, which starts a new one.
        Acc = GetObject(, "access.application")
        Exit Sub

CreateNew:
        Err.Clear()
        Acc = CreateObject("access.application")
    End Sub
    Public Shared Sub CompressByAccess(ByVal sDB As String, ByVal sDBtmp As String, sPassWord As String)
        Dim Application As New Microsoft.Office.Interop.Access.Application
        ' methode Compact Database applicable uniquement sur l'objet DBEngine
        With Application
            Try
                ' The password goes in the connect string so the protected source file can be opened.
                .DBEngine.CompactDatabase(sDB, sDBtmp, System.Reflection.Missing.Value, System.Reflection.Missing.Value, ";pwd=" & sPassWord)
            Finally
                ' Quit ends the Access instance started above, also when the compaction fails.
                .Quit()
            End Try
        End With

        Forms.Application.DoEvents()
    End Sub


End Class
