Imports System.IO
Imports System.ComponentModel
''' <summary>
''' Panel that edits a dtSubDir path relative to dtSubDir.Base. Text is normalised to backslashes
''' and checked for existence and for staying inside the base. The path can be picked with a folder
''' browser, and the context menu can open or explore it.
''' </summary>
Public Class epSubDir
    Inherits epPanel

    ''' <summary>
    ''' Arrow button, shown only while the panel has focus and a base directory is defined; clicking
    ''' it opens the folder browser.
    ''' </summary>
    Private WithEvents PictureBox As PictureBox

    Public Sub New(ByVal Label As String, ByRef obj As dtSubDir, ByVal Desc As String)
        MyBase.New("  " & Label, obj, Desc)
        InitializeComponent()

        mTextBoxRight = New TextBox
        ' The handler is attached before obj.Value is assigned, so the initial value is validated
        ' at once, setting the colour, Invalid and Status. noInput is still False here.
        AddHandler mTextBoxRight.TextChanged, AddressOf mTextBoxRight_TextChanged
        mTextBoxRight.Text = obj.Value
        mTextBoxRight.AutoSize = False
        mTextBoxRight.Font = ep.NormalFont
        mTextBoxRight.BorderStyle = BorderStyle.None
        mTextBoxRight.Dock = DockStyle.Fill
        PictureBox = ep.GetButton(ep.Button.Arrow)
        PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mTextBoxRight, PictureBox})
        PictureBox.Visible = False
        PanelHeight = mTextBoxRight.Height
        SetToolTipText()
        mToolTip.SetToolTip(PictureBox, "Click to select a Sub Directory")

        ' Right-click menu with Directory > Open and Explore.
        mTextBoxRight.ContextMenu = ContextMenu2
    End Sub

    ''' <summary>
    ''' Restores the normal font, then ends the base transaction unless NoEndTrans is passed.
    ''' </summary>
    Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mTextBoxRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub

    ''' <summary>
    ''' Returns the text only for this panel's own object; any other object gets a message box and
    ''' Nothing.
    ''' </summary>
    Default Public Overloads ReadOnly Property Value(ByVal obj As dtSubDir) As String
        Get
            '***********************************************************************************
            '   PURPOSE : Value property of ep
            '   PARMS   : Default Value property
            '   EXPLAN  :
            '***********************************************************************************
            If obj Is Me.mTypeObject Then
                Return mTextBoxRight.Text
            End If
            MsgBox("epSubDir")
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the selection, then raises Validating and, unless it is cancelled,
    ''' Validated.
    ''' </summary>
    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            mTextBoxRight.SelectedText = Value

            Dim E2 As New CancelEventArgs
            Dim E1 As New EventArgs
            OnValidating(E2)
            If E2.Cancel Then Exit Property
            OnValidated(E1)
        End Set
    End Property

    Private Sub SetToolTipText()
        Dim ToolTipText As String
        ToolTipText = "Double click to select a sub-directory"
        Me.ToolTipText = ToolTipText
    End Sub

    Private Sub epSubDir_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        PictureBox.Visible = False
    End Sub

    ''' <summary>
    ''' Set on Enter when no base is defined. While it is set, TextChanged empties the text, and
    ''' GetBase returns "", so Open and Explore do nothing.
    ''' </summary>
    Private noInput As Boolean
    Private Sub epSubDir_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        If quadaRa.dtSubDir.Base = "" Then
            quadaRa.Functions.Msg.ProgMsg("Sub Directory", "Base Directory must be defined before sub directory", MsgBoxStyle.OkOnly)
            noInput = True
        Else
            noInput = False
            PictureBox.Visible = True
        End If
    End Sub

    Private Sub epSubDir_Reset() Handles MyBase.Reset
        '***********************************************************************************
        '   PURPOSE : restore initial value
        '   PARMS   : 
        '   EXPLAN  :
        '***********************************************************************************
        mTextBoxRight.Text = mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        '***********************************************************************************
        '   PURPOSE : Validate string in epSubDir
        '   PARMS   : 
        '   EXPLAN  : 
        '***********************************************************************************
        Dim Start As Integer
        Start = mTextBoxRight.SelectionStart
        If Start < 0 Then Start = 0

        ' Forward slashes become backslashes, then doubled backslashes are collapsed in one pass.
        ' For example, "docs/img//x" becomes "docs\img\\x" and then "docs\img\x".
        ' String.Replace, as VB's Replace gives Nothing for empty text, which Mono's Text setter
        ' takes as a change, raising TextChanged again without end.
        mTextBoxRight.Text = mTextBoxRight.Text.Replace("/", "\")
        mTextBoxRight.Text = mTextBoxRight.Text.Replace("\\", "\")
        mTextBoxRight.SelectionStart = Start

        Dim Status As String

        ' Without a base, the text is cleared and the rest of validation is skipped.
        If noInput Then
            mTextBoxRight.Text = ""
            Status = "Base Directory must be defined before sub directory"
            Me.Status = Status
            Exit Sub
        Else
            Dim sd As dtSubDir
            Dim dir As dtDirectory

            sd = mTypeObject
            dir = dtSubDir.BaseDir
            ' A temporary dtSubDir on the base directory checks the typed value without touching
            ' mTypeObject.
            Dim sd2 As New dtSubDir(dir, "")
            sd2.Value = mTextBoxRight.Text

            If sd2.Exists Then
                mTextBoxRight.BackColor = ep.ValidColour.Value
                Status = ""
                Invalid = False
            Else
                mTextBoxRight.BackColor = ep.InvalidColour.Value
                Status = "Sub directory does not exist"
                Invalid = True
            End If

            ' Runs after the existence test and overrides its status. A folder that exists but
            ' lies outside the base keeps the valid background colour, yet is still marked
            ' Invalid.
            If Not sd2.IsWithinBase Then
                Invalid = True
                Status = "Sub directory MUST be defined within the base directory"
            End If
        End If

        mTextBoxRight.Font = ep.BoldFont
        ' Changed only while the text differs from the original value; returning to it restores
        ' the normal font.
        HasChanged = True
        If mTypeObject.ToString = mTextBoxRight.Text Then
            HasChanged = False
            mTextBoxRight.Font = ep.NormalFont
        End If

        ' The local Status is copied to the panel's Status property.
        Me.Status = Status
    End Sub
    Private Sub PictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        ButtonPress()
    End Sub

    ''' <summary>
    ''' The dialog starts at Base, or at Base joined directly to the text with no separator added.
    ''' The chosen path is made relative to Base, converted with ConvertForwardSlash and written
    ''' back; TextChanged then normalises and validates it.
    ''' </summary>
    Private Sub ButtonPress()
        '***********************************************************************************
        '   PURPOSE : Click on Picture brings up folder browser dialog
        '   PARMS  : 
        '   EXPLAN  :
        '
        '***********************************************************************************

        Dim sd As dtSubDir
        Dim Dialog As myFolderBrowserDialog
        Dim path As String
        sd = mTypeObject

        Dialog = New myFolderBrowserDialog
        With Dialog
            .Description = "Select a SubDirectory of " & dtSubDir.Base & vbNewLine _
            & "For '" & Me.LabelText & "'" & vbNewLine _
            & "Current value=" & Me.mTextBoxRight.Text

            If mTextBoxRight.Text = "" Then
                Dialog.SelectedPath = dtSubDir.Base
            Else
                Dialog.SelectedPath = dtSubDir.Base & mTextBoxRight.Text
            End If

            .Showdialog()
        End With

        path = Dialog.SelectedPath
        Dialog.Dispose()
        path = Functions.URL.ToRelAddr(path, dtSubDir.Base)

        mTextBoxRight.Text = quadaRa.Functions.URL.ConvertForwardSlash(path)
    End Sub

    ''' <summary>
    ''' Double-clicking the text box or the title opens the same folder browser as the arrow button.
    ''' </summary>
    Private Sub mTextBoxRight_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mTextBoxRight.DoubleClick
        ButtonPress()
    End Sub

    Private Sub epSubDir_TitleDoubleClick() Handles MyBase.TitleDoubleClick
        ButtonPress()
    End Sub

    Private Sub MenuExplore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuExplore.Click
        Dim Path As String

        ' An empty result means no base is defined, so nothing is explored.
        Path = GetBase()
        If Path = "" Then Exit Sub

        Dim path2 As String
        ' The base value and the relative text are joined without adding a separator.
        path2 = Path + mTextBoxRight.Text
        dtDirectory.Explore(path2)
    End Sub

    Private Sub MenuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuOpen.Click
        Dim Path As String

        Path = GetBase()
        If Path = "" Then Exit Sub

        Dim path2 As String
        ' Same path building as Explore, but passed to dtDirectory.Open.
        path2 = Path + mTextBoxRight.Text
        dtDirectory.Open(path2)
    End Sub

    ''' <summary>
    ''' Returns "" and clears the text while noInput is set; otherwise returns the value of
    ''' dtSubDir.BaseDir.
    ''' </summary>
    Private Function GetBase() As String
        Dim sd As dtSubDir
        Dim dir As dtDirectory
        If noInput Then
            mTextBoxRight.Text = ""
            Return ""
        Else
            sd = mTypeObject
            dir = dtSubDir.BaseDir
            Return dir.Value
        End If
    End Function
End Class
