' Stand-in for the Jet and Access COM engines (JRO.JetEngine, Microsoft.Office.Interop.Access.Application
' and its DBEngine), which cannot be had here. CompactDatabase refuses as Jet does when the source is
' missing or the target already exists, and then writes the target as a copy of the source: it does not
' rewrite the Jet file format.
Imports System.IO
Imports System.Runtime.InteropServices

Namespace JRO
    Public Class JetEngine
        ''' <summary>Compacts the Data Source of SourceConnection into the Data Source of DestConnection.</summary>
        Public Sub CompactDatabase(SourceConnection As String, DestConnection As String)
            Compactor.Compact(DataSource(SourceConnection), DataSource(DestConnection))
        End Sub

        Private Shared Function DataSource(connection As String) As String
            For Each part In connection.Split(";"c)
                Dim pair = part.Split(New Char() {"="c}, 2)
                If pair.Length = 2 AndAlso pair(0).Trim().Equals("Data Source", StringComparison.OrdinalIgnoreCase) Then Return pair(1).Trim()
            Next
            Throw New COMException("The connection string has no Data Source: " & connection)
        End Function
    End Class

    Friend Module Compactor
        Sub Compact(source As String, target As String)
            If Not File.Exists(source) Then Throw New COMException("Could not find file '" & source & "'.")
            If File.Exists(target) Then Throw New COMException("Database '" & target & "' already exists.")
            File.Copy(source, target)
        End Sub
    End Module
End Namespace

Namespace Microsoft.Office.Interop.Access
    Public Class Application
        Public ReadOnly Property DBEngine As New Dao.DBEngine

        ''' <summary>Ends the Access instance; the stand-in starts no Access process, so nothing is left to end.</summary>
        Public Sub Quit()
        End Sub
    End Class
End Namespace

Namespace Microsoft.Office.Interop.Access.Dao
    Public Class DBEngine
        ''' <summary>Compacts the file SrcName into the new file DstName; SrcLocale carries ";pwd=...".</summary>
        Public Sub CompactDatabase(SrcName As String, DstName As String, Optional DstLocale As Object = Nothing, Optional Options As Object = Nothing, Optional SrcLocale As Object = Nothing)
            Global.JRO.Compactor.Compact(SrcName, DstName)
        End Sub
    End Class
End Namespace
