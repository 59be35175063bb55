Public Class frmEditForm

    ''' <summary>
    ''' Keeps Usage for the key "apiEditForm" plus Usage, under which Load restores and Closing
    ''' saves the size and position. The navigation toolbar starts hidden, and drag-over scrolling
    ''' starts enabled.
    ''' </summary>
    Public Sub New(ByVal PageTitle As String, ByVal Usage As String)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'To prevent flicker during resize.
        Me.SetStyle(ControlStyles.DoubleBuffer, True)
        Me.UpdateStyles()

        'Add any initialization after the InitializeComponent() call

        Me.Text = PageTitle
        Me.ShowInTaskbar = False

        mUsage = Usage

        Me.ToolBar1.Visible = False
        Me.AllowDrop = True

    End Sub

    ' Overload for use in cases when drop-down selection list etc is used in a form and events
    ' such as Lose-Focus need to be supressed during the process of saving a form to the DB
    ' Use example: Back-Order Tracking. 
    Public Sub New(ByVal PageTitle As String, ByVal Usage As String, ByVal AllowDrop As Boolean)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        Me.Text = PageTitle
        Me.ShowInTaskbar = False

        mUsage = Usage

        Me.ToolBar1.Visible = False
        Me.AllowDrop = AllowDrop

    End Sub

    ''' <summary>
    ''' Returns the inner auto-scrolling panel that fills Panel1 below the toolbar; callers add
    ''' their fields to it.
    ''' </summary>
    Public ReadOnly Property Panel() As System.Windows.Forms.Panel
        Get
            Return Me.Panel3
        End Get
    End Property

    ''' <summary>
    ''' Hides the tooltip hint and turns off drag-over scrolling. The flag also makes Resize leave
    ''' the hint hidden, since Resize would otherwise turn it back on.
    ''' </summary>
    Public Sub PanelOnly()
        Me.Label1.Visible = False
        mPanelOnly = True
        Me.AllowDrop = False
    End Sub

    Public Property HelpFile() As String
        Get
            Return mHelpFile
        End Get
        Set(ByVal NewVal As String)
            mHelpFile = NewVal
        End Set
    End Property

    Public Property ToolbarVisible() As Boolean
        Get
            Return Me.ToolBar1.Visible
        End Get
        Set(ByVal Value As Boolean)
            ToolBar1.Visible = Value
        End Set
    End Property

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        Me.Close()
    End Sub

    Private Sub frmEditForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        System.Windows.Forms.Cursor.Current = Cursors.Default
        ' Restored here rather than in New, after the form's auto-scaling has run, so Mono does
        ' not scale the saved size again on every opening.
        Config.GetFormPosition(Me, "apiEditForm" & mUsage)

        ' The Help button shows only when HelpFile is set and not empty; Nothing is checked first
        ' so the comparison is not reached.
        If HelpFile Is Nothing Then
            btnHelp.Visible = False
        Else
            btnHelp.Visible = (HelpFile <> "")
        End If
        btnClose.Focus()
    End Sub

    Private Sub frmEditForm_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        ' mUsage stays Nothing until a constructor assigns it, so any resize before that is
        ' ignored.
        If mUsage Is Nothing Then Exit Sub

        ' don't show the message in components EditForm!
        If mPanelOnly Then Exit Sub

        ' The hint shows only if it ends left of the leftmost visible button. The label spans 8 to
        ' 208, so with Help at 240 it shows; if a narrower form moves Help to 200, it hides.
        If btnHelp.Visible Then
            Me.Label1.Visible = (btnHelp.Left > Label1.Left + Label1.Width)
        Else
            Me.Label1.Visible = (btnClose.Left > Label1.Left + Label1.Width)
        End If
    End Sub

    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The two-argument form hands the page to Mono's help viewer (MONO_HELP_VIEWER); with a
        ' navigator Mono does nothing.
        Help.ShowHelp(Me, mHelpFile)
    End Sub


    Private Sub frmEditForm_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Save the size and position of the form
        Config.SaveFormPosition(Me, "apiEditForm" & mUsage)

    End Sub

    Private mUsage As String

    Private mPanelOnly As Boolean = False

    Private mHelpFile As String
    Private LastScroll As Date = Now


    Private Sub frmEditForm_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles MyBase.DragOver

        ' No drop effect is ever offered; this handler only scrolls the panel.
        e.Effect = DragDropEffects.None

        If Not AllowDrop Then Exit Sub

        Dim ThisPoint As Point = New Point(e.X, e.Y)

        Dim LocalPoint As Point = Me.PointToClient(ThisPoint)

        ' Check to see if the Drap Over is in the Panel. If so, then scroll the panel as necesssary

        If (LocalPoint.Y < Me.Panel3.Top) Or (LocalPoint.Y > Me.Panel3.Height + Me.Panel3.Top) Then

            ' To account for recursive calls to DragOver, we only want to allow a scroll every so often

            If System.DateTime.Now.CompareTo(LastScroll.AddTicks(2000000)) < 0 Then
                Exit Sub
            End If
            LastScroll = Now

            Dim Pixels As Integer
            Dim ScrollDirection As Boolean

            ' Above the panel, the probe point moves 10 pixels down and the search goes backwards
            ' through the tab order. Below the panel, it moves 10 pixels up and goes forwards.
            If LocalPoint.Y < Me.Panel3.Top Then
                Pixels = 10
                ScrollDirection = False
            Else
                Pixels = -10
                ScrollDirection = True
            End If

            Dim ctl As Control = Panel3.GetChildAtPoint(Panel3.PointToClient(New Point(ThisPoint.X, ThisPoint.Y + Pixels)))

            If ctl IsNot Nothing Then
                Dim SelectedTabIndex As Integer = ctl.TabIndex
                ' If the neighbour's TabIndex does not move in the drag direction, nothing
                ' scrolls.
                ctl = Panel3.GetNextControl(ctl, ScrollDirection)
                If ctl IsNot Nothing Then
                    If ScrollDirection Then
                        If ctl.TabIndex <= SelectedTabIndex Then Exit Sub
                    Else
                        If ctl.TabIndex >= SelectedTabIndex Then Exit Sub
                    End If

                    Me.Panel3.ScrollControlIntoView(ctl)
                    SelectedTabIndex = ctl.TabIndex
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' The form does not navigate by itself; callers handle these events, which the toolbar buttons
    ''' and PageUp/PageDown raise.
    ''' </summary>
    Public Event NextButtonPressed()
    Public Event LastButtonPressed()

    Private Sub ToolBar1_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs) Handles ToolBar1.ButtonClick

        ' Moves focus off the field being edited, so its Leave handling runs before the caller
        ' switches items.
        Me.ToolBar1.Select()

        ' Buttons are matched by image index, and the designer gives Last 0 and Next 1, so
        ' reordering the images changes which event fires.
        Select Case e.Button.ImageIndex

            Case 0 ' last
                RaiseEvent LastButtonPressed()

            Case 1 ' next
                RaiseEvent NextButtonPressed()

        End Select
    End Sub

    ''' <summary>
    ''' KeyPreview is on, so these keys reach the form even while a field has focus. They are
    ''' ignored while the toolbar is hidden.
    ''' </summary>
    Private Sub frmEditForm_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyUp
        If Not Me.ToolBar1.Visible Then Exit Sub

        Select Case e.KeyCode
            Case Keys.PageDown, Keys.PageUp
                Me.ToolBar1.Select()
        End Select
        Select Case e.KeyCode
            Case Keys.PageUp
                e.Handled = True
                RaiseEvent LastButtonPressed()
            Case Keys.PageDown
                e.Handled = True
                RaiseEvent NextButtonPressed()
        End Select
    End Sub
End Class
