Option Explicit On 
Imports System.Xml.XPath
Imports System.Xml.Xsl
Imports quadaRa.Functions

''' <summary>
''' Lets the user tick stylesheets and turns one XML data file into one HTML file per ticked
''' stylesheet. The constructor builds the editor panel and the list view, and Load fills the list
''' from the system folder and then from the user folder. Run walks the ticked rows and reads each
''' stylesheet path from the row's Tag. The folder and prefix editors copy their values back into
''' the shared dt objects when validated, and Run reads those objects when it is clicked. The radio
''' buttons choose whether the full data file or the selection file is the transform input.
''' </summary>
Public Class frmXMLTransform
    Private WithEvents epDirectory As epDirectory
    Private epStatus as epStatus
    Private mDirectory As dtDirectory
    Private mXSLTUserFolder As dtDirectory
    Private WithEvents epXSLTUserDirectory As epDirectory
    Private mPrefix As dtString
    Private WithEvents epPrefix As epString
    Private mFilename As dtFile
    Private mSelectionFileName As dtFile
    Private mXSLTFolder As String
    ''' <summary>
    ''' Shared status text; ItemCheck rewrites it and pushes it to the status editor.
    ''' </summary>
    Private mStatusText As New dtStatusText("Select stylesheets to run")
    Private inStartUp As Boolean = True
    Private WithEvents listview1 As System.Windows.Forms.ListView
    ''' <summary>
    ''' One comparer stays attached to the list view; column clicks only change its settings before
    ''' re-sorting.
    ''' </summary>
    Private m_comp As New ListViewColumnComparer
    Private mSelectedColumn As Integer

    Public Sub New(ByVal Filename As String, ByVal SelectionFileName As dtFile, ByVal XSLTFolder As String, ByVal XSLTUserFolder As dtDirectory, ByVal Prefix As dtString)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        mFilename = New dtFile(Filename)
        mSelectionFileName = SelectionFileName
        chkSelection.Checked = False
        ' With no selection file both radio buttons are locked and All Records stays checked, as
        ' set in the designer. Otherwise Selected Records is preferred, and checking it clears All
        ' Records because the two radio buttons share a container.
        If mSelectionFileName Is Nothing Then
            chkSelection.Enabled = False
            chkAllRecords.Enabled = False
        Else
            chkSelection.Enabled = mSelectionFileName.Exists
            chkSelection.Checked = mSelectionFileName.Exists
        End If
        mXSLTFolder = XSLTFolder
        mDirectory = New dtDirectory(mFilename.FileDirectory)
        mXSLTUserFolder = XSLTUserFolder
        mPrefix = Prefix
        epDirectory = New epDirectory("Directory", mDirectory, "Store results in this directory")
        epXSLTUserDirectory = New epDirectory("User XSLT2 Directory", mXSLTUserFolder, "User directory with XSLT files")
        ' A prefix of "###" means "use the data file name", so a data file "C:\d\sales.xml" gives
        ' the prefix "sales".
        If mPrefix.Value = "###" Then
            mPrefix.Value = mFilename.NameWithoutExt
        End If
        epPrefix = New epString("File prefix", mPrefix, "Prefix to add to each created file")
        epStatus = New epStatus("Status", mStatusText, "Current status of running stylesheets")

        Panel1.Controls.Add(New epEnd)
        Panel1.Controls.Add(epStatus)
        Panel1.Controls.Add(epDirectory)
        Panel1.Controls.Add(epPrefix)
        Panel1.Controls.Add(epXSLTUserDirectory)

        listview1 = New System.Windows.Forms.ListView
        listview1.Anchor = 15
        listview1.CheckBoxes = True
        listview1.FullRowSelect = True
        listview1.HideSelection = False
        listview1.Name = "ListView1"
        listview1.Size = New System.Drawing.Size(602, 172)
        listview1.Sorting = System.Windows.Forms.SortOrder.Ascending
        listview1.TabIndex = 7
        listview1.View = System.Windows.Forms.View.Details

        ' Clear any existing items.
        listview1.Clear()
        listview1.View = System.Windows.Forms.View.Details


        ' Add the coloumns
        listview1.Columns.Add("Stylesheet", 150, HorizontalAlignment.Left)
        listview1.Columns.Add("Size", 60, HorizontalAlignment.Right)
        listview1.Columns.Add("Updated", 120, HorizontalAlignment.Left)
        listview1.Columns.Add("Directory", 250, HorizontalAlignment.Left)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {listview1})

        ' Create an instance of a ListView column sorter and assign it 
        ' to the ListView control.
        m_comp.Column = 0
        m_comp.FirstSortCol = 3
        m_comp.SortType = SortColType.colText
        Me.listview1.ListViewItemSorter = m_comp
    End Sub 'New

    ''' <summary>
    ''' Lets the caller read back the user stylesheet folder after the dialog; Load sets it to an
    ''' empty string when that folder could not be read.
    ''' </summary>
    Public ReadOnly Property UserXMSTFolder() As String
        Get
            UserXMSTFolder = Me.mXSLTUserFolder.Value
        End Get
    End Property
    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        Me.Close()
    End Sub

    Private Sub cmdRun_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRun.Click
        Dim XSLTFile As New dtFile("")
        Dim xslTran As XslTransform
        Dim t As XsltArgumentList
        Dim output As System.IO.StreamWriter
        Dim resultpath As String
        Dim ix As Integer
        Dim ok As Integer = 0
        Dim outfile As String
        ' The folder, the prefix and the input choice are read at click time, so edits made in the
        ' panel take effect without reopening the dialog.
        Dim mDir As String = mDirectory.value
        For ix = 0 To listview1.Items.Count - 1
            If listview1.Items(ix).Checked Then
                ' Tag holds the full path stored by ReadXSLTFiles; the visible Text is only the
                ' file name.
                XSLTFile.value = CStr(listview1.Items(ix).Tag)
                resultpath = XSLTFile.FullName
                ' The parts are joined with no separator: folder "C:\out\", prefix "sales" and
                ' stylesheet "summary.xsl" give "C:\out\salessummary.html". An existing file with
                ' that name is overwritten.
                outfile = mDir & mPrefix.Value & XSLTFile.NameWithoutExt & ".html"
                ' Each stylesheet has its own Try, so a failing load or transform is reported and
                ' the loop goes on to the next ticked row.
                output = Nothing
                Try
                    xslTran = New XslTransform
                    xslTran.Load(resultpath)
                    output = New System.IO.StreamWriter(outfile)
                    ' The input choice applies to every stylesheet in this run.
                    If Me.chkSelection.Checked Then
                        xslTran.Transform(New XPathDocument(mSelectionFileName.Value), t, output, Nothing)
                    Else
                        xslTran.Transform(New XPathDocument(mFilename.Value), t, output, Nothing)
                    End If
                    output.Close()
                    ' Only successful rows are unticked, so failed ones stay ticked and pressing
                    ' Run again retries just those. Each untick also raises ItemCheck, which
                    ' updates the status and the Run button.
                    listview1.Items(ix).Checked = False
                    ok += 1
                Catch ex As Exception
                    Msg.FileErr("XSLT Transform", "Unable to create output", ex)
                Finally
                    If Not output Is Nothing Then output.Close()
                End Try
            End If
        Next
        ' ok counts only files written without error; Str puts a leading space before the number.
        epStatus.StatusText = "Style Sheet Transforms complete" & Str(ok) & " Files created"
        Beep()
    End Sub
    Private Sub frmXMLTransform_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The position is restored under the same key that Closing saves to.
        Config.GetFormPosition(Me, "apiXMLTransform")
        inStartUp = False
        Icon = Me.FindForm.Icon
        listview1.Items.Clear()
        cmdRun.Enabled = False
        ReadXSLTFiles(Me.mXSLTFolder)
        ' The system folder is always read first. If the user folder is empty or cannot be read,
        ' it is blanked so that UserXMSTFolder reports no folder.
        If Not ReadXSLTFiles(mXSLTUserFolder.Value) Then
            mXSLTUserFolder.Value = ""
        End If
        ' Sorting once after both folders are loaded orders the rows from both folders by the
        ' comparer's current settings.
        listview1.Sort()
    End Sub
    ''' <summary>
    ''' Adds one row per stylesheet in Dir and returns True only when the folder was read. An empty
    ''' Dir returns False without a message. A read error shows a message and returns False, and
    ''' rows added before the error stay in the list.
    ''' </summary>
    Private Function ReadXSLTFiles(ByVal Dir As String) As Boolean
        Dim FindFile() As String
        Dim FileCount As Integer
        Dim item As ListViewItem
        ReadXSLTFiles = False
        If Dir = "" Then Exit Function
        Dim f As New dtFile("")

        Try
            ' A three-letter extension pattern also matches longer extensions, so ".xslt" files
            ' appear too.
            FindFile = System.IO.Directory.GetFiles(Dir, "*.xsl")
            For FileCount = 0 To UBound(FindFile)
                f.Value = FindFile(FileCount)
                item = New ListViewItem()
                ' Run loads the stylesheet from this full path. Column 3 shows the folder, so
                ' files with the same name in the two folders can be told apart.
                item.Tag = FindFile(FileCount)
                item.Text = f.Name
                item.SubItems.Add(f.FileSize.ToString)
                item.SubItems.Add(f.LastWriteTime.ToString)
                item.SubItems.Add(f.FileDirectory)
                item.ImageIndex = 0
                listview1.Items.Add(item)
                listview1.Items(item.Index).EnsureVisible()
            Next
            ReadXSLTFiles = True
        Catch ex As Exception
            Msg.ProgErr("Directory", "Unable to read files within directory" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
        End Try
    End Function

    ''' <summary>
    ''' ItemCheck fires before the check state changes, so CheckedItems.Count still holds the old
    ''' total and is adjusted by one. For example, with two rows ticked, unticking one reports 1 and
    ''' leaves Run enabled, because the old count of 2 is above 1.
    ''' </summary>
    Private Sub ListView1_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles listview1.ItemCheck
        If e.NewValue = False Then
            cmdRun.Enabled = listview1.CheckedItems.Count > 1
            mStatusText.Value = Str(listview1.CheckedItems.Count - 1) & " Style Sheet(s) selected"
        Else
            cmdRun.Enabled = listview1.CheckedItems.Count >= 0
            mstatusText.Value = Str(listview1.CheckedItems.Count + 1) & " Style Sheet(s) selected"
        End If
        ' When Run is disabled, the count message is replaced by the prompt text.
        If Not cmdRun.Enabled Then mStatusText.Value = "Select stylesheets to run"
        epStatus.StatusText = mStatusText.Value
    End Sub

    Private Sub epPrefix_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epPrefix.Validated
        ' The edited prefix is copied back into the shared dtString only when it changed;
        ' EndTransaction runs either way.
        If epPrefix.HasChanged Then
            mPrefix.Value = epPrefix(mPrefix)
        End If
        epPrefix.EndTransaction()
    End Sub
    Private Sub epXSLTUserDirectory_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epXSLTUserDirectory.Validated
        ' A new user folder rebuilds the whole list from both folders. Run is disabled because all
        ' ticks are lost with the old rows.
        If epXSLTUserDirectory.HasChanged Then
            mXSLTUserFolder.Value = epXSLTUserDirectory(mXSLTUserFolder)
            listview1.Items.Clear()
            cmdRun.Enabled = False
            ReadXSLTFiles(Me.mXSLTFolder)
            ReadXSLTFiles(mXSLTUserFolder.Value)
        End If
        epXSLTUserDirectory.EndTransaction()
    End Sub

    Private Sub epDirectory_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epDirectory.Validated
        If epDirectory.HasChanged Then
            mDirectory.Value = Me.epDirectory(mDirectory)
        End If
        epDirectory.EndTransaction()
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles listview1.ColumnClick
        mSelectedColumn = e.Column
        m_comp.Column = mSelectedColumn
        m_comp.FirstSortCol = -1
        ' Column 2 holds LastWriteTime strings, so it is compared as dates. The other columns,
        ' Size included, are compared as text.
        Select Case mSelectedColumn
            Case 2 : m_comp.SortType = SortColType.colDate
            Case Else : m_comp.SortType = SortColType.colText
        End Select
        listview1.Sort()
        m_comp.ResetColoumHeadings(listview1)
    End Sub

    Private Sub frmXMLTransform_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Config.SaveFormPosition(Me, "apiXMLTransform")
    End Sub
End Class
