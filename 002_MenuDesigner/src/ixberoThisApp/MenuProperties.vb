Imports quadaRa
Imports quadaRa.Functions

Namespace ixberoThisApp

''' <summary>
''' Keeps the menu's site settings in dt value wrappers and binds each one to an ep editor control
''' that CreatePropertiesMenu builds on a panel. When an editor is validated and reports a change,
''' its handler pulls the new value and stores it through the matching public property, so setter
''' side effects run. Two setters have wider effects: WebDirectory updates the shared Base of dtURL,
''' dtImageFile and dtSubDir, and UserImagesDirectory reloads the MenuTree's user image list. Write
''' emits four tagged lines that ReadPropsDir, ReadPropsInit, ReadPropsHTML and ReadPropsMisc read
''' back field by field in the same order. ReadOldTag instead reads a single positional record.
''' </summary>
Public Class MenuProperties

    Private mDirectory As dtDirectory = New dtDirectory("")                    ' The absolute directory of the web site
    ''' <summary>
    ''' The subdirectory is tied to mDirectory at construction, which works because field
    ''' initializers run in declaration order and mDirectory is declared first.
    ''' </summary>
    Private mImageDirectory As dtSubDir = New dtSubDir(mDirectory, "")         ' The relative image directory of the web site
    Private mUserImagesDirectory As dtDirectory = New dtDirectory("")                ' The absolute directory of the user images
    Private mGenMenuFileName As dtURL = New dtURL("")
    Private mWebPagesBanner As dtURL = New dtURL("")
    Private mWantBannerPage As dtBoolean = New dtBoolean(False)
    Private mWebPagesMainPage As dtURL = New dtURL("")
    Private mSuffix As dtString = New dtString("")
    Private mPrefix As dtString = New dtString("")
    Private mHeadHTML As dtString = New dtString("")
    Private mCompressionOn As dtBoolean = New dtBoolean(False)
    Private mStatusBar As dtString = New dtString("")

    ''' <summary>
    ''' Headings raise no handled events, so they are plain fields rather than WithEvents.
    ''' </summary>
    Dim epTitle As epHeading
    Dim epTitleDirectories As epHeading
    Dim epTitleWebPages As epHeading
    ''' <summary>
    ''' WithEvents lets the Validated handlers at the end of the class attach to these editors.
    ''' </summary>
    Private WithEvents epWebSiteDir As epDirectory
    Private WithEvents epImageDir As epSubDir
    Private WithEvents epUserImagesDir As epDirectory
    Private WithEvents epBannerPage As epURL
    Private WithEvents epWantBannerPage As epBoolean
    Private WithEvents epMainPage As epURL
    Private WithEvents epGeneratedFile As epURL
    Dim epTitleMenuHTML As epHeading
    Private WithEvents epSuffix As epString
    Private WithEvents epPrefix As epString
    Private WithEvents epHeadHTML As epString
    Private WithEvents epCompression As epBoolean
    Private WithEvents epStatusBar As epString

    ''' <summary>
    ''' Used only by the UserImagesDirectory setter to rebuild the user image list.
    ''' </summary>
    Private mMenuTree As MenuTree

    Public Sub New(ByVal MT As MenuTree)
        epTitleMenuHTML = New epHeading("HTML", 3)
        ' This default status text stays until ReadPropsMisc, ReadOldTag or the editor replaces
        ' it.
        mStatusBar.Value = "Welcome to our web site"
        mMenuTree = MT
    End Sub
    Public Property WebDirectory() As String               ' The absolute directory of the web site
        Get
            Return mDirectory.Value
        End Get
        Set(ByVal Value As String)
            mDirectory.Value = Value
            ' Base is set through the type name, so it is shared state: every dtURL, dtImageFile
            ' and dtSubDir in the program is affected, not just this object's fields.
            dtURL.Base = Value
            dtImageFile.Base = Value
            dtSubDir.Base = Value
        End Set
    End Property
    Public Property WebImageDirectory() As String
        Get
            Return mImageDirectory.Value
        End Get
        Set(ByVal Value As String)
            mImageDirectory.Value = Value
        End Set
    End Property
    Public Property UserImagesDirectory() As String
        Get
            Return mUserImagesDirectory.Value
        End Get
        Set(ByVal Value As String)
            mUserImagesDirectory.Value = Value
            ' The list is reset before loading, so images from a previous directory do not linger;
            ' only *.gif files from the new directory are added. The directory is rescanned every
            ' time this setter runs, including during ReadPropsDir.
            mMenuTree.UserImageListInit()
            mMenuTree.UserImageList.GetImages(mUserImagesDirectory.Value, "*.gif")
        End Set
    End Property
    Public Property BannerPage() As String
        Get
            Return mWebPagesBanner.Value
        End Get
        Set(ByVal Value As String)
            mWebPagesBanner.Value = Value
        End Set
    End Property
    Public Property WantBannerPage() As Boolean
        Get
            Return mWantBannerPage.Value
        End Get
        Set(ByVal Value As Boolean)
            mWantBannerPage.Value = Value
        End Set
    End Property
    Public Property MainPage() As String
        Get
            Return mWebPagesMainPage.Value
        End Get
        Set(ByVal Value As String)
            mWebPagesMainPage.Value = Value
        End Set
    End Property
    Public Property GenMenuFileName() As String
        Get
            Return mGenMenuFileName.Value
        End Get
        Set(ByVal Value As String)
            mGenMenuFileName.Value = Value
        End Set
    End Property
    Public Property CompressionOn() As Boolean
        Get
            Return mCompressionOn.Value
        End Get
        Set(ByVal Value As Boolean)
            mCompressionOn.Value = Value
        End Set
    End Property
    Public Property StatusBar() As String
        Get
            Return mStatusBar.Value
        End Get
        Set(ByVal Value As String)
            mStatusBar.Value = Value
        End Set
    End Property
    Public Property Suffix() As String               ' Html text to go at the end of the menu
        Get
            Return mSuffix.Value
        End Get
        Set(ByVal Value As String)
            mSuffix.Value = Value
        End Set
    End Property
    Public Property Prefix() As String               ' The Html text to go at the start of the menu
        Get
            Return mPrefix.Value
        End Get
        Set(ByVal Value As String)
            mPrefix.Value = Value
        End Set
    End Property
    Public Property HeadHTML() As String               ' Head HTML text
        Get
            Return mHeadHTML.Value
        End Get
        Set(ByVal Value As String)
            mHeadHTML.Value = Value
        End Set
    End Property
    ''' <summary>
    ''' The panel must be empty on entry; if it is not, a program error is reported and the panel is
    ''' cleared so duplicate editors are not stacked.
    ''' </summary>
    Public Sub CreatePropertiesMenu(ByVal Panel As Panel)
        If Panel.Controls.Count <> 0 Then
            Msg.ProgErr("Program error", "Root properties panel is not empty")
            Panel.Controls.Clear()
        End If
        ' The Page Title
        epTitle = New epHeading("Menu Properties", 1)
        ' The Directories Heading
        epTitleDirectories = New epHeading("Directories", 2)
        ' The Web Site Directory
        epWebSiteDir = New epDirectory("Web Site", mDirectory, "The directory that contains your web site")
        ' The image Directory and UserImages Directory used to store the menu symbols
        epImageDir = New epSubDir("Images", mImageDirectory, "The subdirectory to be used by Menu Designer to store the menu symbols")
        epUserImagesDir = New epDirectory("User Images", mUserImagesDirectory, _
            "A directory that contains user menu symbols (*.gif), these symbols can be used in addition to those supplied with Menu Designer")
        ' The Web Pages Heading:
        epTitleWebPages = New epHeading("Web Pages", 2)
        ' The BannerPage Related Controls:
        epBannerPage = New epURL("Banner", mWebPagesBanner, "The web page to be displayed in the 'banner' frame")
        epWantBannerPage = New epBoolean("Have Banner", mWantBannerPage, _
       "Do you want a Banner frame?")
        ' The MainPage Related controls and the GeneratedFile
        epMainPage = New epURL("Main Page", mWebPagesMainPage, _
            "The initial page to be displayed in the main 'pageFrame'")
        epGeneratedFile = New epURL("Generated Menu File", mGenMenuFileName, _
            "The file that Menu Designer will generate containing the dynamic menu")
        epTitleMenuHTML = New epHeading("HTML", 3)
        epSuffix = New epString("Suffix", mSuffix, _
            "HTML code to be inserted at the end of the menu")
        epPrefix = New epString("Prefix", mPrefix, _
            "HTML code to inserted at the top of the menu")
        epHeadHTML = New epString("Heading HTML", mHeadHTML, _
            "HTML code to be inserted in the <HEAD> tag of the menu page")
        epCompression = New epBoolean("Compression", mCompressionOn, _
           "Whether or not the Generated Menu File will be compressed, this makes the file smaller but more difficult to read manually")
        epStatusBar = New epString("Status Bar", mStatusBar, _
            "Text to be displayed in the status bar area of the web browser when the menu is first loaded")
        ' The banner URL can be edited only while a banner frame is wanted;
        ' epWantBannerPage_Validated keeps this in step afterwards.
        epBannerPage.Enabled = WantBannerPage

        ' Lock the Menu Root Properties Panel to prevent accidental updates during setup
        Panel.Enabled = False

        ' Controls are added in reverse of their top-to-bottom listing, with epEnd first and
        ' epTitle last; a new editor should go at its matching point in this reversed sequence.
        Panel.Controls.AddRange(New Control() {New epEnd(), epStatusBar, epCompression})
        Panel.Controls.AddRange(New Control() {epSuffix, epPrefix, epHeadHTML, epTitleMenuHTML})
        Panel.Controls.AddRange(New Control() {epMainPage, epBannerPage, epWantBannerPage, epGeneratedFile, epTitleWebPages})
        Panel.Controls.AddRange(New Control() {epUserImagesDir, epImageDir, epWebSiteDir, epTitleDirectories})
        Panel.Controls.Add(epTitle)
        Panel.Enabled = True            ' Enable the Props Panel now that all the controls have been added
    End Sub
    ''' <summary>
    ''' Every editor is checked for Nothing, so this can run before CreatePropertiesMenu has ever
    ''' built the controls, and a Nothing panel is skipped.
    ''' </summary>
    Public Sub ClearPropertiesMenu(ByVal panel As Panel)
        If Not epTitle Is Nothing Then epTitle.Dispose()
        If Not epTitleDirectories Is Nothing Then epTitleDirectories.Dispose()
        If Not epWebSiteDir Is Nothing Then epWebSiteDir.Dispose()
        If Not epImageDir Is Nothing Then epImageDir.Dispose()
        If Not epUserImagesDir Is Nothing Then epUserImagesDir.Dispose()
        If Not epTitleWebPages Is Nothing Then epTitleWebPages.Dispose()
        If Not epBannerPage Is Nothing Then epBannerPage.Dispose()
        If Not epWantBannerPage Is Nothing Then epWantBannerPage.Dispose()
        If Not epMainPage Is Nothing Then epMainPage.Dispose()
        If Not epGeneratedFile Is Nothing Then epGeneratedFile.Dispose()
        If Not epTitleMenuHTML Is Nothing Then epTitleMenuHTML.Dispose()
        If Not epSuffix Is Nothing Then epSuffix.Dispose()
        If Not epPrefix Is Nothing Then epPrefix.Dispose()
        If Not epHeadHTML Is Nothing Then epHeadHTML.Dispose()
        If Not epCompression Is Nothing Then epCompression.Dispose()
        If Not epStatusBar Is Nothing Then epStatusBar.Dispose()
        If Not panel Is Nothing Then panel.Controls.Clear()
    End Sub

    ''' <summary>
    ''' Reads one positional record of 39 fields; Dummy receives the positions this class does not
    ''' use. Each read advances the CSV, so the exact count and order of calls must match the record
    ''' layout.
    ''' </summary>
    Public Sub ReadOldTag(ByVal Filename As String, ByVal CSV As CSV)
        Dim Dummy As String
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        ' The stored directory is read first and then converted by URL.DirOffsetRead against the
        ' project file name, which pairs with the DirOffset that Write applies.
        WebDirectory = CSV.GetHTML()
        mGenMenuFileName.Value = CSV.GetHTML()
        WebDirectory = URL.DirOffsetRead(mDirectory.Value, Filename)
        dtURL.Base = mDirectory.Value
        dtImageFile.Base = mDirectory.Value
        mWebPagesBanner.Value = CSV.GetHTML()
        mWebPagesMainPage.Value = CSV.GetHTML()
        ' This layout has no user images directory, so the user image list is not reloaded here.
        WebImageDirectory = CSV.GetHTML()
        mSuffix.Value = CSV.GetHTML()
        mPrefix.Value = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        mStatusBar.Value = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
        ' Counting the reads above, HeadHTML is field 36 and the compression flag is field 37,
        ' followed by two discarded fields.
        mHeadHTML.Value = CSV.GetHTML()
        mCompressionOn.Value = CSV.GetBoolean()
        Dummy = CSV.GetHTML()
        Dummy = CSV.GetHTML()
    End Sub
    ''' <summary>
    ''' Writes four lines, each a tag, a comma and its encoded fields. No separator is added between
    ''' fields here, so field boundaries come from CodeHTML and CodeBoolean.
    ''' </summary>
    Public Sub Write(ByVal FileNo As Integer, ByVal FileName As String)
        Dim TempDirectory As String = mDirectory.Value
        Dim TempGenMenuFilename As String = mGenMenuFileName.Value
        Dim TempDir As String = mDirectory.Value
        ' The directory is saved relative to the project file name, and the read side recovers it
        ' with DirOffsetRead.
        TempDir = Functions.URL.DirOffset(TempDir, FileName)
        ' The field order here (directory, generated file, image directory, user images directory)
        ' must match the read order in ReadPropsDir.
        PrintLine(FileNo, "#WebPropsDir," & CSV.CodeHTML(TempDir) & _
        CSV.CodeHTML(mGenMenuFileName.Value) & CSV.CodeHTML(mImageDirectory.Value) & _
      CSV.CodeHTML(mUserImagesDirectory.Value))
        ' The banner flag is written last, so ReadPropsInit can treat a record that lacks it as a
        ' banner being wanted.
        PrintLine(FileNo, "#WebPropsInit," & CSV.CodeHTML(mWebPagesBanner.Value) & _
        CSV.CodeHTML(mWebPagesMainPage.Value) & CSV.CodeBoolean(mWantBannerPage.Value))
        PrintLine(FileNo, "#WebPropsHTML," & CSV.CodeHTML(mSuffix.Value) & _
        CSV.CodeHTML(mPrefix.Value) & CSV.CodeHTML(mHeadHTML.Value))
        PrintLine(FileNo, "#WebPropsMisc," & CSV.CodeHTML(mStatusBar.Value) & _
        CSV.CodeBoolean(mCompressionOn.Value))
    End Sub
    Public Sub ReadPropsDir(ByVal FileName As String, ByVal CSV As CSV)
        ' These values go through the property setters, so the shared Base values are updated and
        ' the user image list is reloaded. WebDirectory is set before the image directory, which
        ' is resolved against it.
        Me.WebDirectory = URL.DirOffsetRead(CSV.GetHTML(), FileName)
        mGenMenuFileName.Value = CSV.GetHTML()
        Me.WebImageDirectory = CSV.GetHTML()
        Me.UserImagesDirectory = CSV.GetHTML()
    End Sub
    Public Sub ReadPropsInit(ByVal CSV As CSV)
        mWebPagesBanner.Value = CSV.GetHTML()
        mWebPagesMainPage.Value = CSV.GetHTML()
        ' When no field remains after the two URLs, the record has no banner flag and the banner
        ' frame defaults to on.
        If CSV.isEmpty Then
            mWantBannerPage.Value = True
        Else
            mWantBannerPage.Value = CSV.GetBoolean()
        End If
    End Sub
    ''' <summary>
    ''' Reads suffix, prefix and head HTML in the order Write emits them on the #WebPropsHTML line.
    ''' </summary>
    Public Sub ReadPropsHTML(ByVal CSV As CSV)
        mSuffix.Value = CSV.GetHTML()
        mPrefix.Value = CSV.GetHTML()
        mHeadHTML.Value = CSV.GetHTML()
    End Sub
    ''' <summary>
    ''' Reads the status bar text and then the compression flag, matching the #WebPropsMisc line.
    ''' </summary>
    Public Sub ReadPropsMisc(ByVal CSV As CSV)
        mStatusBar.Value = CSV.GetHTML()
        mCompressionOn.Value = CSV.GetBoolean()
    End Sub

#Region " The Events associated with this class are: " ' ======================================

    ''' <summary>
    ''' Every handler follows one pattern: only a changed editor value is stored, it goes through
    ''' the public property so setter side effects run, and EndTransaction is called whether or not
    ''' anything changed.
    ''' </summary>
    Private Sub epWebSiteDir_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epWebSiteDir.Validated
        If epWebSiteDir.HasChanged Then
            ' Routing the value through WebDirectory, rather than straight into mDirectory,
            ' updates the shared Base values as well.
            WebDirectory = epWebSiteDir.Value(mDirectory)
        End If
        epWebSiteDir.EndTransaction()
    End Sub

    Private Sub epImageDir_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epImageDir.Validated
        If epImageDir.HasChanged Then
            WebImageDirectory = epImageDir.Value(mImageDirectory)
        End If
        epImageDir.EndTransaction()
    End Sub

    Private Sub epUserImagesDir_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epUserImagesDir.Validated
        If epUserImagesDir.HasChanged Then
            ' Going through the setter reloads the *.gif list from the newly chosen directory.
            UserImagesDirectory = epUserImagesDir.Value(mUserImagesDirectory)
        End If
        epUserImagesDir.EndTransaction()
    End Sub

    Private Sub epBannerPage_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epBannerPage.Validated
        If epBannerPage.HasChanged Then
            BannerPage = epBannerPage.Value(mWebPagesBanner)
        End If
        epBannerPage.EndTransaction()
    End Sub

    Private Sub epMainPage_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epMainPage.Validated
        If epMainPage.HasChanged Then
            MainPage = epMainPage.Value(mWebPagesMainPage)
        End If
        epMainPage.EndTransaction()
    End Sub

    Private Sub epGeneratedFile_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epGeneratedFile.Validated
        If epGeneratedFile.HasChanged Then
            GenMenuFileName = epGeneratedFile.Value(mGenMenuFileName)
        End If
        epGeneratedFile.EndTransaction()
    End Sub

    Private Sub epCompression_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epCompression.Validated
        If epCompression.HasChanged Then
            ' The value is read from the editor using the backing dtBoolean and then stored
            ' through CompressionOn.
            CompressionOn = epCompression.Value(mCompressionOn)
        End If
        epCompression.EndTransaction()
    End Sub

    Private Sub epSuffix_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epSuffix.Validated
        If epSuffix.HasChanged Then
            Suffix = epSuffix.Value(mSuffix)
        End If
        epSuffix.EndTransaction()
    End Sub

    Private Sub epPrefix_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epPrefix.Validated
        If epPrefix.HasChanged Then
            Prefix = epPrefix.Value(mPrefix)
        End If
        epPrefix.EndTransaction()
    End Sub

    Private Sub epHeadHTML_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epHeadHTML.Validated
        If epHeadHTML.HasChanged Then
            HeadHTML = epHeadHTML.Value(mHeadHTML)
        End If
        epHeadHTML.EndTransaction()
    End Sub

    Private Sub epStatusBar_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epStatusBar.Validated
        If epStatusBar.HasChanged Then
            StatusBar = epStatusBar.Value(mStatusBar)
        End If
        epStatusBar.EndTransaction()
    End Sub

    Private Sub epWantBannerPage_Validated(ByVal sender As Object, ByVal e As EventArgs) _
    Handles epWantBannerPage.Validated
        If epWantBannerPage.HasChanged Then
            WantBannerPage = epWantBannerPage.Value(mWantBannerPage)
            ' The banner URL editor is enabled again or disabled to follow the new flag, as
            ' CreatePropertiesMenu set it at startup.
            epBannerPage.Enabled = WantBannerPage   ' If No Banner need we need an URL?     
        End If
        epWantBannerPage.EndTransaction()
    End Sub

#End Region ' ================================================================

End Class
End Namespace
