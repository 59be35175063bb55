#Region "Imports"

Imports System.IO
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports quadaRa.datafunctions
Imports System.Windows.Forms
#End Region

''' <summary>
''' Shows every symbol image in a two-column list of name and directory, and hands back the chosen
''' symbol's full path through SymbolFileName.
''' </summary>
Public Class SymbolDialog

#Region "Declarations"
    Private Shared FontNormal As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Regular)
    Private Shared FontBold As Font = New Font("Microsoft Sans Serif", 8, FontStyle.Bold)

    ''' <summary>
    ''' m_FileName holds the default path until OK is pressed with an item selected. It is also the
    ''' value EnsureCurrent matches against.
    ''' </summary>
    Private m_SelectedSymbol As String = ""
    Private m_UserImageList As UserImageList
    Private ImageListIcons As ImageList = New ImageList
    Private m_FileName As String
    ''' <summary>
    ''' One comparer is shared by sorting and header marking. Its Column decides both the sort order
    ''' and which header SetColumnNames marks.
    ''' </summary>
    Private LVComp As ListViewColumnComparer = New ListViewColumnComparer
#End Region

    ''' <summary>
    ''' If the dialog is cancelled, or OK is pressed with nothing selected, SymbolFileName still
    ''' returns DefaultSymbol.
    ''' </summary>
    Public Sub New(ByVal UIML As UserImageList, ByVal DefaultSymbol As String)
        InitializeComponent()
        m_UserImageList = UIML
        'This is used to determine the default directory and symbol
        m_FileName = DefaultSymbol
        'so we can't click ok without choosing a specific symbol.
        cmdOK.Enabled = False
    End Sub

    Private Sub SymbolDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Both views use the same image list, so an item's ImageIndex is valid in every view
        ' style.
        ListView1.LargeImageList = m_UserImageList.ImageList
        ListView1.SmallImageList = m_UserImageList.ImageList

        ' Column widths are fractions of the list width. At the designed width of 472, the columns
        ' are CInt(141.6)=142 and CInt(306.8)=307 pixels.
        ListView1.Columns.Clear()
        '*Add columns to the ListView control  -
        'Add the first column using Add method of the Columns  object.
        ListView1.Columns.Add("Symbol", CInt(ListView1.Width * 0.3), HorizontalAlignment.Left)
        'And  the second one
        ListView1.Columns.Add("Directory", CInt(ListView1.Width * 0.65), HorizontalAlignment.Left)
        ListView1.Items.Clear()

        ' LoadAll runs before NoImages is read, so the count covers every loaded image.
        m_UserImageList.LoadAll()
        Dim i As Integer
        Dim lvi As ListViewItem
        ' Symbols are numbered from 1 but images from 0, so symbol 1 uses image 0.
        For i = 1 To m_UserImageList.NoImages
            lvi = New ListViewItem
            lvi.Text = m_UserImageList.NameOf(i)
            lvi.SubItems.Add(m_UserImageList.DirectoryOf(i))
            lvi.ImageIndex = i - 1
            ListView1.Items.Add(lvi)
        Next


        'Set View to Details
        ListView1.View = View.Details
        MenuDetails.Checked = True
        ' The comparer is attached after the items are added. The list is then ordered by symbol
        ' name before the default is looked up.
        ListView1.ListViewItemSorter = LVComp
        LVComp.Column = 0
        LVComp.SortType = SortColType.colText

        EnsureCurrent()


    End Sub

    ''' <summary>
    ''' Scrolls to and colours the row of the current default symbol. It runs again after every sort
    ''' and view change, because both can move the row out of sight.
    ''' </summary>
    Private Sub EnsureCurrent()
        If m_FileName = "" Then
            Exit Sub
        End If


        Dim i As Integer

        Dim lviTemp As ListViewItem
        For i = 0 To ListView1.Items.Count - 1
            ' The full path is the Directory text followed directly by the Symbol text, with no
            ' separator added. A row matches only if this exact string equals m_FileName. Only the
            ' first match is highlighted.
            If ListView1.Items(i).SubItems(1).Text + ListView1.Items(i).SubItems(0).Text = m_FileName Then
                ListView1.Items(i).EnsureVisible()
                lviTemp = ListView1.Items(i)
                lviTemp.SubItems(0).BackColor = Color.LightGreen
                lviTemp.SubItems(1).BackColor = Color.LightSlateGray
                Exit For
            End If
        Next

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ListView1.SelectedIndices.Count > 0 Then
            Dim hRef As Integer = ListView1.SelectedIndices(0)

            If hRef >= 0 Then
                ' The path is built the same way as in EnsureCurrent, so a returned path can be
                ' matched again when it is later passed back in as DefaultSymbol.
                m_FileName = ListView1.Items(hRef).SubItems(1).Text + ListView1.Items(hRef).SubItems(0).Text
            End If
        End If

        Me.Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Public ReadOnly Property SymbolFileName() As String
        Get
            Return m_FileName
        End Get
    End Property

    Private Sub ListView1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.SelectedIndexChanged
        ' OK is enabled by the first selection change and is not disabled again when the selection
        ' is cleared.
        cmdOK.Enabled = True
    End Sub

    Private Sub ListView1_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles ListView1.DoubleClick
        If ListView1.SelectedIndices.Count > 0 Then
            ' A double-click goes through the OK handler, so it sets the path and closes exactly
            ' as OK does.
            cmdOK.PerformClick()
        End If
    End Sub

    Private Sub ListView1_ColumnClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles ListView1.ColumnClick
        Dim Col As Integer
        Col = e.Column
        Sort(Col)
    End Sub

