Option Strict Off
Option Explicit On 

Imports quadaRa
Imports quadaRa.Functions

Namespace ixberoThisApp
''' <summary>
''' Holds every menu-wide style setting (symbols, fonts, colours, background, banner, menu frame and
''' frameset layout) in small wrapper objects that the editors, readers and writers all share.
''' Settings come in from the project file through ReadOldTag, which reads the single combined
''' legacy tag, or through the ReadWebStyle readers, one per tag line. They go out through Write,
''' which emits five tag lines whose field order each reader must mirror exactly.
''' CreatePropertiesMenu builds editor controls bound to the same wrappers. Each control's Validated
''' handler copies the edited value back and, where the tree display depends on it, refreshes fonts,
''' symbols or background on the parent MenuTree. ClearPropertiesMenu disposes the previous controls
''' and belongs before each rebuild; the parent tree given to the constructor must not be Nothing,
''' because background changes write straight to it.
''' </summary>
Public Class MenuStyle
    '========================================================================================
    'Reads and writes the menu style info. This holds info such as colours, font info etc...
    'This is all the overall properties of the menu - Everything except about
    'This forms part of the menu so is a child of the tree object

    'Read/Write functions are used to read or write a file tag with a CSV list of info.
    'Validate functions occur when the user changes the control on screen!

    '=================================================================

    Private mMenuStyle As New dtString("")

    ''' <summary>
    ''' Names the three frame scrolling choices in the same order as ScrollValues, so automatic
    ''' lines up with index 0, "auto".
    ''' </summary>
    Public Enum Scrolling
        automatic
        no
        yes
    End Enum

    ''' <summary>
    ''' Text stored for both frame scrolling settings and offered by the two Scrolling list editors;
    ''' index 0, "auto", is the fallback that ReadOldTag uses for any unrecognised value.
    ''' </summary>
    Private Shared ScrollValues() As String = {"auto", "no", "yes"}
    ''' <summary>
    ''' Menu style names in style-number order: MenuStyleNo maps entry i to number i + 1, so
    ''' "Compact" is 3 and "Deep Menu" is 5. The file stores the number, not the text.
    ''' </summary>
    Private Shared StyleValues() As String = {"Classic", "Classic, single folder", "Compact", "Compact, single folder", "Deep Menu"}

    ''' <summary>
    ''' The same two unit words that the banner and menu frame percent flags below are constructed
    ''' with.
    ''' </summary>
    Private Shared UnitsValues() As String = {"percent", "pixels"}

    ''' <summary>
    ''' Font flags for all nodes and for folders only; SetFont ORs them with each node's own bold
    ''' and italic, so they can add a style but never take one away.
    ''' </summary>
    Private mFontsAllBold As New dtBoolean(False)
    Private mFontsAllItalic As New dtBoolean(False)
    Private mFontsFoldersBold As New dtBoolean(False)
    Private mFontsFoldersItalic As New dtBoolean(False)

    ''' <summary>
    ''' Default symbols, held as full paths that start in the application's images folder. Write
    ''' strips that folder prefix, and ReadWebStyleSym and ReadOldTag add it back to any bare file
    ''' name.
    ''' </summary>
    Private mSymbolsPage As New dtSymbolFile(quadaRa.Functions.File.AppPath & "\images\page-default.gif")
    Private mSymbolsOpen As New dtSymbolFile(quadaRa.Functions.File.AppPath & "\images\open-book-default.gif")
    Private mSymbolsClosed As New dtSymbolFile(quadaRa.Functions.File.AppPath & "\images\closed-book-default.gif")

    ''' <summary>
    ''' Text size and the five fonts built from it are Shared, so they are created once and every
    ''' node that SetFont styles gets one of these same Font objects.
    ''' </summary>
    Private Shared mTextSize As Single = 8.25F
    Private Shared FontNormal As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Regular)
    Private Shared FontBold As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Bold)
    Private Shared FontItalic As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Italic)
    Private Shared FontBoldItalic As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Italic Or FontStyle.Bold)
    ''' <summary>
    ''' Struck-out font used for nodes excluded from the menu; it replaces any bold or italic choice
    ''' made before it.
    ''' </summary>
    Private Shared FontExcluded As New Font("Microsoft Sans Serif", mTextSize, FontStyle.Strikeout)

    ''' <summary>
    ''' Page colours. The background colour shows in the tree only while no background image is set,
    ''' and the link colour is what SetFont gives black nodes that have a URL.
    ''' </summary>
    Private mColoursBackground As New dtColour(Color.White)
    Private mColoursText As New dtColour(Color.Black)
    Private mColoursLink As New dtColour(Color.Blue)
    Private mColoursActiveLink As New dtColour(Color.Red)
    Private mColoursVisitedLink As New dtColour(Color.Purple)
    ''' <summary>
    ''' Background image path; it is empty when no image is used, and SetBackGround uses that empty
    ''' value to choose the colour instead.
    ''' </summary>
    Private mBackgroundImage As New dtImageFile("")
    ''' <summary>
    ''' Dark-background flag; it is stored, edited, saved and exposed through DarkBack, and nothing
    ''' here changes the display when it changes.
    ''' </summary>
    Private mDarkBack As New dtBoolean(False)

    ''' <summary>
    ''' Banner frame layout: a size of 25 with the percent flag true means 25 percent of the window.
    ''' The flag is given the words "percent" and "pixels" for its two states.
    ''' </summary>
    Private mBannerFrameSize As New dtInteger(25)
    Private mBannerFramePercent As New dtBoolean(True, "percent", "pixels")
    ''' <summary>
    ''' Scrolling is kept as ScrollValues text rather than as the Scrolling enum, so Write can code
    ''' it as it stands.
    ''' </summary>
    Private mBannerFrameScrolling As New dtString("no")
    Private mBannerResize As New dtBoolean(False)
    Private mBannerFullWidth As New dtBoolean(False)

    ''' <summary>
    ''' Menu frame layout mirrors the banner's, except that scrolling starts at "auto". The fixed
    ''' and relative text sizes are both always kept, and the FixedTextSizeOn flag says which one
    ''' applies.
    ''' </summary>
    Private mMenuPageFrameSize As New dtInteger(25)
    Private mMenuPageFramePercent As New dtBoolean(True, "percent", "pixels")
    Private mMenuPageFrameScrolling As New dtString("auto")
    Private mMenuPageResize As New dtBoolean(False)
    Private mMenuPageFullWidth As New dtBoolean(False)
    Private mMenuPageDateStamp As New dtBoolean(True)
    Private mMenuPageFixedTextSizeOn As New dtBoolean(False)
    ''' <summary>
    ''' A fixed size of 10 is also the value ReadOldTag substitutes when an old file holds 0. The
    ''' editor is built with limits of 8 to 14 for the fixed size and 1 to 4 for the relative size.
    ''' </summary>
    Private mMenuPageFixedTextSize As New dtInteger(10)
    Private mMenuPageRelTextSize As New dtInteger(2)

    ''' <summary>
    ''' Frameset spacing, border and whole-window flag; the spacing editor is built with limits of 0
    ''' to 20.
    ''' </summary>
    Private mFrameSetSpacing As New dtInteger(3)
    Private mFrameSetBorder As New dtBoolean(False)
    Private mFrameSetForceWholeWindow As New dtBoolean(True)

    ''' <summary>
    ''' Meta keywords and the no-frames text; these are the only settings coded with CodeString and
    ''' read with GetString rather than the HTML coders.
    ''' </summary>
    Private mFrameKeyWords As New dtString("")
    Private mFrameNoFrameText As New dtString("")

    ''' <summary>
    ''' Top heading of the property panel; it is recreated on each CreatePropertiesMenu and disposed
    ''' by ClearPropertiesMenu.
    ''' </summary>
    Private epTitle As epHeading

    'Parent object used for menu style info
    Private mMenuTree As MenuTree

    ''' <summary>
    ''' Image list handed to the three symbol editors built in CreatePropertiesMenu.
    ''' </summary>
    Private mImgList As UserImageList

    ''' <summary>
    ''' Keeps the parent tree and image list and selects the first style; every other setting starts
    ''' from its field initialiser. The tree is needed later, because setting the background colour
    ''' or image writes straight to it.
    ''' </summary>
    Public Sub New(ByVal MT As MenuTree, ByVal ImgList As UserImageList)
        '==========================================================================================

        'Var init for variables that dont already have
        mMenuTree = MT
        mImgList = ImgList

        'Reset To defaults!
        mMenuStyle.Value = StyleValues(0)
    End Sub

    '=================================================================================

    Public Property MenuStyleNo() As Integer
        Get
            '================================================
            'Translates the menu style text into a number
            '================================================

            Select Case mMenuStyle.Value
                ' Numbers are one-based positions in StyleValues: "Classic" is 1 and "Deep Menu"
                ' is 5.
                Case StyleValues(0)
                    Return 1
                Case StyleValues(1)
                    Return 2
                Case StyleValues(2)
                    Return 3
                Case StyleValues(3)
                    Return 4
                Case StyleValues(4)
                    Return 5
                ' Text that matches no entry, including an empty value, reads as style 1, so the
                ' getter never returns 0.
                Case Else
                    Return 1
            End Select

        End Get
        Set(ByVal Value As Integer)
            '=============================================
            'On a validate event - from the propery panel
            '=============================================

            If Value >= StyleValues.GetLowerBound(0) + 1 And Value <= StyleValues.GetUpperBound(0) + 1 Then
                ' Only 1 through 5, the array bounds shifted by one, are accepted. For example, 3
                ' stores StyleValues(2), "Compact".
                mMenuStyle.Value = StyleValues(Value - 1)
            Else
                ' Any other number, such as 0, a negative value or 6 from a damaged file, falls
                ' back to the first style instead of raising an index error.
                mMenuStyle.Value = StyleValues(0)
            End If

        End Set
    End Property

    '=================================================================================

    Private WriteOnly Property MenuStyleText() As String
        Set(ByVal Value As String)
            ' Stores list text as given; MenuStyleNo later turns any text that matches no style
            ' into style 1.
            mMenuStyle.Value = Value
        End Set
    End Property

    ''' <summary>
    ''' Returns the stored fixed size whether or not the fixed text size is switched on, so callers
    ''' must check MenuPageFixedTextSizeOn themselves.
    ''' </summary>
    Public ReadOnly Property MenuFixedTextSize() As Integer
        Get
            'Returns the menu page fixed text size - node object uses this
            Return mMenuPageFixedTextSize.Value
        End Get
    End Property

    ''' <summary>
    ''' Read-write view of the banner size field that BannerFrameSize also reads. No range check is
    ''' made here, unlike the 1 to 400 limits of the banner height editor.
    ''' </summary>
    Public Property BannerSize() As Integer
        Get
            Return mBannerFrameSize.Value
        End Get
        Set(ByVal Value As Integer)
            mBannerFrameSize.Value = Value
        End Set
    End Property

#Region " Colours Stuff "

    ''' <summary>
    ''' ToOle gives the colour as a Win32 integer in blue-green-red byte order, and Colour.ColHex
    ''' turns that integer into the hex text. The four properties below do the same for the text and
    ''' link colours.
    ''' </summary>
    Public ReadOnly Property ColourBackgroundHEX() As String
        Get
            'Used to return the background colours for the site as a HEX string
            Return Colour.ColHex(ColorTranslator.ToOle(mColoursBackground.Value))
        End Get
    End Property

    Public ReadOnly Property ColourTextHEX() As String
        Get
            'Used to return the text colour for the site as a HEX string
            Return Colour.ColHex(ColorTranslator.ToOle(mColoursText.Value))
        End Get
    End Property

    Public ReadOnly Property ColourLinkHEX() As String
        Get
            'Used to return the link colour for the site as a HEX string
            Return Colour.ColHex(ColorTranslator.ToOle(mColoursLink.Value))
        End Get
    End Property

    Public ReadOnly Property ColourActiveLinkHEX() As String
        Get
            'Used to return the Active link colour for the site as a HEX string
            Return Colour.ColHex(ColorTranslator.ToOle(mColoursActiveLink.Value))
        End Get
    End Property

    Public ReadOnly Property ColourVisitedLinkHEX() As String
        Get
            'Used to return the Visited link colour for the site as a HEX string
            Return Colour.ColHex(ColorTranslator.ToOle(mColoursVisitedLink.Value))
        End Get
    End Property
#End Region

    ''' <summary>
    ''' Readers and the background editor set this property rather than the field, so loading a file
    ''' or editing the colour repaints the tree straight away through SetBackGround.
    ''' </summary>
    Public Property BackgroundColour() As Color
        '=====================================================================================
        'Sets the background colour when the user selects a colour in the properties menu
        'This is used to set the background colour of menu from the properties manue... er...
        '=====================================================================================
        Get
            ' Returns the stored colour even while a background image hides it in the tree.
            Return mColoursBackground.Value
        End Get
        Set(ByVal Value As Color)
            mColoursBackground.Value = Value
            SetBackGround()
        End Set
    End Property

    ''' <summary>
    ''' Applies either the image or the colour to the tree. With a path set, the image is loaded
    ''' from its full address and the back colour is set to an empty Color; with an empty path, only
    ''' the colour is applied. If the image cannot be loaded, Msg.FileErr reports it and the tree's
    ''' image and colour stay as they were, because the exception is raised before either
    ''' assignment.
    ''' </summary>
    Private Sub SetBackGround()

        If mBackgroundImage.Value <> "" Then
            'Will normally call this further down the code because can only set one or the other then when set to '' will swap!
            Try
                mMenuTree.BackgroundImage = Image.FromFile(mBackgroundImage.FullAddr.Replace("\", "/"))
                mMenuTree.BackColor = New Color
            Catch ex As Exception
                Msg.FileErr("Image Error", "Unable to load Background image", ex)
            End Try
        Else
            mMenuTree.BackgroundImage = Nothing
            mMenuTree.BackColor = mColoursBackground.Value
        End If
    End Sub

    ''' <summary>
    ''' The setter trims the path before storing it, so text made only of spaces counts as no image
    ''' and SetBackGround shows the colour instead.
    ''' </summary>
    Public Property BackGroundImage() As String
        Get
            Return mBackgroundImage.Value
        End Get
        Set(ByVal Value As String)
            mBackgroundImage.Value = Trim(Value)
            SetBackGround() 'Set background colour OR Image!
        End Set
    End Property

    Public ReadOnly Property DarkBack() As Boolean
        '=============================================================================
        'If the Background is dark then a light symbol is used instead of a dark one
        '=============================================================================
        Get
            Return mDarkBack.Value
        End Get
    End Property

    ''' <summary>
    ''' Plain read-only views of the layout settings used when frames are produced; each returns the
    ''' stored value whether or not the banner page is wanted.
    ''' </summary>
    Public ReadOnly Property BannerFrameSize() As Integer
        Get
            Return mBannerFrameSize.Value
        End Get
    End Property

    Public ReadOnly Property BannerFramePercent() As Boolean
        Get
            Return mBannerFramePercent.Value
        End Get
    End Property

    ''' <summary>
    ''' Holds one of the ScrollValues words when it was set by ReadOldTag or chosen in the editor;
    ''' ReadWebStyleBanner stores whatever text the file holds.
    ''' </summary>
    Public ReadOnly Property BannerFrameScrolling() As String
        Get
            Return mBannerFrameScrolling.Value
        End Get
    End Property

    Public ReadOnly Property BannerResize() As Boolean
        Get
            Return mBannerResize.Value
        End Get
    End Property

    Public ReadOnly Property BannerFullWidth() As Boolean
        Get
            Return mBannerFullWidth.Value
        End Get
    End Property

    Public ReadOnly Property MenuPageFrameSize() As Integer
        Get
            Return mMenuPageFrameSize.Value
        End Get
    End Property

    ''' <summary>
    ''' True when the menu frame size is in percent, false when it is in pixels, following the words
    ''' the flag was built with.
    ''' </summary>
    Public ReadOnly Property MenuPageFramePercent() As Boolean
        Get
            Return mMenuPageFramePercent.Value
        End Get
    End Property

    Public ReadOnly Property MenuPageFrameScrolling() As String
        Get
            Return mMenuPageFrameScrolling.Value
        End Get
    End Property

    Public ReadOnly Property MenuPageResize() As Boolean
        Get
            Return mMenuPageResize.Value
        End Get
    End Property

    Public ReadOnly Property MenuPageFullWidth() As Boolean
        Get
            Return mMenuPageFullWidth.Value
        End Get
    End Property

    Public ReadOnly Property MenuPageDateStamp() As Boolean
        Get
            Return mMenuPageDateStamp.Value
        End Get
    End Property

    ''' <summary>
    ''' Says whether MenuPageFixedTextSize or MenuPageRelTextSize applies; Write always saves both
    ''' values, whichever is switched on.
    ''' </summary>
    Public ReadOnly Property MenuPageFixedTextSizeOn() As Boolean
        Get
            Return mMenuPageFixedTextSizeOn.Value
        End Get
    End Property

    Public ReadOnly Property MenuPageFixedTextSize() As Integer
        Get
            Return mMenuPageFixedTextSize.Value
        End Get
    End Property

    ''' <summary>
    ''' Relative text size, edited within 1 to 4 and forced to 2 when a project is read through
    ''' ReadOldTag.
    ''' </summary>
    Public ReadOnly Property MenuPageRelTextSize() As Integer
        Get
            Return mMenuPageRelTextSize.Value
        End Get
    End Property

    Public ReadOnly Property FrameSetSpacing() As Integer
        Get
            Return mFrameSetSpacing.Value
        End Get
    End Property

    Public ReadOnly Property FrameSetBorder() As Boolean
        Get
            Return mFrameSetBorder.Value
        End Get
    End Property

    Public ReadOnly Property FrameSetForceWholeWindow() As Boolean
        Get
            Return mFrameSetForceWholeWindow.Value
        End Get
    End Property

    ''' <summary>
    ''' Keyword and no-frames text come back exactly as stored, with no HTML coding applied here.
    ''' </summary>
    Public ReadOnly Property FrameKeyWords() As String
        Get
            Return mFrameKeyWords.Value
        End Get
    End Property

    Public ReadOnly Property FrameNoFrameText() As String
        Get
            Return mFrameNoFrameText.Value
        End Get
    End Property

    ''' <summary>
    ''' Returns the two bold flags through ByRef parameters; SetFont reads the fields directly
    ''' rather than calling this.
    ''' </summary>
    Public Sub Bold(ByRef All As Boolean, ByRef Folder As Boolean)
        'Returns wheteher the nodes should be Bolded or not!

        All = mFontsAllBold.Value
        Folder = mFontsFoldersBold.Value
    End Sub

    Public Sub Italic(ByRef All As Boolean, ByRef Folder As Boolean)
        'Retuirns whether the nodes should be itialisized or not

        All = mFontsAllItalic.Value
        Folder = mFontsFoldersItalic.Value
    End Sub


    ''' <summary>
    ''' Gives the full stored paths of the three default symbols; SymbolNames gives just their file
    ''' names.
    ''' </summary>
    Public Sub Symbols(ByRef Page As String, ByRef Open As String, ByRef Closed As String)
        Page = mSymbolsPage.Value
        Open = mSymbolsOpen.Value
        Closed = mSymbolsClosed.Value
    End Sub

    ''' <summary>
    ''' Returns the three symbol wrapper objects themselves rather than their path strings.
    ''' </summary>
    Public Sub SymbolFiles(ByRef Page As dtSymbolFile, ByRef Open As dtSymbolFile, ByRef Closed As dtSymbolFile)
        Page = mSymbolsPage
        Open = mSymbolsOpen
        Closed = mSymbolsClosed
    End Sub

    ''' <summary>
    ''' Cuts each path after its last backslash to leave the bare file name. For a path ending in
    ''' "\images\page-default.gif", InStrRev finds the final backslash at position n, and Mid from n
    ''' + 1 gives "page-default.gif". A path with no backslash makes InStrRev return 0, so Mid
    ''' starts at 1 and keeps the whole text.
    ''' </summary>
    Public Sub SymbolNames(ByRef Page As String, ByRef Open As String, ByRef Closed As String)
        '=========================================================================
        'Used when showing where each icon can be found - on the quick start page

        Dim i As Integer

        i = InStrRev(mSymbolsOpen.Value, "\", -1, CompareMethod.Text) + 1
        Open = Mid(mSymbolsOpen.Value, i)

        i = InStrRev(mSymbolsClosed.Value, "\", -1, CompareMethod.Text) + 1
        Closed = Mid(mSymbolsClosed.Value, i)

        i = InStrRev(mSymbolsPage.Value, "\", -1, CompareMethod.Text) + 1
        Page = Mid(mSymbolsPage.Value, i)

    End Sub

    ''' <summary>
    ''' Works out a node's display font and colour from the node's own bold and italic flags plus
    ''' the style flags, then sets its fore colour from the exclusion flag, the node colour and its
    ''' URL.
    ''' </summary>
    Public Sub SetFont(ByVal Node As MenuNode)
        '=======================================================
        'Given the node sets the font based on the font styles
        '=======================================================
        Dim Bold As Boolean
        Dim Italic As Boolean

        'Set according to nodes - these may require them as Bold/Italic and overiding then speed up the 'create menu by none reading teh label
        Bold = Node.Bold
        Italic = Node.Italic

        ' Folder flags apply only to folder nodes; the all-node flags below apply to every node
        ' type, folders included.
        If Node.NodeType = MenuNode.MenuNodeType.Folder Then
            If mFontsFoldersBold.Value = True Then Bold = True
            If mFontsFoldersItalic.Value = True Then Italic = True
        End If

        If mFontsAllBold.Value = True Then Bold = True
        If mFontsAllItalic.Value = True Then Italic = True

        ' Four shared fonts cover every bold and italic mix. For example, a folder with Folders
        ' Bold on and All Italic on gets FontBoldItalic, and a page with neither flag and no own
        ' style gets FontNormal.
        If Bold = True Then
            If Italic = True Then
                Node.NodeFont = FontBoldItalic
            Else
                Node.NodeFont = FontBold
            End If
        Else
            If Italic = True Then
                Node.NodeFont = FontItalic
            Else
                Node.NodeFont = FontNormal
            End If
        End If

        ' Exclusion overrides everything above: the struck-out font and grey replace whatever font
        ' and colour were chosen.
        If Node.ExcludedFromMenu = True Then
            Node.NodeFont = FontExcluded
            Node.ForeColor = Color.Gray
        Else
            ' A node colour equal to Color.Black is treated as "no own colour": such a node gets
            ' the link colour if it has a URL and stays black if it has none. Any other node
            ' colour is shown as it is. Color.Equals also compares how a colour was made, so a
            ' black built from ARGB values does not match the named Black here.
            If Color.Black.Equals(Node.Colour) = True Then
                If Node.Url <> "" Then
                    Node.ForeColor = mColoursLink.Value
                Else
                    Node.ForeColor = Color.Black
                End If
            Else
                Node.ForeColor = Node.Colour
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the combined legacy tag field by field in its fixed order. Every Get call consumes one
    ''' field, so values no longer kept must still be read to keep later fields in step.
    ''' </summary>
    Public Sub ReadOldTag(ByVal CSV As CSV)
        '=======================================================================================
        'This is used to translate the Old Style WebStyle Tag to individual tags for this class
        '=======================================================================================

        'Menu Page Style tag 1 =================================================================
        mFontsAllBold.Value = CSV.GetBoolean
        mFontsAllItalic.Value = CSV.GetBoolean
        mSymbolsOpen.Value = CSV.GetHTML
        mSymbolsClosed.Value = CSV.GetHTML
        mSymbolsPage.Value = CSV.GetHTML

        'This is only called when reading pre version 2.0 projects so alles the folders are from the default images!
        If InStr(mSymbolsOpen.Value, "\", CompareMethod.Text) = 0 Then mSymbolsOpen.Value = quadaRa.Functions.File.AppPath() & "\images\" & mSymbolsOpen.Value
        If InStr(mSymbolsClosed.Value, "\", CompareMethod.Text) = 0 Then mSymbolsClosed.Value = quadaRa.Functions.File.AppPath() & "\images\" & mSymbolsClosed.Value
        If InStr(mSymbolsPage.Value, "\", CompareMethod.Text) = 0 Then mSymbolsPage.Value = quadaRa.Functions.File.AppPath() & "\images\" & mSymbolsPage.Value

        'Menu Page Style tag 2 =================================================================
        Dim DelStyle As String

        ' These seven values, and the two further on, go into DelStyle only to move past them;
        ' none is kept.
        DelStyle = CSV.GetHTML      'Theme Name
        DelStyle = CSV.GetHTML      'Style
        DelStyle = CSV.GetHTML      'Additional size for nodes
        DelStyle = CSV.GetHTML      'Title Class
        DelStyle = CSV.GetHTML      'Normal section class
        DelStyle = CSV.GetHTML      'Normal link class
        DelStyle = CSV.GetHTML      ' Additional notes class
        ' Set through the property so the tree shows the image at once. Because the background
        ' colour is also set through its property two lines on, SetBackGround runs again, and with
        ' an image set it loads the image a second time.
        BackGroundImage = CSV.GetHTML   'Background Image link

        DelStyle = CSV.GetHTML  'Javascript or Client Server project
        BackgroundColour = CSV.GetColour        'Background Colour 
        mColoursText.Value = CSV.GetColour      'Text
        mColoursLink.Value = CSV.GetColour      'Link
        mColoursActiveLink.Value = CSV.GetColour    'Active Link
        mColoursVisitedLink.Value = CSV.GetColour   'Pressed Link
        mDarkBack.Value = CSV.GetBoolean        'Is dark colour scheme

        'Menu Page Frameset Code ==============================================================================
        mBannerFrameSize.Value = CSV.GetInteger             'Banner Size
        mBannerFramePercent.Value = CSV.GetBoolean          'Banner Size units
        ' Scrolling text is lower-cased and then checked: "Yes" becomes "yes" and is kept, while
        ' an unknown word such as "maybe" becomes "auto" (ScrollValues(0)). The menu frame value
        ' below gets the same treatment.
        mBannerFrameScrolling.Value = LCase(CSV.GetHTML)    'Banner Scrolling?
        Select Case mBannerFrameScrolling.Value
            Case "no", "yes", "auto" 'are ok
            Case Else : mBannerFrameScrolling.Value = ScrollValues(0)
        End Select

        mMenuPageFrameSize.Value = CSV.GetInteger
        mMenuPageFramePercent.Value = CSV.GetBoolean
        mMenuPageFrameScrolling.Value = LCase(CSV.GetHTML)
        Select Case mMenuPageFrameScrolling.Value
            Case "no", "yes", "auto" 'are ok
            Case Else : mMenuPageFrameScrolling.Value = ScrollValues(0)
        End Select

        mFrameSetSpacing.Value = CSV.GetInteger             'Frame space
        mFrameSetBorder.Value = CSV.GetBoolean              'Frame Border
        mBannerResize.Value = CSV.GetBoolean                'Banner Frame resize
        mBannerFullWidth.Value = CSV.GetBoolean             'Banner full width
        mMenuPageDateStamp.Value = CSV.GetBoolean           'Menu datestamp
        mFrameSetForceWholeWindow.Value = CSV.GetBoolean    'Force to Whole Window

        ' Goes through MenuStyleNo, so a number outside 1 to 5 falls back to the first style.
        MenuStyleNo = CSV.GetInteger     'Menu StYle
        mFontsFoldersBold.Value = CSV.GetBoolean  'Font Bold Folders
        mFontsFoldersItalic.Value = CSV.GetBoolean    'Font italic folders

        DelStyle = CSV.GetHTML         'Fonbt text Size
        DelStyle = CSV.GetHTML  'Font style classes

        ' A stored fixed size of 0 is treated as unset and replaced with 10. The relative size is
        ' not in this tag, so it is set to 2.
        mMenuPageFixedTextSize.Value = CSV.GetInteger
        If mMenuPageFixedTextSize.Value = 0 Then mMenuPageFixedTextSize.Value = 10
        mMenuPageFixedTextSizeOn.Value = CSV.GetBoolean
        mMenuPageRelTextSize.Value = 2

    End Sub


#Region " IO Code Generation "

    ''' <summary>
    ''' Emits five tag lines, each made of a tag name, a comma and the coded fields. The field order
    ''' on each line must match its ReadWebStyle reader, or values land in the wrong settings when
    ''' the project is reloaded.
    ''' </summary>
    Public Sub Write(ByVal FileNo As Integer)
        '===========================================================================
        'Write out the menu style info to the file.
        '===========================================================================
        Dim Code As String
        Dim SymPage, SymOpen, SymClosed As String

        SymPage = mSymbolsPage.Value
        SymOpen = mSymbolsOpen.Value
        SymClosed = mSymbolsClosed.Value
        ' Symbols in the application images folder are saved as bare names, which the readers
        ' expand again with the images path of the install that opens the file. With a path equal
        ' to that folder plus "page-default.gif", InStr returns 1 and Mid from the prefix length
        ' plus one leaves "page-default.gif". InStr here is a binary compare, so the prefix must
        ' match in case as well.
        If InStr(SymPage, quadaRa.Functions.File.AppPath & "\images\") = 1 Then SymPage = Mid(SymPage, Len(quadaRa.Functions.File.AppPath & "\images\") + 1)
        If InStr(SymOpen, quadaRa.Functions.File.AppPath & "\images\") = 1 Then SymOpen = Mid(SymOpen, Len(quadaRa.Functions.File.AppPath & "\images\") + 1)
        If InStr(SymClosed, quadaRa.Functions.File.AppPath & "\images\") = 1 Then SymClosed = Mid(SymClosed, Len(quadaRa.Functions.File.AppPath & "\images\") + 1)
        PrintLine(FileNo, "#WebStyleSym," & CSV.CodeHTML(SymPage) & CSV.CodeHTML(SymOpen) & CSV.CodeHTML(SymClosed))

        ' Base is set through the type, so it is shared by every dtImageFile. It is pointed at
        ' this project's web directory before the background image path is coded.
        dtImageFile.Base = mMenuTree.MenuProperties.WebDirectory 'Define the image as beiing relatiove to the HTML File
        ' Field order is background, text, link, active and visited colours, then the dark flag
        ' and the image path, which is the order ReadWebStyleColour reads them.
        Code = CSV.CodeColour(BackgroundColour) & CSV.CodeColour(mColoursText.Value) & CSV.CodeColour(mColoursLink.Value) & CSV.CodeColour(mColoursActiveLink.Value) & CSV.CodeColour(mColoursVisitedLink.Value) & CSV.CodeBoolean(mDarkBack.Value) & CSV.CodeHTML(mBackgroundImage.Value)
        PrintLine(FileNo, "#WebStyleColour," & Code)

        ' The banner line also carries the menu date-stamp flag, which ReadWebStyleBanner reads
        ' back as its last field.
        Code = CSV.CodeInteger(mBannerFrameSize.Value) & CSV.CodeBoolean(mBannerFramePercent.Value) & CSV.CodeHTML(mBannerFrameScrolling.Value) & CSV.CodeBoolean(mBannerResize.Value) & CSV.CodeBoolean(mBannerFullWidth.Value) & CSV.CodeBoolean(mMenuPageDateStamp.Value)
        PrintLine(FileNo, "#WebStyleBanner," & Code)

        ' The style is saved as its number, and reading rebuilds the text from StyleValues through
        ' MenuStyleNo.
        Code = CSV.CodeInteger(MenuStyleNo) & CSV.CodeInteger(mMenuPageFrameSize.Value) & _
                                CSV.CodeBoolean(mMenuPageFramePercent.Value) & CSV.CodeHTML(mMenuPageFrameScrolling.Value)
        PrintLine(FileNo, "#WebStyleMenu," & Code)

        ' Keywords and no-frames text use CodeString, paired with GetString in ReadWebStyleFrame;
        ' the other fields use the integer, boolean and HTML coders.
        Code = CSV.CodeInteger(mFrameSetSpacing.Value) & CSV.CodeBoolean(mFrameSetBorder.Value) & CSV.CodeBoolean(mFrameSetForceWholeWindow.Value) & CSV.CodeString(mFrameKeyWords.Value) & _
                        CSV.CodeString(mFrameNoFrameText.Value)
        PrintLine(FileNo, "#WebStyleFrame," & Code)

        ' Both the fixed and relative text sizes are saved, whichever of them is switched on.
        Code = CSV.CodeBoolean(mFontsAllBold.Value) & CSV.CodeBoolean(mFontsAllItalic.Value) & CSV.CodeBoolean(mFontsFoldersBold.Value) & _
                CSV.CodeBoolean(mFontsFoldersItalic.Value) & CSV.CodeBoolean(mMenuPageFixedTextSizeOn.Value) & _
                CSV.CodeInteger(mMenuPageFixedTextSize.Value) & CSV.CodeInteger(mMenuPageRelTextSize.Value)
        PrintLine(FileNo, "#WebStyleFont," & Code)

    End Sub

#End Region

#Region " Menu Style Property Stuff "

    ''' <summary>
    ''' Editor controls for the property panel. Those declared WithEvents route their Validated
    ''' events to the handlers at the end of this class, and each one is recreated by
    ''' CreatePropertiesMenu.
    ''' </summary>
    Private WithEvents epAllBold As epBoolean
    Private WithEvents epAllItalic As epBoolean
    Private WithEvents epFolderBold As epBoolean
    Private WithEvents epFolderItalic As epBoolean

    Private epTitleFonts As epHeading
    Private epTitleColours As epHeading
    Private epTitleSymbols As epHeading

    Private WithEvents epSymbolsPage As epSymbolFile
    Private WithEvents epSymbolsClosed As epSymbolFile
    Private WithEvents epSymbolsOpen As epSymbolFile

    Private WithEvents epColourBackground As epColour
    Private WithEvents epColourText As epColour
    Private WithEvents epColourLink As epColour
    Private WithEvents epColourActiveLink As epColour
    Private WithEvents epColourVisitedLink As epColour
    Private WithEvents epBackImage As epImageFile
    Private WithEvents epDarkBack As epBoolean

    Private epTitleBanner As epHeading
    Private WithEvents epBannerFrameSize As epNumeric
    Private WithEvents epBannerFramePercent As epBoolean
    Private WithEvents epBannerResize As epBoolean
    Private WithEvents epBannerFrameScrolling As epStringList
    Private WithEvents epBannerFullWidth As epBoolean

    Private epTitleMenuPage As epHeading
    Private WithEvents epMenuStyle As epStringList
    Private WithEvents epMenuPageDateStamp As epBoolean
    Private WithEvents epMenuPageFixedTextSizeOn As epBoolean
    Private WithEvents epMenuPageFixedTextSize As epNumeric
    Private WithEvents epMenuPageRelTextSize As epNumeric

    Private WithEvents epTitleMenuFrame As epHeading
    Private WithEvents epMenuPageFrameSize As epNumeric
    Private WithEvents epMenuPageFramePercent As epBoolean
    Private WithEvents epMenuPageFrameScrolling As epStringList

    Private WithEvents epFrameKeyWords As epString
    Private WithEvents epFrameDescription As epString

    Private epTitleFrameSet As epHeading
    Private WithEvents epFrameSetForceWholeWindow As epBoolean
    Private WithEvents epFrameSetBorder As epBoolean
    Private WithEvents epFrameSetSpacing As epNumeric

    'Redraw edit panel with the menu style data
    Public Sub CreatePropertiesMenu(ByVal Panel As Panel)

        ' Builds a fresh set of editor controls on every call, each bound to the wrapper field it
        ' edits. ClearPropertiesMenu should run first so the previous set is disposed.
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

        epTitle = New epHeading("Menu Style", 1)

        ' Each editor takes a label, the wrapper it edits and a help text. Headings take a level,
        ' and numeric editors also take a lower and an upper limit.
        epTitleSymbols = New epHeading("Default Symbols", 2, "The default symbols to be used within the menu")
        epSymbolsPage = New epSymbolFile("Page", mSymbolsPage, mImgList, "The default symbol to be used for Page nodes")
        epSymbolsClosed = New epSymbolFile("Closed Folder", mSymbolsClosed, mImgList, "The default symbol to be used for closed folder nodes")
        epSymbolsOpen = New epSymbolFile("Open Folder", mSymbolsOpen, mImgList, "The default symbol to be used for open folder nodes")

        epTitleFonts = New epHeading("Default Fonts", 2)
        epAllBold = New epBoolean("All Bold", mFontsAllBold, "Should all menu nodes be displayed using Bold text?")
        epAllItalic = New epBoolean("All Italic", mFontsAllItalic, "Should all menu nodes be displayed using Italic text?")
        epFolderBold = New epBoolean("Folders Bold", mFontsFoldersBold, "Should all menu folders be displayed using Bold text?")
        epFolderItalic = New epBoolean("Folders Italic", mFontsFoldersItalic, "Should all menu folders be displayed using Italic text?")

        epTitleColours = New epHeading("Default Colours", 2)
        epColourBackground = New epColour("Background", mColoursBackground, "The background colour of the menu page, this is used if the Background image is not set")

        ' Set before epBackImage is created, the first control here bound to a dtImageFile.
        dtImageFile.Base = mMenuTree.MenuProperties.WebDirectory 'Define the image as beiing relatiove to the HTML File

        epBackImage = New epImageFile("Background Image", mBackgroundImage, "The image to be displayed behind the menu")
        epDarkBack = New epBoolean("Dark Background", mDarkBack, "Specifies if the menu has a dark background or not. This affects the symbols used to show the menu structure")
        epColourText = New epColour("Text", mColoursText, "The default colour of menu nodes that have no URL set")
        epColourLink = New epColour("Links", mColoursLink, "The default colour for menu nodes that have a URL set")
        epColourActiveLink = New epColour("Active Links", mColoursActiveLink, "The colour for URL nodes that are active, have just been pressed")
        epColourVisitedLink = New epColour("Visited Links", mColoursVisitedLink, "The colour for URL nodes that have been visited")

        epTitleMenuPage = New epHeading("Menu Page", 2)
        epMenuStyle = New epStringList("Style", mMenuStyle, StyleValues, "The overall style of the menu - see Program Help for more information")
        epMenuPageDateStamp = New epBoolean("Date Stamp Footer", mMenuPageDateStamp, "Should a footer be added to the menu containing a date stamp (when menu was generated)")
        epMenuPageFixedTextSizeOn = New epBoolean("Fixed Text Size", mMenuPageFixedTextSizeOn, "Should the menu use a fixed text size or a relative size?")
        epMenuPageFixedTextSize = New epNumeric("Fixed Size", mMenuPageFixedTextSize, "The fixed text size for the menu nodes", 8, 14)
        epMenuPageRelTextSize = New epNumeric("Rel Size", mMenuPageRelTextSize, "The relative text size for the menu nodes", 1, 4)
        ' Only the text size that applies can be edited; the Fixed Text Size handler repeats this
        ' switch whenever the flag changes.
        If mMenuPageFixedTextSizeOn.Value Then
            epMenuPageRelTextSize.Enabled = False
            epMenuPageFixedTextSize.Enabled = True
        Else
            epMenuPageRelTextSize.Enabled = True
            epMenuPageFixedTextSize.Enabled = False
        End If

        epTitleMenuFrame = New epHeading("Menu Frame", 2)
        epMenuPageFrameSize = New epNumeric("Width", mMenuPageFrameSize, "The size of the menu frame", 5, 400)
        epMenuPageFramePercent = New epBoolean("Width Units", mMenuPageFramePercent, "The units for the menu frame size")
        epMenuPageFrameScrolling = New epStringList("Scrolling", mMenuPageFrameScrolling, ScrollValues, "Allow the user can scroll the menu frame?")

        epFrameKeyWords = New epString("Meta Keywords", mFrameKeyWords, "Key words to be added to generated page to help Web Search engines")
        epFrameDescription = New epString("Meta Description", mFrameNoFrameText, "Text that is seen if the user's browser does not support frames and is added to the Meta Description tag, this is also read by search engines")

        epTitleBanner = New epHeading("Banner Frame", 2)
        epBannerFrameSize = New epNumeric("Height", mBannerFrameSize, "The size of the banner frame", 1, 400)
        epBannerFramePercent = New epBoolean("Height Units", mBannerFramePercent, "The units for the size of the banner frame")
        epBannerResize = New epBoolean("User Resize", mBannerResize, "Allow the user to resize the banner frame?")
        epBannerFrameScrolling = New epStringList("Scrolling", mBannerFrameScrolling, ScrollValues, "Allow the user can scroll the banner frame?")
        epBannerFullWidth = New epBoolean("Full Width", mBannerFullWidth, "Does the banner frame extend across the whole window or just across the main page?")

        epTitleFrameSet = New epHeading("Complete Frame", 2)
        epFrameSetForceWholeWindow = New epBoolean("Force into Whole Window", mFrameSetForceWholeWindow, "Whether the complete frame can be loaded within another frameset or if it is forced into the whole browser window")
        epFrameSetBorder = New epBoolean("Border", mFrameSetBorder, "Give the frameset borders or not")
        epFrameSetSpacing = New epNumeric("Spacing", mFrameSetSpacing, "The spacing between the frames", 0, 20)

        ' The panel stays disabled while the groups are added and is enabled again once the banner
        ' editors have their state.
        Panel.Enabled = False

        ' Controls are added from the end marker backwards to the main title: each group lists its
        ' last control first and its heading last. A new control should follow the same pattern to
        ' appear in its group.
        Panel.Controls.AddRange(New Control() {New epEnd, _
                epBannerFullWidth, _
                epBannerFrameScrolling, _
                epBannerResize, _
                epBannerFramePercent, _
                epBannerFrameSize, _
                epTitleBanner})

        Panel.Controls.AddRange(New Control() {epMenuPageFrameScrolling, _
                epMenuPageFramePercent, _
                epMenuPageFrameSize, _
                epTitleMenuFrame})

        Panel.Controls.AddRange(New Control() {epFrameDescription, _
                epFrameKeyWords, _
                epFrameSetSpacing, _
                epFrameSetBorder, _
                epFrameSetForceWholeWindow, _
                epTitleFrameSet})

        Panel.Controls.AddRange(New Control() {epMenuPageRelTextSize, _
                epMenuPageFixedTextSize, _
                epMenuPageFixedTextSizeOn, _
                epMenuPageDateStamp, _
                epMenuStyle, _
                epTitleMenuPage})

        Panel.Controls.AddRange(New Control() {epColourVisitedLink, _
                epColourActiveLink, _
                epColourLink, _
                epColourText, _
                epDarkBack, _
                epBackImage, _
                epColourBackground, _
                epTitleColours})

        Panel.Controls.AddRange(New Control() {epFolderItalic, _
                epFolderBold, _
                epAllItalic, _
                epAllBold, _
                epTitleFonts})

        Panel.Controls.AddRange(New Control() {epSymbolsOpen, _
                epSymbolsClosed, _
                epSymbolsPage, _
                epTitleSymbols})

        Panel.Controls.AddRange(New Control() {epFolderItalic, _
                epFolderBold, _
                epAllItalic, _
                epAllBold, _
                epTitleFonts})

        Panel.Controls.Add(epTitle)

        ' Banner editors stay on the panel but are disabled when the tree wants no banner page.
        ' This is read only when the panel is built.
        epBannerFrameSize.Enabled = mMenuTree.WantBannerPage
        epBannerFullWidth.Enabled = mMenuTree.WantBannerPage
        epBannerFrameScrolling.Enabled = mMenuTree.WantBannerPage
        epBannerResize.Enabled = mMenuTree.WantBannerPage
        epBannerFramePercent.Enabled = mMenuTree.WantBannerPage

        Panel.Enabled = True


    End Sub

    Public Sub ClearPropertiesMenu(ByVal panel As Panel)
        '=================================================================================
        'Clears all the property controls prior to showing new ones or closing the project

        If Not epTitle Is Nothing Then epTitle.Dispose()

        ' Every control field is checked for Nothing, so this also works before the panel has ever
        ' been built. The fields still refer to the disposed controls afterwards until the next
        ' CreatePropertiesMenu replaces them.
        If Not epTitleSymbols Is Nothing Then epTitleSymbols.Dispose()
        If Not epSymbolsPage Is Nothing Then epSymbolsPage.Dispose()
        If Not epSymbolsClosed Is Nothing Then epSymbolsClosed.Dispose()
        If Not epSymbolsOpen Is Nothing Then epSymbolsOpen.Dispose()

        If Not epTitleFonts Is Nothing Then epTitleFonts.Dispose()
        If Not epAllBold Is Nothing Then epAllBold.Dispose()
        If Not epAllItalic Is Nothing Then epAllItalic.Dispose()
        If Not epFolderBold Is Nothing Then epFolderBold.Dispose()
        If Not epFolderItalic Is Nothing Then epFolderItalic.Dispose()

        If Not epTitleColours Is Nothing Then epTitleColours.Dispose()
        If Not epColourBackground Is Nothing Then epColourBackground.Dispose()
        If Not epBackImage Is Nothing Then epBackImage.Dispose()
        If Not epDarkBack Is Nothing Then epDarkBack.Dispose()
        If Not epColourText Is Nothing Then epColourText.Dispose()
        If Not epColourLink Is Nothing Then epColourLink.Dispose()
        If Not epColourActiveLink Is Nothing Then epColourActiveLink.Dispose()
        If Not epColourVisitedLink Is Nothing Then epColourVisitedLink.Dispose()

        If Not epTitleMenuPage Is Nothing Then epTitleMenuPage.Dispose()
        If Not epMenuStyle Is Nothing Then epMenuStyle.Dispose()
        If Not epMenuPageDateStamp Is Nothing Then epMenuPageDateStamp.Dispose()
        If Not epMenuPageFixedTextSizeOn Is Nothing Then epMenuPageFixedTextSizeOn.Dispose()
        If Not epMenuPageFixedTextSize Is Nothing Then epMenuPageFixedTextSize.Dispose()
        If Not epMenuPageRelTextSize Is Nothing Then epMenuPageRelTextSize.Dispose()

        If Not epTitleMenuFrame Is Nothing Then epTitleMenuFrame.Dispose()
        If Not epMenuPageFrameSize Is Nothing Then epMenuPageFrameSize.Dispose()
        If Not epMenuPageFramePercent Is Nothing Then epMenuPageFramePercent.Dispose()
        If Not epMenuPageFrameScrolling Is Nothing Then epMenuPageFrameScrolling.Dispose()

        If Not epFrameKeyWords Is Nothing Then epFrameKeyWords.Dispose()
        If Not epFrameDescription Is Nothing Then epFrameDescription.Dispose()

        If Not epTitleBanner Is Nothing Then epTitleBanner.Dispose()
        If Not epBannerFrameSize Is Nothing Then epBannerFrameSize.Dispose()
        If Not epBannerFramePercent Is Nothing Then epBannerFramePercent.Dispose()
        If Not epBannerResize Is Nothing Then epBannerResize.Dispose()
        If Not epBannerFrameScrolling Is Nothing Then epBannerFrameScrolling.Dispose()
        If Not epBannerFullWidth Is Nothing Then epBannerFullWidth.Dispose()

        If Not epTitleFrameSet Is Nothing Then epTitleFrameSet.Dispose()
        If Not epFrameSetForceWholeWindow Is Nothing Then epFrameSetForceWholeWindow.Dispose()
        If Not epFrameSetBorder Is Nothing Then epFrameSetBorder.Dispose()
        If Not epFrameSetSpacing Is Nothing Then epFrameSetSpacing.Dispose()

        ' Clearing the collection afterwards also removes controls that no field holds, such as
        ' the epEnd marker created inline.
        If Not panel Is Nothing Then
            panel.Controls.Clear()
        End If

    End Sub

    ''' <summary>
    ''' Writes four img tags: a fixed "z_new.gif" followed by the closed, open and page symbol file
    ''' names, each appended directly to ImageDirectory. Only bare names are used, so ImageDirectory
    ''' needs a trailing separator and copies of those files; for example, "images/" gives
    ''' "images/z_new.gif".
    ''' </summary>
    Public Sub SymbolImgLink(ByVal Fileno As Integer, ByVal ImageDirectory As String)
        '=============================================================================================
        'This is used by the builder to include a image in a document which can be clicked to show the
        'Quick Start Help to the user

        Dim Page As String
        Dim Open As String
        Dim Closed As String

        SymbolNames(Page, Open, Closed)
        PrintLine(Fileno, "<img border=""0"" src=""" & ImageDirectory & "z_new.gif" & """>")
        PrintLine(Fileno, "<img border=""0"" src=""" & ImageDirectory & Closed & """>")
        PrintLine(Fileno, "<img border=""0"" src=""" & ImageDirectory & Open & """>")
        PrintLine(Fileno, "<img border=""0"" src=""" & ImageDirectory & Page & """>")

    End Sub

#End Region

#Region " Read New Tags "

    '=================================================================================
    'Read New Tags
    '=================================================================================

    Public Sub ReadWebStyleSym(ByVal CSV As CSV)
        ' Reads the #WebStyleSym fields in Write's order (page, open, closed), then restores the
        ' images folder on any bare name, undoing the stripping that Write does.
        mSymbolsPage.Value = CSV.GetHTML
        mSymbolsOpen.Value = CSV.GetHTML
        mSymbolsClosed.Value = CSV.GetHTML

        If InStr(mSymbolsOpen.Value, "\", CompareMethod.Text) = 0 Then mSymbolsOpen.Value = quadaRa.Functions.File.AppPath() & "\images\" & mSymbolsOpen.Value
        If InStr(mSymbolsClosed.Value, "\", CompareMethod.Text) = 0 Then mSymbolsClosed.Value = quadaRa.Functions.File.AppPath() & "\images\" & mSymbolsClosed.Value
        If InStr(mSymbolsPage.Value, "\", CompareMethod.Text) = 0 Then mSymbolsPage.Value = quadaRa.Functions.File.AppPath() & "\images\" & mSymbolsPage.Value
    End Sub

    ''' <summary>
    ''' Colour and image are set through their properties so the tree repaints. The colour comes
    ''' first, so until the image field is read, SetBackGround still sees the previous image path.
    ''' </summary>
    Public Sub ReadWebStyleColour(ByVal CSV As CSV)
        'Menu Page Style tag 2 =================================================================
        BackgroundColour = CSV.GetColour        'Background Colour 
        mColoursText.Value = CSV.GetColour      'Text
        mColoursLink.Value = CSV.GetColour      'Link
        mColoursActiveLink.Value = CSV.GetColour    'Active Link
        mColoursVisitedLink.Value = CSV.GetColour   'Pressed Link
        mDarkBack.Value = CSV.GetBoolean        'Is dark colour scheme

        BackGroundImage = CSV.GetHTML   'Background Image link
    End Sub

    ''' <summary>
    ''' Fields arrive in #WebStyleBanner order. The scrolling text is stored exactly as read,
    ''' without the lower-casing and check that ReadOldTag applies.
    ''' </summary>
    Public Sub ReadWebStyleBanner(ByVal CSV As CSV)
        'Menu Page Frameset Banner ==============================================================================
        mBannerFrameSize.Value = CSV.GetInteger             'Banner Size
        mBannerFramePercent.Value = CSV.GetBoolean          'Banner Size units
        mBannerFrameScrolling.Value = CSV.GetHTML    'Banner Scrolling?
        mBannerResize.Value = CSV.GetBoolean                'Banner Frame resize
        mBannerFullWidth.Value = CSV.GetBoolean             'Banner full width
        mMenuPageDateStamp.Value = CSV.GetBoolean           'Menu datestamp
    End Sub


    ''' <summary>
    ''' The style number goes through MenuStyleNo, so an out-of-range value becomes the first style;
    ''' the remaining fields follow the #WebStyleMenu order.
    ''' </summary>
    Public Sub ReadWebStyleMenu(ByVal CSV As CSV)
        'Menu Page Frameset menu ==============================================================================
        MenuStyleNo = CSV.GetInteger     'Menu StYle
        mMenuPageFrameSize.Value = CSV.GetInteger
        mMenuPageFramePercent.Value = CSV.GetBoolean
        mMenuPageFrameScrolling.Value = CSV.GetHTML
    End Sub

    ''' <summary>
    ''' Spacing, border and whole-window flag come first, then the two texts read with GetString to
    ''' pair with CodeString in Write.
    ''' </summary>
    Public Sub ReadWebStyleFrame(ByVal CSV As CSV)
        'Menu Page Frameset ==============================================================================
        mFrameSetSpacing.Value = CSV.GetInteger             'Frame space
        mFrameSetBorder.Value = CSV.GetBoolean              'Frame Border
        mFrameSetForceWholeWindow.Value = CSV.GetBoolean    'Force to Whole Window

        mFrameKeyWords.Value = CSV.GetString
        'GetString replaces Chr 10 with Chr 10 & Chr 13 (but we set & back to chr 10)
        mFrameNoFrameText.Value = CSV.GetString
    End Sub

    ''' <summary>
    ''' Seven fields in #WebStyleFont order. The fixed size is taken as stored, without the 0-to-10
    ''' substitution that ReadOldTag makes.
    ''' </summary>
    Public Sub ReadWebStyleFont(ByVal CSV As CSV)
        'Menu Page Style tag 3 ==========================================================================
        mFontsAllBold.Value = CSV.GetBoolean
        mFontsAllItalic.Value = CSV.GetBoolean
        mFontsFoldersBold.Value = CSV.GetBoolean  'Font Bold Folders
        mFontsFoldersItalic.Value = CSV.GetBoolean    'Font italic folders
        mMenuPageFixedTextSizeOn.Value = CSV.GetBoolean
        mMenuPageFixedTextSize.Value = CSV.GetInteger
        mMenuPageRelTextSize.Value = CSV.GetInteger
    End Sub
#End Region

#Region " Validate for properties (Redraw property change) Code "
    'Updates the menu when the user has changed the property

    Private Sub epAllBold_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epAllBold.Validated
        'Changes the font to bold all

        If epAllBold.HasChanged Then
            ' Every handler follows one pattern: only when the control reports a change is its
            ' value, fetched by passing the bound wrapper, copied into the field.
            ' EndTransaction(False) then runs in every case to close the edit.
            mFontsAllBold.Value = epAllBold.Value(mFontsAllBold)
            ' Node fonts depend on this flag, so the tree is told to reapply fonts starting at its
            ' root node.
            mMenuTree.RootNode.SetFonts(True)
        End If
        epAllBold.EndTransaction(False)
    End Sub

    Private Sub epAllItalic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epAllItalic.Validated
        'Changes the font to all italic

        If epAllItalic.HasChanged Then
            mFontsAllItalic.Value = epAllItalic.Value(mFontsAllItalic)
            mMenuTree.RootNode.SetFonts(True)
        End If
        epAllItalic.EndTransaction(False)
    End Sub

    Private Sub epFolderBold_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFolderBold.Validated
        'Changes the font Folders to bold

        If epFolderBold.HasChanged Then
            mFontsFoldersBold.Value = epFolderBold.Value(mFontsFoldersBold)
            mMenuTree.RootNode.SetFonts(True)
        End If
        epFolderBold.EndTransaction(False)
    End Sub

    Private Sub epFolderItalic_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFolderItalic.Validated
        'Changes the font folder to muto italic
        If epFolderItalic.HasChanged Then
            mFontsFoldersItalic.Value = epFolderItalic.Value(mFontsFoldersItalic)
            mMenuTree.RootNode.SetFonts(True)
        End If
        epFolderItalic.EndTransaction(False)
    End Sub

    Private Sub epMenuStyle_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuStyle.Validated
        'Changes the menu style
        If epMenuStyle.HasChanged Then
            ' The style text goes through MenuStyleText, which stores it as given; nothing in the
            ' tree is redrawn for a style change.
            MenuStyleText = epMenuStyle.Value(mMenuStyle)
        End If
        epMenuStyle.EndTransaction(False)
    End Sub

    Private Sub epColourBackground_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epColourBackground.Validated
        'Changes the Back colour in the trewe disp[lay
        If epColourBackground.HasChanged Then
            ' Assigned through BackgroundColour so SetBackGround repaints the tree, unless a
            ' background image is set.
            BackgroundColour = epColourBackground.Value(mColoursBackground)
        End If
        epColourBackground.EndTransaction(False)
    End Sub

    Private Sub epColourText_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epColourText.Validated
        If epColourText.HasChanged Then
            mColoursText.Value = epColourText.Value(mColoursText)
            ' Fonts are reapplied from the root so nodes pick up the change; SetFont reads the
            ' link colour for black nodes that have a URL.
            mMenuTree.RootNode.SetFonts(True)
        End If
        epColourText.EndTransaction(False)
    End Sub

    Private Sub epColourLink_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epColourLink.Validated
        If epColourLink.HasChanged Then
            mColoursLink.Value = epColourLink.Value(mColoursLink)
            mMenuTree.RootNode.SetFonts(True)
        End If
        epColourLink.EndTransaction(False)
    End Sub

    Private Sub epColourActiveLink_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epColourActiveLink.Validated
        If epColourActiveLink.HasChanged Then
            ' No redraw follows here: SetFont does not read the active or visited link colours.
            mColoursActiveLink.Value = epColourActiveLink.Value(mColoursActiveLink)
        End If
        epColourActiveLink.EndTransaction(False)
    End Sub

    Private Sub epColourVisitedLink_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epColourVisitedLink.Validated
        If epColourVisitedLink.HasChanged Then
            mColoursVisitedLink.Value = epColourVisitedLink.Value(mColoursVisitedLink)
        End If
        epColourVisitedLink.EndTransaction(False)
    End Sub

    Private Sub epSymbolsClosed_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epSymbolsClosed.Validated
        If epSymbolsClosed.HasChanged Then
            ' After any symbol change, the tree is told to reapply symbols starting at its root
            ' node; the open and page handlers below do the same.
            mSymbolsClosed.Value = epSymbolsClosed.Value(mSymbolsClosed)
            'Update if TerS selected in display properties
            mMenuTree.RootNode.SetSymbols(True)
        End If
        epSymbolsClosed.EndTransaction(False)
    End Sub

    Private Sub epSymbolsOpen_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epSymbolsOpen.Validated
        If epSymbolsOpen.HasChanged Then
            mSymbolsOpen.Value = epSymbolsOpen.Value(mSymbolsOpen)
            'Update if TerS selected in display properties
            mMenuTree.RootNode.SetSymbols(True)
        End If
        epSymbolsOpen.EndTransaction(False)
    End Sub

    Private Sub epSymbolsPage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epSymbolsPage.Validated
        If epSymbolsPage.HasChanged Then
            mSymbolsPage.Value = epSymbolsPage.Value(mSymbolsPage)
            'Update if TerS selected in display properties
            mMenuTree.RootNode.SetSymbols(True)
        End If
        epSymbolsPage.EndTransaction(False)
    End Sub

    Private Sub epBackImage_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBackImage.Validated
        ' The value goes through BackGroundImage, so it is trimmed and the tree background is
        ' redrawn, or an error is shown if the image cannot be loaded.
        If epBackImage.HasChanged Then
            'Backgroundimage resets the mBackgroundImage Property TOOO
            BackGroundImage = epBackImage.Value(mBackgroundImage)
        End If
        epBackImage.EndTransaction(False)
    End Sub

    Private Sub epDarkBack_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epDarkBack.Validated
        If epDarkBack.HasChanged Then
            ' The dark flag is only stored; no tree refresh is triggered.
            mDarkBack.Value = epDarkBack.Value(mDarkBack)
        End If
        epDarkBack.EndTransaction(False)
    End Sub

    Private Sub epBannerFramePercent_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBannerFramePercent.Validated
        If epBannerFramePercent.HasChanged Then
            ' From here down, the layout handlers only store the new value and trigger no tree
            ' refresh.
            mBannerFramePercent.Value = epBannerFramePercent.Value(mBannerFramePercent)
        End If
        epBannerFramePercent.EndTransaction(False)
    End Sub

    Private Sub epBannerFrameScrolling_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBannerFrameScrolling.Validated
        If epBannerFrameScrolling.HasChanged Then
            mBannerFrameScrolling.Value = epBannerFrameScrolling.Value(mBannerFrameScrolling)
        End If
        epBannerFrameScrolling.EndTransaction(False)
    End Sub

    Private Sub epBannerFrameSize_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBannerFrameSize.Validated
        If epBannerFrameSize.HasChanged Then
            ' The banner height editor was built with limits of 1 to 400.
            mBannerFrameSize.Value = epBannerFrameSize.Value(mBannerFrameSize)
        End If
        epBannerFrameSize.EndTransaction(False)
    End Sub

    Private Sub epBannerFullWidth_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBannerFullWidth.Validated
        If epBannerFullWidth.HasChanged Then
            mBannerFullWidth.Value = epBannerFullWidth.Value(mBannerFullWidth)
        End If
        epBannerFullWidth.EndTransaction(False)
    End Sub

    Private Sub epBannerResize_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epBannerResize.Validated
        If epBannerResize.HasChanged Then
            mBannerResize.Value = epBannerResize.Value(mBannerResize)
        End If
        epBannerResize.EndTransaction(False)
    End Sub

    Private Sub epMenuPageFramePercent_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageFramePercent.Validated
        If epMenuPageFramePercent.HasChanged Then
            mMenuPageFramePercent.Value = epMenuPageFramePercent.Value(mMenuPageFramePercent)
        End If
        epMenuPageFramePercent.EndTransaction(False)
    End Sub

    Private Sub epMenuPageFrameSize_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageFrameSize.Validated
        If epMenuPageFrameSize.HasChanged Then
            ' The menu frame width editor was built with limits of 5 to 400.
            mMenuPageFrameSize.Value = epMenuPageFrameSize.Value(mMenuPageFrameSize)
        End If
        epMenuPageFrameSize.EndTransaction(False)
    End Sub

    Private Sub epMenuPageFrameScrolling_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageFrameScrolling.Validated
        If epMenuPageFrameScrolling.HasChanged Then
            mMenuPageFrameScrolling.Value = epMenuPageFrameScrolling.Value(mMenuPageFrameScrolling)
        End If
        epMenuPageFrameScrolling.EndTransaction(False)
    End Sub

    Private Sub epMenuPageDateStamp_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageDateStamp.Validated
        If epMenuPageDateStamp.HasChanged Then
            mMenuPageDateStamp.Value = epMenuPageDateStamp.Value(mMenuPageDateStamp)
        End If
        epMenuPageDateStamp.EndTransaction(False)
    End Sub

    Private Sub epMenuPageFixedTextSizeOn_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageFixedTextSizeOn.Validated
        If epMenuPageFixedTextSizeOn.HasChanged Then
            ' Switches which of the two size editors is enabled, matching the setup in
            ' CreatePropertiesMenu, so only the size that applies can be changed.
            mMenuPageFixedTextSizeOn.Value = epMenuPageFixedTextSizeOn.Value(mMenuPageFixedTextSizeOn)
            If mMenuPageFixedTextSizeOn.Value Then
                epMenuPageRelTextSize.Enabled = False
                epMenuPageFixedTextSize.Enabled = True
            Else
                epMenuPageRelTextSize.Enabled = True
                epMenuPageFixedTextSize.Enabled = False
            End If
        End If
        epMenuPageFixedTextSizeOn.EndTransaction(False)
    End Sub

    Private Sub epMenuPageFixedTextSize_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageFixedTextSize.Validated
        If epMenuPageFixedTextSize.HasChanged Then
            ' The fixed size editor was built with limits of 8 to 14 and the relative one with
            ' limits of 1 to 4.
            mMenuPageFixedTextSize.Value = epMenuPageFixedTextSize.Value(mMenuPageFixedTextSize)
        End If
        epMenuPageFixedTextSize.EndTransaction(False)
    End Sub

    Private Sub epMenuPageRelTextSize_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epMenuPageRelTextSize.Validated
        If epMenuPageRelTextSize.HasChanged Then
            mMenuPageRelTextSize.Value = epMenuPageRelTextSize.Value(mMenuPageRelTextSize)
        End If
        epMenuPageRelTextSize.EndTransaction(False)
    End Sub

    Private Sub epFrameSetSpacing_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFrameSetSpacing.Validated
        If epFrameSetSpacing.HasChanged Then
            ' The spacing editor was built with limits of 0 to 20.
            mFrameSetSpacing.Value = epFrameSetSpacing.Value(mFrameSetSpacing)
        End If
        epFrameSetSpacing.EndTransaction(False)
    End Sub

    Private Sub epFrameSetBorder_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFrameSetBorder.Validated
        If epFrameSetBorder.HasChanged Then
            mFrameSetBorder.Value = epFrameSetBorder.Value(mFrameSetBorder)
        End If
        epFrameSetBorder.EndTransaction(False)
    End Sub

    Private Sub epFrameSetForceWholeWindow_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFrameSetForceWholeWindow.Validated
        If epFrameSetForceWholeWindow.HasChanged Then
            mFrameSetForceWholeWindow.Value = epFrameSetForceWholeWindow.Value(mFrameSetForceWholeWindow)
        End If
        epFrameSetForceWholeWindow.EndTransaction(False)
    End Sub

    Private Sub epFrameKeyWords_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFrameKeyWords.Validated
        If epFrameKeyWords.HasChanged Then
            ' Keywords are stored as typed and later written with CodeString.
            mFrameKeyWords.Value = epFrameKeyWords.Value(mFrameKeyWords)
        End If
        epFrameKeyWords.EndTransaction(False)
    End Sub

    Private Sub epFrameDescription_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epFrameDescription.Validated
        If epFrameDescription.HasChanged Then
            ' The Meta Description editor writes the no-frames text field, so one text serves both
            ' uses named in the editor's help.
            mFrameNoFrameText.Value = epFrameDescription.Value(mFrameNoFrameText)
        End If
        epFrameDescription.EndTransaction(False)
    End Sub
#End Region

End Class
End Namespace
