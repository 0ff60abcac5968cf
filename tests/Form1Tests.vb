' The program's jobs, run through Form1 as the program creates it. Forms need an X display.
Public Class Form1Tests

    ''' <summary>
    ''' Builds a fresh folder under the temp path and writes the given files into it. Arguments are
    ''' read in name/content pairs, so an odd count throws when reading files(i + 1).
    ''' </summary>
    Private Shared Function NewFolder(ParamArray files As String()) As String
        ' files holds name, content, name, content...
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(dir)
        For i = 0 To files.Length - 1 Step 2
            File.WriteAllText(Path.Combine(dir, files(i)), files(i + 1))
        Next
        Return dir
    End Function

    Private Shared Function Shown() As Form1
        Dim f As New Form1
        f.Show()
        Return f
    End Function

    ' What the open-file dialog does when the user picks files and clicks Open.
    Private Shared Sub Choose(f As Form1, ParamArray names As String())
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' Puts the names straight into the dialog's private list and raises its FileOk event, so
        ' Form1 reacts as if the user clicked Open. The paths need not exist: later tests pass
        ' made-up ones.
        GetType(FileDialog).GetField("fileNames", flags).SetValue(f.ofd, names)
        GetType(FileDialog).GetMethod("OnFileOk", flags).Invoke(f.ofd, {New ComponentModel.CancelEventArgs})
    End Sub

    ' Clicks Process and answers the overwrite question, if it comes, with answer.
    Private Shared Function ProcessAnswering(f As Form1, answer As String) As Boolean
        Dim asked = False
        ' A Windows Forms timer ticks on the UI thread. It can fire while the modal overwrite
        ' prompt runs its own message loop. If no prompt appears, the click returns first, the
        ' timer is disposed unfired, and asked stays False.
        Using t As New Timer With {.Interval = 100}
            AddHandler t.Tick, Sub()
                                   For Each q As Form In Application.OpenForms
                                       If q.Text = "File Exists" Then
                                           asked = True
                                           t.Stop()
                                           ' Mnemonic ampersands are stripped so "&Yes" matches
                                           ' "Yes". First throws if no button carries that text.
                                           q.Controls.OfType(Of Button).First(Function(b) b.Text.Replace("&", "") = answer).PerformClick()
                                           Return
                                       End If
                                   Next
                               End Sub
            t.Start()
            f.btnProcess.PerformClick()
        End Using
        Return asked
    End Function

    <Fact>
    Public Sub StartOpensForm1WithRemoveAndProcessDisabled()
        ' Each starts opposite to what the asserts expect, so the test fails if the idle handler
        ' never ran.
        Dim title = "", removeOn = True, processOn = True
        Dim onIdle As EventHandler = Sub()
                                         Dim f = Application.OpenForms.OfType(Of Form1).FirstOrDefault()
                                         If f Is Nothing Then Return
                                         title = f.Text
                                         removeOn = f.btnRemoveFiles.Enabled
                                         processOn = f.btnProcess.Enabled
                                         f.Close()
                                     End Sub
        AddHandler Application.Idle, onIdle
        Try
            ' Runs the program's own entry point. It blocks in the message loop until the idle
            ' handler reads the form and closes it.
            GetType(Form1).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        Finally
            ' Removed in Finally so later tests that show forms are not closed by this handler.
            RemoveHandler Application.Idle, onIdle
        End Try
        Assert.StartsWith("ScsEvent2Matlab  Version ", title)
        Assert.False(removeOn)
        Assert.False(processOn)
    End Sub

    <Fact>
    Public Sub AddFilesListsThemSortedAndSuggestsTheOutputName()
        ' Clearing the remembered folder makes the suggested output go next to the input files.
        My.Settings.LastOutPath = ""
        Dim dir = NewFolder()
        Using f = Shown()
            Choose(f, Path.Combine(dir, "X_02.ELG"), Path.Combine(dir, "X_01.ELG"))
            Assert.Equal({Path.Combine(dir, "X_01.ELG"), Path.Combine(dir, "X_02.ELG")}, f.lstInFiles.Items.Cast(Of String))
            Assert.True(f.btnProcess.Enabled)
            ' Both names share the part before the underscore, "X", so the suggestion is X plus
            ' ".txt" in the input folder.
            Assert.Equal(dir & "\X.txt", f.txtOutFile.Text)
        End Using
    End Sub

    <Fact>
    Public Sub OutputNameGoesToTheRememberedFolderAndKeepsAnExtensionWithoutUnderscore()
        Dim remembered = NewFolder()
        My.Settings.LastOutPath = remembered
        Using f = Shown()
            Choose(f, Path.Combine(NewFolder(), "X.ELG"))
            ' With no underscore the whole name "X.ELG" is kept and ".txt" appended. The folder
            ' comes from the setting, not from the input.
            Assert.Equal(remembered & "\X.ELG.txt", f.txtOutFile.Text)
        End Using
    End Sub

    <Fact>
    Public Sub RemoveFilesRemovesTheSelectedOnesAndDisablesProcessWhenEmpty()
        Using f = Shown()
            Choose(f, "/in/A_1.ELG", "/in/B_1.ELG", "/in/C_1.ELG", "/in/D_1.ELG")
            ' Nothing is selected yet, so Remove stays disabled even with four files listed.
            Assert.False(f.btnRemoveFiles.Enabled)
            f.lstInFiles.SetSelected(0, True)
            f.lstInFiles.SetSelected(2, True)
            Assert.True(f.btnRemoveFiles.Enabled)
            f.btnRemoveFiles.PerformClick()
            ' Indices 0 and 2 went, leaving B and D. Process stays on while any file is listed.
            Assert.Equal({"/in/B_1.ELG", "/in/D_1.ELG"}, f.lstInFiles.Items.Cast(Of String))
            Assert.True(f.btnProcess.Enabled)
            f.lstInFiles.SetSelected(0, True)
            f.lstInFiles.SetSelected(1, True)
            f.btnRemoveFiles.PerformClick()
            Assert.Empty(f.lstInFiles.Items)
            Assert.False(f.btnProcess.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ClearEmptiesTheListOutputFileAndLog()
        Using f = Shown()
            Choose(f, "/in/A_1.ELG")
            f.txtOutputWindow.Text = "Done."
            f.btnClear.PerformClick()
            Assert.Empty(f.lstInFiles.Items)
            Assert.Equal("", f.txtOutFile.Text)
            Assert.Equal("", f.txtOutputWindow.Text)
            Assert.False(f.btnProcess.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ProcessWritesBothFilesIntoOneForMatlab()
        My.Settings.LastOutPath = ""
        Dim dir = NewFolder("A_01.ELG", "Date,Time,A,B" & vbCrLf &
                                        "03/15/2025,12:00:00,1.5,2" & vbCrLf &
                                        "03/15/2025,18:00:00,,x" & vbCrLf &
                                        "03/15/2025,18:00:00,1" & vbCrLf,
                            "A_02.ELG", "Date,Time" & vbCrLf &
                                        "01/01/2024,06:00:00,3,4" & vbCrLf)
        Using f = Shown()
            Choose(f, Path.Combine(dir, "A_01.ELG"), Path.Combine(dir, "A_02.ELG"))
            ' The output does not exist yet, so no overwrite question is asked.
            Assert.False(ProcessAnswering(f, "No"))
            ' The second column is day of year plus time of day. 15 March 2025 is day 31+28+15 =
            ' 74, and noon adds 0.5, giving 74.50000. Empty or non-numeric values become NaN. The
            ' third row of A_01 does not appear, hence "2/3 lines". In A_02, 1 January at 06:00
            ' gives 1.25000, and its values are written though its header names no such columns.
            Assert.Equal({"2025" & vbTab & "74.50000" & vbTab & "1.5" & vbTab & "2",
                          "2025" & vbTab & "74.75000" & vbTab & "NaN" & vbTab & "NaN",
                          "2024" & vbTab & "1.25000" & vbTab & "3" & vbTab & "4"}, File.ReadAllLines(f.txtOutFile.Text))
            Dim log = f.txtOutputWindow.Text
            ' Files are processed in list order, so A_01's line must come before A_02's.
            Assert.True(log.IndexOf("A_01.ELG  Closed, 2/3 lines written") < log.IndexOf("A_02.ELG  Closed, 1/1 lines written"), log)
            Assert.EndsWith("Done." & vbCrLf, log)
        End Using
    End Sub

    <Fact>
    Public Sub ProcessOverwritesAnExistingFileOnlyWhenTheUserSaysYes()
        My.Settings.LastOutPath = ""
        Dim dir = NewFolder("A_01.ELG", "Date,Time,A" & vbCrLf & "01/02/2025,00:00:00,7" & vbCrLf, "A.txt", "old")
        Using f = Shown()
            Choose(f, Path.Combine(dir, "A_01.ELG"))
            ' A.txt already exists, because A_01 suggests "A.txt", so the question is asked. "No"
            ' leaves the old content.
            Assert.True(ProcessAnswering(f, "No"))
            Assert.Equal("old", File.ReadAllText(f.txtOutFile.Text))
            Assert.True(ProcessAnswering(f, "Yes"))
            Assert.Equal({"2025" & vbTab & "2.00000" & vbTab & "7"}, File.ReadAllLines(f.txtOutFile.Text))
        End Using
    End Sub

    <Fact>
    Public Sub ClosingRemembersTheOutputFolderOnlyWhenItExists()
        Dim dir = NewFolder()
        ' Cases are an existing folder, an empty name and a missing folder. Only the first sets
        ' the setting; the other two must leave dir in place.
        For Each outFile In {Path.Combine(dir, "out.txt"), "", Path.Combine(dir, "gone", "out.txt")}
            Dim f = Shown()
            f.txtOutFile.Text = outFile
            f.Close()
            ' Reload rereads the saved value, proving that closing the form saved the setting
            ' rather than only changing it in memory.
            My.Settings.Reload()
            Assert.Equal(dir, My.Settings.LastOutPath)
        Next
    End Sub

End Class
