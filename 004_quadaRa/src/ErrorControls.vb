Option Strict On
Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms
Imports quadaRa.Functions

''' <summary>
''' Edits an image file path as text: each edit checks whether the file exists, colours the box, and
''' sets Invalid and Status. The text is shown bold while it differs from mTypeObject's text.
''' </summary>
Public Class epImageFile

    ''' <summary>
    ''' Used only by the TextChanged handler, to test whether the typed path exists.
    ''' </summary>
    Private mImage As New dtImageFile("")
    ''' <summary>
    ''' Base folder read from dtImageFile.Base when the panel is built. The file dialog opens under
    ''' it, and chosen paths are stored relative to it.
    ''' </summary>
    Private mBase As String = ""

    Public Sub New(ByVal Label As String, ByRef obj As dtImageFile, ByVal Desc As String)

        ' Value panels indent their label by two spaces, while headings add only one, so values
        ' sit one step in from their heading.
        MyBase.New("  " & Label, obj, Desc)
        InitializeComponent()

        SuspendLayout()

        mTextBoxRight = New TextBox
        ' mTextBoxRight is a WithEvents field, so assigning its Text here already runs
        ' mTextBoxRight_TextChanged, and the existence check colours the box and sets Invalid
        ' before the panel is shown.
        mTextBoxRight.Text = obj.ToString
        mTextBoxRight.AutoSize = False
        mTextBoxRight.Font = ep.NormalFont
        mBase = dtImageFile.Base

        PictureBox = ep.GetButton(ep.Button.Arrow)
        Me.PanelRight.Controls.AddRange(New Control() {mTextBoxRight, PictureBox})

        mTextBoxRight.Dock = DockStyle.Fill
        mTextBoxRight.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' AutoSize was turned off above so that this fixed height is kept instead of a height
        ' chosen from the font.
        mTextBoxRight.Height = PanelHeight

        SetToolTipText()
        mToolTip.SetToolTip(PictureBox, "Click to select an Image")
        ' Layout was suspended while the child controls were added, and resumes here without
        ' forcing an immediate layout pass.
        ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' Clears the bold once a value is committed. Pass NoEndTrans = True to reset only the font,
    ''' without calling the base EndTransaction.
    ''' </summary>
    Public Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mTextBoxRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub


    ''' <summary>
    ''' Answers only when asked with the very object held in mTypeObject, compared by reference with
    ''' Is.
    ''' </summary>
    Public ReadOnly Property Value(ByVal obj As dtImageFile) As String
        Get
            If obj Is mTypeObject Then Return mTextBoxRight.Text
            MsgBox("epImageFile")
        End Get

    End Property
    Public Overloads Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            ' Replacing the selection raises TextChanged. Validation then runs as if focus had
            ' left, and OnValidated is skipped when a Validating handler cancels.
            mTextBoxRight.SelectedText = Value

            ' Force validation
            Dim args As New CancelEventArgs
            Dim e As EventArgs = New EventArgs()
            Me.OnValidating(args)
            If args.Cancel = True Then
                Exit Property
            End If
            Me.OnValidated(e)

        End Set
    End Property

    Private Sub SetToolTipText()
        ToolTipText = "Double click or select button to specify an Image"
    End Sub
    ''' <summary>
    ''' Example: typing a path to a missing file sets the warning colour, Invalid = True and the
    ''' "does not exist" status. If the file exists, the valid colour is used and Status is emptied.
    ''' </summary>
    Private Sub mTextBoxRight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTextBoxRight.TextChanged
        Dim NewStatus As String = ""
        mImage.Value = mTextBoxRight.Text
        If mImage.Exists Then
            mTextBoxRight.BackColor = ep.ValidColour.Value
            Invalid = False
        Else
            mTextBoxRight.BackColor = ep.WarningColour.Value
            NewStatus = "Image File does not exist"
            Invalid = True
        End If

        HasChanged = True
        mTextBoxRight.Font = ep.BoldFont
        ' The change flag is set first and cleared only when the text again equals mTypeObject's
        ' text, so undoing an edit by hand also removes the bold.
        If mTypeObject.ToString = mTextBoxRight.Text Then
            HasChanged = False
            mTextBoxRight.Font = ep.NormalFont
        End If

        Status = NewStatus
    End Sub

    ''' <summary>
    ''' The picture button shows only while the panel or its text box has focus: Load hides it,
    ''' Enter shows it, and Leave hides it again.
    ''' </summary>
    Private Sub epImageFile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        PictureBox.Visible = False
    End Sub

    ''' <summary>
    ''' Setting the text back raises TextChanged when the text differs. That re-runs the existence
    ''' check and clears HasChanged, because the text now matches mTypeObject.
    ''' </summary>
    Private Sub epImageFile_Reset() Handles MyBase.Reset
        mTextBoxRight.Text = mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    Private Sub mTextBoxRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.DoubleClick
        ButtonPress()
    End Sub
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        ButtonPress()
    End Sub
    ''' <summary>
    ''' Shared by the text double click, the picture click and the title double click. A cancelled
    ''' dialog returns an empty string and leaves the text as it was; otherwise the full path is
    ''' stored via URL.ToRelAddr against mBase.
    ''' </summary>
    Private Sub ButtonPress()
        Dim NewValue As String
        NewValue = GetImageFile(mTextBoxRight.Text, "Image Files", mBase)
        If NewValue <> "" Then
            mTextBoxRight.Text = URL.ToRelAddr(NewValue, mBase)
        End If
    End Sub

    Private Sub epImageFile_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        PictureBox.Visible = True
    End Sub
    Private Sub mTextBoxRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.Enter
        PictureBox.Visible = True
    End Sub
    Private Sub epImageFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PictureBox.Visible = False
    End Sub
    Private Function GetImageFile(ByVal file As String, ByVal FileExtDesc As String, ByVal BaseDir As String) As String
        Using openFile As New OpenFileDialog

        ' Set the dialog form caption.
        openFile.Title = "Select file"
        ' Get file extensions
        Dim strExtensions As String = "*.gif;*.jpg;*jpeg"
        If file = "" Then
            openFile.InitialDirectory = BaseDir
        Else
            openFile.InitialDirectory = System.IO.Path.GetDirectoryName(System.IO.Path.Combine(BaseDir, file))
        End If
        ' With FileExtDesc "Image Files", the filter reads "Image Files
        ' (*.gif;*.jpg;*jpeg)|*.gif;*.jpg;*jpeg|All Files (*.*)|*.*". FilterIndex 1 selects the
        ' first pair.
        openFile.Filter = FileExtDesc & " (" & strExtensions & ")|" & strExtensions & "|All Files (*.*)|*.*"
        openFile.FilterIndex = 1
        ' RestoreDirectory puts the process's current directory back after the dialog closes.
        openFile.RestoreDirectory = True

        ' file found?
        If (openFile.ShowDialog = DialogResult.OK) Then
            ' Return the file path
            Return (openFile.FileName)
        End If
        End Using
        Return ""
    End Function

    Private Sub epImageFile_TitleDoubleClick() Handles Me.TitleDoubleClick
        ButtonPress()
    End Sub
