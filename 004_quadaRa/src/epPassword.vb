''' <summary>
''' A password editor. A masked TextBox fills PanelRight and is bound to a dtString. Typing marks
''' the panel changed and bold whenever the text differs from the object's string, and Undo restores
''' that string.
''' </summary>
Public Class epPassword

    Public Sub New(ByVal Label As String, ByRef obj As dtString, ByVal Desc As String)
        MyBase.New("  " & Label, obj, Desc)

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Makes Status hide the original value instead of showing it.
        isPassword = True

        'Add any initialization after the InitializeComponent() call
        mTextBoxRight = New TextBox
        mTextBoxRight.Text = obj.Value
        mTextBoxRight.Dock = DockStyle.Fill
        mTextBoxRight.Font = ep.NormalFont
        mTextBoxRight.BorderStyle = BorderStyle.None
        mTextBoxRight.AutoSize = False
        mTextBoxRight.BackColor = ep.ValidColour.Value
        mTextBoxRight.PasswordChar = "*"c
        mTextBoxRight.AllowDrop = True
        mTextBoxRight.ScrollBars = ScrollBars.None
        PanelRight.Controls.Add(mTextBoxRight)
        SetToolTipText()
        ' The starting height. Leaving or entering the panel returns it to this height after any
        ' right-click growth.
        xHeight = PanelHeight

    End Sub

    Dim xHeight As Integer

    Private mMultiLine As Boolean = False
    Private mChangingFont As Boolean = False
    ''' <summary>
    ''' Passing True skips the base transaction, so the changed flag and status are kept, but the
    ''' font is still reset. While mChangingFont is set, SetPanelHeight returns without resizing.
    ''' </summary>
    Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        If Not NoEndTrans Then
            MyBase.EndTransaction()
        End If
        mChangingFont = True
        mTextBoxRight.Font = ep.NormalFont
        mChangingFont = False
    End Sub

    Default Overloads Property Value(ByVal obj As dtString) As String
        Get
            ' Returns the text only when obj is the same instance as the bound object. The setter
            ' writes the text for any obj, which raises TextChanged.
            If obj Is Me.mTypeObject Then
                Return Me.mTextBoxRight.Text
            Else
                MsgBox("epPassword")
            End If
        End Get
        Set(ByVal Value As String)
            Me.mTextBoxRight.Text = Value
        End Set
    End Property

    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            Dim cancel As New System.ComponentModel.CancelEventArgs()
            Dim e As New EventArgs()
            ' Replaces the selection and then runs validation. Validated is raised only if no
            ' Validating handler cancelled.
            mTextBoxRight.SelectedText = Value
            Me.OnValidating(cancel)
            If cancel.Cancel Then
                Return
            End If
            Me.OnValidated(e)
        End Set
    End Property

    Public Overrides Function FindString(ByVal FindText As String, ByVal MatchCase As Boolean, ByRef start As Integer) As Boolean
        Dim x As Integer

        ' InStr is 1-based, so start must be at least 1. Lowercasing both strings keeps positions
        ' aligned. Example: text "abcabc", find "bc", start 1 gives x=2, selection start 1, length
        ' 2, and start becomes 2. Calling again with 2 finds the same match, so the caller passes
        ' 3 to reach position 5.
        If MatchCase Then
            x = InStr(start, Me.mTextBoxRight.Text, FindText)
        Else
            x = InStr(start, LCase(Me.mTextBoxRight.Text), LCase(FindText))
        End If

        If x > 0 Then
            Me.mTextBoxRight.SelectionStart = x - 1
            Me.mTextBoxRight.SelectionLength = Len(FindText)
            start = x
            Me.mTextBoxRight.HideSelection = False
            Return True
        Else
            ' When nothing is found, the selection is collapsed and start is left unchanged.
            Me.mTextBoxRight.SelectionStart = 1
            Me.mTextBoxRight.SelectionLength = 0
            Return False
        End If

    End Function

    Private Sub SetToolTipText()
        Dim st As String
        Dim tt As dtString = Me.mTypeObject
        st = "Password field - text entered will not be displayed"
        If mMultiLine Then
            st = st & vbCrLf & "To add a new line use Ctrl+CR"
        End If
        st = st & vbCrLf & "Right click to enlarge string edit area"
        ' The base ToolTipText prefixes these lines with the label, description and data type.
        Me.ToolTipText = st

    End Sub

#Region "Events"
    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.TextChanged
        Dim tt As dtString = Me.mTypeObject
        Me.HasChanged = True
        Me.mTextBoxRight.Font = ep.BoldFont
        ' Typing back the original text clears the changed flag and the bold font.
        If Me.mTypeObject.ToString = Me.mTextBoxRight.Text Then
            Me.HasChanged = False
            Me.mTextBoxRight.Font = ep.NormalFont
        End If
        mTextBoxRight.Height = PanelHeight
        ' Refreshes the tooltip so it matches the new changed state.
        Me.Status = ""
    End Sub

    Private Sub epString_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        Me.PanelHeight = xHeight
        mTextBoxRight.Height = PanelHeight
    End Sub

    Private Sub epString_Reset() Handles MyBase.Reset
        ' Restoring the text raises TextChanged, and because the text now equals the original,
        ' that handler clears HasChanged.
        Me.mTextBoxRight.Text = Me.mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    Private Sub mTextBoxRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mTextBoxRight.MouseDown
        If e.Button = MouseButtons.Right Then
            ' Each right-click adds 18, so the heights go 18, 36, 54 until the panel is left.
            PanelHeight = PanelHeight + 18
            mTextBoxRight.Height = PanelHeight
        End If
    End Sub

    Private Sub epString_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        SetPanelHeight()
    End Sub
#End Region

    Private Sub SetPanelHeight()
        ' Skipped while EndTransaction swaps fonts.
        If mChangingFont Then
            Return
        End If
        Dim x As Integer = 0
        ' Resets the panel and the text box to the height recorded at construction.
        PanelHeight = xHeight + (18 * x)
        mTextBoxRight.Height = PanelHeight
    End Sub
End Class
