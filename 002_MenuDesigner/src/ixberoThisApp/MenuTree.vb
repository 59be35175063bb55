Option Strict On
Option Explicit On 

Imports System.IO
Imports System.Text
Imports System
Imports System.Windows.Forms
Imports System.ComponentModel
Imports quadaRa

Namespace ixberoThisApp

    Public Class MenuTree
        Inherits TreeView

        'Files
        Private WithEvents mMenuDesignFile As quadaRa.IO.FileIO

        Public Event FileNameChanged(ByVal NewName As String)
        Public Event FileSaved(ByVal FileName As String)


        'Font for treeview - change here to setup global size for Tree
        Private Shared mTextSize As Single = 8.25F
        Private Shared FontBoldItalic As Font = New Font("Microsoft Sans Serif", mTextSize, Drawing.FontStyle.Italic Or Drawing.FontStyle.Bold)
        'Class variables
        Public Event PleaseDisplay(ByVal FileName As String)

        Private mUserImageList As quadaRa.UserImageList = New quadaRa.UserImageList

        Private mMenuProperties As MenuProperties = New MenuProperties(Me)
        Private mStyle As MenuStyle = New MenuStyle(Me, mUserImageList)

        Private Status As StatusStr = Nothing

        Private mPageNo As Integer
        Private mFolderNo As Integer
        Private mDropIntoFolders As Boolean = False
        Private mIsExpanded As Boolean = False

        'Status data
        Private NoBadLinks As dtStatusText = New dtStatusText("")
        Private NoPages As dtStatusText = New dtStatusText("")
        Private NoFolders As dtStatusText = New dtStatusText("")
        Private NoTotal As dtStatusText = New dtStatusText("")
        Private NoUnsafe As dtStatusText = New dtStatusText("")
        Private NoOutsideBase As dtStatusText = New dtStatusText("")
        Private NoNew As dtStatusText = New dtStatusText("")
        Private NoExternal As dtStatusText = New dtStatusText("")
        Private NoExcluded As dtStatusText = New dtStatusText("")
        Private Transaction As dtStatusText = New dtStatusText("")
        Private TransactionNo As dtStatusText = New dtStatusText("")
        Private StyleSyms As dtStatusText = New dtStatusText("")
        Private NodeSyms As dtStatusText = New dtStatusText("")

        Private epTitle As epHeading
        Private epTitleErrors As epHeading
        Private epNoBadLinks As epStatus
        Private epUnsafe As epStatus
        Private epNoOutsideBase As epStatus
        Private epExternal As epStatus
        Private epTitleStats As epHeading
        Private epNoPages As epStatus
        Private epNoFolders As epStatus
        Private epNoTotal As epStatus
        Private epNew As epStatus
        Private epExcluded As epStatus
        Private epTitleSyms As epHeading
        Private epSymStyle As epStatus
        Private epSymNodes As epStatus

        Private mViewText As ViewText = ViewText.Title
        Private mViewSymbol As ViewSymbol = ViewSymbol.Normal

        ' Properties
        Public Enum ViewText
            Title
            URL
            MouseOver
            Target
            OpenSymbol
            ClosedSymbol
        End Enum
        Public Enum ViewSymbol
            Normal
            URLStatus
            NewFlag
        End Enum

        Public Enum OutOpt
            Javascript = 1
            Menu = 2
            StaticMenu = 3
            WebPage = 4
        End Enum

        Private mDisplayedinPanel As Panel
        Private DragNode As MenuNode = Nothing

        'Constructor
        Public Sub New(ByVal Panel As Panel)
            mDisplayedinPanel = Panel
            Font = FontBoldItalic
            mPageNo = 1
            mFolderNo = 1
            MenuNode.ImageList = mUserImageList
            ImageList = mUserImageList.ImageList
            BackColor = Color.LightGray
            HotTracking = True
            UserImageListInit()
        End Sub

        Public ReadOnly Property HasBanner() As Boolean
            Get
                If (mStyle.BannerSize = 0) Then Return False
                Return mMenuProperties.WantBannerPage
            End Get
        End Property

        Public ReadOnly Property WantBannerPage() As Boolean
            Get
                Return mMenuProperties.WantBannerPage
            End Get
        End Property


        Public ReadOnly Property InPanel() As Panel
            Get
                Return mDisplayedinPanel
            End Get
        End Property

        Public ReadOnly Property RootNode() As MenuNode
            Get
                If (GetNodeCount(False) > 0) Then
                    Dim Temp As MenuNode = CType(Nodes(0), MenuNode)
                    Return Temp
                End If
                Return Nothing
            End Get
        End Property

        Public ReadOnly Property FileName() As String
            Get
                Return mMenuDesignFile.FileName
            End Get
        End Property

        Public Property DropIntoFolders() As Boolean
            Get
                Return mDropIntoFolders
            End Get
            Set(ByVal Value As Boolean)
                mDropIntoFolders = Value
            End Set
        End Property

        Public ReadOnly Property IsExpanded() As Boolean
            Get
                IsExpanded = mIsExpanded
            End Get
        End Property

        Public ReadOnly Property UserImageList() As quadaRa.UserImageList
            Get
                Return mUserImageList
            End Get
        End Property

        'Make sure ImageLists clear
        Public Sub UserImageListInit()
            mUserImageList.Clear()
            mUserImageList.GetImages(quadaRa.Functions.File.AppPath & "\images", "*.gif")
        End Sub

        Public Property MenuViewText() As ViewText
            Get
                Return mViewText
            End Get
            Set(ByVal Value As ViewText)
                mViewText = Value
                Dim Root As MenuNode = RootNode
                If Not (RootNode Is Nothing) Then
                    Root.SetNodes()
                End If
            End Set
        End Property


        Public Property MenuViewSymbol() As ViewSymbol
            Get
                Return mViewSymbol
            End Get
            Set(ByVal Value As ViewSymbol)
                mViewSymbol = Value
                Dim Root As MenuNode = RootNode
                If Not (RootNode Is Nothing) Then
                    Root.SetNodes()
                End If
            End Set
        End Property

        Public ReadOnly Property MenuProperties() As MenuProperties
            Get
                Return mMenuProperties
            End Get
        End Property


        Public ReadOnly Property MenuStyle() As MenuStyle
            Get
                Return mStyle
            End Get
        End Property

        Public Function MenuRead(ByVal FileNo As Integer, ByVal FileName As String, Optional ByVal UNDO As Boolean = False) As Boolean
            Dim Rec As CSV
            Dim ParentNode As MenuNode
            Dim Line As String
            Dim Level As Integer
            Dim NodeLevel As Integer

            Dim CurrentNode As MenuNode = Nothing
            Dim NewNode As MenuNode
            Dim Key As String
            Dim Stack As New Stack

            NodeLevel = 0
            Level = 0
            Rec = New CSV("")
            MenuRead = False
            quadaRa.ProgServices.DisplayStatusText = "File Read"
            LogFile.Write("Read file " & FileName)
            Do Until EOF(FileNo)
                Line = LineInput(FileNo)
                If Not UNDO Then
                    LogFile.Write(Line)
                End If
                Rec.NewLine(Line)
                Key = Rec.GetString()
                Select Case Key
                    Case "#WebSettings"
                        mMenuProperties.ReadOldTag(FileName, Rec)
                        Rec.NewLine(Line)
                        Key = Rec.GetString()
                        mStyle.ReadOldTag(Rec)
                    Case "#WebPropsDir"
                        mMenuProperties.ReadPropsDir(FileName, Rec)
                    Case "#WebPropsInit"
                        mMenuProperties.ReadPropsInit(Rec)
                    Case "#WebPropsHTML"
                        mMenuProperties.ReadPropsHTML(Rec)
                    Case "#WebPropsMisc"
                        mMenuProperties.ReadPropsMisc(Rec)
                    Case "#WebStyleSym"
                        mStyle.ReadWebStyleSym(Rec)
                    Case "#WebStyleColour"
                        mStyle.ReadWebStyleColour(Rec)
                    Case "#WebStyleBanner"
                        mStyle.ReadWebStyleBanner(Rec)
                    Case "#WebStyleMenu"
                        mStyle.ReadWebStyleMenu(Rec)
                    Case "#WebStyleFrame"
                        mStyle.ReadWebStyleFrame(Rec)
                    Case "#WebStyleFont"
                        mStyle.ReadWebStyleFont(Rec)
                    Case "#Menu"
                        Level = Rec.GetInteger()
                        AddRoot()
                        RootNode.Read(Rec)
                        Stack.Push(RootNode)
                        NodeLevel = 1
                    Case "#Folder"
                        Level = Rec.GetInteger()
                        NewNode = New MenuNode(MenuNode.MenuNodeType.Folder)
                        Select Case Level
                            Case Is > NodeLevel
                                Stack.Push(CurrentNode)
                                NodeLevel = NodeLevel + 1
                            Case Is < NodeLevel
                                Do While NodeLevel > Level
                                    Stack.Pop()
                                    NodeLevel = Stack.Count
                                Loop
                        End Select
                        ParentNode = CType(Stack.Peek, MenuNode)
                        ParentNode.Nodes.Add(NewNode)
                        NewNode.Read(Rec)
                        CurrentNode = NewNode
                    Case "#Page"
                        Level = Rec.GetInteger()
                        NewNode = New MenuNode(MenuNode.MenuNodeType.Page)
                        Select Case Level
                            Case Is > NodeLevel
                                Stack.Push(CurrentNode)
                                NodeLevel = NodeLevel + 1
                            Case Is < NodeLevel
                                Do While NodeLevel > Level
                                    Stack.Pop()
                                    NodeLevel = Stack.Count
                                Loop
                        End Select
                        ParentNode = CType(Stack.Peek, MenuNode)
                        ParentNode.Nodes.Add(NewNode)
                        NewNode.Read(Rec)
                        CurrentNode = NewNode
                    Case "#DateStamp"
                        quadaRa.ProgServices.DateStamp = Rec.GetString()
                        Exit Do
                End Select
            Loop
            Rec.ErrMsg()
            If (mStyle.BannerSize = 0) Then
                mMenuProperties.WantBannerPage = False
                mStyle.BannerSize = 10
            End If
            If Not (RootNode Is Nothing) Then
                BeginUpdate()
                RootNode.SetNodes()
                RootNode.Expand()
                If Not UNDO Then
                    ProcessControlFile(FileNo, FileName, mMenuProperties.WebDirectory)
                End If
                EndUpdate()
                MenuRead = True
            Else
                quadaRa.Functions.Msg.ProgErr("File Format", "File is not recognised as a Menu Design file", MsgBoxStyle.OkOnly)
            End If
        End Function

        Public Sub MenuWrite(ByVal FileNo As Integer, ByRef File As String)
            PrintLine(FileNo, quadaRa.HTML.WriteHead("Menu Designer File - DO NOT EDIT MANUALLY", "", mMenuProperties.WebDirectory, mMenuProperties.WebDirectory & mStyle.BackGroundImage, mStyle.ColourBackgroundHEX, ""))
            PrintLine(FileNo, "<h2>This page MUST be maintained by Menu Designer</h2>")
            PrintLine(FileNo, "<h3>DO NOT EDIT THIS FILE MANUALLY.</h3>")
            PrintLine(FileNo, "<p>If you use Web Site software, such as FrontPage, to move or rename pages then let it change the links in this file.</p>")
            PrintLine(FileNo, "<p>This will enable the <b>Menu Designer</b> Program to correct links that have changed the next time you open this file and recreate the Menu files</p>")
            PrintLine(FileNo, "<p><b>Menu Designer Version " & Application.ProductVersion & "</b></p>")
            PrintLine(FileNo, "<xmp>")
            mMenuProperties.Write(FileNo, File)
            mStyle.Write(FileNo)
            PrintTree(FileNo, File, RootNode, OutOpt.Menu)
            PrintLine(FileNo, "#DateStamp," & quadaRa.CSV.CodeString(quadaRa.ProgServices.DateStamp))
            PrintLine(FileNo, "</xmp>")
            PrintLine(FileNo, "<pre>")
            PrintTree(FileNo, File, RootNode, OutOpt.WebPage)
            PrintLine(FileNo, "</pre>")
            PrintLine(FileNo, quadaRa.HTML.WriteTail(quadaRa.ProgServices.DateStamp & "</strong>"))
        End Sub


        Public Function MenuNewWizard() As Boolean
            If DoYouWishToSave() = MsgBoxResult.Cancel Then Return False
            mMenuDesignFile = New quadaRa.IO.FileIO()
            Dim dialog As New NewWizard()
            dialog.Top = Top + 30
            dialog.Left = Left + 90
            dialog.ShowDialog()
            If (Not dialog.Result) Then Return False
            mMenuProperties.WebDirectory = dialog.WebSite
            mMenuProperties.WebImageDirectory = dialog.ImageDir
            mMenuProperties.MainPage = dialog.MainPage
            mMenuDesignFile.InitialDirectory = dialog.WebSite
            If dialog.Banner Then
                mStyle.BannerSize = 15
                mMenuProperties.BannerPage = dialog.BannerPage
                mMenuProperties.WantBannerPage = True
            Else
                mStyle.BannerSize = 0
            End If
            mMenuProperties.GenMenuFileName = dialog.GenFileName
            AddRoot()
            RootNode.Url = dialog.MainPage
            quadaRa.ProgServices.InitialiseTransaction("New Wizard")
            quadaRa.ProgServices.HasChanged()
            Return True
        End Function


        Public Function MenuOpen() As Boolean
            Dim FileNo As Integer
            Dim ReadOK As Boolean
            Dim E As Exception
            MenuOpen = False
            mMenuDesignFile = New quadaRa.IO.FileIO()
            mMenuDesignFile.Open("MenuDesign", "htm", "html", "*")
            If mMenuDesignFile.FileExists() Then
                Try
                    FileNo = FreeFile()
                    FileOpen(FileNo, FileName, OpenMode.Input)
                Catch E
                    quadaRa.Functions.Msg.FileErr("Open File", "Unable to open file", E)
                    FileNo = -1
                    mMenuDesignFile.Close()
                    Exit Function
                End Try
                quadaRa.ProgServices.MouseHourGlass()
                BackColor = Color.White
                ReadOK = MenuRead(FileNo, mMenuDesignFile.FileName)
                FileClose(FileNo)
                If ReadOK Then
                    quadaRa.ProgServices.InitialiseTransaction("Menu opened (Nodes" & Str(GetNodeCount(True)) & ")")  'Reset all trans
                    Enabled = True
                    mMenuDesignFile.Lock()
                    MenuOpen = True
                    Exit Function
                End If
            End If
        End Function

        Public Function MenuOpenSample() As Boolean
            Dim FileNo As Integer
            Dim ReadOK As Boolean
            Dim E As Exception
            MenuOpenSample = False
            mMenuDesignFile = New quadaRa.IO.FileIO()
            mMenuDesignFile.FileName = quadaRa.Functions.File.AppPath & "\help\SAMPLE_MENU.html"
            If mMenuDesignFile.FileExists Then
                Try
                    FileNo = FreeFile()
                    FileOpen(FileNo, FileName, OpenMode.Input)
                Catch E
                    quadaRa.Functions.Msg.FileErr("Open File", "Unable to open file", E)
                    FileNo = -1
                    mMenuDesignFile.Close()
                    Exit Function
                End Try
                quadaRa.ProgServices.MouseHourGlass()
                BackColor = Color.White
                ReadOK = MenuRead(FileNo, mMenuDesignFile.FileName)
                FileClose(FileNo)
                If ReadOK Then
                    quadaRa.ProgServices.InitialiseTransaction("Menu opened (Nodes" & Str(GetNodeCount(True)) & ")")  'Reset all trans
                    Enabled = True
                    mMenuDesignFile.Lock()
                    MenuOpenSample = True
                    Exit Function
                End If
            Else
                quadaRa.Functions.Msg.ProgMsg("File does not exist - " & FileName, MsgBoxStyle.OkOnly)
            End If
        End Function


        Public Function OpenRecent(ByVal FileName As String) As Boolean
            Dim FileNo As Integer
            Dim ReadOK As Boolean
            Dim E As Exception
            OpenRecent = False
            If DoYouWishToSave() = MsgBoxResult.Cancel Then Exit Function
            mMenuDesignFile = New quadaRa.IO.FileIO()
            mMenuDesignFile.OpenRecentFile(FileName)
            If mMenuDesignFile.FileExists() Then
                Try
                    FileNo = FreeFile()
                    FileOpen(FileNo, Me.FileName, OpenMode.Input)
                Catch E
                    quadaRa.Functions.Msg.FileErr("Open File", "Unable to open file", E)
                    FileNo = -1
                    mMenuDesignFile.Close()
                    Exit Function
                End Try
                quadaRa.ProgServices.MouseHourGlass()
                BackColor = Color.White
                Enabled = True
                ReadOK = MenuRead(FileNo, mMenuDesignFile.FileName)
                FileClose(FileNo)
                If ReadOK Then
                    quadaRa.ProgServices.InitialiseTransaction("Open Recent (Nodes" & Str(GetNodeCount(True)) & ")")
                    mMenuDesignFile.Lock()
                    OpenRecent = True
                    Exit Function
                End If
            End If
        End Function

        Private Function CheckSaveName() As Boolean
            Dim Result As MsgBoxResult
            Dim Pos As Integer
            CheckSaveName = True  ' Assume all well
            Pos = InStr(1, mMenuDesignFile.FileName, mMenuProperties.WebDirectory, CompareMethod.Text)
            If Pos = 0 Then
                Result = MsgBox("Warning - Menu Design file will be stored outside of the web site" & vbCrLf & _
                    "Do you wish to continue?", MsgBoxStyle.OkCancel)
                If Result = MsgBoxResult.Cancel Then Return False
            End If
            Return True
        End Function


        Public Sub MenuSave()
            Dim FileNo As Integer
            Dim E As Exception

            ' A new design is named by Save As, which asks before it changes anything; a named one
            ' is checked before FileSave moves the file to its backup.
            If Trim(mMenuDesignFile.FileName) = "" Then
                MenuSaveAs()
                Exit Sub
            End If
            If Not CheckSaveName() Then Exit Sub
            mMenuDesignFile.UnLock()
            WarningBox()
            If mMenuDesignFile.FileSave("Menu Design", "htm", "html", "*") Then
                Try
                    FileNo = FreeFile()
                    FileOpen(FileNo, mMenuDesignFile.FileName, OpenMode.Output)
                Catch E
                    quadaRa.Functions.Msg.FileErr("Code", "Unable to open file for write", E)
                    Exit Sub
                End Try
                quadaRa.ProgServices.MouseHourGlass()
                MenuWrite(FileNo, mMenuDesignFile.FileName)
                FileClose(FileNo)
                mMenuDesignFile.Lock()
                RaiseEvent FileSaved(mMenuDesignFile.FileName)
            End If
        End Sub


        Public Sub MenuSaveAs()
            Dim FileNo As Integer
            Dim E As Exception
            Dim OldName As String = mMenuDesignFile.FileName
            Dim Changed As Boolean = quadaRa.ProgServices.HasItChanged()
            Dim Stamp As String = quadaRa.ProgServices.DateStamp

            mMenuDesignFile.UnLock()
            WarningBox()
            If mMenuDesignFile.FileSaveAs("Menu Design", "htm", "html", "*") Then
                ' Cancel keeps the design's old name and its unsaved state.
                If Not CheckSaveName() Then
                    mMenuDesignFile.FileName = OldName
                    If Changed Then quadaRa.ProgServices.HasChanged()
                    quadaRa.ProgServices.DateStamp = Stamp
                    Exit Sub
                End If
                Try
                    FileNo = FreeFile()
                    FileOpen(FileNo, mMenuDesignFile.FileName, OpenMode.Output)
                Catch E
                    quadaRa.Functions.Msg.FileErr("Code", "Unable to open file for write", E)
                    Exit Sub
                End Try
                quadaRa.ProgServices.MouseHourGlass()
                MenuWrite(FileNo, mMenuDesignFile.FileName)
                FileClose(FileNo)
                mMenuDesignFile.Lock()
                RaiseEvent FileSaved(mMenuDesignFile.FileName)
            End If
        End Sub


        Private Sub WarningBox()
            Dim X As Integer
            Dim Message As String
            If Trim(mMenuDesignFile.FileName) <> "" Then Exit Sub
            Message = "Your Menu Design will be saved as an HTML page to allow integration with other web site tools."
            Message += vbCrLf & "It MUST be saved within your web site."
            Message += vbCrLf & "You should choose a name that indicates it is a menu file (e.g. 'MENU_DESIGN.htm') and not a normal part of the web."
            X = quadaRa.Functions.Msg.ProgErr("SAVE", Message, MsgBoxStyle.Exclamation)
        End Sub

        Public Sub MenuClose(ByVal e As CancelEventArgs)
            If DoYouWishToSave() = MsgBoxResult.Cancel Then
                e.Cancel = True
                Exit Sub
            End If
            mMenuDesignFile.UnLock()
            quadaRa.ProgServices.InitialiseTransaction("Close")
            Me.Close()
        End Sub

        Public Overloads Sub Close()
            If Not (mMenuDesignFile Is Nothing) Then mMenuDesignFile.Close()
            mUserImageList = Nothing
            mMenuProperties = Nothing
            mStyle = Nothing
            Status = New StatusStr
            Nodes.Clear()
        End Sub

        Private Function DoYouWishToSave() As Integer
            Dim Answer As Integer
            DoYouWishToSave = MsgBoxResult.Ok
            If Not (RootNode Is Nothing) AndAlso Not (mMenuDesignFile Is Nothing) AndAlso quadaRa.ProgServices.HasItChanged() Then
                Answer = CInt(MsgBox("Do you wish to save your work", MsgBoxStyle.YesNoCancel, "Save current Menu Design"))
                If Answer = MsgBoxResult.Yes Then
                    MenuSave()
                End If
                If Answer = MsgBoxResult.Cancel Then
                    DoYouWishToSave = MsgBoxResult.Cancel
                End If
            End If
        End Function

        Public Sub MenuGenerate()
            GenerateMenu()
        End Sub

        Public Sub MenuPreview()
            Dim compress As Boolean
            Dim file As String
            compress = mMenuProperties.CompressionOn
            mMenuProperties.CompressionOn = False
            GenerateMenu()
            mMenuProperties.CompressionOn = compress
            file = mMenuProperties.WebDirectory & mMenuProperties.GenMenuFileName
            If Dir(file) = "" Then
                quadaRa.Functions.Msg.ProgErr("#018W", "Menu file not generated - unable to preview Menu", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            RaiseEvent PleaseDisplay(file)
        End Sub


        Public Sub AddRoot()
            Dim NewNode As MenuNode = New MenuNode(MenuNode.MenuNodeType.Root)
            Nodes.Add(NewNode)
            NewNode.Title = "Menu"
            NewNode.Expand()
            NewNode.EnsureVisible()
            NewNode.SetNodes()
        End Sub


        Public Function AddPage() As MenuNode
            If (RootNode Is Nothing) Then
                AddPage = Nothing
            Else
                Dim NewNode As MenuNode = New MenuNode(MenuNode.MenuNodeType.Page)
                RootNode.Nodes.Add(NewNode)
                SelectedNode = NewNode
                NewNode.Title = "New Page" & Str(mPageNo)
                mPageNo = mPageNo + 1
                NewNode.EnsureVisible()
                NewNode.SetNodes()
                quadaRa.ProgServices.EndTransaction("Add Page", "")
                AddPage = NewNode
            End If

        End Function


        Public Function InsertPage(ByVal AfterNode As MenuNode) As MenuNode
            If (RootNode Is Nothing) Then
                InsertPage = Nothing
            Else
                Dim NewNode As MenuNode = New MenuNode(MenuNode.MenuNodeType.Page)
                If (AfterNode Is Nothing) Then
                    RootNode.Nodes.Add(NewNode)
                ElseIf AfterNode.Parent Is Nothing Then
                    RootNode.Nodes.Add(NewNode)
                Else
                    AfterNode.Parent.Nodes.Insert(AfterNode.Index + 1, NewNode)
                End If
                NewNode.Title = "New Page" & Str(mPageNo)
                mPageNo = mPageNo + 1
                SelectedNode = NewNode
                NewNode.EnsureVisible()
                NewNode.SetNodes()
                quadaRa.ProgServices.EndTransaction("Insert Page", "")
                InsertPage = NewNode
            End If
        End Function

        Public Sub AddFolder()
            Dim NewNode As MenuNode
            If (RootNode Is Nothing) Then Exit Sub
            NewNode = New MenuNode(MenuNode.MenuNodeType.Folder)
            Me.RootNode.Nodes.Add(NewNode)
            NewNode.Title = "New Folder" & Str(mFolderNo)
            mFolderNo = mFolderNo + 1
            SelectedNode = NewNode
            NewNode.EnsureVisible()
            NewNode.SetNodes()
            quadaRa.ProgServices.EndTransaction("Add Folder", "")
        End Sub


        Public Sub InsertFolder(ByVal AfterNode As MenuNode)
            Dim NewNode As MenuNode
            If (RootNode Is Nothing) Then Exit Sub
            NewNode = New MenuNode(MenuNode.MenuNodeType.Folder)
            If (AfterNode Is Nothing) Then
                RootNode.Nodes.Add(NewNode)
            ElseIf AfterNode.Parent Is Nothing Then
                RootNode.Nodes.Add(NewNode)
            Else
                AfterNode.Parent.Nodes.Insert(AfterNode.Index + 1, NewNode)
            End If
            NewNode.Title = "New Folder" & Str(mFolderNo)
            mFolderNo = mFolderNo + 1
            SelectedNode = NewNode
            NewNode.EnsureVisible()
            NewNode.SetNodes()
            quadaRa.ProgServices.EndTransaction("Insert Folder", "")
        End Sub

        Public Sub CollapseMenu()
            If (RootNode Is Nothing) Then Exit Sub
            BeginUpdate()
            CollapseAll()
            RootNode.Expand()
            SelectedNode = RootNode
            mIsExpanded = False
            EndUpdate()
        End Sub

        Public Sub ExpandMenu()
            If (RootNode Is Nothing) Then Exit Sub
            BeginUpdate()
            ExpandAll()
            SelectedNode = RootNode
            mIsExpanded = True
            EndUpdate()
        End Sub

        Public Sub ResetNewFlags()
            Dim No As Integer = 0
            Dim Message As String
            Dim whatsnew As Boolean = False
            If (RootNode Is Nothing) Then Exit Sub
            IntResetNewFlags(RootNode, No, whatsnew)
            If No > 0 Then
                Message = Str(No) & " 'New Flags' have been reset"
                If whatsnew Then
                    Message = Message & vbCrLf & "Flag left on for What's New"
                End If
                quadaRa.ProgServices.EndTransaction("Reset New Flags", "")
            Else
                Message = "No 'New Flags' have been reset"
            End If
            Functions.Msg.ProgMsg("Reset New Flag", Message, MsgBoxStyle.Information)
        End Sub


        Private Sub IntResetNewFlags(ByVal Node As MenuNode, ByRef No As Integer, ByRef whatsnew As Boolean)
            Dim NextNode As MenuNode = Node
            Dim Temp As String
            Do While Not (NextNode Is Nothing)
                Temp = LCase(NextNode.Title)
                If Temp = "whats new" OrElse Temp = "what's new" Then
                    whatsnew = NextNode.NewFlag
                Else
                    If NextNode.NewFlag Then
                        NextNode.NewFlag = False
                        No = No + 1
                    End If
                End If
                If Not (NextNode.FirstNode Is Nothing) Then
                    IntResetNewFlags(CType(NextNode.FirstNode, MenuNode), No, whatsnew)
                End If
                NextNode = CType(NextNode.NextNode, MenuNode)
            Loop
        End Sub

        Private Sub CalcStatusItems(ByVal Node As MenuNode, ByVal First As Boolean)
            Dim NextNode As MenuNode = Node
            Dim FileSym As dtSymbolFile
            Dim OpenSym As dtSymbolFile
            Dim ClosedSym As dtSymbolFile
            If First Then
                Status.NoBad = 0
                Status.NoFolders = 0
                Status.NoNew = 0
                Status.NoPages = 0
                Status.NoUnsafe = 0
                Status.NoExternal = 0
                Status.NoExcluded = 0
                Status.NoOutsideBase = 0
                Status.NoBadStyleSyms = 0
                Status.NoBadNodeSyms = 0
                mStyle.SymbolFiles(FileSym, OpenSym, ClosedSym)
                If Not FileSym.Exists Then Status.NoBadStyleSyms = Status.NoBadStyleSyms + 1
                If Not OpenSym.Exists Then Status.NoBadStyleSyms = Status.NoBadStyleSyms + 1
                If Not ClosedSym.Exists Then Status.NoBadStyleSyms = Status.NoBadStyleSyms + 1
            End If
            Do While Not (NextNode Is Nothing)
                If Not NextNode.URLobject.Exists Then Status.NoBad = Status.NoBad + 1
                If NextNode.URLobject.isUnsafe Then Status.NoUnsafe = Status.NoUnsafe + 1
                If NextNode.URLobject.isOutsideBase Then Status.NoOutsideBase = Status.NoOutsideBase + 1
                If NextNode.URLobject.External Then Status.NoExternal = Status.NoExternal + 1
                If NextNode.ExcludedFromMenu Then Status.NoExcluded = Status.NoExcluded + 1
                If NextNode.NewFlag Then Status.NoNew = Status.NoNew + 1
                If NextNode.NodeType = MenuNode.MenuNodeType.Folder Then Status.NoFolders = Status.NoFolders + 1
                If NextNode.NodeType = MenuNode.MenuNodeType.Page Then Status.NoPages = Status.NoPages + 1
                NextNode.SymbolFiles(OpenSym, ClosedSym)
                If Not OpenSym.Exists Then Status.NoBadNodeSyms = Status.NoBadNodeSyms + 1
                If Not ClosedSym Is Nothing Then
                    If Not ClosedSym.Exists Then Status.NoBadNodeSyms = Status.NoBadNodeSyms + 1
                End If
                If Not (NextNode.FirstNode Is Nothing) Then
                    CalcStatusItems(CType(NextNode.FirstNode, MenuNode), False)
                End If
                NextNode = CType(NextNode.NextNode, MenuNode)
            Loop
            If First Then
                NoBadLinks.Value = Trim(Str(Status.NoBad))
                NoFolders.Value = Trim(Str(Status.NoFolders))
                NoNew.Value = Trim(Str(Status.NoNew))
                NoPages.Value = Trim(Str(Status.NoPages))
                NoUnsafe.Value = Trim(Str(Status.NoUnsafe))
                NoOutsideBase.Value = Trim(Str(Status.NoOutsideBase))
                NoExternal.Value = Trim(Str(Status.NoExternal))
                NoExcluded.Value = Trim(Str(Status.NoExcluded))
                StyleSyms.Value = Trim(Str(Status.NoBadStyleSyms))
                NodeSyms.Value = Trim(Str(Status.NoBadNodeSyms))
                NoTotal.Value = Trim(Str(Status.NoPages + Status.NoFolders)) & " plus root node"
            End If
            Transaction.Value = quadaRa.ProgServices.TransactionText
            TransactionNo.Value = Trim(Str(quadaRa.ProgServices.TransactionNumber))
        End Sub


        Public Sub UpdateStatusEditPanel()
            CalcStatusItems(RootNode, True)
            mMenuDesignFile.UpdateHasChanged()
            epNoBadLinks.StatusText = NoBadLinks.Value
            epUnsafe.StatusText = NoUnsafe.Value
            epNoOutsideBase.StatusText = NoOutsideBase.Value
            epExternal.StatusText = NoExternal.Value
            epNoPages.StatusText = NoPages.Value
            epNoFolders.StatusText = NoFolders.Value
            epNoTotal.StatusText = NoTotal.Value
            epNew.StatusText = NoNew.Value
            epExcluded.StatusText = NoExcluded.Value
            epSymStyle.StatusText = StyleSyms.Value
            epSymNodes.StatusText = NodeSyms.Value
        End Sub


        Public Sub CreateStatusPanel(ByVal Panel As Panel)
            If (RootNode Is Nothing) Then Exit Sub
            CalcStatusItems(RootNode, True)
            epTitle = New epHeading("Menu Properties", 1, "The status of the whole menu")
            epTitleErrors = New epHeading("Links", 2, "Information about the links (URLs)")
            epNoBadLinks = New epStatus("Bad", NoBadLinks, "The number of links to web pages or files that do not exist")
            epUnsafe = New epStatus("Unsafe ", NoUnsafe, "The number of links (URLs) that contain unsafe characters for use on a Unix platform")
            epNoOutsideBase = New epStatus("Outside web site ", NoOutsideBase, "The number of local links (URLs) that point to files outside your web site diectory")
            epExternal = New epStatus("External", NoExternal, "The number of external (non internal) links")
            epTitleStats = New epHeading("Statistics", 2, "")
            epNoPages = New epStatus("No of Pages", NoPages, "The total number of page nodes")
            epNoFolders = New epStatus("No of Folders", NoFolders, "The total number of folder nodes")
            epNoTotal = New epStatus("Total no of nodes", NoTotal, "The total number of page and folder nodes")
            epNew = New epStatus("Nodes with New Flag", NoNew, "The number of nodes that have the New Flag option set")
            epExcluded = New epStatus("Excluded Nodes", NoExcluded, "The number of nodes that have the Exclude from Menu option set")
            epTitleSyms = New epHeading("Symbols Errors", 2, "Symbols that could not be located")
            epSymStyle = New epStatus("Style", StyleSyms, "Symbols within the Style section that could not be located")
            epSymNodes = New epStatus("Node", NodeSyms, "Symbols within Menu Nodes that could not be located")
            Panel.Enabled = False
            Panel.Controls.Add(New epEnd())
            mMenuDesignFile.CreatePropertiesMenu(Panel)
            Panel.Controls.AddRange(New Control() {epSymNodes, epSymStyle, epTitleSyms})
            Panel.Controls.AddRange(New Control() {epNoTotal, epExcluded, epNew, epNoFolders, epNoPages, epTitleStats})
            Panel.Controls.AddRange(New Control() {epExternal, epNoOutsideBase, epUnsafe, epNoBadLinks, epTitleErrors})
            Panel.Controls.Add(epTitle)
            Panel.Enabled = True
        End Sub

        Public Sub ClearStatusPanel(ByVal panel As Panel)
            If (epTitle IsNot Nothing) Then epTitle.Dispose()
            If (epTitleErrors IsNot Nothing) Then epTitleErrors.Dispose()
            If (epNoBadLinks IsNot Nothing) Then epNoBadLinks.Dispose()
            If (epUnsafe IsNot Nothing) Then epUnsafe.Dispose()
            If (epNoOutsideBase IsNot Nothing) Then epNoOutsideBase.Dispose()
            If (epExternal IsNot Nothing) Then epExternal.Dispose()
            If (epTitleStats IsNot Nothing) Then epTitleStats.Dispose()
            If (epNoPages IsNot Nothing) Then epNoPages.Dispose()
            If (epNoFolders IsNot Nothing) Then epNoFolders.Dispose()
            If (epNoTotal IsNot Nothing) Then epNoTotal.Dispose()
            If (epNew IsNot Nothing) Then epNew.Dispose()
            If (epExcluded IsNot Nothing) Then epExcluded.Dispose()
            If (epTitleSyms IsNot Nothing) Then epTitleSyms.Dispose()
            If (epSymStyle IsNot Nothing) Then epSymStyle.Dispose()
            If (epSymNodes IsNot Nothing) Then epSymNodes.Dispose()
            If (panel IsNot Nothing) Then panel.Controls.Clear()
        End Sub


        Private Sub ProcessControlFile(ByVal Fileno As Integer, ByVal MenuDesignFilePath As String, ByVal BaseDir As String)
            'Read file and check URLS are correct
            Dim Line As String
            Dim p As Integer
            Dim s As String
            Dim Old As String
            Dim Curr As String
            Dim NoSubDirs As Integer
            Dim SubDirs As String
            Dim ListFrm As frmEditForm = Nothing
            Dim Listview As ListView
            Dim ListItem As ListViewItem
            Dim Normal As String = ""

            p = InStr(1, MenuDesignFilePath, BaseDir, CompareMethod.Text)
            If p = 0 Then
                quadaRa.Functions.Msg.ProgErr("Code", "Warning - Menu Design file was stored outside of the web site, unable to update links to moved or renamed pages", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            s = Mid(MenuDesignFilePath, Len(BaseDir))
            p = InStrRev(s, "\", -1, CompareMethod.Text)
            If p = 0 Then
                SubDirs = ""
            Else
                SubDirs = Mid(s, 2, p - 1)
            End If
            NoSubDirs = 0
            p = InStr(1, SubDirs, "\", CompareMethod.Text)
            Do While p > 0
                NoSubDirs = NoSubDirs + 1
                p = InStr(p + 1, SubDirs, "\", CompareMethod.Text)
            Loop
            Do While Not EOF(Fileno)
                Line = LineInput(Fileno)
                If InStr(1, Trim(Line), "</pre>", CompareMethod.Text) = 1 Then Exit Do
                p = InStr(1, Line, "<a href=", CompareMethod.Text)
                If p > 0 Then
                    s = Mid(Line, p + 9)
                    p = InStr(1, s, Chr(34) & ">", CompareMethod.Text)
                    ' A link line a web tool rewrote into another form is passed over.
                    If p = 0 Then Continue Do
                    Curr = Trim(Mid(s, 1, p - 1))
                    If NoSubDirs <> 0 Then Curr = CorrectRef(Curr, NoSubDirs, SubDirs)
                    Curr = quadaRa.Functions.URL.ConvertBackSlash(Curr)
                    s = Mid(s, p + 2)
                    p = InStr(1, s, "<", CompareMethod.Text)
                    If p = 0 Then Continue Do
                    Old = Trim(Mid(s, 1, p - 1))
                    Old = quadaRa.Functions.URL.ConvertBackSlash(Old)
                    If Old <> Curr Then
                        If ListFrm Is Nothing Then
                            ListFrm = New frmEditForm("The following hyperlinks have been updated", "mdhyperlinks")
                            ListFrm.PanelOnly()
                            Listview = New ListView()
                            Listview.View = View.Details
                            ListFrm.Panel.Controls.Add(Listview)
                            Listview.Dock = DockStyle.Fill
                            Listview.Scrollable = True
                            Listview.Columns.Add("Old URL/Web Page", 150, HorizontalAlignment.Left)
                            Listview.Columns.Add("New URL/Web Page", 150, HorizontalAlignment.Left)
                        End If
                        ListItem = New ListViewItem()
                        ListItem.Text = Old
                        ListItem.SubItems.Add(Curr)
                        Listview.Items.Add(ListItem)
                        ConvertRef(RootNode, Old, Curr)
                    End If
                End If
            Loop
            If Not (ListFrm Is Nothing) Then
                Dim dc As Drawing.Graphics = ListFrm.CreateGraphics
                Dim i As Integer
                Dim w As Integer
                Listview.BeginUpdate()
                For i = 0 To Listview.Columns.Count - 1
                    w = LVFunctions.ColWidth(Listview, dc, i)
                    Listview.Columns.Item(i).Width = w
                Next
                Listview.EndUpdate()
                ListFrm.ShowDialog()
            End If
        End Sub


        Private Function CorrectRef(ByRef Ref As String, ByRef NoSubDirs As Integer, ByRef SubDirs As String) As String
            Dim i As Integer
            Dim x As Integer
            Dim p As Integer
            Dim Corresponding As String
            Dim SDnow As String

            If quadaRa.Functions.URL.isExternal(Ref) Then Return Ref
            Ref = quadaRa.Functions.URL.ConvertForwardSlash(Ref)
            SubDirs = quadaRa.Functions.URL.ConvertForwardSlash(SubDirs)
            For x = NoSubDirs To 0 Step -1
                i = 0
                Dim Dirs As String = ""
                SDnow = SubDirs
                For i = 0 To x - 1
                    Dirs = Dirs & "..\"
                    p = InStrRev(SDnow, "\", Len(SDnow) - 1, CompareMethod.Text)
                    If p > 0 Then
                        SDnow = Mid(SDnow, 1, p - 1)
                    Else
                        SDnow = ""
                    End If
                Next
                If Mid(Ref, 1, Len(Dirs)) = Dirs Then
                    If SDnow <> "" Then
                        If Mid(SDnow, Len(SDnow), 1) <> "\" Then SDnow = SDnow + "\"
                    End If
                    Corresponding = SDnow & Mid(Ref, Len(Dirs) + 1)
                    Exit For
                End If
            Next
            Return Corresponding
        End Function


        Private Sub ConvertRef(ByVal TopNode As MenuNode, ByVal OldRef As String, ByVal NewRef As String)
            Dim Node As MenuNode
            If OldRef = "" Then Exit Sub
            If OldRef = NewRef Then Exit Sub
            If OldRef = TopNode.Url Then
                If NewRef <> "" Then
                    TopNode.Url = NewRef
                End If
            End If
            For Each Node In TopNode.Nodes
                If OldRef = Node.Url Then
                    If NewRef <> "" Then
                        Node.Url = NewRef
                    End If
                End If
                If Not (Node.FirstNode Is Nothing) Then
                    ConvertRef(Node, OldRef, NewRef)
                End If
            Next
            If OldRef = MenuProperties.BannerPage Then
                MenuProperties.BannerPage = NewRef
            End If
            If OldRef = MenuProperties.MainPage Then
                MenuProperties.MainPage = NewRef
            End If
        End Sub


        Public Sub DragStart(ByVal Node As MenuNode)
            Dim da As DataObject = New DataObject()
            If (Node Is Nothing) Then Exit Sub
            DragNode = Node
            If DragNode.Url <> "" Then
                Dim Files() As String = {DragNode.URLobject.FullURL}
                da.SetData(DataFormats.FileDrop, True, Files)
            End If
            da.SetData(DataFormats.CommaSeparatedValue, False, "MenuNode," & DragNode.Title)
            DoDragDrop(da, DragDropEffects.Move Or DragDropEffects.Copy)
        End Sub


        Public Sub DropAtPoint(ByVal FinalNode As MenuNode, ByVal Files As System.Array, ByVal Copy As Boolean)
            DropFiles(Files, FinalNode, Copy)
            DragNode = Nothing
        End Sub

        Public Sub DragMenuNode(ByVal FinalNode As MenuNode, ByVal Copy As Boolean)
            If (FinalNode Is Nothing) Then Exit Sub
            If Not DropNode(DragNode, FinalNode, Copy) Then Exit Sub
            If DragNode.isPage Then
                quadaRa.ProgServices.EndTransaction("Drag & Drop Page", "")
            Else
                quadaRa.ProgServices.EndTransaction("Drag & Drop Folder", "")
            End If
            DragNode = Nothing
        End Sub

        Private Sub DropFiles(ByVal Files As System.Array, ByVal FinalNode As MenuNode, ByVal Copy As Boolean)
            Dim Node As MenuNode
            Dim FileItem As String
            Dim Counter As Integer
            Dim Message As String
            Dim returnValue As Integer
            Dim Ref As quadaRa.dtURL
            Dim InsertFile As Boolean

            Dim FileEnum As System.Collections.IEnumerator = Files.GetEnumerator()

            If FinalNode Is Nothing Then
                '7.23 changes
                FileEnum.Reset()  'reset foreach enumeration
                quadaRa.ProgServices.MouseHourGlass()
                BeginUpdate()
                Dim F As Boolean
                For Counter = 0 To Files.GetUpperBound(0)
                    FileEnum.MoveNext()
                    FileItem = CType(FileEnum.Current, String)
                    'Convert file:\\ to file: (windows bug)
                    FileItem = Replace(FileItem, "/", "\", 1, -1, CompareMethod.Text)
                    If Mid(FileItem, 1, 6) = "file:\" Then
                        FileItem = Mid(FileItem, 6)
                    End If
                    Do While Mid(FileItem, 1, 2) = "\\"
                        FileItem = Mid(FileItem, 2)
                    Loop
                    F = False
                    Node = DropFile(FileItem, FinalNode, F)
                Next
                EndUpdate()
            Else
                FileEnum.Reset()
                For Counter = 0 To Files.GetUpperBound(0)
                    FileEnum.MoveNext()
                Next
                InsertFile = False
                If Files.GetUpperBound(0) = 0 AndAlso mDropIntoFolders = False Then
                    Ref = New quadaRa.dtURL("")
                    FileEnum.Reset()
                    FileEnum.MoveNext()
                    Ref.FullURL = CType(FileEnum.Current, String)
                    Message = "Do you wish to update this Node?" & vbCrLf
                    Message = Message & vbCrLf & "             Node Title - " & FinalNode.Text
                    Message = Message & vbCrLf & "Current Web page - " & FinalNode.Url
                    Message = Message & vbCrLf & "    New Web page - " & Ref.Value
                    Message = Message & vbCrLf & vbCrLf & "Yes = to link node to this web page"
                    Message = Message & vbCrLf & "No  = to create new node for this page"
                    returnValue = CInt(MsgBox(Message, MsgBoxStyle.YesNoCancel))
                    If returnValue = MsgBoxResult.Cancel Then Exit Sub
                    If returnValue = MsgBoxResult.Yes Then InsertFile = True
                End If
                FileEnum.Reset()
                quadaRa.ProgServices.MouseHourGlass()
                BeginUpdate()
                For Counter = 0 To Files.GetUpperBound(0)
                    FileEnum.MoveNext()
                    FileItem = CType(FileEnum.Current, String)
                    Node = DropFile(FileItem, FinalNode, InsertFile)
                Next
                EndUpdate()
            End If
            quadaRa.ProgServices.EndTransaction("Drop URLs", "")
        End Sub


        Public Function DropFile(ByRef URL As String, ByRef FinalNode As MenuNode, Optional ByRef Insert As Boolean = False) As MenuNode
            Dim p As Integer
            Dim NewNode As MenuNode
            Dim NewRef As String
            Dim Result As Boolean
            Dim Node As MenuNode

            DropFile = Nothing
            'Convert url to relative address if possible
            NewRef = URL
            Result = quadaRa.Functions.URL.ToRelAddrOK(NewRef, MenuProperties.WebDirectory)
            If Result Then
                If FinalNode Is Nothing Then
                    NewNode = New MenuNode(MenuNode.MenuNodeType.Page)
                    NewNode.Url = NewRef
                    NewNode.Title = quadaRa.HTML.GetPageTitle(URL)
                    RootNode.Nodes.Add(NewNode)
                    DropFile = NewNode
                Else
                    If Insert Then
                        FinalNode.Url = NewRef
                        DropFile = FinalNode
                    Else
                        NewNode = New MenuNode(MenuNode.MenuNodeType.Page)
                        NewNode.Url = NewRef
                        NewNode.Title = quadaRa.HTML.GetPageTitle(URL)
                        If mDropIntoFolders And (Not FinalNode.NodeType = MenuNode.MenuNodeType.Page) Then
                            FinalNode.Nodes.Add(NewNode)
                        Else
                            Node = CType(FinalNode.Parent, MenuNode)
                            If Node Is Nothing Then
                                FinalNode.Nodes.Add(NewNode)
                            Else
                                p = Node.Nodes.IndexOf(FinalNode)
                                Node.Nodes.Insert(p + 1, NewNode)
                            End If
                        End If
                        DropFile = NewNode
                    End If
                End If
            End If
            If Not (DropFile Is Nothing) Then
                DropFile.SetNodes()
                DropFile.EnsureVisible()
            Else
                quadaRa.Functions.Msg.ProgErr("???", "Program error dropping files", MsgBoxStyle.OkOnly)
            End If
        End Function


        Private Function DropNode(ByVal DropedNode As MenuNode, ByVal FinalNode As MenuNode, ByVal Copy As Boolean) As Boolean
            Dim p As Integer
            Dim NewNode As MenuNode
            DropNode = False
            If FinalNode IsNot Nothing Then
                If DropedNode IsNot Nothing Then
                    ' A node moved onto itself or into its own branch would vanish with the branch.
                    If Not ixberoTreeNode.IsInBranch(FinalNode, DropedNode) OrElse (Copy AndAlso DropedNode IsNot FinalNode) Then
                        If Not DropedNode.NodeType = MenuNode.MenuNodeType.Root Then
                            DropNode = True
                            BeginUpdate()
                            Dim Node As MenuNode = CType(FinalNode.Parent, MenuNode)
                            NewNode = DropedNode.Clone(True)
                            If Node IsNot Nothing Then p = Node.Nodes.IndexOf(FinalNode)

                            Select Case FinalNode.NodeType
                                Case MenuNode.MenuNodeType.Page
                                    Node.Nodes.Insert(p + 1, NewNode)
                                Case MenuNode.MenuNodeType.Folder
                                    If Me.DropIntoFolders Then
                                        FinalNode.Nodes.Add(NewNode)
                                    Else
                                        Node.Nodes.Insert(p + 1, NewNode)
                                    End If
                                Case MenuNode.MenuNodeType.Root
                                    FinalNode.Nodes.Insert(0, NewNode)
                            End Select
                            ixberoTreeNode.SetExpand(DropedNode, NewNode)

                            If Not Copy Then
                                DropedNode.Remove()
                            End If
                            NewNode.SetNodes()
                            SelectedNode = NewNode
                            NewNode.EnsureVisible()
                            EndUpdate()
                        End If
                    End If
                End If
            End If
        End Function

        Public Function GetURLDisplayColour(ByVal FullUrl As String) As Color
            Dim Result As Boolean
            Dim Ref As String
            Dim p As Integer
            Dim Preloadfile As String
            Ref = FullUrl
            Result = quadaRa.Functions.URL.ToRelAddrOK(Ref, MenuProperties.WebDirectory)
            If RootNode Is Nothing Then
                Return Color.LightGray
            Else
                If RootNode.Url = Ref Then Return Color.LimeGreen
                If (MenuProperties.BannerPage = Ref) Then Return Color.LimeGreen
                If (MenuProperties.MainPage = Ref) Then Return Color.LimeGreen
                If (MenuProperties.GenMenuFileName = Ref) Then Return Color.LimeGreen
                'new 5.11
                p = InStrRev(MenuProperties.GenMenuFileName, ".", -1, CompareMethod.Text)
                If p > 0 Then
                    Preloadfile = Mid((MenuProperties.GenMenuFileName), 1, p - 1) & "_preload.html"
                Else
                    Preloadfile = "preload.html"
                End If
                If (Preloadfile = Ref) Then Return Color.LimeGreen
                If p > 0 Then
                    Preloadfile = Mid((MenuProperties.GenMenuFileName), 1, p - 1) & "_staticmenu.html"
                Else
                    Preloadfile = "_staticmenu.html"
                End If
                If (Preloadfile = Ref) Then Return Color.LimeGreen
                'end 6.01
                If mMenuDesignFile.FileName = FullUrl Then Return Color.RoyalBlue
                If Result Then
                    Result = FindURL(Ref, RootNode)
                    If Result Then  'Item in Menu
                        Return Color.LightGreen
                    Else
                        If InStr(LCase(Ref), ".htm", CompareMethod.Text) > 0 Then
                            Return WebTree.NotInMenuColour
                        Else
                            Return Color.White  'not in menu and not web page
                        End If
                    End If
                Else
                    Return Color.LightPink  'Url cannot be represented as relative address
                End If
            End If
        End Function

        Private Function FindURL(ByVal URL As String, ByVal Node As MenuNode) As Boolean
            If Not (Node Is Nothing) Then
                Dim Item As MenuNode
                For Each Item In Node.Nodes
                    If Item.Url = URL Then Return True
                    Dim Result As Boolean = FindURL(URL, Item)
                    If Result Then Return True
                Next
                Return False
            End If
        End Function


        Private Sub PrintTree(ByVal FileOut As Integer, ByVal FileName As String, ByVal StartNode As MenuNode, ByVal OutOpt As OutOpt, Optional ByVal Level As Integer = 0)
            Dim Node As MenuNode
            Dim NextN As MenuNode
            Dim BaseDir As String
            Select Case OutOpt
                Case OutOpt.Javascript
                Case OutOpt.Menu
                Case OutOpt.StaticMenu
                    If StartNode.NodeType = MenuNode.MenuNodeType.Root Then
                        PrintLine(FileOut, "<nobr>")
                    End If
                Case OutOpt.WebPage
            End Select
            Node = StartNode
            Do Until Node Is Nothing
                Select Case OutOpt
                    Case OutOpt.Javascript
                        If Not Node.ExcludedFromMenu Then
                            Node.PrintJavascript(FileOut, FileName, Level)
                        End If
                    Case OutOpt.Menu
                        Node.PrintMenu(FileOut, Level)
                    Case OutOpt.StaticMenu
                        If Not Node.ExcludedFromMenu Then
                            Node.PrintStaticMenu(FileOut, FileName, Level)
                        End If
                    Case OutOpt.WebPage
                        Node.PrintWebPage(FileOut, FileName)
                End Select
                NextN = CType(Node.FirstNode, MenuNode)
                Select Case OutOpt
                    Case OutOpt.Menu, OutOpt.WebPage
                        If Not (NextN Is Nothing) Then
                            PrintTree(FileOut, FileName, NextN, OutOpt, Level + 1)
                        End If
                    Case OutOpt.Javascript, OutOpt.StaticMenu
                        If Not Node.ExcludedFromMenu AndAlso Not (NextN Is Nothing) Then
                            PrintTree(FileOut, FileName, NextN, OutOpt, Level + 1)
                        End If
                End Select
                Node = CType(Node.NextNode, MenuNode)
            Loop
            If StartNode.NodeType = MenuNode.MenuNodeType.Root Then
                Select Case OutOpt
                    Case OutOpt.StaticMenu
                        PrintLine(FileOut, "</nobr>")
                    Case OutOpt.WebPage
                        BaseDir = MenuProperties.WebDirectory
                        If (mMenuProperties.BannerPage <> "") Then
                            PrintLine(FileOut, "<a href=" & Chr(34) & quadaRa.Functions.URL.ToRelAddr(BaseDir & mMenuProperties.BannerPage, FileName) & Chr(34) & _
                            ">" & quadaRa.Functions.URL.ConvertBackSlash(mMenuProperties.BannerPage) & "</a>")
                        End If
                        If (mMenuProperties.MainPage <> "") Then
                            PrintLine(FileOut, "<a href=" & Chr(34) & quadaRa.Functions.URL.ToRelAddr(BaseDir & mMenuProperties.MainPage, FileName) & Chr(34) & _
                            ">" & quadaRa.Functions.URL.ConvertBackSlash(mMenuProperties.MainPage) & "</a>")
                        End If
                End Select
            End If
        End Sub


        Private Sub GenerateMenu()
            Dim FileIn As Integer
            Dim FileOut As Integer
            Dim Preload As String
            Dim StatusVal As String
            Dim FileName As String
            Dim Menu As String
            Dim Spaces As String
            Dim StyleNo As String
            Dim MenuDir As String
            Dim Window As String
            Dim pk As Single
            Dim URL As quadaRa.dtFile = New quadaRa.dtFile("")
            Dim ImageDir As String

            Spaces = mMenuProperties.GenMenuFileName
            ImageDir = mMenuProperties.WebImageDirectory
            MenuDir = mMenuProperties.WebDirectory
            'Get Web dir and menu directories
            If Spaces = "" Then
                quadaRa.Functions.Msg.ProgErr("#032E", "Unable to Generate Menu" & vbCrLf & _
                "File name for menu not set", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            Menu = mMenuProperties.WebDirectory
            If Menu = "" Then
                quadaRa.Functions.Msg.ProgErr("#033E", "Unable to Generate Menu as Web Site Directory not set", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            URL.Value = quadaRa.Functions.URL.ConvertForwardSlash(Menu & Spaces)
            If mMenuDesignFile.FileName = URL.Value Then
                quadaRa.Functions.Msg.ProgErr("#034E", "Unable to Generate Menu as File name for menu is invalid", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            Window = URL.Value
            Preload = quadaRa.Functions.URL.ToRelAddr(MenuDir & ImageDir, Window)
            quadaRa.ProgServices.DisplayStatusText = "Generating Menu..."
            StyleNo = Trim(Str(mStyle.MenuStyleNo))
            FileName = quadaRa.Functions.File.AppResources & "\javamaster" & StyleNo & ".htm"
            FileIn = FreeFile()
            Try
                FileOpen(FileIn, FileName, OpenMode.Input, OpenAccess.Read)
            Catch E As Exception
                quadaRa.Functions.Msg.FileErr("#007E", "Installation Error - Unable to read javascript master" & StyleNo & ".htm", E)
                Exit Sub
            End Try
            FileOut = FreeFile()
            Try
                FileOpen(FileOut, URL.Value, OpenMode.Output)
            Catch E As Exception
                FileClose(FileIn)
                quadaRa.Functions.Msg.FileErr("#006E", "Unable to write to " & mMenuProperties.GenMenuFileName, E)
                Exit Sub
            End Try
            ReadFirstSection(FileIn, FileOut)
            PrintTree(FileOut, URL.Value, RootNode, OutOpt.Javascript)
            ReadSecondSection(FileIn, FileOut, URL.Value)
            CreateFrame(FileOut, URL.Value, URL.NameWithoutExt & "_preload.html", URL.NameWithoutExt & "_staticmenu.html")
            FileClose(FileOut)
            FileClose(FileIn)
            If Me.MenuProperties.CompressionOn Then
                pk = quadaRa.HTMLfile.Compress(Menu & Spaces)
            End If
            quadaRa.ProgServices.DisplayStatusText = "Writing Menu images"
            CopyImages()
            StatusVal = (URL.FileDirectory & "\" & URL.NameWithoutExt & "_preload.html")
            ReadPreLoad(quadaRa.Functions.File.AppResources & "\preload.html", StatusVal, URL.NameWithoutExt & "_staticmenu.html", Preload)
            quadaRa.ProgServices.DisplayStatusText = "Writing Static_menu.html"
            StatusVal = (URL.FileDirectory & "\" & URL.NameWithoutExt & "_staticmenu.html")
            FileOut = FreeFile()
            Try
                FileOpen(FileOut, StatusVal, OpenMode.Output)
            Catch E As Exception
                FileClose(FileIn)
                quadaRa.Functions.Msg.FileErr("#006E", "Unable to open file ", E)
                Exit Sub
            End Try
            PrintLine(FileOut, quadaRa.HTML.WriteHead("", "pageFrame", Menu, quadaRa.Functions.URL.RelToFull(Menu, mStyle.BackGroundImage), mStyle.ColourBackgroundHEX, "Static Menu"))
            PrintTree(FileOut, URL.Value, RootNode, OutOpt.StaticMenu)
            PrintLine(FileOut, "<small>For use where a browser lacks the ability to process JavaScript</small><p>")
            PrintLine(FileOut, quadaRa.HTML.WriteTail("Updated " & quadaRa.ProgServices.DateStamp & " - </strong>Created using <a href='http://www.menu-designer.example/' target='_blank'>Menu Designer</a>"))
            FileClose(FileOut)
            quadaRa.ProgServices.DisplayStatusText = "Writing Xref files"
            quadaRa.ProgServices.DisplayStatusText = "Done"
        End Sub

        Private Sub CreateFrame(ByVal FileOut As Integer, ByVal BaseFileName As String, ByVal PreloadFile As String, ByVal StaticMenuFile As String)
            Dim Menu As String
            Dim BannerSup As Boolean
            Dim BannerSizeP As Boolean
            Dim BannerSize As Integer
            Dim BannerReSize As Boolean
            Dim BannerScrolling As String
            Dim MenuSize As Integer
            Dim BaseDir As String
            Dim MenuSizeP As Boolean
            Dim FrameBorder As Boolean
            Dim FrameSpacing As Integer
            Dim MenuScrolling As String
            Dim MainPage As String
            Dim BannerPage As String
            Dim MenuDir As String
            Dim ImageDir As String
            Dim menutop As String
            Dim sizes As Boolean
            Dim Cols As Boolean
            Dim Temp As String
            Dim Frame As String
            Dim rel As String
            Dim file As String

            Menu = mMenuProperties.GenMenuFileName
            BaseDir = mMenuProperties.WebDirectory
            BannerSizeP = mStyle.BannerFramePercent
            BannerSup = mStyle.BannerFullWidth
            BannerSize = mStyle.BannerFrameSize
            BannerReSize = mStyle.BannerResize
            BannerScrolling = mStyle.BannerFrameScrolling
            MenuSize = mStyle.MenuPageFrameSize
            MenuDir = mMenuProperties.WebDirectory
            MenuSizeP = mStyle.MenuPageFramePercent
            FrameBorder = mStyle.FrameSetBorder
            FrameSpacing = mStyle.FrameSetSpacing
            MenuScrolling = mStyle.MenuPageFrameScrolling
            MainPage = quadaRa.Functions.URL.ToRelAddr(MenuDir & mMenuProperties.MainPage, BaseFileName)
            BannerPage = quadaRa.Functions.URL.ToRelAddr(MenuDir & mMenuProperties.BannerPage, BaseFileName)
            ImageDir = mMenuProperties.WebImageDirectory
            menutop = quadaRa.Functions.URL.ToRelAddr(MenuDir & ImageDir, BaseFileName)
            file = mMenuDesignFile.FileName
            sizes = Not BannerSizeP
            Cols = Not MenuSizeP
            Dim W As Boolean = BannerSup
            If Not HasBanner Then
                W = True
            End If
            Dim T As Boolean = Not W

            Dim href As String
            Dim node As MenuNode
            If W Then
                If HasBanner Then
                    href = quadaRa.HTML.WriteFrameSet(W, BannerSize, sizes, FrameBorder, FrameSpacing, "start()")
                    PrintLine(FileOut, href)
                    href = quadaRa.HTML.WriteFrame("banner", BannerReSize, BannerScrolling, "pageFrame", BannerPage)
                    PrintLine(FileOut, href)
                    href = quadaRa.HTML.WriteFrameSet(T, MenuSize, Cols, FrameBorder, FrameSpacing, "")
                    PrintLine(FileOut, href)
                Else
                    href = quadaRa.HTML.WriteFrameSet(T, MenuSize, Cols, FrameBorder, FrameSpacing, "start()")
                    PrintLine(FileOut, href)
                End If
                href = quadaRa.HTML.WriteFrame("treeFrame", True, MenuScrolling, "pageFrame", PreloadFile)
                PrintLine(FileOut, href)
                href = quadaRa.HTML.WriteFrame("pageFrame", True, "auto", "_self", MainPage)
                PrintLine(FileOut, href)
            Else
                href = quadaRa.HTML.WriteFrameSet(W, MenuSize, Cols, FrameBorder, FrameSpacing, "start()")
                PrintLine(FileOut, href)
                href = quadaRa.HTML.WriteFrame("treeFrame", True, MenuScrolling, "pageFrame", PreloadFile)
                PrintLine(FileOut, href)
                href = quadaRa.HTML.WriteFrameSet(T, BannerSize, sizes, FrameBorder, FrameSpacing, "")
                PrintLine(FileOut, href)
                href = quadaRa.HTML.WriteFrame("banner", True, BannerScrolling, "pageFrame", BannerPage)
                PrintLine(FileOut, href)
                href = quadaRa.HTML.WriteFrame("pageFrame", True, "auto", "_self", MainPage)
                PrintLine(FileOut, href)
            End If

            If HasBanner Then
                PrintLine(FileOut, "  </frameset>")
            End If
            PrintLine(FileOut, "  <noframes>")
            PrintLine(FileOut, "  <body>")
            PrintLine(FileOut, "  <strong>")
            PrintLine(FileOut, "  " & mStyle.FrameNoFrameText)
            PrintLine(FileOut, "  <br>If you are viewing this text, your browser lacks the ability to read")
            PrintLine(FileOut, "  frames.&nbsp; Don't worry, you can still enjoy our site.&nbsp; All the pages")
            PrintLine(FileOut, "  can be viewed by going to this &nbsp;<a href=" & Chr(34) & StaticMenuFile & Chr(34) & ">static menu</a></strong>")
            Frame = quadaRa.Functions.File.AppPath & "/images/"
            Temp = Dir(Frame & "img*.gif")
            PrintLine(FileOut, "<hr><p>")
            Do While Temp <> ""
                PrintLine(FileOut, "<img border=" & Chr(34) & "0" & Chr(34) & " src=" & Chr(34) & menutop & "/" & Temp & Chr(34) & ">")
                Temp = Dir()
            Loop
            mStyle.SymbolImgLink(FileOut, menutop & "/")

            For Each node In Me.Nodes
                node.SymbolImgLink(FileOut, menutop & "/")
            Next

            PrintLine(FileOut, "</p>")

            rel = quadaRa.Functions.URL.ToRelAddr(file, BaseDir & Menu)
            PrintLine(FileOut, "<p><small>Menu file: <a href=" & Chr(34) & rel & Chr(34) & ">" & rel & "</small></p>")

            PrintLine(FileOut, "  </body>")
            PrintLine(FileOut, "  </noframes>")
            PrintLine(FileOut, "</frameset>")
            PrintLine(FileOut, "</html>")
        End Sub


        Private Sub ReadPreLoad(ByVal InFile As String, ByVal OutFile As String, ByVal StaticMenuFile As String, ByVal ImageDirectory As String)
            Dim FileIn As Integer
            Dim FileOut As Integer
            Dim Line As String
            Dim node As MenuNode
            Dim E As Exception


            Try
                FileIn = FreeFile()
                FileOpen(FileIn, InFile, OpenMode.Input)
            Catch E
                FileClose(FileIn)
                quadaRa.Functions.Msg.FileErr("Generate", "Unable to open file ", E)
                Exit Sub
            End Try
            Try
                FileOut = FreeFile()
                FileOpen(FileOut, OutFile, OpenMode.Output)
            Catch E
                FileClose(FileIn)
                FileClose(FileOut)
                quadaRa.Functions.Msg.FileErr("Generate", "Unable to open file ", E)
                Exit Sub
            End Try
            Line = ""
            Do Until EOF(FileIn)
                Line = LineInput(FileIn)
                If InStr(Line, "<! Insert images in here") > 0 Then
                    mStyle.SymbolImgLink(FileOut, ImageDirectory & "/")
                    For Each node In Nodes
                        node.SymbolImgLink(FileOut, ImageDirectory & "/")
                    Next
                End If
                Line = SubTexT(Line, "href='static_menu.html'", "href='" & StaticMenuFile & "'")
                PrintLine(FileOut, Line)
            Loop
            FileClose(FileIn)
            FileClose(FileOut)
        End Sub

        Private Sub ReadFirstSection(ByVal FileIn As Integer, ByVal FileOut As Integer)
            Dim Line As String
            Dim IncludeDateStamp As Boolean
            Dim IncludeWhole As Boolean
            Dim Text As String = mMenuProperties.HeadHTML
            Dim StatusVal As String = mMenuProperties.StatusBar
            IncludeDateStamp = mStyle.MenuPageDateStamp
            IncludeWhole = mStyle.FrameSetForceWholeWindow
            Dim TextSize As Integer
            Dim FixedTextSize As Boolean
            Dim SizeText As String
            Dim DateStamp As String = quadaRa.ProgServices.DateStamp
            'Read and Write File
            TextSize = mStyle.MenuPageRelTextSize
            Line = ""
            Do Until (EOF(FileIn)) Or (Mid(Line, 1, 8) = "// SSSSS")
                Line = LineInput(FileIn)
                FixedTextSize = mStyle.MenuPageFixedTextSizeOn
                If FixedTextSize Then
                    'Use fixedsize
                    Line = SubTexT(Line, "SIZE=" & Chr(34) & " + omenTreeFontSize + " & Chr(34), " STYLE='font-size:" & Trim(Str(mStyle.MenuFixedTextSize)) & "pt' ")
                End If
                If IncludeDateStamp Then
                    SizeText = "  outputFrame.write(" & Chr(34) & "<hr><p><small><strong>" & _
                        "Updated " & DateStamp & " - </strong>" & _
                        "Created using Menu Designer from <a href='http://www.menu-designer.example/'>quadaRa</a>" & _
                    "</small></p>\n" & Chr(34) & ");"
                    Line = SubTexT(Line, "// DATESTAMP", SizeText)
                End If
                Line = SubTexT(Line, "#STATUS BAR TEXT", StatusVal)
                If IncludeWhole Then Line = SubTexT(Line, "// MAKE WHOLE WINDOW", "   if (self != top) top.location = self.location;")
                If Not (Text = "") Then
                    Line = SubTexT(Line, "// HEADING INFORMATION", "outputFrame.write(" & Chr(34) & MenuNode.ScriptString(Text) & Chr(34) & ")")
                End If
                Line = SubTexT(Line, "<title>TITLE of FRAME</title>", "<title>" & StatusVal & "</title>")
                Line = SubTexT(Line, "<TITLE>Menu Designer</TITLE>", "<TITLE>" & StatusVal & "</TITLE>")
                PrintLine(FileOut, Line)
            Loop
        End Sub


        Private Sub ReadSecondSection(ByVal FileIn As Integer, ByVal FileOut As Integer, ByVal FileName As String)
            Dim Scripts As String
            Dim Line As String
            Dim MenuName As String = mMenuProperties.GenMenuFileName
            Dim OpenSym As String
            Dim ClosedSym As String
            Dim Doc As String
            Dim BaseDir As String = mMenuProperties.WebDirectory
            Dim MenuDir As String = mMenuProperties.WebImageDirectory & "/"
            Dim MainPage As String
            Dim BannerPage As String
            Dim PlusMinusBool As Boolean
            Dim Key As String
            Dim Prefix As String
            Dim Suffix As String
            Dim MainRel As String
            Dim imageDir As String
            Dim bannerRel As String

            mStyle.SymbolNames(Doc, ClosedSym, OpenSym)

            BannerPage = mMenuProperties.BannerPage
            PlusMinusBool = mStyle.DarkBack

            Prefix = mMenuProperties.Prefix
            Suffix = mMenuProperties.Suffix
            MainPage = mMenuProperties.MainPage

            Key = GetSetting("Menu Designer", "Valid", "RegCompany", "")
            Scripts = Key & ", azbxcyeval, " & mStyle.FrameKeyWords
            Line = ""

            Do Until (EOF(FileIn)) Or (Mid(Line, 1, 8) = "// EEEEE")
                Line = LineInput(FileIn)
            Loop
            PrintLine(FileOut, Line)
            imageDir = quadaRa.Functions.URL.ToRelAddr(BaseDir & MenuDir, FileName)

            bannerRel = quadaRa.Functions.URL.ToRelAddr(BaseDir & BannerPage, FileName)
            MainRel = quadaRa.Functions.URL.ToRelAddr(BaseDir & MainPage, FileName)

            Do Until EOF(FileIn)
                Line = LineInput(FileIn)
                If InStr(1, Line, "// START OF FRAME", CompareMethod.Text) = 1 Then Exit Do
                Line = SubTexT(Line, "<!  COMPANY NAME >", "<meta name='KEYWORDS' content='Menu-Designer, quadaRa, " & Scripts & "'>")
                Line = SubTexT(Line, "<!  DESCRIPTION >", "<meta name='DESCRIPTION' content='" & mStyle.FrameNoFrameText & "'>")
                Line = SubTexT(Line, "<p>Prefix text</p>", Prefix)
                Line = SubTexT(Line, "<p>Suffix text</p>", Suffix)
                Line = SubTexT(Line, "graphics/folder/", imageDir)

                If Not OpenSym = "" Then Line = SubTexT(Line, "foldclosed.gif", OpenSym)
                If Not ClosedSym = "" Then Line = SubTexT(Line, "foldopen.gif", ClosedSym)
                If Not Doc = "" Then Line = SubTexT(Line, "doc1.gif", Doc)
                If PlusMinusBool Then
                    Line = SubTexT(Line, "'img-branch-cont-0.gif';", "'img-branch-cont-1.gif';")
                    Line = SubTexT(Line, "'img-branch-end-0.gif';", "'img-branch-end-1.gif';")
                    Line = SubTexT(Line, "'img-plus-cont-0.gif';", "'img-plus-cont-1.gif';")
                    Line = SubTexT(Line, "'img-plus-end-0.gif';", "'img-plus-end-1.gif';")
                    Line = SubTexT(Line, "'img-minus-cont-0.gif';", "'img-minus-cont-1.gif';")
                    Line = SubTexT(Line, "'img-minus-end-0.gif';", "'img-minus-end-1.gif';")
                    Line = SubTexT(Line, "'img-vert-line-0.gif';", "'img-vert-line-1.gif';")
                End If
                Line = SubTexTFull(Line, "backgroundColor = ", "  backgroundColor = '#" & mStyle.ColourBackgroundHEX & "';")
                Line = SubTexTFull(Line, "backgroundImage = '';", "  backgroundImage = '" & mStyle.BackGroundImage & "';")
                Line = SubTexTFull(Line, "textColor = ", "  textColor = '#" & mStyle.ColourTextHEX & "';")
                Line = SubTexTFull(Line, " linkColor = ", "  linkColor  = '#" & mStyle.ColourLinkHEX & "';")
                Line = SubTexTFull(Line, "aLinkColor = ", "  aLinkColor  = '#" & mStyle.ColourActiveLinkHEX & "';")
                Line = SubTexTFull(Line, "vLinkColor = ", "  vLinkColor  = '#" & mStyle.ColourVisitedLinkHEX & "';")
                PrintLine(FileOut, Line)
            Loop

        End Sub

        Private Function SubTexT(ByRef line As String, ByRef FindText As String, ByRef NewTexT As String) As String
            Dim p As Integer
            SubTexT = line
            p = InStr(1, line, FindText, CompareMethod.Text)
            If p > 0 Then
                SubTexT = Mid(line, 1, p - 1) & NewTexT & Mid(line, p + Len(FindText))
            End If
        End Function

        Private Function SubTexTFull(ByRef line As String, ByRef FindText As String, ByRef NewTexT As String) As String
            Dim p As Integer
            SubTexTFull = line
            p = InStr(1, line, FindText, CompareMethod.Text)
            If p > 0 Then
                SubTexTFull = NewTexT
            End If
        End Function

        Private Sub CopyImages()
            Dim FromD As String
            Dim BaseDir As String
            Dim FileEx As String
            Dim OpenSym As String
            Dim ClosedSym As String
            Dim MenuDir As String
            Dim FileName As String
            Dim Spaces As String
            Dim p As Integer
            Dim E As Exception

            Spaces = mMenuProperties.GenMenuFileName
            BaseDir = mMenuProperties.WebDirectory
            MenuDir = mMenuProperties.WebImageDirectory
            If MenuDir = "" Then
                quadaRa.Functions.Msg.ProgErr("#035E", "Image Directory not set, cannot copy image files", MsgBoxStyle.OkOnly)
                Exit Sub
            End If
            If Dir(BaseDir & MenuDir, vbDirectory) = "" Then
                quadaRa.Functions.Msg.ProgErr("#054E", "Image directory does not exist - " & BaseDir & MenuDir & vbCrLf & _
                "Unable to copy images", MsgBoxStyle.OkOnly)
                Exit Sub
            End If

            FromD = quadaRa.Functions.File.AppPath & "\images\"

            FileEx = Dir(FromD & "img*.gif")
            quadaRa.ProgServices.DisplayStatusText = "Copying Images to " & mMenuProperties.WebDirectory & mMenuProperties.WebImageDirectory
            MenuDir = MenuDir & "\"
            Do Until FileEx = ""
                FileCopy(FromD & FileEx, BaseDir & MenuDir & FileEx)
                FileEx = Dir()
            Loop
            'Copy image files
            mStyle.Symbols(FileName, OpenSym, ClosedSym)

            p = InStrRev(OpenSym, "\", -1, CompareMethod.Text) + 1
            Try
                FileCopy(OpenSym, BaseDir & MenuDir & Mid(OpenSym, p))
            Catch E
                quadaRa.Functions.Msg.FileErr("Generate", "Error copying image file", E)
            End Try
            p = InStrRev(ClosedSym, "\", -1, CompareMethod.Text) + 1
            Try
                FileCopy(ClosedSym, BaseDir & MenuDir & Mid(ClosedSym, p))
            Catch
            End Try

            p = InStrRev(FileName, "\", -1, CompareMethod.Text) + 1
            Try
                FileCopy(FileName, BaseDir & MenuDir & Mid(FileName, p))
            Catch E
                quadaRa.Functions.Msg.FileErr("Generate", "Error copying image file", E)
            End Try

            Try
                FileCopy(FromD & "z_new.gif", BaseDir & MenuDir & "z_new.gif")
            Catch E
                quadaRa.Functions.Msg.FileErr("Generate", "Error copying image file", E)
            End Try
            CopyNodeSymbols(RootNode, quadaRa.Functions.File.AppPath & "\images\", BaseDir & MenuDir)
        End Sub

        Private Sub CopyNodeSymbols(ByVal StartNode As MenuNode, ByVal FromDir As String, ByVal ToDir As String)
            Dim Node As MenuNode
            If (StartNode Is Nothing) Then Exit Sub
            If StartNode.OpenName <> "" Then
                Try
                    FileCopy(StartNode.OpenSymbol, ToDir & StartNode.OpenName)
                Catch

                End Try
            End If
            If StartNode.ClosedName <> "" Then
                Try
                    FileCopy(StartNode.ClosedSymbol, ToDir & StartNode.ClosedName)
                Catch

                End Try
            End If
            For Each Node In StartNode.Nodes
                CopyNodeSymbols(Node, FromDir, ToDir)
            Next
        End Sub

        Public Sub Import()
            MsgBox("Not implemented")
        End Sub
        Public Structure StatusStr
            Dim NoBad As Integer
            Dim NoUnsafe As Integer
            Dim NoNew As Integer
            Dim NoPages As Integer
            Dim NoFolders As Integer
            Dim NoExternal As Integer
            Dim NoExcluded As Integer
            Dim NoOutsideBase As Integer
            Dim NoBadStyleSyms As Integer
            Dim NoBadNodeSyms As Integer
        End Structure

        Private Sub mMenuDesignFile_FileNameChanged(ByVal NewName As String) Handles mMenuDesignFile.FileNameChanged
            RaiseEvent FileNameChanged(NewName)
        End Sub

    End Class

End Namespace
