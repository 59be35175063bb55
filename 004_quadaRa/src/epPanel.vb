''' <summary>
''' A single editing row: a read-only TextBox serves as the label, followed by a Splitter and
''' PanelRight, where subclasses place their editor. The row holds the dtType object being edited,
''' the changed and invalid flags, and the tooltip text built from the label, description, type and
''' status.
''' </summary>
Public Class epPanel

    ''' <summary>
    ''' Raised when the label is double-clicked. mHeadLevel decides which of the two events fires.
    ''' </summary>
    Friend Event TitleDoubleClick()
    Friend Event HeaderDoubleClick()

    Public Event Reset()
    Friend mTypeObject As dtType
    Friend mLabel As String
    Friend mDescription As String = ""
    Private mInvalid As Boolean = False
    Private mHasChanged As Boolean = False
    ''' <summary>
    ''' Shared by every instance. The LabelWidth setter updates it, so panels created later start at
    ''' the same label width as the existing ones.
    ''' </summary>
    Private Shared mLabelWidth As Integer = 150
    Friend mHeadLevel As Integer = 0 '0= No Heading, >0 heading
    Friend mToolTip As ToolTip
    Private mToolTipText As String = "Tooltip not set"
    ''' <summary>
    ''' Either empty or starting with a line break, so it can be appended directly after the tooltip
    ''' text.
    ''' </summary>
    Private mStatus As String = ""

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()

        If Me.DesignMode Then
            SetDefaults()
        End If
        ' Must run before any of the colour values below are read.
        Call ep.InitColours()

        Splitter1.BackColor = ep.SplitterColor.Value
        PanelX.Dock = DockStyle.Top
        Me.Dock = DockStyle.Top
        Me.TabIndex = 10
        TBLabel.TabStop = False
        TBLabel.ReadOnly = True
        TBLabel.Width = mLabelWidth
        TBLabel.Font = ep.FontNormal
        TBLabel.BorderStyle = Windows.Forms.BorderStyle.None
        TBLabel.BackColor = ep.LabelColor.Value
        TBLabel.ContextMenu = Me.ContextMenu1
        TBLabel.AutoSize = False
        Me.BackColor = ep.BackPanelColor.Value
        PanelX.BackColor = ep.BackPanelColor.Value
        Me.PanelHeight = 18
        mHasChanged = False
        ' Creates the components container that the designer's Dispose releases, so the tooltip is
        ' disposed with the control. It runs before the second constructor assigns the label and
        ' type object, so the tooltip starts with the placeholder text.
        AddToolTip()
    End Sub

    ''' <summary>
    ''' mLabel is trimmed but the label box shows the text as passed. Leading spaces, such as the
    ''' two that epPassword adds, therefore indent only the displayed label.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByVal TypeObject As dtType, ByVal Description As String)
        Me.New()

        mTypeObject = TypeObject
        mDescription = Description
        mLabel = Trim(Label)
        Me.TBLabel.Text = Label
    End Sub