#Region "SORT LISTVIEW"
    Private Sub Sort(ByVal iCol As Integer)

        Dim clickedCol As ColumnHeader
        clickedCol = ListView1.Columns.Item(iCol)

        ' Resetting FirstSortCol to -1 leaves only the clicked column as the sort key.
        LVComp.Column = iCol
        LVComp.FirstSortCol = -1

        Select Case iCol
            Case 0
                LVComp.SortType = SortColType.colText
            Case 1
                LVComp.SortType = SortColType.colText

            Case Else
                MsgBox("Program error setting sort values -" & clickedCol.Text)
        End Select

        ' The items are re-sorted first, then the headers are relabelled, and finally the default
        ' row is brought back into view.
        ListView1.Sort()
        SetColumnNames()
        EnsureCurrent()


    End Sub

    ''' <summary>
    ''' Both headers are reset first, so the marker appears on the current sort column only. Without
    ''' the reset, markers would pile up on every column clicked.
    ''' </summary>
    Private Sub SetColumnNames()
        'reset text names for both columns
        ListView1.Columns(0).Text = "Symbol"
        ListView1.Columns(1).Text = "Directory"

        'then add character to appropriate column 
        Dim sortCol As ColumnHeader
        Dim iCol As Integer

        iCol = LVComp.Column
        sortCol = ListView1.Columns.Item(iCol)

        sortCol.Text = sortCol.Text & LVComp.AddCharToColoumnHeading

    End Sub


#End Region

#Region "Menu Options"
    Private Sub MenuDetails_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuDetails.Click
        ListView1.View = View.Details
        MenuDetails.Checked = True
        MenuList.Checked = False
        MenuSmallIcons.Checked = False
        EnsureCurrent()
    End Sub

    Private Sub MenuList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuList.Click
        ListView1.View = View.List
        MenuDetails.Checked = False
        MenuList.Checked = True
        MenuSmallIcons.Checked = False
        EnsureCurrent()
    End Sub

    Private Sub MenuSmallIcons_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSmallIcons.Click
        ' This sets View.LargeIcon, which is the value the toolbar cycle below tests for.
        ListView1.View = View.LargeIcon
        MenuDetails.Checked = False
        MenuList.Checked = False
        MenuSmallIcons.Checked = True
        EnsureCurrent()
    End Sub

#End Region

#Region "Toolbar Options"


    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Button 0 is the sort button and button 1 is the views button, following their order in
        ' the toolbar. Each press of the views button moves one step: Details, then List, then
        ' LargeIcon, then back to Details.
        Select Case ToolBar1.Buttons.IndexOf(e.Button)
            Case 0
                Sort(0)
            Case 1
                Select Case ListView1.View
                    Case View.LargeIcon, View.SmallIcon
                        MenuDetails.PerformClick()
                    Case View.Details
                        MenuList.PerformClick()
                    Case View.List
                        MenuSmallIcons.PerformClick()
                End Select
        End Select

    End Sub
#End Region

    Private Sub MenuSortDirectory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSortDirectory.Click
        Sort(1)
    End Sub

    Private Sub MenuSortSymbol_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuSortSymbol.Click
        Sort(0)
    End Sub

End Class
