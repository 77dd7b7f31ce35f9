' Drives Form1 as the program creates it: each test shows a new window, fills From/To, clicks the
' button or menu item and waits for the job, closing the message boxes it opens.
Public Class Form1Tests

    ''' <summary>
    ''' Path.GetRandomFileName adds a fresh parent, so two calls in one test never share a folder
    ''' even with the same name, and CreateDirectory makes the whole chain at once.
    ''' </summary>
    Private Shared Function NewFolder(name As String) As String
        Dim dir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName(), name)
        Directory.CreateDirectory(dir)
        Return dir
    End Function

    ' The .tfw tasks read the Slovenian decimal comma and name F:\... and D:\Podatki\out\..., which
    ' under Mono on Linux are names in the current folder.
    Private Shared Sub UseTfwFolder()
        ' Sets the culture for this test thread only; sl-SI uses a comma as the decimal separator.
        ' A test can override it after this call.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sl-SI")
        ' The current directory is process-wide, so every relative tfw path used after this call
        ' resolves inside this fresh folder.
        Directory.SetCurrentDirectory(NewFolder("tfw"))
    End Sub

    ' Clicks, closes every other window (the message boxes) and pumps events until done() holds.
    Private Shared Sub Run(form As Form1, click As Action, Optional done As Func(Of Boolean) = Nothing)
        ' BackgroundWorker posts its progress and completion callbacks to the synchronization
        ' context current when it starts. Installing one here sends them back to this thread,
        ' where they run during Application.DoEvents below.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        form.Show()
        ' The timer only ticks while messages are pumped. A modal box opened inside click() runs
        ' its own message loop, so the tick still closes it and click() can return.
        Using closer As New Windows.Forms.Timer With {.Interval = 20}
            AddHandler closer.Tick, Sub()
                                        ' ToArray takes a snapshot first, because closing a form
                                        ' removes it from Application.OpenForms while the loop is
                                        ' still running.
                                        For Each f In Application.OpenForms.Cast(Of Form).ToArray()
                                            If f IsNot form Then f.Close()
                                        Next
                                    End Sub
            closer.Start()
            click()
            ' With no done function the while loop is skipped and the test checks results as soon
            ' as click() returns.
            Dim deadline = Date.Now.AddSeconds(60)
            While done IsNot Nothing AndAlso Not done() AndAlso Date.Now < deadline
                Application.DoEvents()
                Thread.Sleep(10)
            End While
        End Using
        ' done() is checked once more after the loop, so a job that ends on the last pump still
        ' passes.
        Assert.True(done Is Nothing OrElse done(), "the job did not end in time")
    End Sub

    ''' <summary>
    ''' Waits until both workers are idle and the form's field c is Nothing again, which covers a
    ''' job started by either button.
    ''' </summary>
    Private Shared Sub RunWorker(form As Form1, button As Button, from As String, [to] As String)
        form.TextBox1.Text = from
        form.TextBox2.Text = [to]
        Run(form, AddressOf button.PerformClick,
            Function() Not form.BackgroundWorker1.IsBusy AndAlso Not form.BackgroundWorker2.IsBusy AndAlso form.c Is Nothing)
    End Sub

    ''' <summary>
    ''' b.txt sits in the sub folder of From but is expected directly in To, not in To\sub.
    ''' </summary>
    <Fact>
    Public Sub Copy_FlattensTheTree()
        Dim from = NewFolder("from"), [to] = NewFolder("to")
        File.WriteAllText(Path.Combine(from, "a.txt"), "A")
        File.WriteAllText(Path.Combine(Directory.CreateDirectory(Path.Combine(from, "sub")).FullName, "b.txt"), "B")
        Using form As New Form1
            RunWorker(form, form.Button1, from, [to])
        End Using
        Assert.Equal("A", File.ReadAllText(Path.Combine([to], "a.txt")))
        Assert.Equal("B", File.ReadAllText(Path.Combine([to], "b.txt")))
    End Sub

    ''' <summary>
    ''' Copy must not overwrite: the "old" file already in To survives a source file of the same
    ''' name.
    ''' </summary>
    <Fact>
    Public Sub Copy_LeavesAFileOfTheSameNameInTo()
        Dim from = NewFolder("from"), [to] = NewFolder("to")
        File.WriteAllText(Path.Combine(from, "a.txt"), "new")
        File.WriteAllText(Path.Combine([to], "a.txt"), "old")
        Using form As New Form1
            RunWorker(form, form.Button1, from, [to])
        End Using
        Assert.Equal("old", File.ReadAllText(Path.Combine([to], "a.txt")))
    End Sub

    ''' <summary>
    ''' Both files go into To\output.txt, each followed by CrLf. Either order is accepted because
    ''' the order in which files are listed is not fixed.
    ''' </summary>
    <Fact>
    Public Sub CopyTextToOneFile_JoinsEachFileWithCrLf()
        Dim from = NewFolder("from"), [to] = NewFolder("to")
        File.WriteAllText(Path.Combine(from, "a.txt"), "A")
        File.WriteAllText(Path.Combine(from, "b.txt"), "B")
        Using form As New Form1
            RunWorker(form, form.Button2, from, [to])
        End Using
        Dim text = File.ReadAllText(Path.Combine([to], "output.txt"))
        Assert.Contains(text, {"A" & vbCrLf & "B" & vbCrLf, "B" & vbCrLf & "A" & vbCrLf})
    End Sub

    ''' <summary>
    ''' The existing "old" line stays at the start, and the new text is added after it.
    ''' </summary>
    <Fact>
    Public Sub CopyTextToOneFile_AppendsToAnExistingOutput()
        Dim from = NewFolder("from"), [to] = NewFolder("to")
        File.WriteAllText(Path.Combine(from, "a.txt"), "A")
        File.WriteAllText(Path.Combine([to], "output.txt"), "old" & vbCrLf)
        Using form As New Form1
            RunWorker(form, form.Button2, from, [to])
        End Using
        Assert.Equal("old" & vbCrLf & "A" & vbCrLf, File.ReadAllText(Path.Combine([to], "output.txt")))
    End Sub

    ''' <summary>
    ''' 200 files of 200000 characters each make the text job run long enough that the copy ends
    ''' before it.
    ''' </summary>
    <Fact>
    Public Sub CopyTextToOneFile_WhileACopyRuns()
        Dim one = NewFolder("one"), from = NewFolder("from"), [to] = NewFolder("to")
        File.WriteAllText(Path.Combine(one, "a.txt"), "A")
        For i = 1 To 200
            File.WriteAllText(Path.Combine(from, i & ".txt"), New String("x"c, 200000))
        Next
        Using form As New Form1
            form.TextBox1.Text = one
            form.TextBox2.Text = [to]
            ' The second click on Copy comes while its job still runs; the copy then ends first.
            Run(form, Sub()
                          form.Button1.PerformClick()
                          form.Button1.PerformClick()
                          form.TextBox1.Text = from
                          form.Button2.PerformClick()
                      End Sub,
                Function() Not form.BackgroundWorker1.IsBusy AndAlso Not form.BackgroundWorker2.IsBusy AndAlso form.c Is Nothing)
            ' Read before the form is disposed. Label1 ends with the text job's count, not the
            ' copy's.
            Assert.Equal("200 / 200 Done", form.Label1.Text)
        End Using
        Assert.Equal("A", File.ReadAllText(Path.Combine([to], "a.txt")))
    End Sub

    <Fact>
    Public Sub SameDirTfw_WritesXAndYLess5000000ToOut()
        UseTfwFolder()
        ' On Linux the backslash is an ordinary character, so this is one folder named with it.
        ' The "/" before a.tfw puts the file inside that folder.
        Directory.CreateDirectory("F:\dof5_barvni_utm_tif_onedir")
        File.WriteAllText("F:\dof5_barvni_utm_tif_onedir/a.tfw", "1.000000" & vbCrLf & "0.000000" & vbCrLf & "0.000000" & vbCrLf & "-1.000000" & vbCrLf & "417929.50" & vbCrLf & "7121500.0" & vbCrLf)
        File.WriteAllText("F:\dof5_barvni_utm_tif_onedir/b.tfw", "0.5" & vbCrLf & "0" & vbCrLf & "0" & vbCrLf & "-0.5" & vbCrLf & "5383000.25" & vbCrLf & "5098000" & vbCrLf)
        Using form As New Form1
            Run(form, AddressOf form.PopraviToolStripMenuItem.PerformClick)
            ' DataSource is a DataTable with one row per file and its base name in "name". The
            ' names are sorted because the listing order is not fixed.
            Dim rows = DirectCast(form.DataGridView1.DataSource, DataTable).Rows.Cast(Of DataRow)
            Assert.Equal({"a", "b"}, rows.Select(Function(r) CStr(r("name"))).OrderBy(Function(n) n))
        End Using
        ' X 417929.5 − 5000000 = −4582070.5 and Y 7121500 − 5000000 = 2121500. Scales are written
        ' with eight decimals, rotations as 0.0 and coordinates with six, using dots even under
        ' sl-SI.
        Assert.Equal("1.00000000" & vbCrLf & "0.0" & vbCrLf & "0.0" & vbCrLf & "-1.00000000" & vbCrLf & "-4582070.500000" & vbCrLf & "2121500.000000" & vbCrLf, File.ReadAllText("D:\Podatki\out\a.tfw"))
        ' For b, 5383000.25 drops to 383000.25 and 5098000 to 98000. Its 0.5 scale keeps its sign
        ' on both lines.
        Assert.Equal("0.50000000" & vbCrLf & "0.0" & vbCrLf & "0.0" & vbCrLf & "-0.50000000" & vbCrLf & "383000.250000" & vbCrLf & "98000.000000" & vbCrLf, File.ReadAllText("D:\Podatki\out\b.tfw"))
    End Sub

    <Fact>
    Public Sub SameDirTfw_ReadsTheDecimalCommaUnderADotCulture()
        UseTfwFolder()
        ' Replaces the sl-SI culture set just above. The expected output matches the sl-SI case,
        ' so parsing and writing do not follow the thread culture.
        Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("en-US")
        File.WriteAllText(Directory.CreateDirectory("F:\dof5_barvni_utm_tif_onedir").FullName & "/a.tfw", "0.5" & vbCrLf & "0" & vbCrLf & "0" & vbCrLf & "-0.5" & vbCrLf & "5383000.25" & vbCrLf & "5098000" & vbCrLf)
        Using form As New Form1
            Run(form, AddressOf form.PopraviToolStripMenuItem.PerformClick)
        End Using
        Assert.Equal("0.50000000" & vbCrLf & "0.0" & vbCrLf & "0.0" & vbCrLf & "-0.50000000" & vbCrLf & "383000.250000" & vbCrLf & "98000.000000" & vbCrLf, File.ReadAllText("D:\Podatki\out\a.tfw"))
    End Sub

    <Fact>
    Public Sub SameDirTfw_StopsWhenAnOutputCannotBeWritten()
        UseTfwFolder()
        ' A folder with the output file's name makes writing a.tfw fail. The grid then stays
        ' unbound, so the job stops before filling it.
        Directory.CreateDirectory("D:\Podatki\out\a.tfw")
        File.WriteAllText(Directory.CreateDirectory("F:\dof5_barvni_utm_tif_onedir").FullName & "/a.tfw", "1" & vbCrLf & "0" & vbCrLf & "0" & vbCrLf & "-1" & vbCrLf & "5417929.5" & vbCrLf & "7121500" & vbCrLf)
        Using form As New Form1
            Run(form, AddressOf form.PopraviToolStripMenuItem.PerformClick)
            Assert.Null(form.DataGridView1.DataSource)
        End Using
    End Sub

    <Fact>
    Public Sub SubDirTfw_RewritesXAndYPlus5000000AndKeepsABackup()
        UseTfwFolder()
        ' One folder holds a CrLf file and the other an LF file with no final newline, to show
        ' both line endings are read.
        Dim crlf = Directory.CreateDirectory("F:\dof_cb_gk_tif/crlf").FullName, lf = Directory.CreateDirectory("F:\dof_cb_gk_tif/lf").FullName
        Dim a = "1.000000" & vbCrLf & "0.000000" & vbCrLf & "0.000000" & vbCrLf & "-1.000000" & vbCrLf & "417929.50" & vbCrLf & "7121500.0" & vbCrLf
        Dim b = "0.5" & vbLf & "0" & vbLf & "0" & vbLf & "-0.5" & vbLf & "383000.25" & vbLf & "98000"
        File.WriteAllText(Path.Combine(crlf, "a.tfw"), a)
        File.WriteAllText(Path.Combine(lf, "b.tfw"), b)
        Using form As New Form1
            Run(form, AddressOf form.ToolStripMenuItem1.PerformClick)
            Assert.Equal(2, DirectCast(form.DataGridView1.DataSource, DataTable).Rows.Count)
        End Using
        ' Here 5000000 is added: 417929.5 becomes 5417929.5 and 7121500 becomes 12121500. The file
        ' is rewritten in place with CrLf lines.
        Assert.Equal("1.00000000" & vbCrLf & "0.0" & vbCrLf & "0.0" & vbCrLf & "-1.00000000" & vbCrLf & "5417929.500000" & vbCrLf & "12121500.000000" & vbCrLf, File.ReadAllText(Path.Combine(crlf, "a.tfw")))
        ' The .bak2 copy holds the original text byte for byte.
        Assert.Equal(a, File.ReadAllText(Path.Combine(crlf, "a.tfw.bak2")))
        ' The LF input comes back with CrLf and a final newline: 383000.25 + 5000000 = 5383000.25
        ' and 98000 + 5000000 = 5098000.
        Assert.Equal("0.50000000" & vbCrLf & "0.0" & vbCrLf & "0.0" & vbCrLf & "-0.50000000" & vbCrLf & "5383000.250000" & vbCrLf & "5098000.000000" & vbCrLf, File.ReadAllText(Path.Combine(lf, "b.tfw")))
        Assert.Equal(b, File.ReadAllText(Path.Combine(lf, "b.tfw.bak2")))
    End Sub

    <Fact>
    Public Sub SubDirTfw_KeepsTheOriginalWhenItsBackupCannotBeWritten()
        UseTfwFolder()
        Dim original = "1" & vbCrLf & "0" & vbCrLf & "0" & vbCrLf & "-1" & vbCrLf & "417929.5" & vbCrLf & "7121500" & vbCrLf
        ' A folder named a.tfw.bak2 blocks the backup. Parent.FullName is the dof_cb_gk_tif
        ' folder, so a.tfw lands next to it.
        File.WriteAllText(Directory.CreateDirectory("F:\dof_cb_gk_tif/a.tfw.bak2").Parent.FullName & "/a.tfw", original)
        Using form As New Form1
            Run(form, AddressOf form.ToolStripMenuItem1.PerformClick)
            Assert.Null(form.DataGridView1.DataSource)
        End Using
        ' With the backup impossible, a.tfw must stay exactly as it was.
        Assert.Equal(original, File.ReadAllText("F:\dof_cb_gk_tif/a.tfw"))
    End Sub

    <Fact>
    Public Sub SubDirTfw_StopsAtAFileWithFewerThanSixValues()
        UseTfwFolder()
        ' top is used as a relative name, which works because the current directory was set above.
        Dim top = "F:\dof_cb_gk_tif", [sub] = Directory.CreateDirectory("F:\dof_cb_gk_tif/sub").FullName
        File.WriteAllText(Path.Combine(top, "a.tfw"), "1" & vbCrLf & "0" & vbCrLf & "0" & vbCrLf & "-1" & vbCrLf & "417929.5" & vbCrLf & "7121500" & vbCrLf)
        ' Mono lists a folder's own files before those of its sub-folders, so a.tfw comes first.
        File.WriteAllText(Path.Combine([sub], "bad.tfw"), "1" & vbCrLf & "0" & vbCrLf)
        Using form As New Form1
            Run(form, AddressOf form.ToolStripMenuItem1.PerformClick)
            Assert.Null(form.DataGridView1.DataSource)
        End Using
        ' a.tfw, handled before the bad file, keeps its rewrite. Nothing done before the stop is
        ' undone.
        Assert.Equal("1.00000000" & vbCrLf & "0.0" & vbCrLf & "0.0" & vbCrLf & "-1.00000000" & vbCrLf & "5417929.500000" & vbCrLf & "12121500.000000" & vbCrLf, File.ReadAllText(Path.Combine(top, "a.tfw")))
        ' The two-value file is neither changed nor backed up.
        Assert.Equal("1" & vbCrLf & "0" & vbCrLf, File.ReadAllText(Path.Combine([sub], "bad.tfw")))
        Assert.False(File.Exists(Path.Combine([sub], "bad.tfw.bak2")))
    End Sub

    <Fact>
    Public Sub MoveFiles_FillsFoldersOf1000()
        Dim from = NewFolder("from")
        ' 1001 files are one more than a folder takes, so a second folder is needed.
        For i = 1 To 1001
            File.WriteAllText(Path.Combine(from, i & ".txt"), "")
        Next
        Using form As New Form1
            form.TextBox1.Text = from
            Run(form, AddressOf form.MoveFilesIntoSeperateFoldersToolStripMenuItem.PerformClick)
        End Using
        ' Only the top level of From is checked: every file left it.
        Assert.Empty(Directory.GetFiles(from))
        ' Folder 1 takes the first 1000 files and folder 1001 the one left over.
        Assert.Equal(1000, Directory.GetFiles(Path.Combine(from, "1")).Length)
        Assert.Single(Directory.GetFiles(Path.Combine(from, "1001")))
    End Sub

    <Fact>
    Public Sub MoveFiles_AfterAnotherJobInTheSameWindow()
        Dim from = NewFolder("from"), [to] = NewFolder("to")
        For i = 1 To 101
            File.WriteAllText(Path.Combine(from, i & ".txt"), "")
        Next
        Using form As New Form1
            ' The copy runs first in the same window, and it leaves its 101 files in From.
            RunWorker(form, form.Button1, from, [to])
            ' No done function is given, so the label and folders are checked as soon as the click
            ' returns.
            Run(form, AddressOf form.MoveFilesIntoSeperateFoldersToolStripMenuItem.PerformClick)
            ' The move reports "101/101 Done", without the spaces used in the text job's label.
            ' The copy that ran before did not block it.
            Assert.Equal("101/101 Done", form.Label1.Text)
        End Using
        Assert.Equal(101, Directory.GetFiles(Path.Combine(from, "1")).Length)
    End Sub

End Class
