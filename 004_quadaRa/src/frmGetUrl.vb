Partial Public Class frmGetURL

    ''' <summary>
    ''' Starts with m_Cancel True so that any close other than the Accept button, including the
    ''' title-bar close box, leaves OK False; the given url seeds both the dtURL holder and the
    ''' editable text box.
    ''' </summary>
    Public Sub New(ByVal url As String)
        MyBase.New()
        m_Cancel = True

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        m_URL = New dtURL(url)
        TextBox1.Text = url
        ' Runs after InitializeComponent because it needs PictureBox1 to exist.
        AddToolTip()

    End Sub

#Region " Local Variables"
    Private m_Cancel As Boolean
    Private mToolTip As ToolTip
    Private m_URL As dtURL
#End Region

#Region " Initialisation "
    Private Sub AddToolTip()
        ' Putting the tooltip in components lets the Dispose override release it with the form.
        components = New System.ComponentModel.Container()
        Me.mToolTip = New System.Windows.Forms.ToolTip()
        Me.components.Add(mToolTip)
        mToolTip.SetToolTip(Me.PictureBox1, "Click to select a web page")
    End Sub
#End Region

#Region " Class Functions "
    ''' <summary>
    ''' Opens a file dialog filtered to two extensions plus All Files, and returns the chosen full
    ''' path, or the passed-in value unchanged when the user cancels.
    ''' </summary>
    Private Function GetFile(ByVal file As String, ByVal FileExtDesc As String, ByVal FileExtension1 As String, ByVal FileExtension2 As String) As String
        ' <summary> gets specific files e.g. bitmaps </summary>
        ' <param name="file">Normally the path of a file</param>
        ' <returns>The selected full filename</returns>

        Dim dlg As New OpenFileDialog
        Dim filecol As String
        Dim extendcol As String
        Dim filterString As String
        Dim allstr As String
        allstr = "*" 'get all file picker
        extendcol = allstr & "." & FileExtension1
        If FileExtension1 <> "" Then
            filecol = ";" & allstr & "." & FileExtension2
        Else
            filecol = ""
        End If
        ' With "Web page(URL)", "htm", "html" the filter becomes "Web page(URL)
        ' (*.htm;*.html)|*.htm;*.html|All Files (*.*)|*.*", and FilterIndex 1 selects the web page
        ' entry.
        filterString = FileExtDesc & " (" & extendcol & filecol & ")|" & extendcol & filecol & "|All Files (*.*)|*.*"
        dlg.InitialDirectory = file
        dlg.Filter = filterString
        dlg.FilterIndex = 1
        dlg.RestoreDirectory = True
        If dlg.ShowDialog = DialogResult.OK Then
            GetFile = dlg.FileName
        Else
            Return file
        End If
    End Function

    ''' <summary>
    ''' Uses dtURL's FullURL as the dialog's starting point, stores the picked path back into
    ''' FullURL and returns Value, so callers get the chosen file in whatever form dtURL's Value
    ''' gives.
    ''' </summary>
    Private Function GetURL(ByVal url As String) As String
        ' <summary> get the URL from user </summary>
        ' <returns>The selected url</returns>
        Dim urlDt As New dtURL(url) 'test the current url
        urlDt.FullURL = GetFile(urlDt.FullURL, "Web page(URL)", "htm", "html")
        Return urlDt.Value
    End Function

#End Region

#Region " Button Click Events"
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        m_Cancel = True
        Me.Close()
    End Sub

    Private Sub btmAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btmAccept.Click
        m_Cancel = False
        Me.Close()
    End Sub
#End Region

#Region " Properties "
    'user wants to ok
    Public ReadOnly Property OK() As Boolean
        Get
            Return Not m_Cancel
        End Get
    End Property

    ' get the URL to use
    Public ReadOnly Property URL() As String
        Get
            ' Reads the text box each time, so addresses typed by hand are picked up.
            m_URL.Value = Me.TextBox1.Text
            Return m_URL.Value
        End Get
    End Property
#End Region

    Private Sub ToolBar1_ButtonClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick
        ' Buttons are told apart by their position in the Buttons collection, so reordering the
        ' toolbar changes which branch runs.
        Select Case ToolBar1.Buttons.IndexOf(CType(e.Button, ToolBarButton))
            Case 0 'web page internal
                m_URL.Value = GetURL(m_URL.Value)
                Me.TextBox1.Text = m_URL.Value
            Case 1 ' web page eMail
                Dim mMailTo As String
                mMailTo = Me.m_URL.MmailToValue

                ' InputBox returns an empty string on Cancel, so an empty answer keeps the stored
                ' address.
                mMailTo = InputBox("Enter eMail address (someone@somewhere.com)", "Enter eMail Address", mMailTo)
                If mMailTo <> "" Then
                    Me.m_URL.MmailToValue = mMailTo
                End If
                Me.TextBox1.Text = m_URL.Value
        End Select
    End Sub


    ''' <summary>
    ''' TextBox3 starts with two blank lines so its examples line up beside the labels that follow
    ''' TextBox2's heading and blank line.
    ''' </summary>
    Private Sub frmGetURL_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TextBox3.Text = vbCrLf & vbCrLf & "mailto:someone@somewhere.com?subject=title text?" + vbCrLf + _
                                                "ftp://ftp.netscape.com/" + vbCrLf + _
                                                "http://www.netscape.com/comprod/index.html" + vbCrLf + _
                                                 "page/filename.html, ../subdir/page.html "
        Me.TextBox2.Text = "URL format examples:" + vbCrLf + vbCrLf + _
                            "  eMail:" + vbCrLf + _
                            "  ftp:" + vbCrLf + _
                            "  http/https:" + vbCrLf + _
                            "  web site:"
    End Sub

    ''' <summary>
    ''' Does the same as toolbar button 0, giving the picture a click-to-browse shortcut.
    ''' </summary>
    Private Sub PictureBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox1.Click
        m_URL.Value = GetURL(m_URL.Value)
        Me.TextBox1.Text = m_URL.Value
    End Sub
End Class
