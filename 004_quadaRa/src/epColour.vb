Imports System.ComponentModel

Public Class epColour
    Inherits epPanel

    ''' <summary>
    ''' Builds a row with a read-only text box for the colour's text, a borderless swatch box whose
    ''' background is the colour itself, and an arrow button, all placed in PanelRight.
    ''' </summary>
    Public Sub New(ByVal Label As String, ByRef obj As dtColour, Optional ByVal Desc As String = "")
        MyBase.New("  " & Label, obj, Desc)
        'This call is required by the Windows Form Designer.
        InitializeComponent()
        SuspendLayout()
        mTextBoxRight = New TextBox
        mTextBoxRight.Text = obj.ToString
        mTextBoxRight.ReadOnly = True
        mTextBoxRight.BackColor = Color.White
        mTextBox2 = New TextBox
        mTextBox2.BackColor = obj.Value
        mTextBox2.BorderStyle = 0
        PictureBox = ep.GetButton(ep.Button.Arrow)
        PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mTextBoxRight, mTextBox2, PictureBox})

        ' Docked Left at 100 pixels, the text takes a fixed strip, while the swatch, docked Fill,
        ' takes the rest of the row.
        mTextBoxRight.Dock = DockStyle.Left
        mTextBoxRight.Width = 100
        mTextBoxRight.Font = ep.NormalFont
        mTextBoxRight.BorderStyle = 0
        mTextBoxRight.Height = PanelHeight
        mTextBoxRight.AutoSize = False
        mTextBox2.Dock = DockStyle.Fill
        mTextBox2.AutoSize = False
        SetToolTipText()
        mToolTip.SetToolTip(PictureBox, "Click to select a Colour")

        ' The handler is attached only after the initial Text is set, so building the panel does
        ' not run the change check or turn the font bold.
        AddHandler mTextBoxRight.TextChanged, AddressOf mTextBoxRight_TextChanged

        ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' Clears the bold changed-marker; pass True for NoEndTrans to restore the font without running
    ''' the base EndTransaction.
    ''' </summary>
    Public Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
        mTextBoxRight.Font = ep.NormalFont
        If Not NoEndTrans Then MyBase.EndTransaction()
    End Sub

    ''' <summary>
    ''' When asked with the same dtColour object this panel edits, returns the swatch colour rather
    ''' than anything parsed from the text.
    ''' </summary>
    Public ReadOnly Property Value(ByVal obj As dtColour) As Color
        Get
            If obj Is mTypeObject Then Return mTextBox2.BackColor
            MsgBox("epColour")
        End Get
    End Property

    Public Overrides Property SelectedText() As String
        Get
            Return mTextBoxRight.SelectedText
        End Get
        Set(ByVal Value As String)
            mTextBoxRight.SelectedText = Value
        End Set
    End Property


    Private Sub SetToolTipText()
        ToolTipText = "Double click or use button to specify a colour "
    End Sub
    ''' <summary>
    ''' Bold font marks an edit, and the mark is dropped again when the text equals
    ''' mTypeObject.ToString, so whether a picked colour counts as unchanged depends on that text
    ''' matching the ColorTranslator.ToHtml form written by ButtonPress.
    ''' </summary>
    Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim S As String = ""
        mTextBoxRight.BackColor = ep.ValidColour.Value
        HasChanged = True
        mTextBoxRight.Font = ep.BoldFont
        If mTypeObject.ToString = mTextBoxRight.Text Then
            HasChanged = False
            mTextBoxRight.Font = ep.NormalFont
        End If
        Status = S
    End Sub

    ''' <summary>
    ''' The arrow button shows only while the panel has focus: it is hidden on Leave and on Load,
    ''' and shown on Enter of the panel or its text box.
    ''' </summary>
    Private Sub epColour_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
        PictureBox.Visible = False
    End Sub

    Private Sub epColour_Reset() Handles Me.Reset
        mTextBoxRight.Text = mTypeObject.ToString
        Dim C As dtColour = CType(mTypeObject, dtColour)
        mTextBox2.BackColor = C.Value
        mTextBoxRight.Font = ep.NormalFont
    End Sub

    Private Sub mTextBoxRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.DoubleClick
        ButtonPress()
    End Sub

    Private Sub PictureBox_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles PictureBox.Click
        ButtonPress()
    End Sub

    ''' <summary>
    ''' Every trigger ends here: the button, a double click on the text, the swatch or the title.
    ''' The swatch is set first, then the text, whose change fires the change check; a colour
    ''' without a name, such as ARGB 255,0,0, is written as "#FF0000".
    ''' </summary>
    Private Sub ButtonPress()
        mTextBox2.BackColor = GetColour(mTextBox2.BackColor)
        mTextBoxRight.Text = ColorTranslator.ToHtml(mTextBox2.BackColor)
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
    ''' The dialog result is not checked; since Color is preset to m_Colour, a cancelled dialog
    ''' returns the starting colour unchanged.
    ''' </summary>
    Private Function GetColour(ByVal m_Colour As Color) As Color
        Using W As New ColorDialog
        With W
            .AllowFullOpen = True
            .ShowHelp = True
            .Color = m_Colour
            .FullOpen = True
            .AnyColor = True
            .ShowDialog()
            Return .Color
        End With
        End Using
    End Function

    Private Sub mTextBox2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBox2.DoubleClick
        ButtonPress()
    End Sub

    Private Sub epColour_DoubleClick() Handles Me.TitleDoubleClick
        ButtonPress()
    End Sub
End Class
