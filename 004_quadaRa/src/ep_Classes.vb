Imports quadaRa.Functions

''' <summary>
''' Edits a dtSymbolFile path in a borderless text box, with a 16x16 preview on its left and an
''' arrow button on its right. The button, a double-click on the text box and a double-click on
''' the title all open the symbol picker through ButtonPress.
''' </summary>
Public Class epSymbolFile

	''' <summary>
	''' The arrow button is hidden on Load and Leave and shown on Enter, so it is only visible
	''' while the panel has focus.
	''' </summary>
	Private WithEvents PictureBox As PictureBox
	Private WithEvents mTextBoxRight As TextBox

	''' <summary>
	''' A scratch object reused on every text change to test whether the typed path exists. It
	''' is a separate instance from the edited object, so typing only changes this one.
	''' </summary>
	Private mImage As New dtSymbolFile("")
	Private m_ImageList As UserImageList
	Private Picture As PictureBox
	Private SymbolBox As PictureBox

	''' <summary>
	''' Value compares obj by reference with mTypeObject, so callers must later query with the
	''' same instance. Because mTextBoxRight is WithEvents, assigning its Text below already
	''' raises TextChanged. The handler's comparison with mTypeObject then sets HasChanged and
	''' the font.
	''' </summary>
	Sub New(ByVal Label As String, ByRef obj As dtSymbolFile, ByVal ImgList As UserImageList, ByVal Desc As String)
		MyBase.New("  " & Label, obj, Desc)
		InitializeComponent()
		SuspendLayout()

		m_ImageList = ImgList

		mTextBoxRight = New TextBox
		mTextBoxRight.Text = obj.ToString
		PictureBox = ep.GetButton(ep.Button.Arrow)
		SymbolBox = New PictureBox
		SymbolBox.TabStop = False
		SymbolBox.BorderStyle = BorderStyle.Fixed3D
		SymbolBox.SizeMode = PictureBoxSizeMode.StretchImage

		' An empty path gives a plain white preview with no check. A non-empty path is loaded
		' now, so a bad file is coloured, marked Invalid and reported before the user edits
		' anything.
		If mTextBoxRight.Text <> "" Then
			Try
				SymbolBox.Image = Image.FromFile(mTextBoxRight.Text.Replace("\", "/"))
				SymbolBox.BackColor = ep.ValidColour.Value
				mTextBoxRight.BackColor = ep.ValidColour.Value
				Status = ""
				Invalid = False
			Catch ex As Exception
				SymbolBox.BackColor = Color.Red
				mTextBoxRight.BackColor = ep.InvalidColour.Value
				ProgServices.DisplayStatusText = "Unable to load symbol " & ex.Message
				Status = "Unable to load symbol " & ex.Message
				Invalid = True
			End Try
		Else
			SymbolBox.BackColor = Color.White
		End If

		SymbolBox.Top = Top + 3
		SymbolBox.Size = New System.Drawing.Size(16, 16)
		SymbolBox.TabIndex = 0
		SymbolBox.TabStop = False
		SymbolBox.Visible = True
		' The text box is added first, so it sits at the front of the z-order. WinForms lays
		' out docked controls from the back, so the Fill text box only gets the space left
		' after SymbolBox docks left.
		PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mTextBoxRight, SymbolBox, PictureBox})
		SymbolBox.Dock = DockStyle.Left
		mTextBoxRight.Dock = DockStyle.Fill
		mTextBoxRight.Font = ep.NormalFont
		mTextBoxRight.BorderStyle = BorderStyle.None
		' With AutoSize off, the borderless text box can take PanelHeight instead of its font
		' height.
		mTextBoxRight.AutoSize = False
		mTextBoxRight.Height = PanelHeight

		SetToolTipText()
		mToolTip.SetToolTip(PictureBox, "Click to select a Symbol")
		ResumeLayout(False)
	End Sub

	''' <summary>
	''' With NoEndTrans True, only the bold change marker is cleared and the base transaction is
	''' left open.
	''' </summary>
	Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
		mTextBoxRight.Font = ep.NormalFont
		If Not NoEndTrans Then
			MyBase.EndTransaction()
		End If
	End Sub

	''' <summary>
	''' Returns the live text rather than the stored object. A different obj instance only shows
	''' a message box.
	''' </summary>
	Public Overloads ReadOnly Property Value(ByVal obj As dtSymbolFile) As String
		Get
			If obj Is mTypeObject Then
				Return mTextBoxRight.Text
			Else
				MsgBox("epSymbolFile")
			End If
		End Get
	End Property

	''' <summary>
	''' The setter replaces the selection, then runs the panel's own validation. Validated is
	''' raised only if no Validating handler set Cancel.
	''' </summary>
	Public Overrides Property SelectedText() As String
		Get
			Return mTextBoxRight.SelectedText
		End Get
		Set(ByVal Value As String)
			mTextBoxRight.SelectedText = Value
			Dim b As New ComponentModel.CancelEventArgs()
			Dim e As New EventArgs
			Me.OnValidating(b)
			If b.Cancel Then Return
			Me.OnValidated(e)
		End Set
	End Property

	Private Sub SetToolTipText()
		Me.ToolTipText = "Double click or use button to select an Image"
	End Sub

	''' <summary>
	''' Runs for keystrokes and for Text set in code (constructor, Reset, ButtonPress). Colour
	''' and Invalid follow mImage.Exists, while HasChanged and bold follow a string match with
	''' mTypeObject. Example: with an original of "a.gif", typing "a.gi" gives bold and
	''' HasChanged True, and typing "a.gif" again restores normal font and False.
	''' </summary>
	Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.TextChanged
		mImage.Value = mTextBoxRight.Text
		Dim msg As String
		If mImage.Exists Then
			mTextBoxRight.BackColor = ep.ValidColour.Value
			msg = ""
			Invalid = False
		Else
			mTextBoxRight.BackColor = ep.InvalidColour.Value
			msg = "Image file does not exist"
			Invalid = True
		End If
		' The text is assumed changed first, and the flag is undone only when it matches the
		' original string exactly.
		HasChanged = True
		mTextBoxRight.Font = ep.BoldFont
		If mTypeObject.ToString = mTextBoxRight.Text Then
			HasChanged = False
			mTextBoxRight.Font = ep.NormalFont
		End If
		Status = msg
	End Sub

	Private Sub epImageFile_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
		PictureBox.Visible = False
	End Sub

	''' <summary>
	''' Writing the original text back raises TextChanged, which clears HasChanged through the
	''' same string match.
	''' </summary>
	Private Sub epImageFile_Reset() Handles Me.Reset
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
	''' Whatever SymbolFileName the dialog returns is written to the text box, because its
	''' DialogResult is not checked. An empty name skips loading, so the previous preview image
	''' stays.
	''' </summary>
	Private Sub ButtonPress()
		Dim frm As New SymbolDialog(m_ImageList, mTextBoxRight.Text)
		frm.ShowDialog()
		mTextBoxRight.Text = frm.SymbolFileName
		If mTextBoxRight.Text <> "" Then
			Try
				' On failure this path shows a message box and leaves both colours unchanged,
				' unlike the constructor.
				SymbolBox.Image = Image.FromFile(mTextBoxRight.Text.Replace("\", "/"))
				Invalid = False
				Status = ""
			Catch ex As Exception
				MsgBox("Unable to load symbol " & ex.Message)
				Status = "Unable to load symbol " & ex.Message
				Invalid = True
			End Try
		End If
	End Sub

	Private Sub epImageFile_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
		Me.PictureBox.Visible = True
	End Sub

	Private Sub mTextBoxRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.Enter
		Me.PictureBox.Visible = True
	End Sub

	Private Sub epImageFile_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.PictureBox.Visible = False
	End Sub

	''' <summary>
	''' The filter has two entries: the described image types at FilterIndex 1, then All Files.
	''' A cancelled dialog returns "".
	''' </summary>
	Private Function GetImageFile(ByVal file As String, ByVal FileExtDesc As String, ByVal BaseDir As String) As String
		Dim filter As String
		Dim frm As New OpenFileDialog

		frm.Title = "Select file"
		filter = "*.gif;*.jpg;*jpeg"
		filter = FileExtDesc & " (" & filter & ")|" & filter & "|All Files (*.*)|*.*"
		frm.InitialDirectory = BaseDir & file
		frm.Filter = filter
		frm.FilterIndex = 1
		frm.RestoreDirectory = True
		If frm.ShowDialog = Windows.Forms.DialogResult.OK Then
			Return frm.FileName
		End If
		Return ""
	End Function

	Private Sub epSymbolFile_TitleDoubleClick() Handles MyBase.TitleDoubleClick
		ButtonPress()
	End Sub
End Class


''' <summary>
''' Edits a dtTime as an optional hour and minute; the picker's check box records whether a time
''' is set at all.
''' </summary>
Public Class epTime

	Private WithEvents mDateTimeRight As DateTimePicker

	''' <summary>
	''' The change handler is attached with AddHandler only at the end, so the setup assignments
	''' to Value, Checked and format never run it.
	''' </summary>
	Sub New(ByVal Label As String, ByRef obj As dtTime, ByVal Desc As String)
		MyBase.New("  " & Label, obj, Desc)
		InitializeComponent()
		SuspendLayout()

		mDateTimeRight = New DateTimePicker
		mDateTimeRight.Value = obj.asDate
		mDateTimeRight.ShowCheckBox = True
		mDateTimeRight.Checked = obj.IsSet
		mDateTimeRight.Format = DateTimePickerFormat.Custom
		' The leading spaces pad the shown time. ShowUpDown swaps the calendar drop-down for
		' spin buttons.
		mDateTimeRight.CustomFormat = "  HH:mm"
		mDateTimeRight.ShowUpDown = True
		PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mDateTimeRight})
		mDateTimeRight.Dock = DockStyle.Fill
		mDateTimeRight.Font = ep.NormalFont
		mDateTimeRight.Height = PanelHeight
		' The picker may not keep the requested height, so the panel adopts whatever height it
		' actually took.
		PanelHeight = mDateTimeRight.Height
		SetToolTipText()
		AddHandler mDateTimeRight.ValueChanged, AddressOf mTextBoxRight_TextChanged
		ResumeLayout(False)
	End Sub

	Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
		mDateTimeRight.Font = ep.NormalFont
		If Not NoEndTrans Then
			MyBase.EndTransaction()
		End If
	End Sub

	''' <summary>
	''' Returns the 24-hour time when checked and "Not Set" when unchecked; for example, 09:05
	''' checked gives "09:05".
	''' </summary>
	Public Overloads ReadOnly Property Value(ByVal obj As dtTime) As String
		Get
			If obj Is mTypeObject Then
				If mDateTimeRight.Checked Then
					Return Format(mDateTimeRight.Value, "HH:mm")
				End If
				Return "Not Set"
			Else
				MsgBox("epTime")
			End If
		End Get
	End Property

	''' <summary>
	''' A picker has no selectable text, so the getter always returns "" and the setter ignores
	''' its value.
	''' </summary>
	Public Overrides Property SelectedText() As String
		Get
			Return ""
		End Get
		Set(ByVal Value As String)
		End Set
	End Property

	Private Sub SetToolTipText()
		Me.ToolTipText = ""
	End Sub

	''' <summary>
	''' The picked time, as dtTime.ToString gives it, is compared with mTypeObject.ToString, so
	''' picking the original value back clears the bold mark. Status always ends up empty.
	''' </summary>
	Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
		Dim msg As String = ""
		mDateTimeRight.BackColor = ep.ValidColour.Value
		HasChanged = True
		mDateTimeRight.Font = ep.BoldFont
		If mTypeObject.ToString = New dtTime(Value(mTypeObject)).ToString Then
			HasChanged = False
			msg = ""
			mDateTimeRight.Font = ep.NormalFont
		End If
		Status = msg
	End Sub

	''' <summary>
	''' Writing the original string through Text raises the change handler, and the font is then
	''' reset explicitly.
	''' </summary>
	Private Sub epTime_Reset() Handles Me.Reset
		mDateTimeRight.Text = mTypeObject.ToString
		mDateTimeRight.Font = ep.NormalFont
	End Sub

	Private Sub epTime_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter

	End Sub
End Class

''' <summary>
''' Edits a dtURL. Each text change rebuilds a list of warnings, and Validating asks for
''' confirmation before a warned, changed value is accepted.
''' </summary>
Public Class epURL

	Private WithEvents mTextBoxRight As TextBox
	Private WithEvents PictureBox As PictureBox

	Private mURL As New dtURL("")
	''' <summary>
	''' Set on Enter when dtURL.Base is empty. While it is set, every text change wipes the box.
	''' </summary>
	Private noInput As Boolean
	''' <summary>
	''' Kept between events so that Validating can show the latest warnings.
	''' </summary>
	Private mStatus As String = ""

	Sub New(ByVal Label As String, ByRef obj As dtURL, ByVal Desc As String)
		MyBase.New("  " & Label, obj, Desc)
		InitializeComponent()
		SuspendLayout()

		mTextBoxRight = New TextBox
		' The handler is attached before Text is assigned, so the initial value is checked and
		' coloured at once; noInput is still False here.
		AddHandler mTextBoxRight.TextChanged, AddressOf mTextBoxRight_TextChanged
		mTextBoxRight.Text = obj.ToString
		PictureBox = ep.GetButton(ep.Button.Arrow)
		PanelRight.Controls.AddRange(New System.Windows.Forms.Control() {mTextBoxRight, PictureBox})
		mTextBoxRight.Dock = DockStyle.Fill
		mTextBoxRight.Font = ep.NormalFont
		mTextBoxRight.BorderStyle = BorderStyle.None
		mTextBoxRight.Height = PanelHeight
		mTextBoxRight.AutoSize = False
		SetToolTipText()
		mToolTip.SetToolTip(PictureBox, "Click to select a URL")
		ResumeLayout(False)
	End Sub

	Public Overloads Sub EndTransaction(Optional ByVal NoEndTrans As Boolean = False)
		mTextBoxRight.Font = ep.NormalFont
		If Not NoEndTrans Then
			MyBase.EndTransaction()
		End If
	End Sub

	Public Overloads ReadOnly Property Value(ByVal obj As dtURL) As String
		Get
			If obj Is mTypeObject Then
				Return mTextBoxRight.Text
			Else
				MsgBox("epURL")
			End If
		End Get
	End Property

	Public Overrides Property SelectedText() As String
		Get
			Return mTextBoxRight.SelectedText
		End Get
		Set(ByVal Value As String)
			mTextBoxRight.SelectedText = Value
			Dim b As New ComponentModel.CancelEventArgs()
			Dim e As New EventArgs
			Me.OnValidating(b)
			If b.Cancel Then Return
			Me.OnValidated(e)
		End Set
	End Property

	Private Sub SetToolTipText()
		Me.ToolTipText = "Double click or use button to select a URL"
	End Sub

	''' <summary>
	''' Warnings build up, one per line ending in vbCrLf. External or outside-base links keep
	''' the valid colour, while missing or unsafe ones switch to the warning colour. Example: an
	''' external link that does not exist gives two lines and the warning colour.
	''' </summary>
	Private Sub mTextBoxRight_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)

		mStatus = ""
		' Clearing Text re-enters this handler once; the nested set to "" changes nothing, so
		' no further event fires. This path writes only mStatus, leaving Status and HasChanged
		' as they were.
		If noInput Then
			mTextBoxRight.Text = ""
			mStatus = "Base Directory must be defined before URL can be defined"
			Exit Sub
		End If

		mURL.Value = mTextBoxRight.Text
		mTextBoxRight.BackColor = ep.ValidColour.Value
		If mURL.External Then
			mStatus = "URL is an external reference" & vbCrLf
		End If
		If mURL.isOutsideBase Then
			mStatus &= "URL is external to the base directory" & vbCrLf & "Base directory - " & dtURL.Base & vbCrLf
		End If

		If Not mURL.Exists Then
			mTextBoxRight.BackColor = ep.WarningColour.Value
			mStatus &= "URL does not currently exist" & vbCrLf
		End If

		If mURL.isUnsafe Then
			mTextBoxRight.BackColor = ep.WarningColour.Value
			mStatus &= "URL is unsafe (eg contains blanks)" & vbCrLf
		End If

		HasChanged = True
		mTextBoxRight.Font = ep.BoldFont
		If mTypeObject.ToString = mTextBoxRight.Text Then
			HasChanged = False
			mTextBoxRight.Font = ep.NormalFont
		End If

		Status = mStatus
	End Sub

	Private Sub epURL_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Leave
		PictureBox.Visible = False
	End Sub

	Private Sub epURL_Reset() Handles Me.Reset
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
	''' The text goes through mURL.Value first, so the dialog starts from dtURL's form of it.
	''' The result is written back and raises TextChanged.
	''' </summary>
	Private Sub ButtonPress()
		mURL.Value = mTextBoxRight.Text
		mTextBoxRight.Text = GetURL(mURL.Value)
	End Sub

	''' <summary>
	''' With no base directory the user is warned, noInput is set and the button is not shown
	''' here.
	''' </summary>
	Private Sub epURL_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
		If dtURL.Base = "" Then
			Msg.ProgMsg("URL", "Base Directory must be defined before URL can be defined", MsgBoxStyle.OkOnly)
			noInput = True
		Else
			noInput = False
			PictureBox.Visible = True
		End If
	End Sub

	Private Sub mTextBoxRight_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTextBoxRight.Enter
		Me.PictureBox.Visible = True
	End Sub

	Private Sub epURL_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Me.PictureBox.Visible = False
	End Sub

	''' <summary>
	''' Returns the dialog's URL only when frm.OK is set; otherwise it returns the string passed
	''' in.
	''' </summary>
	Private Function GetURL(ByVal url As String) As String
		Dim frm As New frmGetURL(url)

		frm.ShowDialog()
		If frm.OK Then
			Return frm.URL
		End If
		Return url
	End Function

	''' <summary>
	''' Unchanged values are never questioned. Answering No sets Cancel, which keeps focus in
	''' the panel.
	''' </summary>
	Private Sub epURL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Validating
		If Not Me.HasChanged Then Exit Sub
		If Me.mTextBoxRight.BackColor.Equals(ep.WarningColour.Value) Then
			If Msg.ProgMsg("URL", mStatus & " - do you wish to continue", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				e.Cancel = True
				Exit Sub
			End If
		End If
	End Sub

	Private Sub epURL_TitleDoubleClick() Handles MyBase.TitleDoubleClick
		ButtonPress()
	End Sub
End Class

''' <summary>
''' Derived menus must supply both methods; each one receives the Panel that the menu works on.
''' </summary>
Public MustInherit Class EPuser

	Public MustOverride Sub CreatePropertiesMenu(ByVal Panel As Panel)
	Public MustOverride Sub ValidatePropertiesMenu(ByVal Panel As Panel)

End Class