#Region "    Methods, properties and events"

    Public ReadOnly Property TypeObject() As dtType
        Get
            Return mTypeObject
        End Get
    End Property

    Private Sub SetDefaults()

        ProgServices.ProgramName = "Default"
        ProgServices.ProgramVersion = "1.0"

    End Sub

    ''' <summary>
    ''' Repaints the dividing-line background, as epPanel.New set it, in the given colour.
    ''' </summary>
    Public Sub SetBackColor(ByVal C As Color)
        Me.BackColor = C
        PanelX.BackColor = C
    End Sub

    ''' <summary>
    ''' Removes the editor area and the splitter. Leaving Splitter1 as Nothing is how the splitter
    ''' handler recognises a heading and leaves its label width alone.
    ''' </summary>
    Friend Sub MakeIntoHeading()
        Me.PanelX.Controls.Remove(Me.mPanelRight)
        Me.PanelX.Controls.Remove(Me.Splitter1)
        Me.mPanelRight = Nothing
        Me.Splitter1 = Nothing
        Me.TBLabel.BackColor = ep.HeadingColor.Value
    End Sub

    Public Property HasChanged() As Boolean
        Get
            Return mHasChanged
        End Get
        Set(ByVal Value As Boolean)
            mHasChanged = Value
        End Set
    End Property


    Public Property PanelHeight() As Integer
        Get
            Return Me.PanelX.Height
        End Get
        Set(ByVal Value As Integer)
            ' Heights of 5 or less are ignored. A value of 18 sets PanelX and the label to 18 and
            ' the control to 18 plus ep.PanelMargin.
            If Value > 5 Then
                Me.PanelX.Height = Value
                Me.TBLabel.Height = Value
                Me.Height = Value + ep.PanelMargin
            End If
        End Set
    End Property

    Public ReadOnly Property PanelRight() As Panel
        Get
            Return Me.mPanelRight
        End Get
    End Property

    ''' <summary>
    ''' The base panel has no editor, so it returns an empty string and ignores assignments.
    ''' Subclasses override this.
    ''' </summary>
    Public Overridable Property SelectedText() As String
        Get
            Return ""
        End Get
        Set(ByVal Value As String)

        End Set
    End Property

    ''' <summary>
    ''' The getter returns the composed text, not the value that was assigned. For example, label
    ''' "Name", description "Your name" and value "x" give "Name - Your name", then "Data type: …"
    ''' when a type object exists, then "x", each on its own line. A Nothing or empty value adds no
    ''' line.
    ''' </summary>
    Public Property ToolTipText() As String
        Get
            Return mToolTipText
        End Get
        Set(ByVal Value As String)
            Dim temp As String
            If mDescription <> "" Then
                temp = Trim(mLabel) & " - " & mDescription
            Else
                temp = Trim(mLabel)
            End If
            If mTypeObject IsNot Nothing Then
                temp = temp & vbCrLf & "Data type: " & mTypeObject.DataTypeDesc
            End If

            Select Case Value
                Case Is = Nothing, ""
                Case Else
                    temp = temp & vbCrLf & Value
            End Select
            mToolTipText = temp
            ' Only the status is appended here. The original-value note is added when Status is
            ' set.
            mToolTip.SetToolTip(TBLabel, mToolTipText & mStatus)
        End Set
    End Property

    Private Sub AddToolTip()
        components = New System.ComponentModel.Container
        mToolTip = New System.Windows.Forms.ToolTip
        components.Add(mToolTip)
        mToolTip.SetToolTip(TBLabel, mToolTipText)
    End Sub

    Friend WriteOnly Property isPassword() As Boolean
        Set(ByVal Value As Boolean)
            Password = Value
        End Set
    End Property
    Private mValue As String
    Private Password As Boolean = False
    ''' <summary>
    ''' mValue is rebuilt on every set. The original value is mentioned only when a type object
    ''' exists and HasChanged is true, and password panels never reveal it. An empty status clears
    ''' the status line.
    ''' </summary>
    Public WriteOnly Property Status() As String
        'Show if has changed - original value
        Set(ByVal Value As String)

            mValue = ""

            If mTypeObject IsNot Nothing Then
                If mHasChanged Then
                    If Password Then
                        mValue = vbCrLf & "Value is being modified - Original Password not displayed"
                    Else
                        mValue = vbCrLf & "Value is being modified - Original Value: " & Chr(34) & mTypeObject.ToString & Chr(34)
                    End If
                End If
            End If

            If Value = "" Then
                mStatus = ""
            Else
                mStatus = vbCrLf & "Status of current value: " & Value
            End If



            ' The tooltip order is: composed text, then the original-value note, then the status.
            mToolTip.SetToolTip(TBLabel, mToolTipText & mValue & mStatus)
        End Set
    End Property

    'Not to be set in designer
    Friend Property LabelWidth() As Integer
        Get
            Return Me.TBLabel.Width
        End Get
        Set(ByVal Value As Integer)
            Me.TBLabel.Width = Value
            mLabelWidth = Value
        End Set
    End Property

    Public ReadOnly Property LabelText() As String
        Get
            Return mLabel
        End Get
    End Property

    Friend Sub SetLabelBold()
        TBLabel.Font = ep.FontBold
    End Sub

#End Region

