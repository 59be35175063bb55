Option Strict On
Option Explicit On 

Partial Public Class epStatus
    Inherits epPanel

#Region " Code for Epage Status Panel"
    ''' <summary>
    ''' Read-only box that fills the right-hand panel and shows the status message; StatusText is
    ''' the only way to change it after construction.
    ''' </summary>
    Friend WithEvents mTextBoxRight As System.Windows.Forms.TextBox

    'The following versions of the constructor allows for the status label to
    'be set using a string for the datatype stored in dtStatusText.
    Public Sub New(ByVal Label As String, ByRef obj As dtStatusText, Optional ByVal Desc As String = "")

        ' Both overloads prefix the label with two blanks before passing it to the base panel.
        MyBase.New("  " & Label, obj, Desc)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Only this overload clears TabStop, so Tab skips status panels built from a dtStatusText
        ' object.
        TabStop = False

        mTextBoxRight = New System.Windows.Forms.TextBox

        With mTextBoxRight
            .Text = obj.Value
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Font = ep.NormalFont
            .BorderStyle = System.Windows.Forms.BorderStyle.None
            .AutoSize = False
            ' ReadOnly, with no border and the label background colour, makes the box look like a
            ' label while its text can still be selected and copied.
            .ReadOnly = True

            .BackColor = ep.LabelColor.Value

        End With

        PanelRight.Controls.Add(mTextBoxRight)
        SetToolTipText()
    End Sub

    ''' <summary>
    ''' This overload passes Nothing as the base type object, so the panel has no data object behind
    ''' it.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByRef Text As String, ByVal Desc As String)
        'This version allows for a string variable to be set to the required status message

        MyBase.New("  " & Label, Nothing, Desc)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mTextBoxRight = New System.Windows.Forms.TextBox

        With mTextBoxRight
            .Text = Text
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Font = ep.NormalFont
            .BorderStyle = System.Windows.Forms.BorderStyle.None
            .AutoSize = False

            .ReadOnly = True
            .BackColor = ep.LabelColor.Value

        End With

        PanelRight.Controls.Add(mTextBoxRight)
        SetToolTipText()
    End Sub

    ''' <summary>
    ''' Write-only; the box is read-only to the user, so callers update the message here.
    ''' </summary>
    Public WriteOnly Property StatusText() As String
        Set(ByVal Value As String)
            mTextBoxRight.Text = Value
        End Set
    End Property

    ''' <summary>
    ''' Shows a message box only; the base EndTransaction is never reached from this overload.
    ''' </summary>
    Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        MsgBox("Staus - end transaction called!")
    End Sub


    ''' <summary>
    ''' Reading returns whatever the user has highlighted; the setter discards its value, so the
    ''' status text cannot be changed through this property.
    ''' </summary>
    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            'NOP
        End Set
    End Property

    Private Sub SetToolTipText()
        ToolTipText = ""

    End Sub

#End Region

End Class

Partial Public Class epString
    Inherits epPanel

#Region "Class properties, form controls and declarations"

    ''' <summary>
    ''' Editing box for the string value; its TextChanged, MouseDown and KeyDown events drive case
    ''' enforcement, resizing and the context menu.
    ''' </summary>
    Friend WithEvents mTextBoxRight As DragDropTextBox

    ''' <summary>
    ''' Panel height cached at construction, after any multi-line setup; SetPanelHeight grows from
    ''' it and Leave restores it.
    ''' </summary>
    Private xHeight As Int32
    ''' <summary>
    ''' True only when the dtString is multi-line; it keeps CR/LF in the text and adds the Ctrl+CR
    ''' hint to the tooltip.
    ''' </summary>
    Private mMultiLine As Boolean = False
    ''' <summary>
    ''' Set around the font reset in EndTransaction so that SetPanelHeight, if reached during the
    ''' font change, leaves the height alone.
    ''' </summary>
    Private mChangingFont As Boolean = False
#End Region

#Region "Constructor"
    Public Sub New(ByVal Label As String, ByRef obj As dtString, ByVal Desc As String)

        MyBase.New("  " & Label, obj, Desc)

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        mTextBoxRight = New DragDropTextBox

        With mTextBoxRight
            .Text = obj.Value
            .Dock = System.Windows.Forms.DockStyle.Fill
            .Font = ep.NormalFont
            .BorderStyle = System.Windows.Forms.BorderStyle.None
            .AutoSize = False

            .BackColor = ep.ValidColour.Value
            .AllowDrop = True
            .ScrollBars = RichTextBoxScrollBars.None

        End With

        PanelRight.Controls.Add(mTextBoxRight)

        'Set the "change case" menu item
        MenuItemChangeCase.Enabled = CType(obj.StrCase = StringCase.Sentence, Boolean)

        ' A multi-line value gets scroll bars in both directions and the box is matched to the
        ' panel height before that height is cached.
        With obj
            If .MultiLine Then
                PanelHeight = PanelHeight
                mTextBoxRight.Height = PanelHeight
                mMultiLine = True
                mTextBoxRight.ScrollBars = RichTextBoxScrollBars.Both
            End If
        End With

        ' Must follow the multi-line setup because the tooltip reads mMultiLine.
        SetToolTipText()
        'Cache  the orginal panel height.
        xHeight = PanelHeight

    End Sub

#End Region

#Region "Class and Inherited Properties and EventHandlers"

    ''' <summary>
    ''' NoEndTrans = True skips the base transaction end but still clears the bold font that marks a
    ''' changed value.
    ''' </summary>
    Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        If NoEndTrans = False Then MyBase.EndTransaction()
        ' Reset the font to normal - i.e removes Bold on changed rows
        mChangingFont = True
        mTextBoxRight.Font = ep.NormalFont
        mChangingFont = False
    End Sub

    ''' <summary>
    ''' Returns the box text only when the argument is this panel's own type object; for any other
    ''' object it shows a message box and returns Nothing.
    ''' </summary>
    Default Public Property Value(ByVal obj As dtString) As String
        Get
            'Return the value
            'Currently need a name !=null (empty string is Ok)
            If obj Is MyBase.mTypeObject Then
                Return mTextBoxRight.Text
            Else
                MsgBox("epString")
            End If
        End Get
        Set(ByVal Value As String)
            mTextBoxRight.Text = Value
        End Set
    End Property

    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            ' Manually stuff value into validated Database field
            mTextBoxRight.SelectedText = Value
            ' The selection is replaced in code, so Validating and Validated are raised by hand; a
            ' Cancel from the handlers, such as the trailing-blank prompt, stops before Validated.
            Dim test As New System.ComponentModel.CancelEventArgs
            Dim ce As New System.EventArgs
            OnValidating(test)
            If test.Cancel Then Return
            OnValidated(ce)
        End Set
    End Property

    Public Overrides Function FindString(ByVal FindText As String, ByVal MatchCase As Boolean _
                                            , ByRef start As Int32) As Boolean
        ' InStr positions are 1-based and start is passed through unchanged, so start must be at
        ' least 1.
        Dim pos As Int32
        If MatchCase Then
            pos = InStr(start, mTextBoxRight.Text, FindText)
        Else
            ' Case-insensitive search lowercases both strings, and the match position is then used
            ' on the original text.
            pos = InStr(start, LCase(mTextBoxRight.Text), LCase(FindText))
        End If

        If pos > 0 Then
            ' Converts the 1-based InStr position to the 0-based SelectionStart; e.g. finding "ca"
            ' in "abcabc" from 1 gives pos 3, selection start 2, length 2.
            mTextBoxRight.SelectionStart = (pos - 1)
            mTextBoxRight.SelectionLength = (Len(FindText))
            start = pos
            ' Keeps the match highlighted while focus is on another control.
            mTextBoxRight.HideSelection = False
            Return True
        Else
            ' On no match the selection collapses to an empty caret at index 1 and start is left
            ' unchanged.
            mTextBoxRight.SelectionStart = (1)
            mTextBoxRight.SelectionLength = (0)
            Return False
        End If

    End Function
#End Region

#Region " Private methods "
    'Set the required ToolTip text (will be set by base class)
    Private Sub SetToolTipText()

        Dim tooltip As String = Nothing

        ' Each case adds its own line to the tooltip; the multi-line and right-click hints are
        ' appended below.
        Select Case DirectCast(mTypeObject, dtString).StrCase
            Case StringCase.None
                tooltip = "Text string may contain characters of any case"
            Case StringCase.Title
                tooltip = " [Title case]"
            Case StringCase.Lower
                tooltip = " [Lowercase]"
            Case StringCase.Upper
                tooltip = " [Uppercase]"
            Case StringCase.Sentence
                tooltip = " [Sentence case]"
        End Select

        If mMultiLine Then
            tooltip = tooltip & vbCrLf & "To add a new line use Ctrl+CR"
        End If

        tooltip = tooltip & vbCrLf & "Right click to enlarge string edit area"

        ToolTipText = tooltip

    End Sub

    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.TextChanged

        Dim xStr As dtString = DirectCast(MyBase.mTypeObject, dtString)
        ' Rewriting Text moves the caret, so its position is saved here and restored after all
        ' changes.
        Dim start As Int32 = mTextBoxRight.SelectionStart
        If start < 0 Then start = 0

        'Applie any case changes specified.
        mTextBoxRight.Text = dtString.CaseChange(mTextBoxRight.Text, xStr.StrCase)

        'Fudge: The validating event handler does not appear to work correctly for
        'sentence case strings. The problem could lie in the CTP version of .NET?
        'In the interim as a workaround intercept text changes and uppercase the
        'first character.
        If xStr.StrCase = StringCase.Sentence AndAlso Len(mTextBoxRight.Text) = 1 Then
            'Reset the case.

            mTextBoxRight.Text = UCase(mTextBoxRight.Text)
        End If

        ' Single-line values turn every CR and LF into a blank, e.g. "a" CR LF "b" becomes "a  b"
        ' with two blanks.
        If Not mMultiLine Then
            'Remove all CR and LF characters from single line strings,
            'replacing them with blanks (not required for validation in Access).
            ' String.Replace, as VB's Replace gives Nothing for empty text, which Mono's Text setter
            ' takes as a change, raising TextChanged again without end.
            mTextBoxRight.Text = mTextBoxRight.Text.Replace(Chr(13), " ")
            mTextBoxRight.Text = mTextBoxRight.Text.Replace(Chr(10), " ")
        End If

        'Reset the selection start.
        mTextBoxRight.Select(start, 0)

        ' The value is marked changed and shown bold unless the rewritten text equals the original
        ' object value, in which case both are cleared again.
        HasChanged = True
        mTextBoxRight.Font = ep.BoldFont

        'Set the base implementation that the object is changed.
        If (MyBase.mTypeObject.ToString = mTextBoxRight.Text) Then
            HasChanged = False  ' The value was reset to the original
            mTextBoxRight.Font = ep.NormalFont
        End If

        'How many lines (i.e. word wrapped lines) does the string require? 
        'If it is more than one set the height to acccomodate the lines.
        SetPanelHeight()
        ' Clears any status message left by an earlier edit.
        Status = ""

    End Sub

    ''' <summary>
    ''' Leaving the panel restores the cached height; Enter recomputes it from the text.
    ''' </summary>
    Private Sub epString_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        'Reset the panel heights.
        PanelHeight = xHeight
        mTextBoxRight.Height = PanelHeight
    End Sub

    ''' <summary>
    ''' Writing the original value back raises TextChanged, which compares it with the object value
    ''' and clears HasChanged.
    ''' </summary>
    Private Sub epString_Reset() Handles Me.Reset
        'Reset the value of the text box to the original object value followed
        'by the panel agent.
        mTextBoxRight.Text = MyBase.mTypeObject.ToString
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    ''' <summary>
    ''' Decrease is enabled only at 36 or more, i.e. at least two 18-pixel rows, so one click never
    ''' takes the height below 18.
    ''' </summary>
    Private Sub mTextBoxRight_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles mTextBoxRight.MouseDown

        MenuItemDecrease.Enabled = CBool(PanelHeight >= 36)

        If e.Button = MouseButtons.Right Then
            ContextMenu2.Show(mTextBoxRight, New Point(e.X, e.Y))
        End If

    End Sub

    Private Sub epString_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        SetPanelHeight()
    End Sub

    ''' <summary>
    ''' GetLineFromCharIndex at the text length gives the zero-based line of the last character,
    ''' i.e. the number of extra rows; e.g. a cached height of 20 and three wrapped lines gives 20 +
    ''' 18 * 2 = 56.
    ''' </summary>
    Private Sub SetPanelHeight()
        If Not mChangingFont Then
            Dim numCRs As Int32 = mTextBoxRight.GetLineFromCharIndex(mTextBoxRight.Text.Length)

            PanelHeight = xHeight + 18 * numCRs
            mTextBoxRight.Height = PanelHeight
        End If
    End Sub

    ''' <summary>
    ''' Runs for focus changes and for the SelectedText setter; a value ending in a blank prompts
    ''' the user.
    ''' </summary>
    Private Sub epString_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Validating
        Dim mResult As MsgBoxResult

        'Test for trailing blanks in the value
        If mTextBoxRight.Text.EndsWith(" ") Then
            mResult = Functions.Msg.ProgMsg(Chr(34) & LabelText & Chr(34), "Value ends with a blank" & vbCrLf _
                            & "Do you wish to remove trailing blanks?", MsgBoxStyle.YesNoCancel)
            If mResult = MsgBoxResult.Yes Then
                ' RTrim removes trailing spaces only, and the new text passes back through
                ' TextChanged.
                mTextBoxRight.Text = RTrim(mTextBoxRight.Text)
            ElseIf mResult = MsgBoxResult.No Then
                'Continue processing as normal
            ElseIf mResult = MsgBoxResult.Cancel Then
                ' Cancelling validation keeps focus in the panel with the trailing blanks left in
                ' place.
                e.Cancel = True
            End If
        End If
    End Sub

#End Region

#Region "Menu Items for ContextMenu"

    Private Sub MenuItemSentence_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSentence.Click
        'Change case to "Sentence"
        mTextBoxRight.Text = dtString.CaseChange(mTextBoxRight.Text, StringCase.Sentence)
    End Sub

    Private Sub MenuItemLower_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemLower.Click
        'Change case to "Lowercase"
        mTextBoxRight.Text = dtString.CaseChange(mTextBoxRight.Text, StringCase.Lower)
    End Sub

    Private Sub MenuItemUpper_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemUpper.Click
        'Change case to "Uppercase"
        mTextBoxRight.Text = dtString.CaseChange(mTextBoxRight.Text, StringCase.Upper)
    End Sub

    Private Sub MenuItemTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemTitle.Click
        'Change case to "Title case"
        mTextBoxRight.Text = dtString.CaseChange(mTextBoxRight.Text, StringCase.Title)
    End Sub

    Private Sub MenuItemToggle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemToggle.Click
        'Toggle case
        mTextBoxRight.Text = dtString.CaseChange(mTextBoxRight.Text, StringCase.Toggle)
    End Sub

    ''' <summary>
    ''' Adds one 18-pixel row with no upper limit; the height returns to the cached value when focus
    ''' leaves.
    ''' </summary>
    Private Sub MenuItemIncrease_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemIncrease.Click
        'Increase panel (and textbox) height by 1 row
        PanelHeight = PanelHeight + 18
        mTextBoxRight.Height = PanelHeight
    End Sub

    Private Sub MenuItemDecrease_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItemDecrease.Click
        'Decrease the panel and textbox heights by one row if it is not already at the minimum size (2 rows)
        If PanelHeight >= 36 Then
            PanelHeight = PanelHeight - 18
            mTextBoxRight.Height = PanelHeight
        End If
    End Sub

    ''' <summary>
    ''' Ctrl+T, Ctrl+L, Ctrl+U and Ctrl+S run the matching case menu items; marking the key handled
    ''' stops it reaching the box. Toggle case has no key.
    ''' </summary>
    Private Sub mTextBoxRight_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles mTextBoxRight.KeyDown
        Select Case e.KeyData
            Case Keys.Control Or Keys.T  'Chr(20) = Ctrl+T  
                MenuItemTitle.PerformClick()
                e.Handled = True

            Case Keys.Control Or Keys.L  'Chr(12) = Ctrl+L   
                MenuItemLower.PerformClick()
                e.Handled = True

            Case Keys.Control Or Keys.U
                MenuItemUpper.PerformClick()
                e.Handled = True

            Case Keys.Control Or Keys.S
                MenuItemSentence.PerformClick()
                e.Handled = True
        End Select

    End Sub

#End Region

End Class