End Class 'epImageFile

''' <summary>
''' Shows a font as read-only text and keeps the Font object itself in mValue. The text changes only
''' through the font dialog, and is bold while it differs from mTypeObject's text.
''' </summary>
Public Class epFont

    ''' <summary>
    ''' The font currently chosen, returned by Value. The text box shows only the description that
    ''' dtFont produces for it.
    ''' </summary>
    Private mValue As Font

    Public Sub New(ByVal Label As String, ByRef obj As dtFont, ByVal Desc As String)
        MyBase.New("  " & Label, obj, Desc)
        InitializeComponent()

        SuspendLayout()
        'Add any initialization after the InitializeComponent() call
        mValue = obj.Value
        mTextBoxRight = New TextBox
        mTextBoxRight.Text = obj.ToString

        PictureBox = ep.GetButton(ep.Button.Arrow)
        Me.PanelRight.Controls.AddRange(New Control() {mTextBoxRight, PictureBox})

        mTextBoxRight.Dock = DockStyle.Fill
        mTextBoxRight.Font = ep.NormalFont
        ' A read-only TextBox otherwise draws with the control colour, so BackColor is set
        ' explicitly on the next line.
        mTextBoxRight.ReadOnly = True
        mTextBoxRight.BackColor = ep.ValidColour.Value
        mTextBoxRight.BorderStyle = System.Windows.Forms.BorderStyle.None
        mTextBoxRight.Height = PanelHeight
        mTextBoxRight.AutoSize = False

        SetToolTipText()
        mToolTip.SetToolTip(PictureBox, "Click to select a Font")
        ' The handler is attached only after the initial Text has been set, so building the panel
        ' does not run it, and the box starts in the normal font.
        AddHandler mTextBoxRight.TextChanged, AddressOf mTextBoxRight_TextChanged
        ResumeLayout(False)

    End Sub
    Public Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mTextBoxRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub

    Public ReadOnly Property Value(ByVal obj As dtFont) As Font
        Get
            If obj Is mTypeObject Then Return mValue
            MsgBox("epFont")
        End Get

    End Property

    Public Overloads Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            ' Unlike epImageFile, no validation is run after replacing the selection.
            mTextBoxRight.SelectedText = Value
        End Set
    End Property

    Private Sub SetToolTipText()
        ToolTipText = "Double click or use button to select a font"
    End Sub
    ''' <summary>
    ''' Any font is accepted, so the box always gets the valid colour and Status is always emptied.
    ''' </summary>
    Private Sub mTextBoxRight_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim NewStatus As String = ""

        mTextBoxRight.BackColor = ep.ValidColour.Value
        HasChanged = True
        mTextBoxRight.Font = ep.BoldFont
        If mTypeObject.ToString = mTextBoxRight.Text Then
            HasChanged = False
            mTextBoxRight.Font = ep.NormalFont
        End If

        Status = NewStatus
    End Sub

    Private Sub epFont_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        PictureBox.Visible = False
    End Sub

    Private Sub epFont_Reset() Handles MyBase.Reset
        mTextBoxRight.Text = mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    Private Sub mTextBoxRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.DoubleClick
        ButtonPress()
    End Sub
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        ButtonPress()
    End Sub
    ''' <summary>
    ''' The dialog's font becomes mValue. A new dtFont is loaded with it only to build the display
    ''' text, and setting that text runs the TextChanged handler, which decides between bold and
    ''' normal.
    ''' </summary>
    Private Sub ButtonPress()
        Dim obj As New dtFont
        mValue = GetFont(mValue)
        obj.GetFont = mValue
        mTextBoxRight.Text = obj.ToString
        obj = Nothing
    End Sub

    Private Sub epFont_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        PictureBox.Visible = True
    End Sub
    Private Sub mTextBoxRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.Enter
        PictureBox.Visible = True
    End Sub
    Private Sub epFont_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        PictureBox.Visible = False
    End Sub
    ''' <summary>
    ''' Opens the font dialog on the current font and returns the font the dialog holds when it
    ''' closes.
    ''' </summary>
    Private Function GetFont(ByVal aFont As Font) As Font
        Using FontDlg As New FontDialog()

        FontDlg.Font = aFont
        FontDlg.ShowDialog()
        Return FontDlg.Font
        End Using

    End Function

    Private Sub epFont_TitleDoubleClick() Handles Me.TitleDoubleClick
        ButtonPress()
    End Sub