#Region " EventHandlers for this control"
    ''' <summary>
    ''' Copies this label's width to every sibling. Each sibling is converted to epPanel; siblings
    ''' that are not panels fail that conversion and are skipped by the empty Catch. Headings have
    ''' Splitter1 set to Nothing and keep their own width. Layout is suspended so all widths apply
    ''' in one pass.
    ''' </summary>
    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        Dim n As Control
        Dim y As epPanel
        Dim x As Integer
        Dim thisPanel As Control


        Me.ParentForm.SuspendLayout()
        thisPanel = Parent

        For x = thisPanel.Controls.Count - 1 To 0 Step -1
            n = thisPanel.Controls(x)
            Try
                y = n
                If y.Splitter1 IsNot Nothing Then
                    y.TBLabel.Width = Me.TBLabel.Width
                End If
            Catch
            End Try

        Next
        Me.ParentForm.ResumeLayout(True)
    End Sub

    Private Sub ContextMenu1_Popup(ByVal sender As Object, ByVal e As System.EventArgs) Handles ContextMenu1.Popup
        ' Undo is offered only while the value differs from the original.
        Me.MenuUndo.Enabled = Me.HasChanged
    End Sub

    Private Sub MenuUndo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuUndo.Click
        ' Subscribers restore the value first. The flag is then cleared whatever the handlers left
        ' it as.
        RaiseEvent Reset()
        mHasChanged = False
    End Sub

    ''' <summary>
    ''' Opens a modal, read-only multiline box showing the same text as the tooltip, including the
    ''' original-value note and the status.
    ''' </summary>
    Private Sub MenuShowToolTip_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuShowToolTip.Click
        Dim ttform As New Form
        Dim tttb As New TextBox
        ttform.Controls.Add(tttb)

        ttform.Text = "Tooltip information"

        ttform.ShowInTaskbar = False
        ttform.FormBorderStyle = FormBorderStyle.FixedToolWindow
        ttform.StartPosition = FormStartPosition.CenterParent
        ttform.Height = 150
        ttform.Width = 500

        tttb.Dock = System.Windows.Forms.DockStyle.Fill
        tttb.ScrollBars = ScrollBars.Both
        tttb.Text = Me.mToolTipText & Me.mValue & Me.mStatus
        tttb.SelectionLength = 0
        tttb.BorderStyle = Windows.Forms.BorderStyle.None
        tttb.Multiline = True
        tttb.ReadOnly = True
        ttform.ShowDialog()
    End Sub
    Private Sub MenuCustomise_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuCustomise.Click
        Call ep.MenuCustomise()
    End Sub

    Private Sub CreatePropertiesMenu(ByVal Panel As Panel)
        ep.CreatePropertiesMenu(Panel)
    End Sub
#End Region

#Region "transaction handling"
    Public Sub EndTransaction()
        ' A transaction named after the label is recorded only when something changed.
        If mHasChanged Then
            ProgServices.EndTransaction("'" & Me.mLabel & "' changed", "")
        End If
        mHasChanged = False
        ' Runs after the flag is cleared, so the rebuilt tooltip drops the original-value note.
        Status = ""
    End Sub
#End Region

#Region "Validation"
    Public Property Invalid() As Boolean
        Get
            Return mInvalid
        End Get
        Set(ByVal Value As Boolean)
            mInvalid = Value
        End Set
    End Property
#End Region

#Region "Find"
    ''' <summary>
    ''' The base panel has nothing to search, so it returns False and leaves start unchanged.
    ''' </summary>
    Public Overridable Function FindString(ByVal FindText As String, ByVal MatchCase As Boolean, ByRef start As Integer) As Boolean
        Return False

    End Function
#End Region

#Region "Validation at panel level"
    Private Sub epPanel_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
        ' While Invalid is set, the panel shows the current status and cancels validation, so
        ' focus cannot leave the panel. A disabled panel never holds focus, so closing the form,
        ' which validates every panel under Mono, passes it by.
        If mInvalid AndAlso Enabled Then
            Functions.Msg.ProgMsg("Edit", "Value is not valid - respecify" & vbCrLf & "Right click on item for details or to reset it" & vbCrLf & vbCrLf & mStatus, MsgBoxStyle.OkOnly)
            e.Cancel = True
        End If
    End Sub
#End Region

    Private Sub epPanel_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
        Dim F As Form
        F = Me.ParentForm
        ' Runs each time the panel gains focus, passing its parent form to ep.SetTabIndex.
        ep.SetTabIndex(F)
    End Sub

    Private Sub TBLabel_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBLabel.DoubleClick
        If mHeadLevel <> 0 Then
            RaiseEvent HeaderDoubleClick()
        Else
            RaiseEvent TitleDoubleClick()
        End If

    End Sub

    'Make false if panel is applicable at certain times only.
    Private mVisible As Boolean = True
    ''' <summary>
    ''' Records the requested visibility in mVisible, so ShowPanel cannot show a panel that was
    ''' deliberately hidden through this property.
    ''' </summary>
    Public Shadows Property Visible() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            MyBase.Visible = Value
            mVisible = Value
        End Set
    End Property


    ''' <summary>
    ''' The getter reports the actual base visibility. The setter writes the value to the base
    ''' visibility as given, and only while mVisible is True.
    ''' </summary>
    Friend Overloads Property ShowPanel() As Boolean
        Get
            Return MyBase.Visible
        End Get
        Set(ByVal Value As Boolean)
            If mVisible Then
                MyBase.Visible = Value
            End If
        End Set
    End Property

End Class
