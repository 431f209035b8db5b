Imports MS.WindowsAPICodePack.Internal

''' <summary>Drives frmMAIN through its own handlers, the way a user does.</summary>
Public Class FormTests
    <Fact>
    Public Sub TheWindowOpensWithStartMoveAndDeleteDisabled()
        Settings.WindowLocation = New Point(-1, -1)
        ' An empty folder leaves nothing to search, so Start is expected to stay disabled.
        Using form = OpenForm("")
            Assert.Equal("Recursive finder of corrupted PDF files", form.Text)
            Assert.Equal({"File status", "Filename", "Size"}, form.lstFILES.Columns.Cast(Of ColumnHeader).Select(Function(c) c.Text))
            Assert.NotNull(form.btnBF.Image)
            Assert.False(form.btnSTART.Enabled)
            ' Move and Delete become enabled only once a search has listed files, as
            ' StartChecksEveryPdfBelowTheFolder shows.
            Assert.False(form.btnMOVE.Enabled)
            Assert.False(form.btnDELETE.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub TheWindowComesBackWhereItWasClosed()
        Dim folder = NewFolder()
        ' Location, size and state are all set before the form is built, so it opens with them.
        Settings.WindowLocation = New Point(40, 50)
        Settings.WindowSize = New Size(700, 420)
        Settings.WindowState = FormWindowState.Normal
        Using form = OpenForm(folder)
            Assert.Equal(New Point(40, 50), form.Location)
            Assert.Equal(New Size(700, 420), form.Size)
            Assert.Equal(folder, form.txtPATH.Text)
            Assert.True(form.btnSTART.Enabled)
            ' Moving the window after it opened checks that closing saves the current location
            ' rather than the one it started with.
            form.Location = New Point(60, 70)
            form.Close()
        End Using
        ' Checked once the form is gone, so these are the values it wrote back to the shared
        ' settings.
        Assert.Equal(New Point(60, 70), Settings.WindowLocation)
        Assert.Equal(FormWindowState.Normal, CType(Settings.WindowState, FormWindowState))
    End Sub

    <Fact>
    Public Sub TheBrowseButtonChoosesTheFolderToSearch()
        Dim folder = MakeTree()
        Using form = OpenForm("")
            ' The dialog opens on the saved folder; OK takes it.
            Settings.StartFolder = folder
            ' The form opened with an empty path, so txtPATH can show this folder afterwards only
            ' if the dialog supplied it.
            AcceptDialog(AddressOf form.btnBF.PerformClick)
            Assert.Equal(folder, form.txtPATH.Text)
            Assert.True(form.btnSTART.Enabled)
            Search(form)
            ' Five rows: the five PDFs from MakeTree, with notes.txt left out.
            Assert.Equal(5, form.lstFILES.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub StartChecksEveryPdfBelowTheFolder()
        Dim folder = MakeTree()
        Using form = OpenForm(folder)
            Dim reading As New List(Of String)
            ' Each time bwFILES reports progress, the current status-bar text is recorded on this
            ' thread.
            AddHandler form.bwFILES.ProgressChanged, Sub() reading.Add(form.ssSTATUS.Text)
            Search(form)
            ' A file with no header and a file with no page root count as CORRUPT, while the
            ' half-length copy is only MAY BE CORRUPT.
            Assert.Equal(New Dictionary(Of String, String) From {{"good.pdf", "OK"}, {"text.pdf", "CORRUPT"}, {"nopages.pdf", "CORRUPT"},
                                                                 {"password.pdf", "PASSWORD"}, {"truncated.pdf", "MAY BE CORRUPT"}}, Rows(form))
            Dim good = form.lstFILES.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "OK")
            ' 329 is the byte length of GoodPdf's one-page file; sizes below 1024 keep the Bytes
            ' unit with two decimals.
            Assert.Equal("329.00 Bytes", good.SubItems(2).Text)
            Assert.Contains(reading, Function(s) s.StartsWith("Now reading: " & folder))
            ' Only the two CORRUPT rows are counted; the PASSWORD and MAY BE CORRUPT files are
            ' processed but not counted as corrupt.
            Assert.Equal("5 files processed. 2 files are corrupt.", form.ssSTATUS.Text)
            Assert.True(form.btnMOVE.Enabled)
            Assert.True(form.btnDELETE.Enabled)
            ' Off Windows the taskbar calls are skipped.
            Assert.False(CoreHelpers.RunningOnWin7)
        End Using
    End Sub

    <Fact>
    Public Sub StartAgainCancelsTheSearch()
        Dim folder = NewFolder()
        ' 3000 pages per file makes each check slow enough for the second click to land while
        ' files are still being read.
        Dim slow = GoodPdf(3000)
        For i = 1 To 20
            File.WriteAllBytes(Path.Combine(folder, $"big{i}.pdf"), slow)
        Next
        Using form = OpenForm(folder)
            ' Cancel after the first folder scan ends but before the window hears of it: nothing
            ' is checked.
            form.btnSTART.PerformClick()
            ' Nothing pumps messages during this sleep, so the workers' completion events wait in
            ' the queue while the second click runs its handler.
            Threading.Thread.Sleep(200)
            form.btnSTART.PerformClick()
            WaitUntil(Function() Idle(form))
            Assert.True(form.btnSTART.Enabled)
            ' An empty list shows the run stopped before any file was checked.
            Assert.Empty(form.lstFILES.Items)

            form.btnSTART.PerformClick()
            ' This time the second click waits until bwFILES is running, so the cancel arrives
            ' partway through the checks.
            WaitUntil(Function() form.bwFILES.IsBusy)
            form.btnSTART.PerformClick()
            ' The caption changes at once, before the worker has stopped; Idle then waits for
            ' "&Start" to return.
            Assert.Equal("Cancelling...", form.btnSTART.Text)
            WaitUntil(Function() Idle(form))
            Assert.True(form.btnSTART.Enabled)
            ' Between 1 and 19 rows of the 20 files shows that checking ran for a while and then
            ' stopped early.
            Assert.InRange(form.lstFILES.Items.Count, 1, 19)
        End Using
    End Sub

    <Fact>
    Public Sub AHeaderClickSortsByThatColumnAndASecondClickReverses()
        Using form = OpenForm("")
            For Each name In {"b.pdf", "c.pdf", "a.pdf"}
                ' The rows are added directly, with the name in column 1, so no search is needed.
                form.lstFILES.Items.Add(New ListViewItem({"OK", name, "1"}))
            Next
            Dim names = Function() form.lstFILES.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(1).Text).ToArray()
            ' The header-click handler is private, so it is invoked through reflection with the
            ' arguments a click on column 1 would bring.
            CallPrivate(form, "lstFILES_ColumnClick", form.lstFILES, New ColumnClickEventArgs(1))
            ' The sorted column's header gains ">" when ascending and "<" once a second click
            ' reverses it.
            Assert.Equal("> Filename", form.ColumnHeader2.Text)
            Assert.Equal({"a.pdf", "b.pdf", "c.pdf"}, names())
            CallPrivate(form, "lstFILES_ColumnClick", form.lstFILES, New ColumnClickEventArgs(1))
            Assert.Equal("< Filename", form.ColumnHeader2.Text)
            Assert.Equal({"c.pdf", "b.pdf", "a.pdf"}, names())
        End Using
    End Sub

    <Fact>
    Public Sub MovePutsTheCorruptFilesInTheChosenFolder()
        Dim target = NewFolder()
        Using form = OpenForm(MakeTree())
            Search(form)
            ' Set before the click so the folder dialog opens on target and OK chooses it.
            Settings.MoveFolder = target
            AcceptDialog(AddressOf form.btnMOVE.PerformClick)
            ' The move runs on bwPROCFILES, which Idle also waits for.
            WaitUntil(Function() Idle(form))
            ' Only the two CORRUPT files are moved; the password-protected and possibly corrupt
            ' files stay where they are.
            Assert.Equal({"nopages.pdf", "text.pdf"}, Directory.GetFiles(target).Select(AddressOf Path.GetFileName).OrderBy(Function(n) n))
            Dim listed = Rows(form)
            Assert.Equal("MOVED", listed("text.pdf"))
            Assert.Equal("MOVED", listed("nopages.pdf"))
            Assert.Equal("OK", listed("good.pdf"))
            ' A file that is gone shows size "0".
            Assert.Equal("0", form.lstFILES.Items.Cast(Of ListViewItem).First(Function(i) i.Text = "MOVED").SubItems(2).Text)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteRemovesTheCorruptFiles()
        Dim folder = MakeTree()
        Using form = OpenForm(folder)
            Search(form)
            ' No AcceptDialog wraps this click, so Delete starts its work without showing a
            ' dialog.
            form.btnDELETE.PerformClick()
            WaitUntil(Function() Idle(form))
            ' Both corrupt files sat in sub1, so this shows the delete reaches files below the
            ' searched folder.
            Assert.False(File.Exists(Path.Combine(folder, "sub1", "text.pdf")))
            Assert.False(File.Exists(Path.Combine(folder, "sub1", "nopages.pdf")))
            Assert.True(File.Exists(Path.Combine(folder, "good.pdf")))
            Assert.Equal("DELETED", Rows(form)("text.pdf"))
            Assert.Equal("DELETED", Rows(form)("nopages.pdf"))
        End Using

        ' A Move that stopped at a name already in the target leaves the rest to Delete.
        Dim target = NewFolder()
        ' Both corrupt names are already taken in target before the move starts.
        File.WriteAllText(Path.Combine(target, "text.pdf"), "")
        File.WriteAllText(Path.Combine(target, "nopages.pdf"), "")
        folder = MakeTree()
        ' Plain text with a .pdf name, like text.pdf, so it is expected to be found corrupt and
        ' moved before the move reaches a clashing name.
        File.WriteAllText(Path.Combine(folder, "first.pdf"), "moved before the clash")
        Using form = OpenForm(folder)
            Search(form)
            Settings.MoveFolder = target
            AcceptDialog(AddressOf form.btnMOVE.PerformClick)
            ' The failed move shows an error box titled with the form and handler name;
            ' AcceptDialog dismisses it while waiting for the workers to finish.
            Assert.Equal("frmMAIN.bwPROCFILES_DoWork", AcceptDialog(Sub() WaitUntil(Function() Idle(form))))
            form.btnDELETE.PerformClick()
            WaitUntil(Function() Idle(form))
            Assert.Equal("MOVED", Rows(form)("first.pdf"))
            Assert.Equal("DELETED", Rows(form)("text.pdf"))
            Assert.Equal("DELETED", Rows(form)("nopages.pdf"))
            ' Three files: the two empty placeholders plus first.pdf, so no clashing file replaced
            ' a placeholder.
            Assert.Equal(3, Directory.GetFiles(target).Length)
        End Using
    End Sub

    <Fact>
    Public Sub ADoubleClickOpensTheRowsFile()
        Dim folder = NewFolder()
        Dim opened = Path.Combine(folder, "opened")
        ' The row's file is a shell script that creates a marker file, so whatever opens it leaves
        ' visible proof.
        Dim file = ExecutableScript(folder, "open.sh", $"touch '{opened}'")
        Using form = OpenForm("")
            Dim item = form.lstFILES.Items.Add(New ListViewItem({"OK", file, "1"}))
            item.Selected = True
            Dim bounds = item.Bounds
            ' A click count of 2 makes this a double click, placed 5 pixels into the item and
            ' halfway down its height.
            CallPrivate(form, "lstFILES_MouseDown", form.lstFILES, New MouseEventArgs(MouseButtons.Left, 2, bounds.X + 5, bounds.Y + bounds.Height \ 2, 0))
            ' The marker is the only sign that the file was opened; WaitUntil fails after 60
            ' seconds if it never appears.
            WaitUntil(Function() IO.File.Exists(opened))
        End Using
    End Sub

    <Fact>
    Public Sub TheLinksHandTheirAddressesOn()
        ' Mono hands no web address to a browser: Process.Start fails, and each link reports that in
        ' the program's error box instead of ending the program.
        Using form = OpenForm("")
            ' Each link's handler reports the failure in a box titled with the form and handler
            ' name, which AcceptDialog returns.
            Assert.Equal("frmMAIN.lnkABOUT_LinkClicked", AcceptDialog(Sub() CallPrivate(form, "lnkABOUT_LinkClicked", form.lnkABOUT, Nothing)))
            Assert.Equal("frmMAIN.lnkiText_LinkClicked", AcceptDialog(Sub() CallPrivate(form, "lnkiText_LinkClicked", form.lnkiText, Nothing)))
        End Using
    End Sub

    Private Shared Function ExecutableScript(ByVal folder As String, ByVal name As String, ByVal command As String) As String
        Dim file = Path.Combine(folder, name)
        IO.File.WriteAllText(file, "#!/bin/sh" & vbLf & command & vbLf)
        ' The script must be executable before anything can run it; WaitForExit ensures the mode
        ' is set before the path is returned.
        Process.Start("chmod", "+x " & file).WaitForExit()
        Return file
    End Function
End Class
