Option Explicit On
Option Strict On 


Imports quadaRa.ixbeRo

''' <summary>
''' Edits a dtBoolean through a checkbox and a text box that stay in step with each other. Typed
''' text is checked against the object's true and false words, and is coloured and emboldened to
''' show errors and changes. The checkbox and double clicks write the matching word into the text
''' box, so every path goes through the same validation.
''' </summary>
Public Class epBoolean
  Inherits epPanel

  Dim WithEvents mCheckBox As CheckBox
  Private WithEvents mTextBoxRight As TextBox
  Private OnValue, OffValue As String
  Dim mValue As Boolean

  Public Sub New(ByVal Label As String, ByRef obj As dtBoolean, ByVal Desc As String)
    MyBase.New("  " & Label, obj, Desc)

    InitializeComponent()
    Me.SuspendLayout()
    OnValue = obj.TrueString
    OffValue = obj.FalseString
    mValue = obj.Value

    ' Get contained textbox
    mTextBoxRight = New TextBox
    mTextBoxRight.Text = obj.ToString

    mCheckBox = New CheckBox
    mCheckBox.Dock = DockStyle.Left
    mCheckBox.Checked = obj.Value
    mCheckBox.Width = 30
    mTextBoxRight.BackColor = ep.ValidColour.Value
    ' The text box is at index 0, so it is docked last and fills the width left beside the
    ' 30-pixel checkbox.
    PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mTextBoxRight, mCheckBox})
    mTextBoxRight.Dock = DockStyle.Fill
    mTextBoxRight.Font = ep.NormalFont
    mTextBoxRight.BorderStyle = BorderStyle.None
    mTextBoxRight.Height = PanelHeight
    mTextBoxRight.AutoSize = False

    SetToolTipText()
    mToolTip.SetToolTip(mCheckBox, "Click to change value")
    AddHandler mTextBoxRight.TextChanged, AddressOf mTextBoxRight_TextChanged
    ' The handlers are attached only after the initial text and check state are set, so building
    ' the control starts no change handling.
    AddHandler mCheckBox.CheckStateChanged, AddressOf mCheckBox_CheckStateChanged

    Me.ResumeLayout(False)
  End Sub

  ''' <summary>
  ''' Shadows rather than Overrides: a call made through an epPanel reference runs the base
  ''' EndTransaction and skips this font reset.
  ''' </summary>
  Public Shadows Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
    mTextBoxRight.Font = ep.NormalFont
    If Not NoEndTrans Then MyBase.EndTransaction()
  End Sub

#Region " Overridables "

  Default Public Overloads Property Value(ByVal obj As dtBoolean) As Boolean
    Get
      If obj Is mTypeObject Then Return CBool(mValue)
      MsgBox("epBoolean")
    End Get

    Set(ByVal Value As Boolean)
      mCheckBox.Checked = Value
    End Set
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
    Me.ToolTipText = "Valid values - " & OnValue & "/" & OffValue & vbCrLf & "Double click to change the value"
  End Sub

  ''' <summary>
  ''' Matching ignores case. With OnValue "Yes" and the stored value showing "Yes", typing "YES"
  ''' leaves mValue and the checkbox unchanged, but the field stays bold because the comparison with
  ''' mTypeObject.ToString is case-sensitive. If the parsed value flips the checkbox, its handler
  ''' rewrites the text to OnValue or OffValue, and that second pass changes nothing further.
  ''' </summary>
  Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    Dim BooleanError As String = ""
    mTextBoxRight.BackColor = ep.ValidColour.Value
    Select Case LCase(mTextBoxRight.Text)
      Case LCase(OnValue), "true"
        mValue = True
        BooleanError = ""
        Invalid = False
      Case LCase(OffValue), "false"
        mValue = False
        BooleanError = ""
        Invalid = False
      Case Else
        Invalid = True
        BooleanError = "Value must be either " & OnValue & " or " & OffValue
        mTextBoxRight.BackColor = ep.InvalidColour.Value
    End Select
    HasChanged = True
    mTextBoxRight.Font = ep.BoldFont
    mCheckBox.Checked = mValue
    If Not Invalid AndAlso mTypeObject.ToString = mTextBoxRight.Text Then
      HasChanged = False
      mTextBoxRight.Font = ep.NormalFont
    End If
    Me.Status = BooleanError
  End Sub

  Private Sub epBoolean_Reset() Handles Me.Reset
    mTextBoxRight.Text = mTypeObject.ToString
    mTextBoxRight.Font = ep.NormalFont
  End Sub

#End Region

  ''' <summary>
  ''' Both double-click handlers toggle by writing the opposite word, so the change goes through
  ''' TextChanged validation.
  ''' </summary>
  Private Sub mTextBoxRight_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.DoubleClick
    If mValue Then
      mTextBoxRight.Text = OffValue
    Else
      mTextBoxRight.Text = OnValue
    End If
  End Sub

  Private Sub epBoolean_DoubleClick() Handles Me.TitleDoubleClick
    If mValue Then
      mTextBoxRight.Text = OffValue
    Else
      mTextBoxRight.Text = OnValue
    End If
  End Sub

  Private Sub mCheckBox_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs)
    mValue = mCheckBox.Checked
    If mValue Then
      mTextBoxRight.Text = OnValue
    Else
      mTextBoxRight.Text = OffValue
    End If
  End Sub

End Class
