Imports System.ComponentModel

Public Class epDirectory
    Inherits epPanel

    ''' <summary>
    ''' Unlike the colour panel, the TextChanged handler is attached before the initial Text is set,
    ''' so the starting path is validated and coloured during construction.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByRef obj As dtDirectory, ByVal Desc As String)
        MyBase.New("  " & Label, obj, Desc)
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mTextBoxRight = New TextBox
        AddHandler mTextBoxRight.TextChanged, AddressOf mTextBoxRight_TextChanged
        mTextBoxRight.Text = obj.Value
        mTextBoxRight.AutoSize = False
        mTextBoxRight.Font = ep.NormalFont
        mTextBoxRight.BorderStyle = 0
        mTextBoxRight.Dock = DockStyle.Fill
        PictureBox = ep.GetButton(ep.Button.Arrow)
        PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mTextBoxRight, PictureBox})
        PictureBox.Visible = False
        PanelHeight = mTextBoxRight.Height
        SetToolTipText()
        mToolTip.SetToolTip(PictureBox, "Click to select a Directory")
        ' The text box gets the Directory submenu, holding Open and Explore, that is built in
        ' InitializeComponent.
        mTextBoxRight.ContextMenu = ContextMenu2

    End Sub

    Public Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mTextBoxRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub


    Default Public ReadOnly Property Value(ByVal obj As dtDirectory) As String
        Get
            If obj Is mTypeObject Then Return mTextBoxRight.Text
            MsgBox("epStringList")
        End Get
    End Property

    ''' <summary>
    ''' Setting replaces the selected text and then runs validation itself. OnValidating raises
    ''' Validating, which the handler below uses to add a trailing backslash, and OnValidated is
    ''' skipped if any handler cancels.
    ''' </summary>
    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            mTextBoxRight.SelectedText = Value
            Dim C As New CancelEventArgs
            Dim E As New EventArgs
            OnValidating(C)
            If C.Cancel Then Exit Property
            OnValidated(E)
        End Set
    End Property


    Private Sub SetToolTipText()
        Dim S As String = "Double click or use button to select a directory"
        ToolTipText = S
    End Sub

    Private Sub epDirectory_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        PictureBox.Visible = False
    End Sub

    Private Sub epDirectory_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        PictureBox.Visible = True
    End Sub

    Private Sub epDirectory_Reset() Handles Me.Reset
        mTextBoxRight.Text = mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    ''' <summary>
    ''' Normalises separators with one pass each, so "C:/Temp//x" becomes "C:\Temp\x".
    ''' SelectionStart is saved first and restored afterwards, since assigning Text moves the caret
    ''' to the start.
    ''' </summary>
    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim V As New dtDirectory("")
        Dim S As String = ""
        Dim i As Integer = mTextBoxRight.SelectionStart
        If i < 0 Then i = 0
        ' String.Replace, as VB's Replace gives Nothing for empty text, which Mono's Text setter
        ' takes as a change, raising TextChanged again without end.
        mTextBoxRight.Text = mTextBoxRight.Text.Replace("/", "\")
        mTextBoxRight.Text = mTextBoxRight.Text.Replace("\\", "\")
        mTextBoxRight.SelectionStart = i
        V.Value = mTextBoxRight.Text
        ' An empty path counts as valid; any other path that dtDirectory reports as not existing
        ' sets Invalid, the InvalidColour background and the status message.
        If V.Exists Or V.Value.Length = 0 Then
            mTextBoxRight.BackColor = ep.ValidColour.Value
            Invalid = False
        Else
            mTextBoxRight.BackColor = ep.InvalidColour.Value
            S = "Directory does not exist"
            Invalid = True
        End If
        mTextBoxRight.Font = ep.BoldFont
        HasChanged = True
        ' Validity and change are tracked separately: a missing directory still turns bold, and it
        ' stays bold until the text matches the stored value again.
        If mTypeObject.ToString = mTextBoxRight.Text Then
            HasChanged = False
            mTextBoxRight.Font = ep.NormalFont
        End If
        Status = S
    End Sub

    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        ButtonPress()
    End Sub

    ''' <summary>
    ''' The current text is shown in the dialog description and also used as its starting path;
    ''' whatever SelectedPath holds afterwards is written back and goes through the TextChanged
    ''' normalisation and check.
    ''' </summary>
    Private Sub ButtonPress()
        Dim W As New myFolderBrowserDialog
        With W
            .Description = "Select a Directory for '" & LabelText & "'" & vbCrLf & "Current value=" & mTextBoxRight.Text
            .SelectedPath = mTextBoxRight.Text
            .Showdialog()
            mTextBoxRight.Text = .SelectedPath
        End With
        W.Dispose()
    End Sub

    Private Sub mTextBoxRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.DoubleClick
        ButtonPress()
    End Sub

    Private Sub epDirectory_TitleDoubleClick() Handles Me.TitleDoubleClick
        ButtonPress()
    End Sub


    ''' <summary>
    ''' When focus leaves, a non-empty path gets a trailing backslash, so "C:\Temp" is stored as
    ''' "C:\Temp\", while an empty path stays empty.
    ''' </summary>
    Private Sub epDirectory_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        If mTextBoxRight.Text.Length > 0 AndAlso Not mTextBoxRight.Text.EndsWith("\") Then mTextBoxRight.Text = mTextBoxRight.Text & "\"
    End Sub

    ''' <summary>
    ''' Both menu items pass the text box contents as they stand, even while Invalid is set.
    ''' </summary>
    Private Sub MenuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
        Dim T As String = mTextBoxRight.Text
        dtDirectory.Open(T)
    End Sub

    Private Sub MenuExplore_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuExplore.Click
        Dim T As String = mTextBoxRight.Text
        dtDirectory.Explore(T)
    End Sub
End Class
