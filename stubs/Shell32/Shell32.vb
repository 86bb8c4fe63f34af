' Stand-in for the Windows shell's zip folders ("Microsoft Shell Controls And Automation"), which
' don't exist here: only what Form1 calls. A folder is a directory or a .zip file, as in the shell;
' CopyHere does the real copy with System.IO.Compression.

''' <summary>The shell application, found by CreateObject("Shell.Application") through its ProgId.</summary>
<ProgId("Shell.Application")>
Public Class Shell
    Public Function [NameSpace](path As Object) As Folder
        Return New Folder(CStr(path))
    End Function
End Class

Public Class Folder
    Private ReadOnly Location As String

    Friend Sub New(location As String)
        Me.Location = location
    End Sub

    ''' <summary>The folder's items, which CopyHere reads through the folder itself.</summary>
    Public Function Items() As Folder
        Return Me
    End Function

    ''' <summary>How many files and sub-folders the folder holds at its top level.</summary>
    Public ReadOnly Property Count As Integer
        Get
            If Directory.Exists(Location) Then Return Directory.GetFileSystemEntries(Location).Length
            Using zip = ZipFile.OpenRead(Location)
                Return zip.Entries.Select(Function(entry) entry.FullName.Split("/"c)(0)).Distinct().Count()
            End Using
        End Get
    End Property

    ''' <summary>A zip's items copied into a directory are extracted there, sub-folders kept; a
    ''' directory's files and sub-folders copied into a zip are added under their relative path. The
    ''' options (4: no progress window) have no effect here.</summary>
    Public Sub CopyHere(items As Folder, Optional options As Object = Nothing)
        If Directory.Exists(Location) Then
            ZipFile.ExtractToDirectory(items.Location, Location)
            Return
        End If
        Using zip = ZipFile.Open(Location, ZipArchiveMode.Update)
            For Each item In Directory.GetFileSystemEntries(items.Location, "*", SearchOption.AllDirectories)
                Dim name = item.Substring(items.Location.Length + 1).Replace("\"c, "/"c)
                If Directory.Exists(item) Then zip.CreateEntry(name & "/") Else zip.CreateEntryFromFile(item, name)
            Next
        End Using
    End Sub
End Class
