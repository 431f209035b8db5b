Imports System.Reflection
Imports System.Text
Imports System.Threading

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>Opens frmMAIN on the test's thread and drives it the way a user's clicks do.</summary>
Friend Module FormDriver
    ''' <summary>
    ''' Returns the shared MySettings.Default, so values a test writes here are the ones frmMAIN
    ''' reads when it is built, and the ones it writes back when it closes.
    ''' </summary>
    Friend ReadOnly Property Settings As Global.CorruptedPDFinder.My.MySettings
        Get
            Return Global.CorruptedPDFinder.My.MySettings.Default
        End Get
    End Property

    Friend Function OpenForm(ByVal startFolder As String) As frmMAIN
        ' BackgroundWorker raises progress and completion events through the context it captures
        ' when it starts, so installing a WindowsFormsSynchronizationContext here brings those
        ' events back to the test's thread, where DoEvents runs them.
        SynchronizationContext.SetSynchronizationContext(New WindowsFormsSynchronizationContext())
        ' Set before the form is constructed; the reopened-window test expects txtPATH to show
        ' this folder at once.
        Settings.StartFolder = startFolder
        Dim form As New frmMAIN
        form.Show()
        ' Lets the messages that Show queues, such as the Shown event, run before the caller
        ' inspects the form.
        Application.DoEvents()
        Return form
    End Function

    Friend Sub WaitUntil(ByVal done As Func(Of Boolean))
        Dim clock = Stopwatch.StartNew()
        ' Polls the condition and pumps messages between checks so that worker callbacks and timer
        ' ticks can run on this thread; after 60 seconds without success it throws
        ' TimeoutException rather than hanging the run.
        Do Until done()
            If clock.Elapsed.TotalSeconds > 60 Then Throw New TimeoutException()
            Application.DoEvents()
            ' The 5 ms pause keeps the loop from spinning the CPU between pumps.
            Thread.Sleep(5)
        Loop
    End Sub

    Friend Function Idle(ByVal form As frmMAIN) As Boolean
        ' A worker is no longer busy before its completion handler runs, so checking for the
        ' "&Start" caption as well waits until the handler that restores it has finished.
        Return Not form.bwDIRS.IsBusy AndAlso Not form.bwFILES.IsBusy AndAlso Not form.bwPROCFILES.IsBusy AndAlso form.btnSTART.Text = "&Start"
    End Function

    Friend Sub Search(ByVal form As frmMAIN)
        ' PerformClick runs the same Click handler that a user's click does; the wait then returns
        ' only after every worker has stopped.
        form.btnSTART.PerformClick()
        WaitUntil(Function() Idle(form))
    End Sub

    ''' <summary>Runs an action that opens a dialog, clicks OK in the dialog once it shows, and returns its title.</summary>
    Friend Function AcceptDialog(ByVal action As Action) As String
        Dim title As String = Nothing
        ' The action below may show a modal dialog and block, but the dialog's own message loop
        ' still dispatches this WinForms timer's ticks, which is how a tick can find the dialog
        ' and close it.
        Dim timer As New System.Windows.Forms.Timer With {.Interval = 200}
        AddHandler timer.Tick, Sub()
                                   ' Any open form other than frmMAIN is taken to be the dialog;
                                   ' while none is open, the tick just waits for the next one.
                                   Dim dialog = Application.OpenForms.Cast(Of Form).FirstOrDefault(Function(f) Not TypeOf f Is frmMAIN)
                                   If dialog Is Nothing Then Exit Sub
                                   ' Stopping first keeps a later tick from clicking into a second
                                   ' dialog; only the first title is returned, and Nothing if no
                                   ' dialog ever appeared.
                                   timer.Stop()
                                   title = dialog.Text
                                   ' The search walks nested controls so that buttons inside
                                   ' panels are found; First throws if no button is captioned
                                   ' "OK".
                                   AllControls(dialog).OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
                               End Sub
        timer.Start()
        ' Runs synchronously, so when the action opens a modal dialog, this returns only after a
        ' tick has clicked OK.
        action()
        timer.Dispose()
        Return title
    End Function

    Private Function AllControls(ByVal parent As Control) As IEnumerable(Of Control)
        ' Depth-first: each control comes before all of its descendants.
        Return parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    Friend Function CallPrivate(ByVal form As frmMAIN, ByVal name As String, ParamArray args() As Object) As Object
        ' Reflection reaches the form's non-public instance handlers; exceptions thrown by a
        ' handler arrive wrapped in TargetInvocationException, and GetMethod by name fails if
        ' overloads share the name.
        Return GetType(frmMAIN).GetMethod(name, BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(form, args)
    End Function

    ''' <summary>The list as filename => status text.</summary>
    Friend Function Rows(ByVal form As frmMAIN) As Dictionary(Of String, String)
        ' Keys are bare file names from column 1 and values are the status in the item text;
        ' ToDictionary throws on a repeated name, so the trees the tests build keep names unique.
        Return form.lstFILES.Items.Cast(Of ListViewItem).ToDictionary(Function(i) Path.GetFileName(i.SubItems(1).Text), Function(i) i.Text)
    End Function

    ''' <summary>A PDF of the given objects, numbered from 1, with its cross-reference table.</summary>
    Friend Function Pdf(ByVal objects As IList(Of String)) As Byte()
        Dim text As New StringBuilder("%PDF-1.4" & vbLf)
        Dim offsets As New List(Of Integer)
        For i = 0 To objects.Count - 1
            ' Offsets are taken before each object is appended; because the text is ASCII,
            ' character counts equal the byte offsets that a reader looks up through the xref
            ' table.
            offsets.Add(text.Length)
            text.Append($"{i + 1} 0 obj{vbLf}{objects(i)}{vbLf}endobj{vbLf}")
        Next
        Dim xref = text.Length
        ' The table starts at object 0, the free-list head, so it lists Count + 1 entries: three
        ' objects give "0 4" here and /Size 4 in the trailer.
        text.Append($"xref{vbLf}0 {objects.Count + 1}{vbLf}0000000000 65535 f {vbLf}")
        For Each offset In offsets
            ' Each entry is a ten-digit offset, generation 00000 and "n" for in use, with a space
            ' before the line feed to keep every entry the same width.
            text.Append($"{offset:D10} 00000 n {vbLf}")
        Next
        ' The trailer makes object 1 the root, and startxref gives the offset of the "xref"
        ' keyword recorded above.
        text.Append($"trailer{vbLf}<< /Size {objects.Count + 1} /Root 1 0 R >>{vbLf}startxref{vbLf}{xref}{vbLf}%%EOF{vbLf}")
        Return Encoding.ASCII.GetBytes(text.ToString())
    End Function

    Friend Function GoodPdf(Optional ByVal pages As Integer = 1) As Byte()
        ' Object 1 is the catalog and object 2 the page tree; pages are numbered from 3, so pages
        ' = 2 lists "3 0 R 4 0 R" with /Count 2.
        Dim objects As New List(Of String) From {"<< /Type /Catalog /Pages 2 0 R >>",
            $"<< /Type /Pages /Kids [{String.Join(" ", Enumerable.Range(3, pages).Select(Function(n) $"{n} 0 R"))}] /Count {pages} >>"}
        ' Identical page dictionaries, each naming object 2 as its parent.
        objects.AddRange(Enumerable.Repeat("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 612 792] >>", pages))
        Return Pdf(objects)
    End Function

    Friend Function NewFolder() As String
        ' A GUID in N format gives each caller a folder of its own under the temp path.
        Dim folder = Path.Combine(Path.GetTempPath(), "pdfinder-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' good.pdf; sub1: text.pdf (no header), nopages.pdf (no page root); sub1/sub2: password.pdf,
    ''' truncated.pdf and notes.txt.
    ''' </summary>
    Friend Function MakeTree() As String
        Dim root = NewFolder()
        ' One call creates both sub1 and sub2; sub1 is then taken as sub2's parent.
        Dim sub2 = Directory.CreateDirectory(Path.Combine(root, "sub1", "sub2")).FullName
        Dim sub1 = Path.GetDirectoryName(sub2)
        Dim good = GoodPdf()
        File.WriteAllBytes(Path.Combine(root, "good.pdf"), good)
        File.WriteAllText(Path.Combine(sub1, "text.pdf"), "just some text")
        File.WriteAllBytes(Path.Combine(sub1, "nopages.pdf"), Pdf({"<< /Type /Catalog >>"}))
        ' password.pdf is copied from a data folder that sits beside the test assembly.
        File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "data", "password.pdf"), Path.Combine(sub2, "password.pdf"))
        ' The first half of a good file keeps the header, while the cross-reference table and
        ' trailer at its end are cut off.
        File.WriteAllBytes(Path.Combine(sub2, "truncated.pdf"), good.Take(good.Length \ 2).ToArray())
        ' With no .pdf extension this file is expected to be passed over, so the five PDFs give
        ' the five rows that the tests count.
        File.WriteAllText(Path.Combine(sub2, "notes.txt"), "not a pdf")
        Return root
    End Function
End Module
