Option Strict Off
Option Explicit On
Imports quadaRa
Imports quadaRa.Functions
''' <summary>
''' Wizard form that walks through the OptionPages steps in enum order. Each Load* method sets
''' pOption, the title and the help text, and SetPanel then shows the editor for that step with
''' status lines for the others. Editors write back through the property setters when validated,
''' which keeps the status lines current.
''' </summary>
Friend Class NewWizard
	Inherits System.Windows.Forms.Form
	
	'Local variables
	
	Private pOption As OptionPages
	Private mWebSite As New dtDirectory("")
    ''' <summary>
    ''' Field initializers run in declaration order, so mWebSite already exists when it is passed
    ''' here as the parent of the image subfolder.
    ''' </summary>
    Private mImageDir As New dtSubDir(mWebSite, "")
	''' <summary>
	''' Starts as index.htm; CreatePanel sets the matching status text by hand, because the status
	''' panel is built with "Not set".
	''' </summary>
	Private mGenFileName As New dtURL("index.htm")
	
	Private mMainPage As New dtURL("")
	Private mBanner As New dtBoolean(False)
	Private mBannerPage As New dtURL("")
	Private HighlightColour As System.Drawing.Color = System.Drawing.Color.Maroon
	''' <summary>
	''' Set to True only in cmdCancel_Click while that button reads "Finish", so every other way of
	''' closing the form leaves it False.
	''' </summary>
	Private mResult As Boolean = False
	
	''' <summary>
	''' While True, the Move and Resize handlers do not save the form position. NewWizard_Load
	''' clears it once the panels and the start step are in place.
	''' </summary>
	Private inStartup As Boolean = True
	
	'Form titles
	
	Private Const FormTitle As String = "New Menu Wizard"
	''' <summary>
	''' FormTitle1 is used for the Website and Images steps, FormTitle2 for WebDescription through
	''' MainPage, and FormTitle3 only for Final.
	''' </summary>
	Private Const FormTitle1 As String = "New Menu Wizard - Define Directories"
	Private Const FormTitle2 As String = "New Menu Wizard - Define Web pages"
	Private Const FormTitle3 As String = "New Menu Wizard - Finished"
	
	'Panel data
	Private epStatusTitle As epHeading
	Private epTitle1 As epHeading
	Private epTitle2 As epHeading
	
	''' <summary>
	''' Declared WithEvents so the Validated handlers below can bind to these editors.
	''' </summary>
	Private WithEvents epDir As epDirectory
	Private WithEvents epImages As epSubDir
	Private WithEvents epBanner As epBoolean
	Private WithEvents epBannerPage As epURL
	Private WithEvents epGenFile As epURL
	Private WithEvents epMainPage As epURL
	
	''' <summary>
	''' Each status panel stands in for its editor on every step except the one where that value is
	''' edited.
	''' </summary>
	Private epStDir As epStatus
	Private epStImages As epStatus
	Private epStBanner As epStatus
	Private epStBannerPage As epStatus
	Private epStGenFile As epStatus
	Private epStMainPage As epStatus
	
	''' <summary>
	''' The panels are not built here but in NewWizard_Load. The property setters write to status
	''' panels, so they need the form to have loaded first.
	''' </summary>
	Public Sub New()
		
		MyBase.New()
        'This call is required by the Win Form Designer.
		InitializeComponent()
		
	End Sub
	
	Friend Property WebSite() As String
		Get
			
			WebSite = mWebSite.Value
			
		End Get
		Set(ByVal Value As String)
			
			mWebSite.Value = Value
			' Base is set through the type name, so the site folder becomes the shared base for
			' every dtURL and dtSubDir. It is read back from mWebSite after assignment rather than
			' taken from Value.
			dtURL.Base = mWebSite.Value
			dtSubDir.Base = mWebSite.Value
			If Value = "" Then
				epStDir.StatusText = "Not Set"
			Else
				epStDir.StatusText = Value
			End If
			
		End Set
	End Property
	
	Friend Property ImageDir() As String
		Get
			
			ImageDir = mImageDir.Value
			
		End Get
		Set(ByVal Value As String)
			
			mImageDir.Value = Value
			If Value = "" Then
				epStImages.StatusText = "Not Set"
			Else
				' Shows the stored subfolder value rather than the raw text, unlike the other
				' setters.
				epStImages.StatusText = mImageDir.Value
			End If
			
		End Set
	End Property
	
	Friend Property GenFileName() As String
		Get
			
			GenFileName = mGenFileName.Value
			
		End Get
		
		Set(ByVal Value As String)
			
			mGenFileName.Value = Value
			If Value = "" Then
				epStGenFile.StatusText = "Not Set"
			Else
				epStGenFile.StatusText = Value
			End If
			
		End Set
	End Property
	
	Friend Property MainPage() As String
		Get
			
			MainPage = mMainPage.Value
			
		End Get
		Set(ByVal Value As String)
			
			mMainPage.Value = Value
			If Value = "" Then
				epStMainPage.StatusText = "Not Set"
			Else
				epStMainPage.StatusText = Value
			End If
			
		End Set
	End Property
	
	Friend Property Banner() As Boolean
		Get
			
			Banner = mBanner.Value
			
		End Get
		Set(ByVal Value As Boolean)
			
			mBanner.Value = Value
			If Value Then
				' This status never shows "Not Set"; it always reports yes or no and whether a
				' banner page is needed.
				epStBanner.StatusText = "Yes (Banner Page Required)"
			Else
				epStBanner.StatusText = "No (Banner Page need not be set)"
			End If
			
		End Set
	End Property
	
	Friend Property BannerPage() As String
		Get
			
			BannerPage = mBannerPage.Value
			
		End Get
		Set(ByVal Value As String)
			
			mBannerPage.Value = Value
			If Value = "" Then
				epStBannerPage.StatusText = "Not Set"
			Else
				epStBannerPage.StatusText = Value
			End If
			
		End Set
	End Property
	
	Friend ReadOnly Property Result() As Boolean
		Get
			
			Result = mResult
			
		End Get
	End Property
	
	''' <summary>
	''' CStr of an enum value gives its number. On the Banner step (7), for example, the label reads
	''' "Status 7 of 9", and 9 is the value of Final.
	''' </summary>
	Private Sub SetStatus()
		
		epStatusTitle.Label = "Status " & CStr(pOption) & " of " & CStr(9)
		
	End Sub
	
	''' <summary>
	''' The order of the members is the order of the steps. Their numbers also prefix the panel
	''' labels, such as "3 Web Site Directory" and "7 Banner Page".
	''' </summary>
	Private Enum OptionPages
		Start = 1
		Editpanels
		Website
		Images
		WebDescription
		GenFile
		Banner
		MainPage
		Final
	End Enum
	
	''' <summary>
	''' Steps back without checking any entries. Start is a no-op, and Back is hidden there anyway.
	''' From Final, LoadMainPage turns Finish back into Cancel.
	''' </summary>
	Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
		
		Select Case pOption
			Case OptionPages.Start
				
			Case OptionPages.Editpanels
				LoadStart()
				
			Case OptionPages.Website
				LoadEditpanels()
				
			Case OptionPages.Images
				LoadWebsite()
				
			Case OptionPages.WebDescription
				LoadImages()
				
			Case OptionPages.GenFile
				LoadWebDescription()
				
			Case OptionPages.Banner
				LoadGenFile()
				
			Case OptionPages.MainPage
				LoadBanner()
				
			Case OptionPages.Final
				LoadMainPage()
				
		End Select
		
		SetPanel(pOption)
		SetStatus()
		
	End Sub
	
	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		
		' The same button serves as Cancel and as Finish, and its caption is the only thing that
		' decides the result.
		If cmdCancel.Text = "Finish" Then mResult = True
		
		Me.Close()
		
	End Sub
	
	''' <summary>
	''' Advances only when the current step's check passes. When a check fails, pOption is
	''' unchanged, so the SetPanel and SetStatus calls below redraw the same step.
	''' </summary>
	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
		
		Select Case pOption
			Case OptionPages.Start
				LoadEditpanels()
				
			Case OptionPages.Editpanels
				LoadWebsite()
				
			Case OptionPages.Website
				' The site folder must report Exists; an empty or missing value stops the wizard
				' here.
				If mWebSite.Exists Then
					LoadImages()
				Else
					Msg.ProgMsg("New Wizard", "You must specify Web Site Directory before moving on", MsgBoxStyle.OkOnly)
				End If
				
			Case OptionPages.Images
				If mImageDir.Exists Then
					LoadWebDescription()
				Else
					Msg.ProgMsg("New Wizard", "You must specify Image Sub Directory before moving on", MsgBoxStyle.OkOnly)
				End If
				
			Case OptionPages.WebDescription
				LoadGenFile()
				
			Case OptionPages.GenFile
				' Only checks that the value is not empty; unlike the folders, the file is not
				' tested for existence.
				If mGenFileName.Value <> "" Then
					LoadBanner()
				Else
					Msg.ProgMsg("New Wizard", "You must specify Generated File before moving on", MsgBoxStyle.OkOnly)
				End If
				
			Case OptionPages.Banner
				' Despite its name, True means the step may advance. With no banner it is True at
				' once. With a banner, the next line keeps it True only for a non-empty page:
				' banner on with "" gives False, and banner on with "top.htm" gives True.
				Dim bError As Boolean = False
				bError = Not mBanner.Value
				' Not binds more loosely than =, so this reads Not (mBannerPage.Value = "").
				If Not bError Then bError = Not mBannerPage.Value = ""
				If bError Then
					LoadMainPage()
				Else
					Msg.ProgMsg("New Wizard", "You must specify Banner information before moving on", MsgBoxStyle.OkOnly)
				End If
				
			Case OptionPages.MainPage
				If mMainPage.Value <> "" Then
					LoadFinal()
				Else
					Call Msg.ProgMsg("New Wizard", "You must specify Initial Main Page before moving on", MsgBoxStyle.OkOnly)
				End If
				
			' No-op, since Next is hidden on the final step.
			Case OptionPages.Final
				
		End Select
		SetPanel(pOption)
		SetStatus()
		
	End Sub
	
	Private Sub NewWizard_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		txtStatus.Text = " "
		
		' CreatePanel must run before SetPanel, which touches every editor and status panel. No
		' SetStatus is needed because the heading is built as "Status 1 of 9".
		CreatePanel()
		LoadStart()
		inStartup = False
		' Runs after inStartup is cleared, so any move this causes saves the same restored
		' position.
		Config.GetFormPosition(Me, "NewWizard")
		SetPanel(pOption)
		
	End Sub
	
	Private Sub CreatePanel()
		
		'Get local screens for creation
		epStatusTitle = New epHeading("Status 1 of 9", 1, "Progress status through the creation process")
		epTitle1 = New epHeading("Directories", 2, "")
		epTitle2 = New epHeading("Web Pages", 2, "")
		
		epDir = New epDirectory("3 Web Site Directory", mWebSite, "The directory that contains your web site")
		epImages = New epSubDir("4 Image Sub Directory", mImageDir, "The subdirectory to be used by Menu Designer to store the menu symbols")
		epGenFile = New epURL("6 Generated Menu File", mGenFileName, "The file that Menu Designer will generate containing the dynamic menu")
		epBanner = New epBoolean("7 Banner Required", mBanner, "Do you want a banner?")
		epBannerPage = New epURL("7 Banner Page", mBannerPage, "The web page to be displayed in the 'banner' frame")
		epMainPage = New epURL("8 Initial Main Page", mMainPage, "The initial page to be displayed in the main pageFrame")
		
		epStDir = New epStatus("3 Web Site Directory", "Not set", "The directory that contains your web site")
		epStImages = New epStatus("4 Image Sub Directory", "Not set", "The subdirectory to be used by Menu Designer to store the menu symbols")
		epStGenFile = New epStatus("6 Generated Menu File", "Not set", "The file that Menu Designer will generate containing the dynamic menu")
		epStBanner = New epStatus("7 Banner Required", "Not set", "Do you want a banner?")
		epStBannerPage = New epStatus("7 Banner Page", "Not set", "The web page to be displayed in the 'banner' frame")
		epStMainPage = New epStatus("8 Initial Main Page", "Not set", "The initial page to be displayed in the main pageFrame")
		' Goes through the setter so the banner status line gets its "No" text and is not left as
		' "Not set".
		Banner = False
		epStGenFile.StatusText = "index.htm"
		
		'Add it to the collection
		PanelX.Enabled = False
		' Editors and status panels receive the same dt objects held in the fields above.
		PanelX.Controls.AddRange(New System.Windows.Forms.Control() {epMainPage, epStMainPage, epBannerPage, epBanner, epStBannerPage, epStBanner, epGenFile, epStGenFile, epTitle2, epImages, epStImages, epDir, epStDir, epTitle1, epStatusTitle})
		PanelX.Controls.Add(New epEnd)
		PanelX.Enabled = True
		
	End Sub
	
	''' <summary>
	''' Runs on Closing. The Nothing checks cover a form that closes before CreatePanel has built
	''' the panels.
	''' </summary>
	Private Sub ClearPanel()
		
		If Not epStatusTitle Is Nothing Then epStatusTitle.Dispose()
		If Not epTitle1 Is Nothing Then epTitle1.Dispose()
		If Not epTitle2 Is Nothing Then epTitle2.Dispose()
		
		If Not epDir Is Nothing Then epDir.Dispose()
		If Not epImages Is Nothing Then epImages.Dispose()
		If Not epGenFile Is Nothing Then epGenFile.Dispose()
		If Not epMainPage Is Nothing Then epMainPage.Dispose()
		If Not epBanner Is Nothing Then epBanner.Dispose()
		If Not epBannerPage Is Nothing Then epBannerPage.Dispose()
		If Not epStDir Is Nothing Then epStDir.Dispose()
		If Not epStImages Is Nothing Then epStImages.Dispose()
		If Not epStGenFile Is Nothing Then epStGenFile.Dispose()
		If Not epStMainPage Is Nothing Then epStMainPage.Dispose()
		If Not epStBanner Is Nothing Then epStBanner.Dispose()
		If Not epStBannerPage Is Nothing Then epStBannerPage.Dispose()
		
		If Not PanelX Is Nothing Then PanelX.Controls.Clear()
		
	End Sub
	
	''' <summary>
	''' Loads an RTF help file from the application resource folder. Any failure, whether a missing
	''' file or bad content, is caught and replaced by a fixed message.
	''' </summary>
	Private Sub LoadText(ByVal File As String)
		
		Try
			txtStatus.LoadFile(quadaRa.Functions.File.AppResources() & "\" & File)
		Catch
			txtStatus.Text = "Installation error - unable to load description"
		End Try
		
	End Sub
	
	''' <summary>
	''' First hides every editor and shows every status line. It then swaps in the editor for the
	''' current step and hides its status line, and the Banner step swaps two pairs. Start,
	''' Editpanels, WebDescription and Final show status only.
	''' </summary>
	Private Sub SetPanel(ByVal PanelOption As OptionPages)
		
		Dim Form As System.Windows.Forms.Form
		
        Form = PanelX.FindForm
        ' Suspending layout lets the visibility changes below lay out once, at ResumeLayout.
        Form.SuspendLayout()

        'Clear all entries
        epDir.Visible = False
        epImages.Visible = False
        epGenFile.Visible = False
        epBanner.Visible = False
        epBannerPage.Visible = False
        epMainPage.Visible = False

        'Set status off
        epStDir.Visible = True
        epStImages.Visible = True
        epStGenFile.Visible = True
        epStBanner.Visible = True
        epStBannerPage.Visible = True
        epStMainPage.Visible = True

        Select Case PanelOption
            Case OptionPages.Banner
                epBanner.Visible = True
                epBannerPage.Visible = True
                epStBanner.Visible = False
                epStBannerPage.Visible = False
                epBanner.Focus()

            Case OptionPages.Editpanels

            Case OptionPages.Final

            Case OptionPages.GenFile
                epGenFile.Visible = True
                epStGenFile.Visible = False
                epGenFile.Focus()

            Case OptionPages.Images
                epImages.Visible = True
                epStImages.Visible = False
                epImages.Select()

            Case OptionPages.MainPage
                epMainPage.Visible = True
                epStMainPage.Visible = False
                epMainPage.Focus()

            Case OptionPages.Start

            Case OptionPages.WebDescription

            Case OptionPages.Website
                epDir.Visible = True
                epStDir.Visible = False
                epDir.Focus()

        End Select

        Form.ResumeLayout(True)

    End Sub

    Private Sub LoadStart()

        pOption = OptionPages.Start
        Me.Text = FormTitle
        ' Back is hidden only on the first step; LoadWebsite shows it again, and the steps in
        ' between keep whatever visibility they inherit.
        cmdBack.Visible = False
        cmdNext.Visible = True
        LoadText("zstart.rtf")

    End Sub

    Private Sub LoadEditpanels()

        pOption = OptionPages.Editpanels
        Me.Text = FormTitle
        LoadText("zeditpanels.rtf")

    End Sub

    Private Sub LoadWebsite()

        pOption = OptionPages.Website
        Me.Text = FormTitle1
        cmdBack.Visible = True
        cmdNext.Visible = True
        LoadText("zdir.rtf")

    End Sub

    Private Sub LoadImages()

        pOption = OptionPages.Images
        Me.Text = FormTitle1
        LoadText("zimage.rtf")

    End Sub

    Private Sub LoadWebDescription()

        pOption = OptionPages.WebDescription
        Me.Text = FormTitle2
        LoadText("zframes.rtf")

    End Sub

    Private Sub LoadGenFile()

        pOption = OptionPages.GenFile
        Me.Text = FormTitle2
        LoadText("zgenfile.rtf")

    End Sub

    Private Sub LoadBanner()

        pOption = OptionPages.Banner
        Me.Text = FormTitle2
        LoadText("zbanner.rtf")

    End Sub

    Private Sub LoadMainPage()

        pOption = OptionPages.MainPage
        Me.Text = FormTitle2
        ' Resets Finish to Cancel and shows Next again, which undoes LoadFinal when the user steps
        ' back from the last page.
        cmdCancel.Text = "Cancel"
        cmdNext.Visible = True
        LoadText("zmainpage.rtf")

    End Sub

    Private Sub LoadFinal()

        cmdNext.Visible = False
        Me.Text = FormTitle3
        ' This caption is what cmdCancel_Click checks to set Result to True.
        cmdCancel.Text = "Finish"
        pOption = OptionPages.Final
        LoadText("zfinal.rtf")

    End Sub

    ''' <summary>
    ''' Only a changed editor value is pushed through the property setter, which also refreshes the
    ''' matching status line. EndTransaction(False) runs either way.
    ''' </summary>
    Private Sub epDir_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epDir.Validated
        If epDir.HasChanged Then
            WebSite = epDir.Value(mWebSite)
        End If
        epDir.EndTransaction(False)
    End Sub

    Private Sub epImages_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epImages.Validated
        If epImages.HasChanged Then
            ImageDir = epImages.Value(mImageDir)
        End If
        epImages.EndTransaction(False)
    End Sub

    Private Sub epGenFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epGenFile.Validated
        If epGenFile.HasChanged Then
            GenFileName = epGenFile.Value(mGenFileName)
        End If
        epGenFile.EndTransaction(False)
    End Sub

    Private Sub epMainPage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMainPage.Validated
        If epMainPage.HasChanged Then
            MainPage = epMainPage.Value(mMainPage)
        End If
        epMainPage.EndTransaction(False)
    End Sub

    Private Sub epBanner_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBanner.Validated
        If epBanner.HasChanged Then
            Banner = epBanner.Value(mBanner)
        End If
        epBanner.EndTransaction(False)
    End Sub

    Private Sub epBannerPage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBannerPage.Validated
        If epBannerPage.HasChanged Then
            BannerPage = epBannerPage.Value(mBannerPage)
        End If
        epBannerPage.EndTransaction(False)
    End Sub

    Private Sub NewWizard_Move(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Move
        ' Saves the position on every move once startup is over; Resize does the same for size
        ' changes.
        If Not inStartup Then Config.SaveFormPosition(Me, "NewWizard")
    End Sub

    Private Sub NewWizard_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If Not inStartup Then Config.SaveFormPosition(Me, "NewWizard")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Try
            ' The page name is appended directly to frmMain.HelpFile with no separator added, and
            ' any failure is reported through Msg.FileErr.
            System.Windows.Forms.Help.ShowHelp(Me, frmMain.HelpFile & "indexfilenew.htm")
        Catch ex As Exception
            Msg.FileErr("Help", "Unable to display help", ex)
        End Try

    End Sub

    Private Sub aNewWizard_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Runs whether the form closes by Cancel or by Finish. Result is a plain field, so it can
        ' still be read after the panels are disposed.
        ClearPanel()
    End Sub
End Class
