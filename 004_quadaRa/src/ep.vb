Option Strict On
Option Explicit On

Imports quadaRa.ixbeRo

''' <summary>
''' Keeps the shared colour scheme, fonts and button images used by every epPanel, and provides the
''' editor that lets the user change that scheme. InitColours loads the colours from Config once.
''' CreatePropertiesMenu fills a panel with one epColour editor per colour. Each editor's Validated
''' handler copies the edited value into the shared dtColour, saves it to Config under the epPanel
''' section and repaints parts of the editors as a live preview. SetTabIndex numbers the epPanel
''' controls on a form, and GetButton and Image take images from a single ep instance that is
''' created when first needed.
''' </summary>
Public Class ep

  ' Standard colours for all epPanel objects.
  ' Note these get initialised from Config when InitColours is called
  Public Shared InvalidColour As New dtColour(Color.LightPink)
  Public Shared ValidColour As New dtColour(Color.White)
  Friend Shared WarningColour As New dtColour(Color.LightBlue)
  Friend Shared LabelColor As New dtColour(Color.Gainsboro)
  Friend Shared BackPanelColor As New dtColour(Color.LightSteelBlue)
  Friend Shared HeadingColor As New dtColour(Color.Silver)
  Friend Shared SplitterColor As New dtColour(Color.LightSteelBlue)
  Friend Shared EndLineColor As New dtColour(Color.LightSteelBlue)

  ' Draw first time
  Friend Shared First As Boolean = True
  Private Shared mSetFocus As Boolean = True
  ''' <summary>
  ''' Cleared by SetTabIndex and set again by InitColours, so a form's controls are numbered once
  ''' per InitColours call.
  ''' </summary>
  Private Shared mSetTabset As Boolean = True
  ''' <summary>
  ''' Counter shared across the recursion in intSetTabIndex; the control that gets 0 also receives
  ''' focus.
  ''' </summary>
  Friend Shared mTabIndex As Integer = 0
  Friend Shared FirstTime As Boolean = True

  ' Standard font for text boxes etc. when using epPanel objects.  ie Not highlighted as changed.
  Friend Shared FontNormal As New Font("Microsoft Sans Serif", 9, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
  ''' <summary>
  ''' epBoolean switches to this font to mark a field whose text differs from the stored value, and
  ''' back to FontNormal when it matches.
  ''' </summary>
  Friend Shared FontBold As New Font(FontNormal, FontStyle.Bold)
  Friend Shared PanelMargin As Integer = 2

  Public Sub New()
    MyBase.New()
    InitializeComponent()
    ' No image stream ships in the form's resources, so each button gets a framed placeholder.
    For Each b As String In [Enum].GetNames(GetType(Button))
      Dim bmp As New Bitmap(16, 16)
      Graphics.FromImage(bmp).DrawRectangle(Pens.Gray, 2, 2, 11, 11)
      ImageList1.Images.Add(b, bmp)
    Next
  End Sub

  ''' <summary>
  ''' The tab and focus flags are reset on every call, but Config is read only on the first call
  ''' because First is cleared before the reads. Later calls keep any colours edited since then.
  ''' </summary>
  Friend Shared Sub InitColours()
    ' Set colours from Config
    mSetTabset = True
    mSetFocus = True
    If First Then
      First = False

      InvalidColour.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "InvalidColour")
      ' Sort out valid and Invalid colours
      Dim TB As New TextBox
      ' ValidColour is never read from Config; it takes a new TextBox's default background, so
      ' valid fields look like ordinary text boxes.
      ValidColour.Value = TB.BackColor

      WarningColour.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "WarningColour")
      TB = Nothing

      LabelColor.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "LabelColor")
      BackPanelColor.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "BackPanelColor")
      HeadingColor.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "HeadingColor")
      SplitterColor.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "SplitterColor")
      EndLineColor.ValueFromString = Config.GetSetting(ProgServices.ProgramName, "epPanel", "EndLineColor")
    End If
  End Sub

#Region " epPanel Colour Scheme "

  Friend Shared WithEvents epInvalidColour As epColour
  Friend Shared WithEvents epWarningColour As epColour
  Friend Shared WithEvents epLabelColor As epColour
  Friend Shared WithEvents epBackPanelColor As epColour
  Friend Shared WithEvents epHeadingColor As epColour
  Friend Shared WithEvents epSplitterColor As epColour
  Friend Shared WithEvents epEndLineColor As epColour
  Shared epTitle As epHeading
  Shared epEndPanel As epEnd

  ''' <summary>
  ''' Created by Start and used only to own ImageList1.
  ''' </summary>
  Private Shared currentMe As ep

  ''' <summary>
  ''' Each member's value is its index in ImageList1: Open 0, Close 1, Arrow 2, Edit 3.
  ''' </summary>
  Public Enum Button
    Open
    Close
    Arrow
    Edit
  End Enum

#Region " Fonts "

  Public Shared ReadOnly Property NormalFont() As Font
    Get
      Return FontNormal
    End Get
  End Property

  Public Shared ReadOnly Property BoldFont() As Font
    Get
      Return FontBold
    End Get
  End Property


#End Region
#End Region

#Region " Colour Scheme "
  Private Shared Sub Start()
    If currentMe Is Nothing Then
      currentMe = New ep
    End If
  End Sub

  ''' <summary>
  ''' Layout is suspended while the editors are added, and ShowDialog blocks until the user closes
  ''' the form. Clearing the editor fields afterwards means the next CreatePropertiesMenu builds new
  ''' controls from the current colours.
  ''' </summary>
  Friend Shared Sub MenuCustomise()
    Dim EF As New frmEditForm(ProgServices.ProgramName, "ep")
    With EF.Panel
      .FindForm.SuspendLayout()
      CreatePropertiesMenu(EF.Panel)
      .FindForm.ResumeLayout(True)
    End With
    EF.ShowDialog()
    EF.Dispose()
    ' So objects get recreated and set from new config
    epTitle = Nothing
    epLabelColor = Nothing
    epInvalidColour = Nothing
    epBackPanelColor = Nothing
    epHeadingColor = Nothing
    epSplitterColor = Nothing
    epEndLineColor = Nothing
    epEndPanel = Nothing

  End Sub

  ''' <summary>
  ''' The editors are given the shared dtColour objects themselves, so the Validated handlers write
  ''' straight into the scheme that every epPanel uses.
  ''' </summary>
  Friend Shared Sub CreatePropertiesMenu(ByVal Panel As Panel)
    Dim Title As String = "Colour scheme"
    epTitle = New epHeading(Title, 1)

    epInvalidColour = New epColour("Invalid value background", InvalidColour)
    epWarningColour = New epColour("Warning value background", WarningColour)
    epLabelColor = New epColour("Label background", LabelColor)
    epBackPanelColor = New epColour("Dividing lines", BackPanelColor)
    epHeadingColor = New epColour("Heading background", HeadingColor)
    epSplitterColor = New epColour("Splitter", SplitterColor)
    epEndLineColor = New epColour("Footer line", EndLineColor)

    epEndPanel = New epEnd

    Panel.Enabled = False
    ' Every editor field must be assigned before the user can edit, because the Validated handlers
    ' reach all of them through these fields and not through sender.
    Panel.Controls.AddRange(New System.Windows.Forms.Control() {epEndPanel, epEndLineColor, epSplitterColor, epBackPanelColor, epLabelColor, epHeadingColor, epWarningColour, epInvalidColour, epTitle})

    Panel.Enabled = True
  End Sub

  ''' <summary>
  ''' All the Validated handlers follow this pattern: copy the edited value only when HasChanged is
  ''' set, end the transaction, save the value's string form, then preview it. This one applies the
  ''' new colour to the label backgrounds of all seven colour editors.
  ''' </summary>
  Private Shared Sub epLabelColor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epLabelColor.Validated
    Dim C As Color
    If epLabelColor.HasChanged Then
      LabelColor.Value = epLabelColor.Value(LabelColor)
    End If
    epLabelColor.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "LabelColor", LabelColor.ToString)
    C = LabelColor.Value
    epLabelColor.TBLabel.BackColor = C
    epInvalidColour.TBLabel.BackColor = C
    epWarningColour.TBLabel.BackColor = C
    epBackPanelColor.TBLabel.BackColor = C
    epHeadingColor.TBLabel.BackColor = C
    epSplitterColor.TBLabel.BackColor = C
    epEndLineColor.TBLabel.BackColor = C
  End Sub

  Private Shared Sub epBackPanelColor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBackPanelColor.Validated
    Dim C As Color
    If epBackPanelColor.HasChanged Then
      BackPanelColor.Value = epBackPanelColor.Value(BackPanelColor)
    End If
    epBackPanelColor.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "BackPanelColor", BackPanelColor.ToString)
    C = BackPanelColor.Value
    ' The heading and all seven editors take the new background together.
    epTitle.SetBackColor(C)
    epLabelColor.SetBackColor(C)
    epInvalidColour.SetBackColor(C)
    epWarningColour.SetBackColor(C)
    epBackPanelColor.SetBackColor(C)
    epHeadingColor.SetBackColor(C)
    epSplitterColor.SetBackColor(C)
    epEndLineColor.SetBackColor(C)
  End Sub

  Private Shared Sub epHeadingColor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epHeadingColor.Validated
    Dim C As Color
    If epHeadingColor.HasChanged Then
      HeadingColor.Value = epHeadingColor.Value(HeadingColor)
    End If
    epHeadingColor.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "HeadingColor", HeadingColor.ToString)
    C = HeadingColor.Value
    epTitle.TBLabel.BackColor = C
  End Sub

  Private Shared Sub epSplitterColor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epSplitterColor.Validated
    Dim C As Color
    If epSplitterColor.HasChanged Then
      SplitterColor.Value = epSplitterColor.Value(SplitterColor)
    End If
    epSplitterColor.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "SplitterColor", SplitterColor.ToString)
    C = SplitterColor.Value
    epLabelColor.Splitter1.BackColor = C
    epInvalidColour.Splitter1.BackColor = C
    epWarningColour.Splitter1.BackColor = C
    epBackPanelColor.Splitter1.BackColor = C
    epHeadingColor.Splitter1.BackColor = C
    epSplitterColor.Splitter1.BackColor = C
    epEndLineColor.Splitter1.BackColor = C
  End Sub

  Private Shared Sub epEndLineColor_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epEndLineColor.Validated
    Dim C As Color
    If epEndLineColor.HasChanged Then
      EndLineColor.Value = epEndLineColor.Value(EndLineColor)
    End If
    epEndLineColor.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "EndLineColor", EndLineColor.ToString)
    C = EndLineColor.Value
    epEndPanel.BackColor = C
  End Sub

  ''' <summary>
  ''' The invalid and warning colours have no preview here. They are saved, and panels such as
  ''' epBoolean read them when they validate input.
  ''' </summary>
  Private Shared Sub epInvalidColour_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epInvalidColour.Validated
    If epInvalidColour.HasChanged Then
      InvalidColour.Value = epInvalidColour.Value(InvalidColour)
    End If
    epInvalidColour.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "InvalidColour", InvalidColour.ToString)
  End Sub

  Private Shared Sub epWarningColour_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epWarningColour.Validated
    If epWarningColour.HasChanged Then
      WarningColour.Value = epWarningColour.Value(WarningColour)
    End If
    epWarningColour.EndTransaction()
    Config.SaveSetting(ProgServices.ProgramName, "epPanel", "WarningColour", WarningColour.ToString)
  End Sub

#End Region

  Friend Shared Sub SetTabIndex(ByVal Cntl As Form)
    If mSetTabset Then
      mSetTabset = False
      mTabIndex = 0
      intSetTabIndex(Cntl)
    End If
  End Sub

  ''' <summary>
  ''' Children are walked from the last index to the first. A control that casts to epPanel gets the
  ''' next number and is not searched further; for any other control the cast throws, and its
  ''' children are searched instead. Example: children A (an epPanel), B (a plain Panel holding the
  ''' epPanels C and D) and E (an epPanel) give E 0 with focus, then D 1, C 2 and A 3.
  ''' </summary>
  Private Shared Sub intSetTabIndex(ByVal panel As Control)
    Dim C As Control
    For i As Integer = panel.Controls.Count - 1 To 0 Step -1
      C = panel.Controls(i)
      Try
        Dim PanelItem As epPanel = CType(C, epPanel)
        PanelItem.TabIndex = mTabIndex
        If mTabIndex = 0 Then PanelItem.Focus()
        mTabIndex += 1
      Catch
        intSetTabIndex(C)
      End Try
    Next
  End Sub

  Friend Shared Function GetButton(ByVal Button As ep.Button) As PictureBox
    ' Only GetButton calls Start, so Image needs a GetButton call to have come first.
    ep.Start()
    Dim mButton As New PictureBox
    With mButton
      .TabStop = False
      .BorderStyle = BorderStyle.None
      .Anchor = AnchorStyles.Top Or AnchorStyles.Right
      .Dock = DockStyle.Right
      .Image = ep.currentMe.ImageList1.Images(CType(Button, Int32))
      .SizeMode = PictureBoxSizeMode.CenterImage
      .Size = New Size(16, 16)
      .TabIndex = 0
      .TabStop = False
      ' The button is returned hidden and docked to the right; the caller makes it visible.
      .Visible = False
    End With
    Return mButton
  End Function

  Friend Shared Function Image(ByVal Button As ep.Button) As System.Drawing.Image
    Return ep.currentMe.ImageList1.Images(CType(Button, Int32))
  End Function

End Class
