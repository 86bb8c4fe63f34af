''' <summary>
''' Builds a Gradle project when the form loads, then repacks the resulting jar so that it also
''' holds the src\main\java\assets folder, and copies the finished jar into the working directory.
''' Load runs gradlew.bat through a generated Compil.bat. It then renames the jar to .zip, extracts
''' it into build\libs\TEMP through the Windows Shell, adds the assets, rebuilds the archive from
''' TEMP and renames it back to .jar. Load finishes by calling Button1_Click directly, which deletes
''' TEMP, copies the jar out, removes Compil.bat and ends the program. The fields carry paths
''' between the two handlers, so Button1_Click relies on Load having set FolderPath first.
''' </summary>
Public Class Form1
    Dim OldFilePath As String
    Dim FolderPath As String
    Dim NewFilePath As String
    ''' <summary>
    ''' Every path is built from the directory the application starts in, so the project files must
    ''' sit relative to it.
    ''' </summary>
    Dim Path As String = System.IO.Directory.GetCurrentDirectory()
    Dim FinalFilePath As String
    Dim FinalFileName As String
    Public Sub New()
        InitializeComponent()
    End Sub
    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim CompilPath As String = Path & "\Compil.bat"
        Dim CommandGradlew As String
        CommandGradlew = "gradlew.bat build --info"
        ' Append mode adds the command again if an earlier run left a Compil.bat behind, so the
        ' build would then run twice.
        Dim CreateCompil = New System.IO.StreamWriter(CompilPath, True)
        CreateCompil.WriteLine(CommandGradlew)
        CreateCompil.Close()
        MsgBox("Compil.bat créer !", MsgBoxStyle.Information)
        ' Clearing build\libs first leaves only this build's output, which matters because the
        ' loops below keep only the last matching file.
        If System.IO.Directory.Exists(Path & "\build\libs") Then
            System.IO.Directory.Delete(Path & "\build\libs", True)
        End If
        System.IO.Directory.CreateDirectory(Path & "\build\libs")
        Dim proc = New Process()
        proc.StartInfo.FileName = "cmd.exe"
        proc.StartInfo.Arguments = "/c """ & Path & "\Compil.bat"""
        proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
        proc.Start()
        proc.WaitForExit()
        ' A non-zero exit code from the batch deletes it and ends the process with that same code,
        ' so nothing below runs after a failed build.
        If proc.ExitCode <> 0 Then
            System.IO.File.Delete(CompilPath)
            MsgBox("La compilation a échoué (code " & proc.ExitCode & ")", MsgBoxStyle.Critical)
            Environment.Exit(proc.ExitCode)
        End If
        proc.Close()
        FolderPath = Path & "\build\libs\"
        Dim TempOldFilePath As New System.IO.DirectoryInfo(Path & "\build\libs\")
        ' If several jars exist, only the last one GetFiles returns is kept.
        For Each file As System.IO.FileInfo In TempOldFilePath.GetFiles("*.jar")
            OldFilePath = file.FullName
        Next
        System.IO.File.Move(OldFilePath, System.IO.Path.ChangeExtension(OldFilePath, ".zip"))
        Dim TempZipPath As New System.IO.DirectoryInfo(Path & "\build\libs\")
        For Each file As System.IO.FileInfo In TempZipPath.GetFiles("*.zip")
            OldFilePath = file.FullName
        Next
        ' Shell.Application opens a .zip as a folder, so CopyHere from its items extracts the
        ' archive and CopyHere into it compresses. Option 4 hides the progress dialog.
        Dim ShellApplication As Shell32.Shell = DirectCast(CreateObject("Shell.Application"), Shell32.Shell)
        System.IO.Directory.CreateDirectory(FolderPath & "TEMP")
        Dim ShellFolderTemp As Shell32.Folder = ShellApplication.NameSpace(FolderPath & "TEMP")
        Dim ShellTempSource As Shell32.Folder = ShellApplication.NameSpace(OldFilePath)
        ShellFolderTemp.CopyHere(ShellTempSource.Items(), 4)
        System.IO.Directory.CreateDirectory(FolderPath & "TEMP\assets")
        ' Overwrite True merges the assets into any assets folder already extracted from the jar
        ' and replaces files that have the same name.
        My.Computer.FileSystem.CopyDirectory(Path & "\src\main\java\assets", FolderPath & "TEMP\assets", True)
        ' The extracted zip is deleted, and the fixed 22-byte array is written to the same path so
        ' that the shell can open that file as the target folder below.
        System.IO.File.Delete(OldFilePath)
        Dim bArray(21) As Byte
        bArray(0) = &H50
        bArray(1) = &H4B
        bArray(2) = &H5
        bArray(3) = &H6
        bArray(4) = &H0
        bArray(5) = &H0
        bArray(6) = &H0
        bArray(7) = &H0
        bArray(8) = &H0
        bArray(9) = &H0
        bArray(10) = &H0
        bArray(11) = &H0
        bArray(12) = &H0
        bArray(13) = &H0
        bArray(14) = &H0
        bArray(15) = &H0
        bArray(16) = &H0
        bArray(17) = &H0
        bArray(18) = &H0
        bArray(19) = &H0
        bArray(20) = &H0
        bArray(21) = &H0
        Microsoft.VisualBasic.FileIO.FileSystem.WriteAllBytes(OldFilePath, bArray, False)
        Dim shellFolderSource As Shell32.Folder = ShellApplication.NameSpace(FolderPath & "TEMP")
        Dim ShellTargetZip As Shell32.Folder = ShellApplication.NameSpace(OldFilePath)
        ShellTargetZip.CopyHere(shellFolderSource.Items, 4)
        ' The shell fills the zip in the background, so wait until it holds every item of TEMP.
        Do While ShellTargetZip.Items().Count < shellFolderSource.Items().Count
            Threading.Thread.Sleep(100)
        Loop
        Dim TempNewZipPath As New System.IO.DirectoryInfo(Path & "\build\libs\")
        For Each file As System.IO.FileInfo In TempNewZipPath.GetFiles("*.zip")
            NewFilePath = file.FullName
        Next
        MsgBox("Rajout du dossier assets fini", MsgBoxStyle.Exclamation)
        ' Renaming back to .jar lets Button1_Click find the file with its *.jar search.
        System.IO.File.Move(NewFilePath, System.IO.Path.ChangeExtension(NewFilePath, ".jar"))
        Button1_Click(Button1, EventArgs.Empty)
    End Sub
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' TEMP only held the extracted copy, so it is no longer needed once the jar is rebuilt.
        System.IO.Directory.Delete(FolderPath & "TEMP", True)
        Dim TempFinalFilePath As New System.IO.DirectoryInfo(Path & "\build\libs\")
        For Each file As System.IO.FileInfo In TempFinalFilePath.GetFiles("*.jar")
            FinalFilePath = file.FullName
            FinalFileName = file.Name
        Next
        ' An existing copy in the working directory is removed first because File.Copy without
        ' overwrite throws when the target exists.
        If System.IO.File.Exists(Path & "\" & FinalFileName) = True Then
            System.IO.File.Delete(Path & "\" & FinalFileName)
        End If
        System.IO.File.Copy(FinalFilePath, Path & "\" & FinalFileName)
        System.IO.File.Delete(Path & "\Compil.bat")
        ' End terminates the whole application right after this message.
        MsgBox("Dossier TEMP supprime et nom du fichier : " & FinalFileName, MsgBoxStyle.Exclamation)
        End
    End Sub
End Class
