Partial Public Class frmProcessViewer

    ''' <summary>
    ''' The constructor only builds the controls. The comparers are created later in Form1_Load, so
    ''' nothing that sorts can run until the form has loaded.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' There is one comparer per list view, and each lives as long as the form. The Display methods
    ''' attach the same instance again after every rebuild, so a column chosen by a header click
    ''' keeps ordering the list after a refresh or a new selection.
    ''' </summary>
    Private mCompProcesses As ListViewColumnComparer
    Private mCompThreads As ListViewColumnComparer
    Private mCompModules As ListViewColumnComparer

    Private Sub MenuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileExit.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' The comparers must exist before DisplayProcesses runs, because it attaches mCompProcesses as
    ''' the sorter at its end. The process list starts out ordered by column 0, the process name.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mCompProcesses = New ListViewColumnComparer
        mCompProcesses.Column = 0
        mCompThreads = New ListViewColumnComparer
        mCompModules = New ListViewColumnComparer
        DisplayProcesses()
    End Sub

    ''' <summary>
    ''' Both detail lists are rebuilt from the Id cell of the selected row. If the selection has
    ''' zero or several rows, each Display method clears its list and stops.
    ''' </summary>
    Private Sub ListView1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ProgServices.MouseHourGlass()
        DisplayThreads()
        DisplayModules()
        ProgServices.MouseNormal()
    End Sub


    ''' <summary>
    ''' Clear, unlike Items.Clear, also removes the columns, so adding the headers again on each
    ''' refresh does not duplicate them. The sorter is detached while rows go in and attached again
    ''' at the end, so the rows are ordered by the comparer once all of them are present.
    ''' </summary>
    Private Sub DisplayProcesses()
        ProgServices.MouseHourGlass()
        Dim proc As New Process
        ListView1.ListViewItemSorter = Nothing
        ListView1.Clear()
        ' Rows from the earlier selection would no longer match anything, so the thread and module
        ' lists are emptied but keep their columns.
        ListView2.Items.Clear()
        ListView3.Items.Clear()

        ListView1.BeginUpdate()
        ' The array is a snapshot taken at this moment; a process may exit before or while its
        ' properties are read below.
        Dim procArray As Process() = Process.GetProcesses
        ' Column order must match the sub-item indexes set below. DisplayThreads and
        ' DisplayModules read the Id from index 4, so inserting a column before Id would break
        ' both.
        ListView1.Columns.Add("Name", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("BasePriority", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("Handle", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("HandleCount", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("Id", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("MachineName", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("MainModule", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("MainWindowTitle", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("MaxWorkingSet", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("MinWorkingSet", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PagedMemorySize", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PagedSystemMemorySize", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PeakPagedMemorySize", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PeakVirtualMemorySize", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PeakWorkingSet", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PriorityBoostEnabled", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PriorityClass", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PrivateMemorySize", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("PrivilegedProcessorTime", 80, HorizontalAlignment.Right)
        ListView1.Columns.Add("Responding", 80, HorizontalAlignment.Right)

        Dim pr As Process
        For Each pr In procArray
            Dim lvi As New ListViewItem

            ' All placeholders are added before any property is read, so a row always has 20
            ' cells. Id is read first, so the detail methods can always find the process. When a
            ' later read throws, that cell and all later cells other than Id stay empty.
            Try
                Dim i As Integer
                ' 19 sub-items plus the item's own Text give the 20 columns added above.
                For i = 1 To 19
                    lvi.SubItems.Add("")
                Next

                lvi.Text = pr.ProcessName
                lvi.SubItems(4).Text = pr.Id.ToString
                lvi.SubItems(1).Text = pr.BasePriority.ToString
                lvi.SubItems(2).Text = pr.Handle.ToString
                lvi.SubItems(3).Text = pr.HandleCount.ToString
                lvi.SubItems(4).Text = pr.Id.ToString
                lvi.SubItems(5).Text = pr.MachineName.ToString
                lvi.SubItems(6).Text = pr.MainModule.ToString
                lvi.SubItems(7).Text = pr.MainWindowTitle.ToString
                lvi.SubItems(8).Text = pr.MaxWorkingSet.ToString
                lvi.SubItems(9).Text = pr.MinWorkingSet.ToString
                lvi.SubItems(10).Text = pr.PagedMemorySize.ToString
                lvi.SubItems(11).Text = pr.PagedSystemMemorySize.ToString
                lvi.SubItems(12).Text = pr.PeakPagedMemorySize.ToString
                lvi.SubItems(13).Text = pr.PeakVirtualMemorySize.ToString
                lvi.SubItems(14).Text = pr.PeakWorkingSet.ToString
                lvi.SubItems(15).Text = pr.PriorityBoostEnabled.ToString
                lvi.SubItems(16).Text = pr.PriorityClass.ToString
                lvi.SubItems(17).Text = pr.PrivateMemorySize.ToString
                lvi.SubItems(18).Text = pr.PrivilegedProcessorTime.ToString
                lvi.SubItems(19).Text = pr.Responding.ToString
            Catch ex As Exception
            End Try

            ' The row is added even when the Try failed part way, so every process at least
            ' appears, by name unless it ended before its name was read.
            ListView1.Items.Add(lvi)
            pr.Dispose()
        Next
        LVFunctions.SetColWidths(ListView1)
        ListView1.EndUpdate()
        ' The list is ordered by the comparer's current column only after all rows and widths are
        ' set.
        ListView1.ListViewItemSorter = mCompProcesses
        ProgServices.MouseNormal()
    End Sub

    ''' <summary>
    ''' The process is looked up again by Id instead of reusing the snapshot, so the threads shown
    ''' are current. If the process has exited, GetProcessById throws, the outer Catch runs, the
    ''' list stays empty, and the status panels keep their earlier text.
    ''' </summary>
    Private Sub DisplayThreads()

        ListView2.Clear()

        If ListView1.SelectedItems.Count <> 1 Then Exit Sub
        Try

            Dim pc As Process
            Dim pt As ProcessThread
            Dim ptc As ProcessThreadCollection

            ' A cell text of "1234" gives Id 1234. An empty Id cell, left by a failed read in
            ' DisplayProcesses, makes Parse throw into the outer Catch.
            Dim Id As Integer = Integer.Parse(ListView1.SelectedItems(0).SubItems(4).Text)
            pc = Process.GetProcessById(Id)
            StatusBarPanelProcess.Text = pc.ProcessName
            ptc = pc.Threads
            ListView2.ListViewItemSorter = Nothing
            StatusBarPanelNoThreads.Text = "No threads " + ptc.Count.ToString

            ListView2.BeginUpdate()
            ' Set the column
            ListView2.Columns.Add("Id", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("ThreadState", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("BasePriority", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("CurrentPriority", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("PriorityBoostEnabled", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("PriorityLevel", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("StartAddress", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("StartTime", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("TotalProcessorTime", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("UserProcessorTime", 80, HorizontalAlignment.Right)
            ListView2.Columns.Add("WaitReason", 80, HorizontalAlignment.Right)

            For Each pt In ptc
                Dim lvi As New ListViewItem

                lvi.Text = pt.Id.ToString

                ' Ten placeholders fill sub-items 1 to 10, matching the eleven columns including
                ' Id.
                Try
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems.Add("")
                    lvi.SubItems(1).Text = pt.ThreadState.ToString
                    lvi.SubItems(2).Text = pt.BasePriority.ToString
                    lvi.SubItems(3).Text = pt.CurrentPriority.ToString
                    lvi.SubItems(4).Text = pt.PriorityBoostEnabled.ToString
                    lvi.SubItems(5).Text = pt.PriorityLevel.ToString
                    lvi.SubItems(6).Text = pt.StartAddress.ToString
                    lvi.SubItems(7).Text = pt.StartTime.ToString
                    lvi.SubItems(8).Text = pt.TotalProcessorTime.ToString
                    lvi.SubItems(9).Text = pt.UserProcessorTime.ToString
                    ' ProcessThread.WaitReason throws unless the thread is waiting, so it is read
                    ' only in that state. Otherwise the WaitReason cell stays empty.
                    If pt.ThreadState = Diagnostics.ThreadState.Wait Then lvi.SubItems(10).Text = pt.WaitReason.ToString
                Catch ex As Exception
                End Try
                ' As in DisplayProcesses, the row is kept even when a property read failed part
                ' way.
                ListView2.Items.Add(lvi)
            Next
            LVFunctions.SetColWidths(ListView2)
            ListView2.EndUpdate()
            ListView2.ListViewItemSorter = mCompThreads
        Catch ex As Exception
            ' A failure after BeginUpdate still ends the update so the list repaints. If the
            ' failure came after the sorter was detached, ListView2 stays unsorted until the next
            ' successful rebuild.
            ListView2.EndUpdate()
        End Try

    End Sub


    ''' <summary>
    ''' The shape follows DisplayThreads, but only the module-count panel is updated here, not the
    ''' process name.
    ''' </summary>
    Private Sub DisplayModules()

        ListView3.Clear()
        If ListView1.SelectedItems.Count <> 1 Then Exit Sub

        Try
            Dim pc As Process
            Dim pm As ProcessModule
            Dim Id As Integer = Integer.Parse(ListView1.SelectedItems(0).SubItems(4).Text)
            pc = Process.GetProcessById(Id)
            ListView3.ListViewItemSorter = Nothing

            ' Modules 
            ListView3.BeginUpdate()
            ListView3.Columns.Add("ModuleName", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("FileVersion", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("InternalName", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("IsDebug", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("IsPatched", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("IsPreRelease", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("LegalCopyright", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("OriginalFilename", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("ProductName", 80, HorizontalAlignment.Right)
            ListView3.Columns.Add("CompanyName", 80, HorizontalAlignment.Right)
            ' The placeholder stays visible if reading pc.Modules throws, since the next line is
            ' then never completed and the outer Catch takes over.
            StatusBarNoModules.Text = "No modules ?"
            StatusBarNoModules.Text = "No modules " + pc.Modules.Count.ToString
            For Each pm In pc.Modules
                Dim lvi As New ListViewItem
                lvi.Text = pm.ModuleName

                ' Get all File FileVerionInfo values 
                Dim FV As FileVersionInfo = pm.FileVersionInfo
                ' As in DisplayProcesses, the row is added after the Try, so a module whose version
                ' fields fail to read is shown with empty cells. An exception
                ' from pm.FileVersionInfo itself falls to the outer Catch and ends the whole list.
                Try
                    Dim i As Integer
                    For i = 1 To 9
                        lvi.SubItems.Add("")
                    Next

                    lvi.SubItems(1).Text = FV.FileVersion.ToString
                    lvi.SubItems(2).Text = FV.InternalName.ToString
                    lvi.SubItems(3).Text = FV.IsDebug.ToString
                    lvi.SubItems(4).Text = FV.IsPatched.ToString
                    lvi.SubItems(5).Text = FV.IsPreRelease.ToString
                    lvi.SubItems(6).Text = FV.LegalCopyright.ToString
                    lvi.SubItems(7).Text = FV.OriginalFilename.ToString
                    lvi.SubItems(8).Text = FV.ProductName.ToString
                    lvi.SubItems(9).Text = FV.CompanyName.ToString
                Catch ex As Exception
                End Try
                ListView3.Items.Add(lvi)

            Next
            LVFunctions.SetColWidths(ListView3)
            ListView3.EndUpdate()
            ListView3.ListViewItemSorter = mCompModules
        Catch ex As Exception
            ListView3.EndUpdate()
        End Try

    End Sub

    ''' <summary>
    ''' Refresh takes a new snapshot and clears the selection and both detail lists. The reused
    ''' comparer keeps the chosen sort column.
    ''' </summary>
    Private Sub MenuViewRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewRefresh.Click
        DisplayProcesses()
    End Sub

    ''' <summary>
    ''' The header index from the event is the same as the sub-item index, because the columns were
    ''' added in sub-item order. The comparer is updated first, then Sort applies it, then the
    ''' headings are reset to reflect it.
    ''' </summary>
    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim ColumnClicked As Integer = e.Column
        mCompProcesses.Column = ColumnClicked
        mCompProcesses.FirstSortCol = -1
        ' Case 2 has no statements, so every column follows the same path.
        Select Case ColumnClicked
            Case 2
        End Select
        ListView1.Sort()
        mCompProcesses.ResetColoumHeadings(ListView1)
    End Sub

    ''' <summary>
    ''' The thread list has its own comparer, so sorting it leaves the process and module orders
    ''' unchanged.
    ''' </summary>
    Private Sub ListView2_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView2.ColumnClick
        Dim ColumnClicked As Integer = e.Column
        mCompThreads.Column = ColumnClicked
        mCompThreads.FirstSortCol = -1
        Select Case ColumnClicked
            Case 2
        End Select
        ListView2.Sort()
        mCompThreads.ResetColoumHeadings(ListView2)
    End Sub
    ''' <summary>
    ''' The module list sorts the same way through mCompModules. It is independent of the other two
    ''' lists and is attached again on each rebuild in DisplayModules.
    ''' </summary>
    Private Sub ListView3_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView3.ColumnClick
        Dim ColumnClicked As Integer = e.Column
        mCompModules.Column = ColumnClicked
        mCompModules.FirstSortCol = -1
        Select Case ColumnClicked
            Case 2
        End Select
        ListView3.Sort()
        mCompModules.ResetColoumHeadings(ListView3)
    End Sub
End Class