End Class 'epFont

''' <summary>
''' A heading panel that shows or hides the panels after it in the parent's control collection, up
''' to the next heading of the same or a higher level.
''' </summary>
Public Class epHeading

    ''' <summary>
    ''' Button image the heading shows. It starts as Close and is flipped on each toggle, together
    ''' with mOpen.
    ''' </summary>
    Private State As ep.Button
    Private mOpen As Boolean = True

    Public Sub New(ByVal Label As String, Optional ByRef Level As Integer = 1, Optional ByVal Desc As String = "")
        MyBase.New(" " & Label, Nothing, Desc)
        InitializeComponent()
        ' mHeadLevel is stored before SetToolTipText and PictureBox.Visible below read it.
        mHeadLevel = Level
        SuspendLayout()
        Dock = DockStyle.Top
        TabStop = False

        MakeIntoHeading()

        TBLabel.Dock = DockStyle.Fill
        SetLabelBold()
        If Level = 1 Then TBLabel.TextAlign = HorizontalAlignment.Center

        State = ep.Button.Close
        PictureBox = ep.GetButton(State)
        PictureBox.BackColor = ep.HeadingColor.Value
        PictureBox.Dock = DockStyle.Left
        PictureBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left
        Me.PanelX.Controls.AddRange(New Control() {PictureBox})
        ' Level 1 headings get no toggle picture, though a header double click still toggles them.
        PictureBox.Visible = mHeadLevel <> 1
        SetToolTipText()
        ResumeLayout(True)
    End Sub

    Public Property Label() As String
        'Gets or sets the lable shown on the control.
        Get
            Return TBLabel.Text
        End Get

        Set(ByVal Value As String)
            TBLabel.Text = Value
        End Set
    End Property
    ''' <summary>
    ''' Setting is ignored, so the heading text changes only through Label.
    ''' </summary>
    Public Overloads Overrides Property SelectedText() As String
        Get
            Return MyBase.TBLabel.SelectedText
        End Get
        Set(ByVal Value As String)
        End Set
    End Property

    Private Sub SetToolTipText()
        ' Str puts a leading space before a non-negative number, so level 2 gives "Heading Level
        ' 2".
        ToolTipText = "Heading Level" & Str(mHeadLevel) & vbCrLf & _
                        "Double click to open/close section"
    End Sub

    ''' <summary>
    ''' Walks the parent's controls from the highest index down. Example: this level 2 heading at
    ''' index 5, value panels (level 0) at 4 and 3, and a level 2 heading at 2. Indexes above 5 are
    ''' skipped, State flips at 5, ShowPanel is set on 4 and 3, and the walk stops at 2. Deeper
    ''' headings are switched too and do not stop the walk, while controls that are not epPanel fail
    ''' the cast and are passed over.
    ''' </summary>
    Private Sub epHeading_HeaderDoubleClick() Handles Me.HeaderDoubleClick
        Dim bOpen As Boolean = False
        Dim c As Integer
        Dim HeadingLevel, CtlHeadingLevel As Integer
        Dim ctl As Control
        Dim epCtl As epPanel

        HeadingLevel = 9999
        ' The form is disabled for the whole walk and re-enabled at the end, so no input arrives
        ' mid-toggle.
        ParentForm.Enabled = False
        With Parent
            For c = .Controls.Count - 1 To 0 Step -1
                ctl = .Controls.Item(c)

                If bOpen Then
                    Try
                        epCtl = CType(ctl, epPanel)
                        If epCtl.mHeadLevel <> 0 AndAlso epCtl.mHeadLevel <= HeadingLevel Then Exit For
                        ' Each later panel is shown exactly when the newly flipped State equals
                        ' Close, that is when the section is now open.
                        epCtl.ShowPanel = State = ep.Button.Close
                    Catch
                    End Try

                ElseIf ctl Is Me Then
                    Try
                        bOpen = True
                        epCtl = CType(ctl, epPanel)
                        HeadingLevel = epCtl.mHeadLevel
                        If State = ep.Button.Close Then
                            State = ep.Button.Open
                        Else
                            State = ep.Button.Close
                        End If
                        mOpen = Not mOpen
                        PictureBox.Image = ep.Image(State)
                    Catch
                    End Try
                End If
            Next
        End With

        ParentForm.Enabled = True
    End Sub
    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        epHeading_HeaderDoubleClick()
    End Sub

    Public Property HeadingOpen() As Boolean
        Get
            Return mOpen
        End Get
        Set(ByVal Value As Boolean)
            ' A toggle flips mOpen, so one call reaches any requested value, and asking for the
            ' current value does nothing.
            If mOpen = Value Then Exit Property
            epHeading_HeaderDoubleClick()
        End Set
    End Property
End Class 'epHeading
