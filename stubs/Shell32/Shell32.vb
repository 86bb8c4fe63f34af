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

    ''' <summary>A zip's items copied into a directory are extracted there, sub-folders kept; a
    ''' directory's items copied into a zip are added under their relative path. The options
    ''' (4: no progress window) have no effect here.</summary>
    Public Sub CopyHere(items As Folder, Optional options As Object = Nothing)
        If Directory.Exists(Location) Then
            ZipFile.ExtractToDirectory(items.Location, Location)
            Return
        End If
        Using zip = ZipFile.Open(Location, ZipArchiveMode.Update)
            For Each file In Directory.GetFiles(items.Location, "*", SearchOption.AllDirectories)
                zip.CreateEntryFromFile(file, file.Substring(items.Location.Length + 1).Replace("\"c, "/"c))
            Next
        End Using
    End Sub
End Class
