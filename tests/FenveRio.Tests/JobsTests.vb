''' <summary>
''' Runs the built FenveRio.exe with mono, as its caller does, on a copy of samples/ in a temporary
''' folder, and answers its windows with xdotool as a user would. Run under Xvfb, one program at a time.
''' </summary>
Public Class JobsTests
    Implements IDisposable

    ''' <summary>
    ''' Shared, so it is found once for the whole class; the samples/ folder and the built program
    ''' are both located from it.
    ''' </summary>
    Private Shared ReadOnly root As String = FindRoot(AppDomain.CurrentDomain.BaseDirectory)
    ''' <summary>
    ''' Each test gets its own fresh random folder, so one test's output files never meet another's;
    ''' Dispose deletes it.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ''' <summary>
    ''' Only the most recently started process is held; Ends and Dispose act on that one.
    ''' </summary>
    Private program As Process

    Public Sub New()
        Directory.CreateDirectory(folder)
        ' Copies the top-level files of samples/ only; the argument tests compare the folder's
        ' file count against this same count.
        For Each sample In Directory.GetFiles(Path.Combine(root, "samples"))
            File.Copy(sample, InFolder(Path.GetFileName(sample)))
        Next
    End Sub

    <Fact>
    Public Sub ExportWritesEachBatchToItsOwnPdf()
        Start("Rappel_2.xml", "/E")
        Ends()
        Dim first = File.ReadAllText(InFolder("Rappel_1.pdf")), second = File.ReadAllText(InFolder("Rappel_2.pdf"))
        ' The exported text begins with the model file's text, so the first PDF must start with
        ' Modele.lst's contents.
        Assert.StartsWith(File.ReadAllText(InFolder("Modele.lst")), first)
        Assert.Contains("C002", first) : Assert.Contains("335.40", first) : Assert.DoesNotContain("C003", first)
        Assert.Contains("C003", second) : Assert.Contains("99.90", second) : Assert.DoesNotContain("C001", second)
        ' Every batch's .lst file must be gone once the export ends.
        Assert.Empty(Directory.GetFiles(folder, "Rappel_*.lst"))
        Assert.True(File.Exists(InFolder("Rappel_1.xml")) AndAlso File.Exists(InFolder("Rappel_2.xml")))
    End Sub

    <Fact>
    Public Sub PreviewShowsAllBatchesMergedThenRemovesItsFiles()
        Start("Rappel_2.xml", "/P")
        Dim preview = NextWindow()
        ' Read while the preview is still open, because the program deletes its batch files once
        ' the window closes, as the last assertion checks.
        Dim merged = File.ReadAllText(InFolder("Rappel_1.ll"))
        Assert.Contains("C001", merged) : Assert.Contains("C003", merged)
        Press(preview, "Escape")
        Ends()
        Assert.Empty(Directory.GetFiles(folder, "Rappel_*.l*"))
    End Sub

    <Fact>
    Public Sub DesignerSavesTheModelThatExportThenPrints()
        ' With the model deleted, the designer starts from empty text, so the saved model should
        ' hold only what is typed.
        File.Delete(InFolder("Modele.lst"))
        Start("Rappel_1.xml", "/D")
        Dim designer = NextWindow()
        Xdotool("type --window " & designer & " relance")
        ' Closing the designer writes its text to the model file.
        Press(designer, "Escape")
        Ends()
        Assert.Equal("relance", File.ReadAllText(InFolder("Modele.lst")))
    End Sub

    <Fact>
    Public Sub DesignerReportsARowThatIsNotANumberAndStillOpens()
        ' Turning 150.00 into "abc" makes one row not a number; a message must appear before the
        ' designer.
        File.WriteAllText(InFolder("Rappel_1.xml"), File.ReadAllText(InFolder("Rappel_1.xml")).Replace("<Montant>150.00<", "<Montant>abc<"))
        Start("Rappel_1.xml", "/D")
        Dim message = NextWindow()
        Press(message, "Return")
        ' Passing the message's id skips it while it is still listed, so the designer is found.
        Press(NextWindow(message), "Escape")
        Ends()
    End Sub

    <Fact>
    Public Sub ExportAndPreviewReportARowThatIsNotANumberAndFinishEveryBatch()
        File.WriteAllText(InFolder("Rappel_2.xml"), File.ReadAllText(InFolder("Rappel_2.xml")).Replace("<Montant>99.90<", "<Montant>abc<"))
        Start("Rappel_2.xml", "/E")
        Press(NextWindow(), "Return")
        Ends()
        ' C003 still reaching the second PDF shows the batch was finished despite the bad row.
        Assert.Contains("C003", File.ReadAllText(InFolder("Rappel_2.pdf")))
        Start("Rappel_2.xml", "/P")
        Dim message = NextWindow()
        Press(message, "Return")
        Press(NextWindow(message), "Escape")
        Ends()
        Assert.Empty(Directory.GetFiles(folder, "Rappel_*.l*"))
    End Sub

    <Fact>
    Public Sub TooFewArgumentsShowsAMessageAndWritesNothing()
        Start("Rappel_2.xml")
        Press(NextWindow(), "Return")
        Ends()
        ' An unchanged file count shows that nothing new was written.
        Assert.Equal(Directory.GetFiles(Path.Combine(root, "samples")).Length, Directory.GetFiles(folder).Length)
    End Sub

    <Fact>
    Public Sub UnknownSwitchOrMissingFileWritesNothing()
        Start("Rappel_2.xml", "/X")
        Ends()
        Start("Rappel_3.xml", "/E")
        Ends()
        Assert.Equal(Directory.GetFiles(Path.Combine(root, "samples")).Length, Directory.GetFiles(folder).Length)
    End Sub

    Private Function InFolder(ByVal name As String) As String
        Return Path.Combine(folder, name)
    End Function

    Private Sub Start(ByVal ParamArray arguments As String())
        Dim exe = Path.Combine(root, "src", "bin", "Debug", "net48", "FenveRio.exe")
        ' The working directory is the test folder, so file names given as arguments resolve
        ' there; arguments are joined with spaces and not quoted one by one.
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", arguments)) With {.WorkingDirectory = folder, .UseShellExecute = False}
        ' Fixes the locale, so the program's handling of numbers such as 335.40 does not depend on
        ' the machine's settings.
        info.EnvironmentVariables("LC_ALL") = "C"
        program = Process.Start(info)
    End Sub

    Private Sub Ends()
        ' Waits up to 30 seconds; a program stuck on an unanswered window fails here, and Dispose
        ' then kills it.
        Assert.True(program.WaitForExit(30000), "the program did not end")
    End Sub

    ''' <summary>The program's first visible top-level window other than the one given, waited for.</summary>
    Private Function NextWindow(Optional ByVal previous As String = "") As String
        ' 150 tries, 200 ms apart, is about 30 seconds.
        For attempt = 1 To 150
            ' The search is not limited to the program's process, so any visible top-level window
            ' counts; xdotool prints one id per line.
            Dim found = Xdotool("search --maxdepth 1 --onlyvisible --name .").Split({ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries).FirstOrDefault(Function(id) id <> previous)
            If found IsNot Nothing Then Return found
            Threading.Thread.Sleep(200)
        Next
        Throw New TimeoutException("no window of the program showed")
    End Function

    Private Shared Sub Press(ByVal window As String, ByVal key As String)
        Xdotool("key --window " & window & " " & key)
    End Sub

    Private Shared Function Xdotool(ByVal arguments As String) As String
        Using tool = Process.Start(New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True, .RedirectStandardError = True})
            ' Output is read to the end before waiting, so a full pipe cannot hold the tool up.
            Dim output = tool.StandardOutput.ReadToEnd()
            tool.WaitForExit()
            Return output
        End Using
    End Function

    Private Shared Function FindRoot(ByVal directory As String) As String
        Do Until IO.Directory.Exists(Path.Combine(directory, "samples"))
            ' Trimming the trailing separator first makes GetDirectoryName step up a level:
            ' "/a/b/bin/" becomes "/a/b".
            directory = Path.GetDirectoryName(directory.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        Return directory
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        ' A program left waiting on a window is killed before its folder is deleted.
        If program IsNot Nothing AndAlso Not program.HasExited Then program.Kill()
        Directory.Delete(folder, True)
    End Sub

End Class
