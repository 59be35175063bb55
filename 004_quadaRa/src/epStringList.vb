Imports System.ComponentModel
''' <summary>
''' Panel that edits a dtString through a combo box. Each edit is case-normalised to the object's
''' StrCase, then compared with mTypeObject.ToString to set HasChanged and to switch between bold
''' and normal font.
''' </summary>
Public Class epStringList
    Inherits epPanel
    ''' <summary>
    ''' Edit button. Only the resource-file constructor creates it, and only when CanEdit is true;
    ''' otherwise it stays Nothing, which is why Enter and Leave test it before use.
    ''' </summary>
    Private WithEvents PictureBox As PictureBox

    ''' <summary>
    ''' Fixed-list constructor. If obj.Value matches one of ValidStrs, LoadCombo locks the combo to
    ''' DropDownList and SelectedIndexChanged is handled; otherwise the user may also type, and
    ''' TextChanged is handled.
    ''' </summary>
    Public Sub New( _
            ByVal Label As String, _
            ByRef obj As dtString, _
            ByVal ValidStrs() As String, _
            ByVal Desc As String)
        ' The label is indented by two spaces; obj is handed to the base panel along with the
        ' description.
        MyBase.New("  " & Label, obj, Desc)
        InitializeComponent()

        mComboRight = New ComboBox
        mComboRight.DropDownStyle = ComboBoxStyle.DropDown
        ' Must come before LoadCombo, which compares the current Text with each value to find the
        ' item to select.
        mComboRight.Text = obj.Value
        With mComboRight
            .Font = ep.NormalFont
            .Dock = DockStyle.Fill
            .BackColor = ep.ValidColour.Value
        End With

        PanelRight.Controls.Add(mComboRight)
        PanelHeight = mComboRight.Height

        ' LoadCombo can change DropDownStyle, so the tool tip text and the handler choice below
        ' must both come after it.
        LoadCombo(ValidStrs)

        SetToolTipText()

        ' Handlers are attached only after the initial text and selection are in place, so filling
        ' the combo does not mark the panel as changed.
        If (mComboRight.DropDownStyle = ComboBoxStyle.DropDown) Then
            AddHandler mComboRight.TextChanged, AddressOf mComboRight_TextChanged
        Else
            AddHandler mComboRight.SelectedIndexChanged, AddressOf mComboRight_SelectedIndexChanged
        End If
    End Sub

    ''' <summary>
    ''' Resource-file constructor. ResourceFile.SetCombo fills the list, and DropDownStyle depends
    ''' only on CanEdit: an editable list keeps free typing and gets an edit button, any other list
    ''' allows picking existing items only.
    ''' </summary>
    Public Sub New( _
            ByVal Label As String, _
            ByRef obj As dtString, _
            ByVal ResourceFile As dtResourceFile, _
            ByVal Desc As String)
        MyBase.New("  " & Label, obj, Desc)
        InitializeComponent()

        ' Kept for PictureBox_Click, which hands the combo back to this resource file for editing.
        mResourceFile = ResourceFile

        mComboRight = New ComboBox
        mComboRight.DropDownStyle = ComboBoxStyle.DropDown

        ResourceFile.SetCombo(mComboRight)
        mComboRight.Text = obj.Value
        With mComboRight
            .Font = ep.NormalFont
            .Dock = DockStyle.Fill
        End With

        If ResourceFile.CanEdit Then
            PictureBox = ep.GetButton(ep.Button.Edit)
            PictureBox.Dock = DockStyle.Left
            PictureBox.Anchor = AnchorStyles.Top Or AnchorStyles.Left
            PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mComboRight, PictureBox})
            ' The button starts hidden; Enter shows it and Leave hides it, so it appears only
            ' while the panel has focus.
            PictureBox.Visible = False
            mEditToolTip = New ToolTip
            mEditToolTip.SetToolTip(PictureBox, "Click to edit the list")

            mComboRight.DropDownStyle = ComboBoxStyle.DropDown
        Else
            PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mComboRight})
            mComboRight.DropDownStyle = ComboBoxStyle.DropDownList
        End If

        PanelHeight = mComboRight.Height

        SetToolTipText()

        If (mComboRight.DropDownStyle = ComboBoxStyle.DropDown) Then
            AddHandler mComboRight.TextChanged, AddressOf mComboRight_TextChanged
        Else
            AddHandler mComboRight.SelectedIndexChanged, AddressOf mComboRight_SelectedIndexChanged
        End If
    End Sub

    ''' <summary>
    ''' Adds every non-Nothing value and remembers the last index whose value exactly equals the
    ''' current Text. For example, Text "B" with Values {"A","B","C"} gives Default_ = 1: "B" is
    ''' selected and the style becomes DropDownList. With no match, the style stays DropDown and the
    ''' typed text is kept.
    ''' </summary>
    Private Sub LoadCombo(ByVal Values() As String)
        Dim A As Integer
        Dim Default_ As Integer

        With mComboRight
            ' Suppresses repainting while the items are added; EndUpdate below repaints once.
            .BeginUpdate()

            Default_ = -1
            For A = 0 To UBound(Values)
                If Not (Values(A) Is Nothing) Then
                    .Items.Add(Values(A))
                    If (.Text) = Values(A) Then
                        Default_ = .Items.Count - 1
                    End If
                End If
            Next

            If Default_ >= 0 Then
                .DropDownStyle = ComboBoxStyle.DropDownList
                .SelectedIndex = Default_
            End If

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Restores the normal font, since bold marks an unsaved change. The base EndTransaction runs
    ''' unless NoEndTrans is passed.
    ''' </summary>
    Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mComboRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub

    ''' <summary>
    ''' Returns the combo text only for the object this panel was built with. For any other object
    ''' it shows a message box and returns Nothing.
    ''' </summary>
    Default Public Overloads ReadOnly Property Value(ByVal obj As dtString) As String
        Get
            '***********************************************************************************
            '   PURPOSE : Value property of ep
            '   PARMS   : Default Value property
            '   EXPLAN  :
            '***********************************************************************************
            If obj Is mTypeObject Then
                Return mComboRight.Text
            End If
            MsgBox("epStringList")
        End Get
    End Property

    ''' <summary>
    ''' The setter replaces the selection, then raises Validating and, unless a handler cancels it,
    ''' Validated, just as leaving the control would.
    ''' </summary>
    Public Overrides Property SelectedText() As String
        Get
            Return mComboRight.SelectedText
        End Get
        Set(ByVal Value As String)
            mComboRight.SelectedText = Value
            If (mComboRight.DropDownStyle = ComboBoxStyle.DropDown) Then
            End If

            Dim E2 As New CancelEventArgs
            Dim E1 As New EventArgs
            OnValidating(E2)
            If E2.Cancel Then Exit Property
            OnValidated(E1)
        End Set
    End Property

    ''' <summary>
    ''' Searches the editable text from the 1-based position start. For example, text "Hello World",
    ''' FindText "world", MatchCase False, start 1: InStr gives 7, the 0-based selection starts at 6
    ''' with length 5, and start becomes 7. DropDownList combos are never searched and always return
    ''' False.
    ''' </summary>
    Public Overrides Function FindString(ByVal FindText As String, ByVal MatchCase As Boolean, ByRef start As Integer) As Boolean
        '***********************************************************************************
        '   PURPOSE : Find text in epStringList
        '   PARMS   : 
        '   EXPLAN  : 
        '***********************************************************************************
        mComboRight.SelectionStart = 1
        ' Collapses the selection first, so a failed search leaves nothing highlighted.
        mComboRight.SelectionLength = 0

        '-----------------------------------------------------------------------------------
        '------- If mComboRight is dropdownlist, then do not search--------------------------
        If (mComboRight.DropDownStyle = ComboBoxStyle.DropDown) Then
            Dim A As Integer
            If MatchCase Then
                A = InStr(start, mComboRight.Text, FindText)
            Else
                A = InStr(start, LCase(mComboRight.Text), LCase(FindText))
            End If

            If A > 0 Then
                mComboRight.SelectionStart = A - 1
                mComboRight.SelectionLength = Len(FindText)
                start = A
                Return True
            End If
        End If

        Return False
    End Function

    ''' <summary>
    ''' The wording depends on DropDownStyle, so this must run after the style is final.
    ''' </summary>
    Private Sub SetToolTipText()
        Dim ToolTipText As String

        ToolTipText = "Select from the drop down list"
        If (mComboRight.DropDownStyle = ComboBoxStyle.DropDown) Then
            ToolTipText += " or enter new text"
        End If
        Me.ToolTipText = ToolTipText
    End Sub

    ''' <summary>
    ''' Hides the edit button and removes the selection highlight when focus leaves the panel.
    ''' </summary>
    Private Sub epStringList_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        If Not (PictureBox Is Nothing) Then PictureBox.Visible = False
        mComboRight.Select(0, 0)
    End Sub

    ''' <summary>
    ''' Restores the original value and the normal font. When TextChanged is attached, assigning
    ''' Text also re-runs the change check.
    ''' </summary>
    Private Sub epStringList_Reset() Handles MyBase.Reset
        '***********************************************************************************
        '   PURPOSE : restore initial value
        '   PARMS   : 
        '   EXPLAN  :
        '***********************************************************************************
        mComboRight.Text = mTypeObject.ToString
        mComboRight.Font = ep.NormalFont
    End Sub

    ''' <summary>
    ''' Re-entrancy guard. The handler assigns mComboRight.Text, which raises TextChanged again;
    ''' without the flag it would recurse.
    ''' </summary>
    Private InTextChanged As Boolean = False
    Private Sub mComboRight_TextChanged(ByVal sender As Object, ByVal e As EventArgs)
        '***********************************************************************************
        '   PURPOSE : Validate string in epStringList
        '   PARMS   : 
        '   EXPLAN  : Set Changed property
        '***********************************************************************************
        If InTextChanged Then Exit Sub
        InTextChanged = True

        Dim Start As Integer
        Dim dt As dtString

        dt = mTypeObject

        mComboRight.SelectionLength = 0
        ' The caret position is saved because assigning Text moves the caret; it is restored by
        ' the Select call below.
        Start = mComboRight.SelectionStart
        If Start < 0 Then Start = 0

        mComboRight.Text = dtString.CaseChange(mComboRight.Text, dt.StrCase)
        If (dt.StrCase = StringCase.Sentence) Then
            ' With Sentence case, a lone first character is forced to upper case, so typing "a"
            ' yields "A".
            If Len(mComboRight.Text) = 1 Then mComboRight.Text = UCase(mComboRight.Text)
        End If

        mComboRight.Font = ep.BoldFont
        mComboRight.Select(Start, 0)

        ' The panel counts as changed only while the text differs from the original value; typing
        ' the original back clears HasChanged and the bold font.
        HasChanged = True
        If mTypeObject.ToString = mComboRight.Text Then
            HasChanged = False
            mComboRight.Font = ep.NormalFont
        End If

        Status = ""

        InTextChanged = False
    End Sub

    ''' <summary>
    ''' Used for DropDownList combos. An index of -1 (no item) is ignored; otherwise the chosen item
    ''' is copied into Text and the same change check is made.
    ''' </summary>
    Private Sub mComboRight_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        '***********************************************************************************
        '   PURPOSE : Validate string in epStringList
        '   PARMS   : 
        '   EXPLAN  : Set Changed property
        '***********************************************************************************
        If mComboRight.SelectedIndex < 0 Then Exit Sub

        mComboRight.Text = mComboRight.SelectedItem
        mComboRight.Font = ep.BoldFont

        HasChanged = True
        If mTypeObject.ToString = mComboRight.Text Then
            HasChanged = False
            mComboRight.Font = ep.NormalFont
        End If

        mComboRight.Select(0, 0)

        Status = ""
    End Sub

    Private mEditToolTip As ToolTip
    Private mResourceFile As dtResourceFile

    Private Sub PictureBox_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        '***********************************************************************************
        '   PURPOSE : Edit the list of values
        '   PARMS   : 
        '   EXPLAN  : 
        '               
        '***********************************************************************************
        mComboRight.BeginUpdate()

        ' BeginUpdate/EndUpdate wrap the edit so the combo repaints once afterwards.
        mResourceFile.Edit(mComboRight)

        mComboRight.EndUpdate()
    End Sub

    Private Sub epStringList_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        If Not (PictureBox Is Nothing) Then PictureBox.Visible = True
    End Sub

    
    ''' <summary>
    ''' Clears the selection on load so the initial text is not shown highlighted.
    ''' </summary>
    Private Sub epStringList_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mComboRight.Select(0, 0)
    End Sub

    Private Sub epStringList_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Disposed
        If Not (mEditToolTip Is Nothing) Then mEditToolTip.Dispose()
        mEditToolTip = Nothing
    End Sub
End Class
