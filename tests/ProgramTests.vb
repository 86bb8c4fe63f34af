''' <summary>Runs the built program in a copy of stubs/examplemod, as a user would, and checks the files.</summary>
Public Class ProgramTests
    ''' <summary>
    ''' Root is four directories above the test binaries' base directory; every program and example
    ''' path below is built from it.
    ''' </summary>
    Private Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))

    ''' <summary>Copies the example mod into a fresh folder, lets prepare put files there, then runs the
    ''' program in it with mono, pressing Enter on each message box until it ends.</summary>
    Private Shared Function RunInExampleMod(prepare As Action(Of String), ByRef exitCode As Integer) As String
        Dim folder = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        ' Because folder does not exist yet, cp -r creates it as the copy itself, so the example's
        ' contents sit directly inside folder.
        Process.Start("cp", {"-r", Path.Combine(Root, "stubs/examplemod"), folder}).WaitForExit()
        prepare(folder)
        Dim info As New ProcessStartInfo("mono", Path.Combine(Root, "src/bin/Debug/net48/TestCompilInclude.exe")) With {.WorkingDirectory = folder}
        ' MONO_IOMAP=all lets Mono resolve paths without regard to case and accept backslashes as
        ' separators.
        info.Environment("MONO_IOMAP") = "all"
        ' stubs/bin comes first on PATH, so commands the program starts are found there before any
        ' system ones.
        info.Environment("PATH") = Path.Combine(Root, "stubs/bin") & ":" & Environment.GetEnvironmentVariable("PATH")
        Using program = Process.Start(info)
            Dim deadline = Date.Now.AddMinutes(2)
            While Not program.WaitForExit(500)
                ' After two minutes the process is killed; the loop ends on a later poll, once
                ' WaitForExit sees the exit.
                If Date.Now > deadline Then program.Kill()
                ' Each poll presses Enter in the window titled exactly TestCompilInclude; stderr
                ' is redirected so xdotool's messages stay out of the test output.
                Dim press As New ProcessStartInfo("xdotool", "search --name ^TestCompilInclude$ windowfocus --sync key Return") With {.RedirectStandardError = True}
                Process.Start(press).WaitForExit(5000)
            End While
            ' ExitCode is read inside Using, before the process object is disposed.
            exitCode = program.ExitCode
        End Using
        Return folder
    End Function

    <Fact>
    Public Sub BuildsTheModAndAddsItsSourceAssetsToTheJar()
        Dim exitCode As Integer
        Dim folder = RunInExampleMod(Sub(modFolder)
                                         Directory.CreateDirectory(Path.Combine(modFolder, "build/libs"))
                                         File.WriteAllText(Path.Combine(modFolder, "build/libs/stale.jar"), "stale")
                                     End Sub, exitCode)
        ' The stale jar put there by prepare must be gone, so the run has to clear earlier
        ' contents of build/libs.
        Assert.False(File.Exists(Path.Combine(folder, "build/libs/stale.jar")))
        Dim javaSource = Path.Combine(folder, "src/main/java")
        Using jar = ZipFile.OpenRead(Path.Combine(folder, "build/libs/examplemod-1.0.jar"))
            Assert.NotNull(jar.GetEntry("com/example/examplemod/ExampleMod.class"))
            Assert.NotNull(jar.GetEntry("mcmod.info"))
            For Each asset In Directory.GetFiles(Path.Combine(javaSource, "assets"), "*", SearchOption.AllDirectories)
                ' Each entry name is the asset's path relative to src/main/java, so assets keep
                ' their folder layout inside the jar.
                Dim entry = jar.GetEntry(Path.GetRelativePath(javaSource, asset))
                Assert.NotNull(entry)
                Using reader As New StreamReader(entry.Open())
                    Assert.Equal(File.ReadAllText(asset), reader.ReadToEnd())
                End Using
            Next
        End Using
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub StopsWithTheBuildsExitCodeAndRemovesCompilBatWhenTheBuildFails()
        Dim exitCode As Integer
        ' An unclosed class makes the Java build fail, which must end the program with exit code 1
        ' and no Compil.bat left behind.
        Dim folder = RunInExampleMod(Sub(modFolder) File.WriteAllText(Path.Combine(modFolder, "src/main/java/Broken.java"), "class Broken {"), exitCode)
        Assert.Equal(1, exitCode)
        Assert.False(File.Exists(Path.Combine(folder, "Compil.bat")))
        Directory.Delete(folder, True)
    End Sub

    <Fact>
    Public Sub DeliversTheJarIntoTheModFolderAndCleansUp()
        Dim exitCode As Integer
        ' The older jar in the mod folder must be replaced byte for byte by the freshly built one.
        Dim folder = RunInExampleMod(Sub(modFolder) File.WriteAllText(Path.Combine(modFolder, "examplemod-1.0.jar"), "older"), exitCode)
        Assert.Equal(0, exitCode)
        Assert.Equal(File.ReadAllBytes(Path.Combine(folder, "build/libs/examplemod-1.0.jar")),
                     File.ReadAllBytes(Path.Combine(folder, "examplemod-1.0.jar")))
        Assert.False(Directory.Exists(Path.Combine(folder, "build/libs/TEMP")))
        Assert.False(File.Exists(Path.Combine(folder, "Compil.bat")))
        Directory.Delete(folder, True)
    End Sub
End Class
