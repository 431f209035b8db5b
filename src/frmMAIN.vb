' Finds PDF files under a chosen folder, checks whether iTextSharp can open each one, lists the
' results, and can move or delete the files found corrupt. The work runs in three
' BackgroundWorkers in a fixed order. bwDIRS walks the folder tree and fills listFILECOL; its
' completion handler starts bwFILES, which opens each file and stores a corrupt code; bwFILES'
' completion handler turns the checked entries into list rows. bwPROCFILES later moves or deletes
' the entries marked CORRUPT, using MOVEFILES and moveDir set by the button handlers, and then
' rebuilds the list. The Start button's text doubles as the run state.
Imports System.IO
Imports System.ComponentModel
Imports System.Reflection
Imports it = iTextSharp.text.pdf

'https://www.nuget.org/packages/WindowsAPICodePack/
Imports Microsoft.WindowsAPICodePack.Shell.PropertySystem

Public Class frmMAIN
    ''' <summary>
    ''' Root folder for the recursive search, set from the saved StartFolder on load or from the
    ''' folder dialog.
    ''' </summary>
    Private sDir As String
    ''' <summary>
    ''' Target folder for moved files; it is set in btnMOVE_Click just before bwPROCFILES starts.
    ''' </summary>
    Private moveDir As String
    ''' <summary>
    ''' Column currently showing a "&gt; " or "&lt; " sort prefix; Nothing until the first column
    ''' click.
    ''' </summary>
    Private m_SortingColumn As ColumnHeader
    ''' <summary>
    ''' Buffer of rows built before one AddRange call. It must be ReDim'd to a single empty slot
    ''' before each rebuild, and it is set to Nothing afterwards.
    ''' </summary>
    Private lstNodeArray() As ListViewItem
    ''' <summary>
    ''' One entry per PDF found. bwDIRS writes it, bwFILES fills in codes and read flags,
    ''' bwPROCFILES updates statuses, and the completion handlers read it to build rows.
    ''' </summary>
    Public listFILECOL As List(Of clsFILECOL)
    ''' <summary>
    ''' Number of files coded CORRUPT in the current check. It is reset before bwFILES starts and
    ''' decides whether Move and Delete become available.
    ''' </summary>
    Private CORRUPTCOUNT As Integer
    ''' <summary>
    ''' Chooses bwPROCFILES' action: True moves files to moveDir, False sends them to the Recycle
    ''' Bin.
    ''' </summary>
    Private MOVEFILES As Boolean

    ''' <summary>
    ''' Opens PATH with its default handler through the shell, but only while the list has a
    ''' selected row.
    ''' </summary>
    Private Sub ProcessStartProcess(ByVal PATH As String)
        Try
            If lstFILES.SelectedItems.Count > 0 Then
                System.Diagnostics.Process.Start(PATH)
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Restores the saved bounds only when the saved top-left point lies on a connected screen.
    ''' Otherwise the default position is kept, but a maximized state is still restored.
    ''' </summary>
    Private Sub LoadWindowPosition()
        Try
            ' get last saved window position
            Dim pos As Point = My.Settings.WindowLocation

            ' if window has no position (first run of app) do nothing
            If pos.X = -1 And pos.Y = -1 Then Exit Sub

            ' window has a position - check if it lies on a screen
            Dim allScreens() As Screen
            ' Becomes True as soon as any screen's bounds contain the saved point. For example, a
            ' point at 2500,100 with a disconnected second monitor fails every check and stays
            ' False.
            Dim blnFound As Boolean = False

            allScreens = Screen.AllScreens

            For Each scrn As Screen In allScreens
                If scrn.Bounds.Contains(pos) Then
                    blnFound = True
                    Exit For
                End If
            Next scrn

            ' window cannot be placed on a screen - so keep the default position
            If Not blnFound Then
                ' if window has been maximized re-place it maximized
                If My.Settings.WindowState <> -1 Then
                    If My.Settings.WindowState = FormWindowState.Maximized Then
                        Me.WindowState = FormWindowState.Maximized
                    End If
                End If
            Else
                ' okay to place it using the location defined by the window
                Me.StartPosition = FormStartPosition.Manual
                ' StartPosition must be Manual first, or the form would ignore this Location when
                ' it is shown.
                Me.Location = pos
                Me.Size = My.Settings.WindowSize

                If My.Settings.WindowState <> -1 Then
                    If My.Settings.WindowState = FormWindowState.Maximized Then
                        Me.WindowState = FormWindowState.Maximized
                    End If
                End If
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>Formats a specified length of bytes to it's corresponding KB, MB, GB or TB equevilant</summary>
    ''' <param name="lngSize">Length in Bytes to format</param>
    ''' <returns>Return value described as "#.## [TYPE]"</returns>
    Public Function FormatFileSize(ByVal lngSize As Int64) As String
        ' The size is split into a rounded number and a unit label so both can be formatted
        ' separately.
        Dim dblSize As Double
        Dim strType As String

        Try
            ' Each Case picks the largest unit the size does not exceed. For example, 1536 is not
            ' < 1024 but is < 1048576, so 1536 / 1024 = 1.5 gives "1.50 KB".
            Select Case lngSize
                Case Is < 1024
                    dblSize = lngSize
                    strType = " Bytes"
                Case Is < 1048576
                    dblSize = Math.Round(lngSize / 1024, 2)
                    strType = " KB"
                Case Is < 1073741824
                    dblSize = Math.Round(lngSize / 1048576, 2)
                    strType = " MB"
                Case Is < 1099511627776
                    dblSize = Math.Round(lngSize / 1073741824, 2)
                    strType = " GB"
                Case Else
                    dblSize = Math.Round(lngSize / 1099511627776, 2)
                    strType = " TB"
            End Select

            ' "0.00" always shows two decimals, so 1024 bytes shows as "1.00 KB" and 5 bytes as
            ' "5.00 Bytes".
            Return dblSize.ToString("0.00") & strType 'this is why i broke out size and type. Im big on formatting.
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", _
                            MethodBase.GetCurrentMethod().DeclaringType.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On failure the raw byte count is returned without a unit.
            Return lngSize.ToString
        End Try
    End Function
    ''' <summary>Removes the path portion of a full path + file name</summary>
    ''' <param name="strFullPathPlusFileName">Full path + file name</param>
    ''' <returns>Returns the file name (otherwise entire info that was passed)</returns>
    ''' <remarks>Does not check to see if entire info that was passed is a valid file at all source or Target path</remarks>
    Public Function DoRemovePathRetFileName(ByVal strFullPathPlusFileName As String) As String
        ' Holds the pieces of the path after the split; the last piece is taken as the file name.
        Dim arrTemp() As String

        Try
            ' The path is split on "\" and on the system's directory separator (the same on
            ' Windows). A string with neither is returned whole; a trailing separator yields an
            ' empty name.
            arrTemp = strFullPathPlusFileName.Split(New Char() {"\"c, Path.DirectorySeparatorChar})
            ' For example, "C:\docs\a.pdf" splits into "C:", "docs" and "a.pdf", so "a.pdf" is
            ' returned.
            Return arrTemp(arrTemp.GetUpperBound(0))
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", _
                            MethodBase.GetCurrentMethod().DeclaringType.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            ' On failure the whole input is returned unchanged.
            Return strFullPathPlusFileName
        End Try
    End Function
    ''' <summary>
    ''' Returns "0" both for a missing file and on any error. After a move or delete, the entry's
    ''' old path therefore shows a size of "0".
    ''' </summary>
    Public Function GetFileSizeFormatted(ByVal strfileFullPathName As String) As String
        Try

            If File.Exists(strfileFullPathName) Then
                Dim d As New FileInfo(strfileFullPathName)
                Return FormatFileSize(d.Length)
            Else
                Return "0"
            End If
        Catch
            Return "0"
        End Try
    End Function
    ''' <summary>
    ''' Opening the file with PdfReader is the whole test: a successful open means OK. A failure is
    ''' classified by the exception's Source and exact Message text.
    ''' </summary>
    Public Function IsPDFCorrupt(ByVal strSource As String) As clsFILECOL.eCORRUPTCODE
        Dim r As it.PdfReader
        Dim IsKnownError As Boolean

        Try
            If File.Exists(strSource) Then
                ' The reader is closed and disposed right after opening so the file is not kept
                ' locked for a later move or delete.
                r = New it.PdfReader(strSource)
                r.Close()
                r.Dispose()
                r = Nothing
                Return clsFILECOL.eCORRUPTCODE.OK
            Else
                Return clsFILECOL.eCORRUPTCODE.NOT_FOUND
            End If
        Catch ex As Exception
            ' The match depends on iTextSharp's exact message wording; a differently worded
            ' message falls through to POSSIBLY_CORRUP.
            IsKnownError = (ex.Source = "itextsharp" And ex.Message = "Bad user password")
            If IsKnownError Then Return clsFILECOL.eCORRUPTCODE.PWD_PROTECTED

            ' Both a missing header signature and a missing page root count as definitely CORRUPT,
            ' so only these files are offered for moving or deletion.
            IsKnownError = (ex.Source = "itextsharp" And ex.Message = "PDF header signature not found.")
            If IsKnownError Then Return clsFILECOL.eCORRUPTCODE.CORRUPT

            IsKnownError = (ex.Source = "itextsharp" And ex.Message = "The document has no page root (meaning: it's an invalid PDF).")
            If IsKnownError Then Return clsFILECOL.eCORRUPTCODE.CORRUPT

            ' Any other failure is recorded as possibly corrupt; such files are shown in gold but
            ' are never moved or deleted.
            Return clsFILECOL.eCORRUPTCODE.POSSIBLY_CORRUP
        End Try
    End Function
    ''' <summary>
    ''' Runs on a worker thread and walks the folder tree depth-first with an explicit stack instead
    ''' of recursion. Subfolders are pushed in listed order, so the last one listed is scanned next.
    ''' </summary>
    Private Sub bwDIRS_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwDIRS.DoWork
        Dim stack As New Stack(Of String)
        Dim stackCUR As String
        Dim files() As String
        Dim folders() As String
        Dim folder As String

        Try
            ' A new list replaces the previous run's results, so entries and codes never carry
            ' over between runs.
            If Not listFILECOL Is Nothing Then listFILECOL = Nothing

            listFILECOL = New List(Of clsFILECOL)

            stack.Push(sDir)

            Do While stack.Count > 0
                stackCUR = stack.Pop

                ' Only files matching *.pdf in the current folder are collected; subfolders are
                ' reached through the stack.
                files = Directory.GetFiles(stackCUR, "*.pdf")

                For Each f As String In files
                    ' Each file starts unread, with an UNKNOWN code and no action taken; bwFILES
                    ' fills in the rest.
                    listFILECOL.Add(New clsFILECOL(f, False, clsFILECOL.eCORRUPTCODE.UNKNOWN, clsFILECOL.eSTATUS.NOACTION))
                Next

                folders = Directory.GetDirectories(stackCUR)

                For Each folder In folders
                    stack.Push(folder)
                Next

                ' Cancellation is noticed after each folder is scanned. Exit Do leaves the rest of
                ' the stack unscanned, and listFILECOL keeps what was found so far.
                If bwDIRS.CancellationPending Then
                    e.Cancel = True
                    ' Controls belong to the UI thread, so the button is reset through Invoke
                    ' rather than directly from the worker.
                    Me.Invoke(Sub()
                                  btnSTART.Enabled = True
                                  btnSTART.Text = "&Start"
                              End Sub)
                    Exit Do
                End If
            Loop
        Catch ex As System.Exception
            ' An exception from any folder, such as an inaccessible one, ends the whole scan here;
            ' the list keeps whatever was collected before it.
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", _
                            MethodBase.GetCurrentMethod().DeclaringType.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Checks each entry in list order on a worker thread. The progress value it reports is the
    ''' file index, not a percentage.
    ''' </summary>
    Private Sub bwFILES_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwFILES.DoWork
        Dim fileIndex As Integer = 0

        If Not listFILECOL Is Nothing Then
            For fileIndex = 0 To listFILECOL.Count - 1
                ' Progress is reported before the check so the status bar names the file now being
                ' opened.
                bwFILES.ReportProgress(fileIndex)
                listFILECOL(fileIndex).IsFileCorrupt = IsPDFCorrupt(listFILECOL(fileIndex).sFILE)

                If listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.CORRUPT Then
                    ' Only definite CORRUPT results are counted; password-protected and possibly
                    ' corrupt files are not.
                    CORRUPTCOUNT += 1
                End If

                ' bREAD marks a file as checked. Only checked files are listed afterwards, so a
                ' cancelled run shows just the files read before the stop.
                listFILECOL(fileIndex).bREAD = True

                ' Cancellation is checked after each file, so the file in progress always finishes
                ' and keeps its bREAD flag.
                If bwFILES.CancellationPending Then
                    e.Cancel = True
                    Exit Sub
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' Receives the file index in ProgressPercentage and turns it into a percentage, a counter and
    ''' the current file name.
    ''' </summary>
    Private Sub bwFILES_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bwFILES.ProgressChanged
        Dim index As Integer

        Try
            ' The percentage uses a 1-based position. For example, index 4 of 10 files gives (5 /
            ' 10) * 100 = 50, which fits the 0-100 Maximum set on load.
            pbProgress.Value = CInt(((e.ProgressPercentage + 1) / listFILECOL.Count) * 100)

            If MS.WindowsAPICodePack.Internal.CoreHelpers.RunningOnWin7 Then
                ' The taskbar progress receives the 0-based index against the file count, so it
                ' runs one step behind the form's bar.
                Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance.SetProgressValue(e.ProgressPercentage, listFILECOL.Count)
            End If

            index = e.ProgressPercentage + 1
            ' For example, this shows "5/10 [2]" when the fifth file is being read and two corrupt
            ' files have been found.
            ssPROGRESS.Text = index.ToString & "/" & listFILECOL.Count & " [" & CORRUPTCOUNT & "]"

            ' The bounds check keeps the index inside listFILECOL before the file name is read.
            If e.ProgressPercentage <= listFILECOL.Count - 1 Then ssSTATUS.Text = "Now reading: " & listFILECOL(e.ProgressPercentage).sFILE & " [" & GetFileSizeFormatted(listFILECOL(e.ProgressPercentage).sFILE) & "]"

            StatusStrip1.Update()
            StatusStrip1.Refresh()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Builds one row per checked entry, holding a status word, the path and the size. All rows are
    ''' added in one AddRange, and the buttons are then reset for the next step.
    ''' </summary>
    Private Sub bwFILES_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwFILES.RunWorkerCompleted
        Dim iCORRUPT As Integer
        Dim fileIndex As Integer
        Dim curRec As ListViewItem

        Try
            For fileIndex = 0 To listFILECOL.Count - 1
                If listFILECOL(fileIndex).bREAD Then
                    If listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.CORRUPT Then
                        ' Each corrupt code maps to a label and colour; an OK file keeps the
                        ' default colour.
                        curRec = New ListViewItem("CORRUPT")
                        curRec.ForeColor = Color.Red
                        ' iCORRUPT counts only the rows shown, so after a cancel it can be lower
                        ' than the total scanned.
                        iCORRUPT += 1
                    ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.NOT_FOUND Then
                        curRec = New ListViewItem("NOT FOUND")
                        curRec.ForeColor = Color.Red
                    ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.PWD_PROTECTED Then
                        curRec = New ListViewItem("PASSWORD")
                        curRec.ForeColor = Color.Fuchsia
                    ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.UNKNOWN Then
                        curRec = New ListViewItem("UNKNOWN")
                        curRec.ForeColor = Color.Red
                    ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.POSSIBLY_CORRUP Then
                        curRec = New ListViewItem("MAY BE CORRUPT")
                        curRec.ForeColor = Color.Gold
                    Else
                        curRec = New ListViewItem("OK")
                    End If

                    curRec.SubItems.Add(listFILECOL(fileIndex).sFILE)
                    curRec.SubItems.Add(GetFileSizeFormatted(listFILECOL(fileIndex).sFILE))
                    ' Slot 0 is Nothing only before the first row, so the first row fills the
                    ' single slot from the ReDim and each later row grows the array by one.
                    If Not lstNodeArray(0) Is Nothing Then ReDim Preserve lstNodeArray(lstNodeArray.GetUpperBound(0) + 1)
                    lstNodeArray(lstNodeArray.GetUpperBound(0)) = curRec
                    curRec = Nothing
                End If
            Next

            ' When no entry was read, slot 0 is still Nothing and nothing is added to the list.
            If Not lstNodeArray(0) Is Nothing Then lstFILES.Items.AddRange(lstNodeArray)
            lstNodeArray = Nothing

            lstFILES.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

            btnSTART.Text = "&Start"
            ssSTATUS.Text = lstFILES.Items.Count & " files processed. " & iCORRUPT.ToString & " files are corrupt."
            ssPROGRESS.Text = ""
            pbProgress.Value = 0

            If MS.WindowsAPICodePack.Internal.CoreHelpers.RunningOnWin7 Then
                Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance.SetProgressValue(0, 100)
                Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.NoProgress)
            End If


            ' Move and Delete are enabled only when the check found definite corruption; they stay
            ' disabled otherwise.
            If CORRUPTCOUNT > 0 Then
                btnMOVE.Enabled = True
                btnDELETE.Enabled = True
                btnMOVE.Focus()
                ' Defaults the action to delete until the Move button sets it to True.
                MOVEFILES = False
            End If

            Me.Cursor = Cursors.Default
            btnSTART.Enabled = True
            btnSTART.Text = "&Start"
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
            Me.Cursor = Cursors.Default
        End Try
    End Sub
    ''' <summary>
    ''' Location and size are saved only in the Normal state, so a maximized or minimized close
    ''' keeps the last restored bounds. The state itself is always saved for LoadWindowPosition.
    ''' </summary>
    Private Sub frmMAIN_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If Me.WindowState = FormWindowState.Normal Then
            ' save current window position
            My.Settings.WindowLocation = Me.Location
            My.Settings.WindowSize = Size
        End If

        My.Settings.WindowState = Me.WindowState
    End Sub
    ''' <summary>
    ''' Restores the window and the last start folder. A saved folder enables Start at once, without
    ''' going through the folder dialog.
    ''' </summary>
    Private Sub frmMAIN_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Dim dbpUI As System.Reflection.PropertyInfo = GetType(System.Windows.Forms.ListView).GetProperty("DoubleBuffered", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)

        LoadWindowPosition()

        pbProgress.Maximum = 100

        If My.Settings.StartFolder <> String.Empty Then
            txtPATH.Text = My.Settings.StartFolder
            sDir = txtPATH.Text
            btnSTART.Enabled = True
        End If
    End Sub
    ''' <summary>
    ''' Runs on the UI thread when the folder scan ends and starts the file check unless the run was
    ''' cancelled.
    ''' </summary>
    Private Sub bwDIRS_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwDIRS.RunWorkerCompleted
        ' A cancelled folder scan skips file checking entirely, also when Cancel was pressed
        ' after the scan's last check. The worker clears CancellationPending before this
        ' handler runs, so the button's "Cancelling..." text tells that case.
        If e.Cancelled Or btnSTART.Text = "Cancelling..." Then
            Me.Cursor = Cursors.Default
            btnSTART.Enabled = True
            btnSTART.Text = "&Start"
            Exit Sub
        End If

        ' These flags must be set before RunWorkerAsync, because ReportProgress and CancelAsync
        ' require them.
        bwFILES.WorkerReportsProgress = True
        bwFILES.WorkerSupportsCancellation = True
        ' A single empty slot is the starting state that the row builder in
        ' bwFILES_RunWorkerCompleted expects.
        ReDim lstNodeArray(0)

        If MS.WindowsAPICodePack.Internal.CoreHelpers.RunningOnWin7 Then
            Microsoft.WindowsAPICodePack.Taskbar.TaskbarManager.Instance.SetProgressState(Microsoft.WindowsAPICodePack.Taskbar.TaskbarProgressBarState.Normal)
        End If

        ' The count is reset before the worker starts, because bwFILES_DoWork only adds to it.
        CORRUPTCOUNT = 0

        Application.DoEvents()

        ' The first file is shown right away because the first progress report arrives only after
        ' the worker starts.
        If listFILECOL.Count > 0 Then
            ssSTATUS.Text = listFILECOL(0).sFILE & " [" & GetFileSizeFormatted(listFILECOL(0).sFILE) & "]"
            StatusStrip1.Update()
        End If

        bwFILES.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Clicking the same column again flips between ascending and descending, using the "&gt; " or
    ''' "&lt; " prefix on the header text as the stored state. Clicking another column starts
    ''' ascending.
    ''' </summary>
    Private Sub lstFILES_ColumnClick(sender As Object, e As System.Windows.Forms.ColumnClickEventArgs) Handles lstFILES.ColumnClick
        Dim clickedCol As ColumnHeader
        Dim thisSortOrder As SortOrder

        Try
            ' Get the new sorting column.
            clickedCol = Me.lstFILES.Columns(e.Column)

            ' Figure out the new sorting order.
            If m_SortingColumn Is Nothing Then
                thisSortOrder = SortOrder.Ascending
            Else
                If clickedCol.Equals(m_SortingColumn) Then
                    ' A column already sorted ascending ("> ") switches to descending, and one
                    ' sorted descending switches back to ascending.
                    If m_SortingColumn.Text.StartsWith("> ") Then
                        thisSortOrder = SortOrder.Descending
                    Else
                        thisSortOrder = SortOrder.Ascending
                    End If
                Else
                    thisSortOrder = SortOrder.Ascending
                End If

                ' Remove the old sort indicator.
                m_SortingColumn.Text = m_SortingColumn.Text.Substring(2)
            End If

            ' Display the new sort order.
            m_SortingColumn = clickedCol

            If thisSortOrder = SortOrder.Ascending Then
                m_SortingColumn.Text = "> " & m_SortingColumn.Text
            Else
                m_SortingColumn.Text = "< " & m_SortingColumn.Text
            End If

            ' Create a comparer.
            Me.lstFILES.ListViewItemSorter = New clsLstVwClmnSrtr(e.Column, thisSortOrder)

            ' Sort.
            Me.lstFILES.Sort()
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' A left double-click on a row opens that row's file, taking the path from sub-item 1 (the
    ''' second column).
    ''' </summary>
    Private Sub lstFILES_MouseDown(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles lstFILES.MouseDown
        Dim lvItem As ListViewItem = lstFILES.GetItemAt(e.X, e.Y)

        If e.Button = Windows.Forms.MouseButtons.Left Then
            If e.Clicks = 2 Then
                If Not lvItem Is Nothing Then
                    ProcessStartProcess(lvItem.SubItems(1).Text)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Works through every entry on a worker thread. The first failed move or delete ends the loop,
    ''' and entries after it keep NOACTION.
    ''' </summary>
    Private Sub bwPROCFILES_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bwPROCFILES.DoWork
        Dim fileIndex As Integer

        Try
            For fileIndex = 0 To listFILECOL.Count - 1
                ' Only checked files marked CORRUPT and not yet moved or deleted are touched;
                ' possibly corrupt and password-protected files always stay in place.
                If listFILECOL(fileIndex).bREAD And listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.CORRUPT And listFILECOL(fileIndex).fSTATUS = clsFILECOL.eSTATUS.NOACTION Then
                    If MOVEFILES Then
                        ' The target path is moveDir plus the bare file name, so two corrupt files
                        ' with the same name in different folders end up at the same target.
                        File.Move(listFILECOL(fileIndex).sFILE, moveDir & "\" & DoRemovePathRetFileName(listFILECOL(fileIndex).sFILE))
                        listFILECOL(fileIndex).fSTATUS = clsFILECOL.eSTATUS.MOVED
                    Else
                        ' The file goes to the Recycle Bin, and an error dialog appears only on
                        ' failure.
                        My.Computer.FileSystem.DeleteFile(listFILECOL(fileIndex).sFILE, FileIO.UIOption.OnlyErrorDialogs, FileIO.RecycleOption.SendToRecycleBin, FileIO.UICancelOption.ThrowException)
                        listFILECOL(fileIndex).fSTATUS = clsFILECOL.eSTATUS.DELETED
                    End If
                End If
            Next
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the whole list from listFILECOL so that moved and deleted files show their new
    ''' status instead of a corrupt code.
    ''' </summary>
    Private Sub bwPROCFILES_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bwPROCFILES.RunWorkerCompleted
        Dim fileIndex As Integer
        Dim curRec As ListViewItem

        Try
            ReDim lstNodeArray(0)
            lstFILES.Items.Clear()

            For fileIndex = 0 To listFILECOL.Count - 1
                If listFILECOL(fileIndex).bREAD Then
                    ' The row starts with empty text and gets its label below. An entry whose
                    ' status is neither NOACTION, DELETED nor MOVED keeps the blank label.
                    curRec = New ListViewItem("")

                    If listFILECOL(fileIndex).fSTATUS = clsFILECOL.eSTATUS.NOACTION Then
                        If listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.CORRUPT Then
                            curRec.Text = "CORRUPT"
                            curRec.ForeColor = Color.Red
                        ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.NOT_FOUND Then
                            curRec.Text = "NOT FOUND"
                            curRec.ForeColor = Color.Red
                        ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.PWD_PROTECTED Then
                            curRec.Text = "PASSWORD"
                            curRec.ForeColor = Color.Fuchsia
                        ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.UNKNOWN Then
                            curRec.Text = "UNKNOWN"
                            curRec.ForeColor = Color.Red
                        ElseIf listFILECOL(fileIndex).IsFileCorrupt = clsFILECOL.eCORRUPTCODE.POSSIBLY_CORRUP Then
                            curRec.Text = "MAY BE CORRUPT"
                            curRec.ForeColor = Color.Gold
                        Else
                            curRec.Text = "OK"
                        End If
                    Else
                        If listFILECOL(fileIndex).fSTATUS = clsFILECOL.eSTATUS.DELETED Then
                            curRec.Text = "DELETED"
                            curRec.ForeColor = Color.Purple
                        ElseIf listFILECOL(fileIndex).fSTATUS = clsFILECOL.eSTATUS.MOVED Then
                            curRec.Text = "MOVED"
                            curRec.ForeColor = Color.Green
                        End If
                    End If

                    curRec.SubItems.Add(listFILECOL(fileIndex).sFILE)
                    ' The size is looked up at the original path, so moved and deleted files show
                    ' "0".
                    curRec.SubItems.Add(GetFileSizeFormatted(listFILECOL(fileIndex).sFILE))

                    If Not lstNodeArray(0) Is Nothing Then ReDim Preserve lstNodeArray(lstNodeArray.GetUpperBound(0) + 1)
                    lstNodeArray(lstNodeArray.GetUpperBound(0)) = curRec
                    curRec = Nothing
                End If
            Next

            ' This uses the same single-slot buffer scheme as bwFILES_RunWorkerCompleted; an empty
            ' result adds nothing.
            If Not lstNodeArray(0) Is Nothing Then lstFILES.Items.AddRange(lstNodeArray)
            lstNodeArray = Nothing

            lstFILES.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent)

            Me.Cursor = Cursors.Default
        Catch ex As System.Exception
            Me.Cursor = Cursors.Default
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Picks the root folder, saves it as the next default, and enables Start.
    ''' </summary>
    Private Sub btnBF_Click(sender As Object, e As System.EventArgs) Handles btnBF.Click
        Dim fbd As New FolderBrowserDialog

        Try
            fbd.Description = "Select the directory to start the recursive PDF file search."
            fbd.ShowNewFolderButton = False

            If My.Settings.StartFolder <> String.Empty Then
                fbd.SelectedPath = My.Settings.StartFolder
            End If

            ' Cancelling the dialog leaves sDir and the saved setting unchanged.
            If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
                My.Settings.StartFolder = fbd.SelectedPath
                sDir = fbd.SelectedPath
                txtPATH.Text = fbd.SelectedPath
                btnSTART.Enabled = True
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' The same button starts a run or cancels one, depending on its current text; "&amp;Start"
    ''' includes the access-key marker.
    ''' </summary>
    Private Sub btnSTART_Click(sender As Object, e As System.EventArgs) Handles btnSTART.Click
        If btnSTART.Text = "&Start" Then
            Me.Cursor = Cursors.WaitCursor

            ' The list is cleared and Move and Delete are disabled, so a new run never offers
            ' actions on stale rows.
            lstFILES.Items.Clear()

            btnSTART.Text = "&Cancel"

            btnMOVE.Enabled = False
            btnDELETE.Enabled = False

            ' Pending paint messages are processed so the new button text shows before the scan
            ' begins.
            Application.DoEvents()

            bwDIRS.WorkerReportsProgress = True
            bwDIRS.WorkerSupportsCancellation = True
            bwFILES.WorkerSupportsCancellation = True

            bwDIRS.RunWorkerAsync()
        Else
            ' "Cancelling..." is also read by bwDIRS_RunWorkerCompleted to tell a cancel that
            ' arrived after the scan's last check.
            btnSTART.Text = "Cancelling..."
            btnSTART.Enabled = False
            btnSTART.Refresh()

            ' Both workers are asked to stop because either one may be running at this point.
            bwDIRS.CancelAsync()
            bwFILES.CancelAsync()
        End If
    End Sub
    ''' <summary>
    ''' Clears MOVEFILES so bwPROCFILES takes the Recycle Bin branch.
    ''' </summary>
    Private Sub btnDELETE_Click(sender As Object, e As System.EventArgs) Handles btnDELETE.Click
        Me.Cursor = Cursors.WaitCursor
        MOVEFILES = False
        bwPROCFILES.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' Asks for the target folder and starts moving only when one is chosen; cancelling the dialog
    ''' leaves files where they are.
    ''' </summary>
    Private Sub btnMOVE_Click(sender As Object, e As System.EventArgs) Handles btnMOVE.Click
        Dim fbd As New FolderBrowserDialog

        Try
            fbd.Description = "Select the directory to where the corrupted PDF files are to be moved."
            fbd.ShowNewFolderButton = True
            If My.Settings.MoveFolder <> String.Empty Then
                fbd.SelectedPath = My.Settings.MoveFolder
            End If

            If fbd.ShowDialog = Windows.Forms.DialogResult.OK Then
                My.Settings.MoveFolder = fbd.SelectedPath
                ' moveDir and MOVEFILES are set before the worker starts because
                ' bwPROCFILES_DoWork reads both.
                moveDir = fbd.SelectedPath
                MOVEFILES = True
                Me.Cursor = Cursors.WaitCursor
                bwPROCFILES.RunWorkerAsync()
            End If
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the project's web page with the shell's default handler.
    ''' </summary>
    Private Sub lnkABOUT_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkABOUT.LinkClicked
        Try
            Process.Start("http://sourceforge.net/projects/corruptedpdfinder/")
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    ''' <summary>
    ''' Opens the iTextSharp project page with the shell's default handler.
    ''' </summary>
    Private Sub lnkiText_LinkClicked(sender As System.Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkiText.LinkClicked
        Try
            Process.Start("http://sourceforge.net/projects/itextsharp/")
        Catch ex As System.Exception
            MessageBox.Show(ex.Message & vbCrLf & vbCrLf & "[" & ex.Source & "/" & ex.TargetSite.Name & "]", Me.Name & "." & System.Reflection.MethodInfo.GetCurrentMethod().Name, MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
