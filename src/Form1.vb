' Provides the form's file tasks, each started from a button or menu item: copying every file
' under a source tree into one flat target folder, appending the text of the source folder's
' top-level files into one output file, shifting the last two values of .tfw world files by
' 5,000,000, and moving top-level files into numbered subfolders of 1000. The two button tasks
' fill the shared CopyClass instance c with folders and a file list and pass it to a
' BackgroundWorker. DoWork reads it only through e.Argument, while the shared progress handler
' reads c.FilesCount for its label. Both .tfw procedures write through SaveTextToFile, which
' returns False and a message instead of throwing.
Imports Microsoft.VisualBasic.FileIO

Public Class Form1
    ''' <summary>
    ''' Replaced on every button click, read by the progress handler on the UI thread, and set to
    ''' Nothing by the completion handler.
    ''' </summary>
    Public c As CopyClass

#Region "Kopiranje do 1 nivoja - deluje"
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' RunWorkerAsync throws InvalidOperationException on a busy worker, so a second click
        ' while copying is ignored.
        If BackgroundWorker1.IsBusy Then Exit Sub
        c = New CopyClass
        c.DirFrom = TextBox1.Text
        c.DirTo = TextBox2.Text
        Dim fcoll As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' Full paths of all files in the source folder and in all of its subfolders.
        fcoll = My.Computer.FileSystem.GetFiles(c.DirFrom, FileIO.SearchOption.SearchAllSubDirectories, "*.*")
        ' c was created two lines above, so Files is Nothing and the first branch runs. With no
        ' files the upper bound is -1, giving an empty array and FilesCount 0. The Else branch
        ' would append the new paths starting at index FilesCount.
        If c.Files Is Nothing Then
            ReDim Preserve c.Files(fcoll.Count - 1)
            fcoll.CopyTo(c.Files, 0)
        Else
            ReDim Preserve c.Files(c.Files.GetUpperBound(0) + fcoll.Count)
            fcoll.CopyTo(c.Files, c.FilesCount)
        End If
        ' Element count, for example upper bound 2 for three files gives 3.
        c.FilesCount = c.Files.GetUpperBound(0) + 1
        ' ReportProgress throws unless this is True.
        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.RunWorkerAsync(c)
    End Sub

    Private Sub BackgroundWorker1_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim i As Integer = 0
        ' Runs on a worker thread, so it touches no controls and takes all its data from
        ' e.Argument.
        For Each datoteka In DirectCast(e.Argument, CopyClass).Files
            i += 1
            ' The target name keeps only the file name. When two subfolders hold files of the same
            ' name, only the first one listed is copied, and files already in the target are never
            ' overwritten.
            If System.IO.File.Exists(System.IO.Path.Combine(CType(e.Argument, CopyClass).DirTo, System.IO.Path.GetFileName(datoteka))) = False Then

                FileCopy(datoteka, System.IO.Path.Combine(DirectCast(e.Argument, CopyClass).DirTo, System.IO.Path.GetFileName(datoteka)))
            End If
            ' For example, file 3 of 8 gives 37.5, which CInt rounds to even as 38. The index goes
            ' as UserState for the label.
            BackgroundWorker1.ReportProgress(CInt((i / DirectCast(e.Argument, CopyClass).FilesCount) * 100), i)
        Next
        ' Shown by the completion handler's message box.
        e.Result = "Finished"
    End Sub
#End Region


