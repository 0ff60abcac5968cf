''' <summary>
''' Converts the comma-separated files listed in lstInFiles into one tab-separated ASCII file. In
''' that file the first two columns become year and fractional day of year, and every empty or
''' non-numeric field is written as NaN. The ofd dialog's FileOk handler fills the sorted list,
''' enables processing and proposes an output name. btnProcess_Click then streams every data line
''' through csv2Matlab and MakeDates, using a field count taken from the first file's header for all
''' files. The output folder is stored in My.Settings.LastOutPath on close and preferred by
''' MakeOutFileName next time.
''' </summary>
Public Class Form1

    Private Sub Form1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            ' An empty or invalid output path makes this throw; the empty Catch swallows it so
            ' closing the form is never blocked.
            Dim fi = My.Computer.FileSystem.GetFileInfo(txtOutFile.Text)
            If My.Computer.FileSystem.DirectoryExists(fi.DirectoryName) Then
                My.Settings.LastOutPath = fi.DirectoryName
                My.Settings.Save()
            End If
        Catch
        End Try
    End Sub

    Private Sub Form1_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = Application.ProductName & "  Version " & Application.ProductVersion
        Me.btnRemoveFiles.Enabled = False
        ' Process stays disabled until ofd_FileOk adds at least one file.
        Me.btnProcess.Enabled = False
        lstInFiles.Sorted = True
        txtOutputWindow.Text = ""
        Me.Show()
    End Sub

    Private Function csv2Matlab(ByVal s As String, ByVal fieldcount As Integer) As String
        Dim fields() As String
        Dim i As Integer
        fields = Split(s, ",")
        ' A line whose comma count differs from the header's is dropped: with a 5-field header,
        ' "a,b,c" splits into 3 and returns "", which the caller skips.
        If fields.Length <> fieldcount Then
            Return ""
        End If
        ' Fields 0 and 1 are rewritten in place before the numeric check, so they pass it; a
        ' malformed date or time throws and aborts the whole run.
        MakeDates(fields(0), fields(1))
        For i = 0 To fields.Length - 1
            fields(i) = Trim(fields(i))
            If fields(i).Length = 0 Or Not (IsNumeric(fields(i))) Then
                fields(i) = "NaN"
            End If
        Next
        Return Join(fields, vbTab)
    End Function

    Private Sub MakeDates(ByRef d As String, ByRef t As String)
        Dim dt As DateTime
        ' Positions are fixed: month at 0–1, day at 3–4, year from 6; hour at 0–1, minute at 3–4,
        ' second from 6, e.g. "03/15/2020" and "12:00:00".
        dt = New DateTime(CInt(d.Substring(6)),
                          CInt(d.Substring(0, 2)),
                          CInt(d.Substring(3, 2)),
                          CInt(t.Substring(0, 2)),
                          CInt(t.Substring(3, 2)),
                          CInt(t.Substring(6)))
        d = dt.Year
        ' Day of year plus the fraction of the day, so 15 March 2020 12:00:00 gives 75 + 0.5 =
        ' "75.50000".
        t = Format(dt.DayOfYear + dt.Hour / 24 + dt.Minute / 1440 + dt.Second / 86400, "0.00000")
    End Sub

    Private Function MakeOutFileName(ByVal f As String) As String
        Dim fi = My.Computer.FileSystem.GetFileInfo(f)
        ' The name is cut at its last underscore, so "run_001.ELG" gives "run.txt"; a name with no
        ' underscore, or one only at index 0, is kept whole.
        Dim i = fi.Name.LastIndexOf("_")
        Dim name = ""
        Dim dirn = ""
        If i > 0 Then
            name = fi.Name.Remove(i)
        Else
            name = fi.Name
        End If
        ' A remembered folder that still exists wins over the input file's own folder.
        If My.Computer.FileSystem.DirectoryExists(My.Settings.LastOutPath) Then
            dirn = My.Settings.LastOutPath
        Else
            dirn = fi.DirectoryName
        End If
        Return dirn & "\" & name & ".txt"
    End Function

    Private Sub btnProcess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnProcess.Click
        If My.Computer.FileSystem.FileExists(txtOutFile.Text) Then
            If MsgBox("File: " & txtOutFile.Text & " exists, do you want to over write it?",
                      MsgBoxStyle.YesNo, "File Exists") = MsgBoxResult.No Then
                Return
            End If
            My.Computer.FileSystem.DeleteFile(txtOutFile.Text)
        End If
        logit("Working...")
        ' -1 marks "not yet read"; only the first file's header sets the count, and later files
        ' are held to it.
        Dim fcnt As Integer = -1
        Dim s, ss As String
        Dim srdr As System.IO.StreamReader
        Dim swtr As System.IO.StreamWriter = My.Computer.FileSystem.OpenTextFileWriter(txtOutFile.Text, False, System.Text.Encoding.ASCII)
        Dim linesRead, linesWritten As Integer
        Try
            For Each infile As String In lstInFiles.Items
                logit("Open: " & infile, False)
                srdr = My.Computer.FileSystem.OpenTextFileReader(infile)
                Try
                    ' The header line is consumed here and never written to the output.
                    ss = srdr.ReadLine() 'get rid of field names
                    If fcnt = -1 Then
                        fcnt = GetFieldCount(ss)
                    End If
                    linesRead = 0
                    linesWritten = 0
                    Do Until srdr.EndOfStream
                        ss = srdr.ReadLine()
                        linesRead += 1
                        s = csv2Matlab(ss, fcnt)
                        If s.Length > 0 Then
                            swtr.WriteLine(s)
                            linesWritten += 1
                        End If
                    Loop
                Finally
                    srdr.Close()
                End Try
                logit("  Closed, " & linesWritten.ToString & "/" & linesRead.ToString & " lines written")
            Next
        Finally
            ' The writer is closed even if a file fails, leaving the lines written so far in the
            ' output file.
            swtr.Close()
        End Try
        logit("Done.")
    End Sub

    Private Function GetFieldCount(ByVal s As String) As Integer
        'get field count from first data line
        Dim fields() As String
        fields = Split(s, ",")
        Return fields.Length
    End Function

    Private Sub lstInFiles_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstInFiles.SelectedIndexChanged
        If lstInFiles.SelectedItems.Count > 0 Then
            btnRemoveFiles.Enabled = True
        Else
            btnRemoveFiles.Enabled = False
        End If
    End Sub

    Private Sub btnRemoveFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveFiles.Click
        ' Always removes the last selected item, so the selected ones before it keep their index
        ' (Mono does not shift the remaining selection when an item is removed).
        Do While lstInFiles.SelectedItems.Count > 0
            lstInFiles.Items.RemoveAt(lstInFiles.SelectedIndices(lstInFiles.SelectedIndices.Count - 1))
        Loop
        If lstInFiles.Items.Count <= 0 Then btnProcess.Enabled = False
    End Sub

    Private Sub btnAddFiles_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddFiles.Click
        ofd.Multiselect = True
        ofd.Filter = "SCS Event Files (*.ELG)|*.ELG|All Files (*.*)|*.*"
        ofd.FileName = ""
        ofd.ShowDialog()
    End Sub

    Private Sub ofd_FileOk(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ofd.FileOk
        For Each s As String In ofd.FileNames
            If Trim(s.Length) > 0 Then
                lstInFiles.Items.Add(s)
            End If
        Next
        If lstInFiles.Items.Count > 0 Then
            btnProcess.Enabled = True
            ' The name is built from the first entry of the sorted list, not from the first file
            ' picked.
            txtOutFile.Text = MakeOutFileName(lstInFiles.Items(0).ToString)
        End If
    End Sub

    Private Sub logit(ByVal s As String, Optional ByVal crlf As Boolean = True)
        txtOutputWindow.Text = txtOutputWindow.Text & s
        If crlf Then
            txtOutputWindow.Text = txtOutputWindow.Text & vbCrLf
        End If
        ' Refresh repaints the log immediately, since the processing loop keeps the UI thread busy
        ' until it ends.
        txtOutputWindow.Refresh()
    End Sub

    Private Sub btnClear_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClear.Click
        lstInFiles.Items.Clear()
        txtOutFile.Clear()
        txtOutputWindow.Clear()
        btnProcess.Enabled = False
    End Sub

End Class