#Region "Vse v en file(besedilna)"
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim codes As String() = {"a23", "a24", "a25", "a26",
                                 "b22", "b23", "b24", "b25", "b26", "b27",
                                 "c21", "c22", "c23", "c24", "c25", "c26",
                                 "d22"}

        If BackgroundWorker2.IsBusy Then Exit Sub
        c = New CopyClass
        c.DirFrom = TextBox1.Text
        c.DirTo = TextBox2.Text
        Dim fcoll As System.Collections.ObjectModel.ReadOnlyCollection(Of String)
        ' Unlike the copy task, only files directly in the source folder are listed.
        fcoll = My.Computer.FileSystem.GetFiles(c.DirFrom, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
        If c.Files Is Nothing Then
            ReDim Preserve c.Files(fcoll.Count - 1)
            fcoll.CopyTo(c.Files, 0)
        Else
            ReDim Preserve c.Files(c.Files.GetUpperBound(0) + fcoll.Count)
            fcoll.CopyTo(c.Files, c.FilesCount)
        End If
        c.FilesCount = c.Files.GetUpperBound(0) + 1
        BackgroundWorker2.WorkerReportsProgress = True
        BackgroundWorker2.RunWorkerAsync(c)

    End Sub

    Private Sub BackgroundWorker2_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker2.DoWork
        Dim FilesCount As Long = 0
        Dim ErrorCount As Long = 0

        For Each datoteka As String In DirectCast(e.Argument, CopyClass).Files
            FilesCount += 1
            Dim FileCont As String = My.Computer.FileSystem.ReadAllText(datoteka)
            Dim outName = System.IO.Path.Combine(DirectCast(e.Argument, CopyClass).DirTo, "output.txt")

            ' Append mode creates output.txt if needed and adds each file's text plus CRLF, so a
            ' second run adds to the earlier output.
            My.Computer.FileSystem.WriteAllText(outName, (FileCont & vbCrLf), True)

            BackgroundWorker2.ReportProgress(CInt((FilesCount / DirectCast(e.Argument, CopyClass).FilesCount) * 100), FilesCount)

        Next
        e.Result = "Št. errorjev: " & ErrorCount
    End Sub
#End Region

#Region " Backgroundworker progress_changed/completed procedure"
    ''' <summary>
    ''' Runs on the UI thread for both workers, so it can set controls. With UserState 3 and eight
    ''' files the label reads "3 / 8 Done".
    ''' </summary>
    Private Sub BackgroundWorker_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged, BackgroundWorker2.ProgressChanged
        ProgressBar1.Value = e.ProgressPercentage
        Label1.Text = CStr(e.UserState) & " / " & CStr(c.FilesCount) & " Done"
    End Sub

    Private Sub BackgroundWorker_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted, BackgroundWorker2.RunWorkerCompleted
        ' Reading Result after DoWork has thrown raises a TargetInvocationException here instead
        ' of showing a message.
        MsgBox(e.Result)
        ' c is cleared only after both workers complete, because progress events read c.FilesCount.
        If Not BackgroundWorker1.IsBusy AndAlso Not BackgroundWorker2.IsBusy Then c = Nothing
    End Sub
#End Region

#Region "Correct the .tfw values in same dir (deluje)"
    Private Sub SameDirProcedure(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopraviToolStripMenuItem.Click
        ' The values are read with the Slovenian decimal comma, whatever the machine's culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sl-SI")
        ' One column per world-file line plus the file name, filled in the same order by the rows
        ' below.
        Dim tt As New DataTable 'datatable to display on datagridview
        tt.Columns.Add("0") 'world line 1
        tt.Columns.Add("1") 'rotation 2
        tt.Columns.Add("2") 'rotation 3
        tt.Columns.Add("3") 'world line 4
        tt.Columns.Add("x") 'line x 5
        tt.Columns.Add("y") 'line y 6
        tt.Columns.Add("name") 'name of file
        Dim tiDrugi As String

        ' Only .tfw files directly in this fixed folder are read.
        For Each fileName As String In System.IO.Directory.GetFiles("F:\dof5_barvni_utm_tif_onedir", "*.tfw")
            ' Joining the lines with ";" turns the file into one record. The parser then splits it
            ' into the six values, plus an empty last field when the file ends with a line break.
            Dim FileCont As String = My.Computer.FileSystem.ReadAllText(fileName).Replace(vbCr & vbLf, ";")
            Dim del As String = ";"
            Dim afterArr() As String
            Dim TxtReader As New System.IO.StringReader(FileCont)

            Using txtparse As New TextFieldParser(TxtReader)
                txtparse.SetDelimiters(New String() {del})

                ' Only the fields of the last record are kept in afterArr.
                While Not txtparse.EndOfData
                    afterArr = txtparse.ReadFields
                End While
            End Using

            'UnitWorld.tfw: Document1 upgradirano 
            'affine transformation coefficients
            '12.000000
            '0.000000
            '0.000000
            '12.000000
            '383000.000000
            '98000.000000

            'UnitWorld.tfw: DOF iz OD.zip (Translate -5000000, verjetno barvni) No of Grids =00
            '1.000000
            '0.000000
            '0.000000
            '-1.000000
            '417929.50
            '7121500.0

            tiDrugi = CDbl(afterArr(0).Replace(".", ",")).ToString("0.00000000").Replace(",", ".") + vbCrLf + CDbl(afterArr(1).Replace(".", ",")).ToString("0.0").Replace(",", ".") + vbCrLf + CDbl(afterArr(2).Replace(".", ",")).ToString("0.0").Replace(",", ".") + vbCrLf + CDbl(afterArr(3).Replace(".", ",")).ToString("0.00000000").Replace(",", ".") + vbCrLf + (CDbl(afterArr(4).Replace(".", ",")) - 5000000).ToString("0.000000").Replace(",", ".") + vbCrLf + (CDbl(afterArr(5).Replace(".", ",")) - 5000000).ToString("0.000000").Replace(",", ".") + vbCrLf

            ' Output goes to a separate folder under the same file name, so the source .tfw files
            ' are left as they are. A failed write is shown and ends the task.
            Dim ErrInfo As String = ""
            ' tiDrugi holds the six values as text. Dots become commas before CDbl because sl-SI
            ' uses the comma as its decimal mark, and the formatted commas become dots again. For
            ' example, 383000.000000 minus 5000000 is written as -4617000.000000, and a rotation
            ' of 0.000000 as 0.0. The output folder must already exist, or the write fails and its
            ' message is shown.
            If Not SaveTextToFile(tiDrugi, "D:\Podatki\out\" & System.IO.Path.GetFileName(fileName), ErrInfo) Then
                MsgBox(ErrInfo)
                Exit Sub
            End If
            Dim Newrow As DataRow
            Newrow = tt.NewRow() 'create data row object to populate for datagridview
            ' Recomputed the same way as the saved text, so the grid shows what was written.
            Newrow(0) = (CDbl(afterArr(0).Replace(".", ",")).ToString("0.00000000")).Replace(",", ".")
            Newrow(1) = CDbl(afterArr(1).Replace(".", ",")).ToString("0.0").Replace(",", ".")
            Newrow(2) = CDbl(afterArr(2).Replace(".", ",")).ToString("0.0").Replace(",", ".")
            Newrow(3) = CDbl(afterArr(3).Replace(".", ",")).ToString("0.00000000").Replace(",", ".")
            Newrow(4) = ((CDbl(afterArr(4).Replace(".", ",")) - 5000000).ToString("0.000000")).Replace(",", ".")
            Newrow(5) = ((CDbl(afterArr(5).Replace(".", ",")) - 5000000).ToString("0.000000")).Replace(",", ".")
            Newrow(6) = System.IO.Path.GetFileNameWithoutExtension(fileName) 'name of file
            tt.Rows.Add(Newrow)
        Next
        ' The grid is set only when every file has been processed; an early Exit Sub leaves it
        ' unchanged.
        DataGridView1.DataSource = tt
    End Sub
#End Region

#Region "Correct the .tfw values in all sub dirs (deluje)"
    ''' <summary>
    ''' Unlike the procedure above, this one searches every subfolder, adds 5,000,000 instead of
    ''' subtracting it, and rewrites each .tfw file in place.
    ''' </summary>
    Private Sub SubDirProcedure(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ToolStripMenuItem1.Click
        ' The values are read with the Slovenian decimal comma, whatever the machine's culture.
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("sl-SI")

        Dim tt As New DataTable 'datatable to display on datagridview
        tt.Columns.Add("0") 'world line 1
        tt.Columns.Add("1") 'rotation 2
        tt.Columns.Add("2") 'rotation 3
        tt.Columns.Add("3") 'world line 4
        tt.Columns.Add("x") 'line x 5
        tt.Columns.Add("y") 'line y 6
        tt.Columns.Add("name") 'name of file
        Dim tiCor As String

        For Each fileName As String In System.IO.Directory.GetFiles("F:\dof_cb_gk_tif", "*.tfw", System.IO.SearchOption.AllDirectories)
            ' Lone LF line ends are replaced too, so files with either line-end style become one
            ' record.
            Dim FileCont As String = My.Computer.FileSystem.ReadAllText(fileName).Replace(vbCr & vbLf, ";").Replace(vbLf, ";")
            Dim del As String = ";"
            Dim afterArr() As String
            Dim TxtReader As New System.IO.StringReader(FileCont)

            Using txtparse As New TextFieldParser(TxtReader)
                txtparse.SetDelimiters(New String() {del})

                While Not txtparse.EndOfData
                    afterArr = txtparse.ReadFields
                End While
            End Using

            'UnitWorld.tfw: Document1 upgradirano 
            'affine transformation coefficients
            '12.000000
            '0.000000
            '0.000000
            '12.000000
            '383000.000000
            '98000.000000

            'UnitWorld.tfw: DOF iz OD.zip
            '1.000000
            '0.000000
            '0.000000
            '-1.000000
            '417929.50
            '7121500.0

            Try
                ' For example, -4582070.5 plus 5000000 is written as 417929.500000, and a scale of
                ' 1 as 1.00000000. A short field array or a non-numeric value throws into the
                ' Catch.
                tiCor = CDbl(afterArr(0).Replace(".", ",")).ToString("0.00000000").Replace(",", ".") + vbCrLf + CDbl(afterArr(1).Replace(".", ",")).ToString("0.0").Replace(",", ".") + vbCrLf + CDbl(afterArr(2).Replace(".", ",")).ToString("0.0").Replace(",", ".") + vbCrLf + CDbl(afterArr(3).Replace(".", ",")).ToString("0.00000000").Replace(",", ".") + vbCrLf + (CDbl(afterArr(4).Replace(".", ",")) + 5000000).ToString("0.000000").Replace(",", ".") + vbCrLf + (CDbl(afterArr(5).Replace(".", ",")) + 5000000).ToString("0.000000").Replace(",", ".") + vbCrLf
            Catch ex As System.Exception 'bug: The IO.TextReader did not read till the end of the file 
                ' Shows the first 1001 characters with their codes, one message box each; an empty
                ' file shows none. Exit Sub then ends the whole procedure, leaving files already
                ' rewritten as they are and the grid unset.
                Dim content As String = My.Computer.FileSystem.ReadAllText(fileName)
                For i As Integer = 0 To Math.Min(1000, content.Length - 1)
                    MsgBox(content.Substring(i, 1) & " : " & Asc(content.Substring(i, 1)))
                Next
                Exit Sub
            End Try

            ' The backup of the file's original text is written first. A failed write is shown and
            ' ends the task, so the original is not overwritten when its backup failed.
            Dim ErrInfo As String = ""
            ' Because the original is overwritten, running this twice adds 5,000,000 twice, and
            ' the second run's .bak2 holds the once-shifted values.
            If Not SaveTextToFile(My.Computer.FileSystem.ReadAllText(fileName), fileName & ".bak2", ErrInfo) OrElse Not SaveTextToFile(tiCor, fileName, ErrInfo) Then
                MsgBox(ErrInfo)
                Exit Sub
            End If
            Dim Newrow As DataRow
            Newrow = tt.NewRow() 'create data row object to populate for datagridview
            Newrow(0) = (CDbl(afterArr(0).Replace(".", ",")).ToString("0.00000000")).Replace(",", ".")
            Newrow(1) = CDbl(afterArr(1).Replace(".", ",")).ToString("0.0").Replace(",", ".")
            Newrow(2) = CDbl(afterArr(2).Replace(".", ",")).ToString("0.0").Replace(",", ".")
            Newrow(3) = CDbl(afterArr(3).Replace(".", ",")).ToString("0.00000000").Replace(",", ".")
            Newrow(4) = ((CDbl(afterArr(4).Replace(".", ",")) + 5000000).ToString("0.000000")).Replace(",", ".")
            Newrow(5) = ((CDbl(afterArr(5).Replace(".", ",")) + 5000000).ToString("0.000000")).Replace(",", ".")
            Newrow(6) = System.IO.Path.GetFileNameWithoutExtension(fileName) 'name of file
            tt.Rows.Add(Newrow)
        Next
        DataGridView1.DataSource = tt
    End Sub
#End Region


    ''' <summary>
    ''' StreamWriter replaces any existing file. Any failure returns False, with its message in
    ''' ErrInfo, instead of throwing.
    ''' </summary>
    Public Function SaveTextToFile(ByVal strData As String, ByVal FullPath As String, Optional ByRef ErrInfo As String = "") As Boolean
        ' Set to True only after the write and Close have both succeeded.
        Dim bAns As Boolean = False
        Dim objWriter As System.IO.StreamWriter
        Try
            ' This constructor writes UTF-8 without a byte order mark.
            objWriter = New System.IO.StreamWriter(FullPath)
            objWriter.Write(strData)
            objWriter.Close()
            bAns = True
        Catch Ex As Exception
            ErrInfo = Ex.Message

        End Try
        Return bAns
    End Function

    Private Sub MoveFilesIntoSeperateFoldersToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles MoveFilesIntoSeperateFoldersToolStripMenuItem.Click
        ' The file count sets the bar's range; the loop below lists the folder again and moves
        ' each file as it goes.
        ProgressBar1.Maximum = My.Computer.FileSystem.GetFiles(TextBox1.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.*").Count
        ProgressBar1.Value = 0
        Dim counter As Integer
        Dim folder As String
        For Each DobljenFile As String In My.Computer.FileSystem.GetFiles(TextBox1.Text, FileIO.SearchOption.SearchTopLevelOnly, "*.*")
            counter += 1
            Select Case counter
                ' A new folder, named after the counter, starts at files 1, 1001, 2001 and so on
                ' up to 6001. For example, 2500 files go 1000 to folder "1", 1000 to "1001" and
                ' 500 to "2001". Files past 7000 stay in "6001".
                Case 1, 1000 + 1, 2000 + 1, 3000 + 1, 4000 + 1, 5000 + 1, 6000 + 1
                    folder = System.IO.Path.Combine(TextBox1.Text, CStr(counter))
                    My.Computer.FileSystem.CreateDirectory(folder)
            End Select
            ' Move throws if a file of that name is already in the numbered folder.
            System.IO.File.Move(DobljenFile, System.IO.Path.Combine(folder, System.IO.Path.GetFileName(DobljenFile)))
            ProgressBar1.Value += 1
            Label1.Text = CStr(ProgressBar1.Value) & "/" & CStr(ProgressBar1.Maximum) & " Done"
        Next
        MsgBox("finished")
    End Sub

    ''' <summary>
    ''' Carries the folders and file list from a button handler to its worker as the RunWorkerAsync
    ''' argument.
    ''' </summary>
    Public Class CopyClass
        Public DirFrom As String
        Public DirTo As String
        Public Files() As String
        ''' <summary>
        ''' Equal to the length of Files, and used as the divisor for the progress percentage.
        ''' </summary>
        Public FilesCount As Long
    End Class

    Public Class ReportProgress
        Public Records As Long
        Public Errors As Long
    End Class

End Class
