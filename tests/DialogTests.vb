Imports System.Reflection
Imports MenuDesigner
Imports MenuDesigner.ixberoThisApp
Imports quadaRa

''' <summary>
''' The property dialogs as the program opens them: a frmEditForm whose panel is filled with ep
''' editors by a node, the menu style, the menu properties, the preferences or the undo history,
''' shown with ShowDialog. A timer plays the user: it types into the editors, closes the dialog
''' (closing validates the editors, whose handlers write the values back) and presses OK on any
''' message box.
''' </summary>
Public Class DialogTests
    Inherits ProgramSetup

    ''' <summary>
    ''' Shows the dialog modally. One timer runs Act and closes the dialog; another presses OK on
    ''' every message box (Mono does not tick a timer while its own tick runs). Returns the number
    ''' of message boxes. After ten seconds all is cancelled, so a fault fails the test instead of
    ''' hanging it.
    ''' </summary>
    Private Shared Function Run(ByVal EditForm As frmEditForm, ByVal Act As Action) As Integer
        Dim Boxes, Ticks As Integer
        Dim User As New Timer With {.Interval = 100}
        Dim Watch As New Timer With {.Interval = 100}
        AddHandler User.Tick, Sub()
                                  User.Stop()
                                  Act()
                                  EditForm.Close()
                              End Sub
        AddHandler Watch.Tick, Sub()
                                   Ticks += 1
                                   If Ticks > 100 Then EditForm.Enabled = False
                                   For Each F As Form In Application.OpenForms.Cast(Of Form).ToArray()
                                       If F.GetType.Name = "MessageBoxForm" Then Boxes += 1 : F.Close()
                                   Next
                                   If Ticks > 100 Then EditForm.DialogResult = DialogResult.Cancel
                               End Sub
        User.Start()
        Watch.Start()
        EditForm.ShowDialog()
        User.Dispose()
        Watch.Dispose()
        Return Boxes
    End Function

    ''' <summary>
    ''' Types Text into the editor labelled Label, the last one when two share the label.
    ''' </summary>
    Private Shared Sub Type(ByVal Panel As Panel, ByVal Label As String, ByVal Text As String)
        Dim Found As epPanel = Nothing
        For Each C As Control In Panel.Controls
            If TypeOf C Is epPanel AndAlso CType(C, epPanel).LabelText = Label Then Found = CType(C, epPanel)
        Next
        For Each C As Control In Found.PanelRight.Controls
            If TypeOf C Is TextBoxBase OrElse TypeOf C Is ComboBox Then C.Text = Text : Exit For
        Next
    End Sub

    <Fact>
    Public Sub NodePropertiesAreWrittenToTheNode()
        Dim Tree As New MenuTree(New Panel)
        Tree.AddRoot()
        Dim Page As MenuNode = Tree.AddPage()
        Page.MouseOverText = "Old text"
        Dim EditForm As New frmEditForm("Edit Properties", "Node")
        Page.CreatePropertiesMenu(EditForm.Panel)
        Assert.Equal(0, Run(EditForm, Sub()
                                          Type(EditForm.Panel, "Title", "Home")
                                          Type(EditForm.Panel, "Bold", "Yes")
                                          Type(EditForm.Panel, "Target", "_top")
                                          Type(EditForm.Panel, "Mouse Over", "")
                                      End Sub))
        Page.ValidatePropertiesMenu(EditForm.Panel)
        Assert.Equal("Home", Page.Title)
        Assert.True(Page.Bold)
        Assert.Equal("_top", Page.Target)
        Assert.Equal("", Page.MouseOverText)
    End Sub

    ''' <summary>
    ''' A menu made without a banner has banner size 0, which its disabled Height editor holds as
    ''' invalid; the dialog must still close, and the menu frame's scrolling must be kept.
    ''' </summary>
    <Fact>
    Public Sub MenuStyleClosesWithoutBannerAndKeepsMenuFrameScrolling()
        Dim Tree As New MenuTree(New Panel)
        Tree.AddRoot()
        Tree.MenuStyle.BannerSize = 0
        Dim EditForm As New frmEditForm("Menu Style", "Style")
        Tree.MenuStyle.CreatePropertiesMenu(EditForm.Panel)
        Assert.Equal(0, Run(EditForm, Sub()
                                          Type(EditForm.Panel, "Scrolling", "no")
                                          Type(EditForm.Panel, "Spacing", "7")
                                      End Sub))
        Assert.Equal("no", Tree.MenuStyle.MenuPageFrameScrolling)
        Assert.Equal(7, Tree.MenuStyle.FrameSetSpacing)
    End Sub

    <Fact>
    Public Sub MenuPropertiesKeepChangesAndClearedFields()
        Dim Tree As New MenuTree(New Panel)
        Tree.AddRoot()
        Dim Props As MenuProperties = Tree.MenuProperties
        Props.WebDirectory = NewFolder() & "\"
        System.IO.Directory.CreateDirectory(Props.WebDirectory & "images")
        Props.WebImageDirectory = "images"
        Props.UserImagesDirectory = NewFolder() & "\"
        Dim EditForm As New frmEditForm("Menu Properties", "MenuProps")
        Props.CreatePropertiesMenu(EditForm.Panel)
        Assert.Equal(0, Run(EditForm, Sub()
                                          Type(EditForm.Panel, "Compression", "Yes")
                                          Type(EditForm.Panel, "Status Bar", "")
                                          Type(EditForm.Panel, "User Images", "")
                                          Type(EditForm.Panel, "Images", "")
                                      End Sub))
        Assert.True(Props.CompressionOn)
        Assert.Equal("", Props.StatusBar)
        Assert.Equal("", Props.UserImagesDirectory)
        Assert.Equal("", Props.WebImageDirectory)
    End Sub

    ''' <summary>
    ''' The shipped sample's properties are valid where it lies, so its dialog closes; a main
    ''' page that does not exist is questioned once and kept.
    ''' </summary>
    <Fact>
    Public Sub SamplePropertiesCloseAndAMissingPageIsQuestioned()
        Dim Undo As New UnDoReDo(5, New MenuItem, New MenuItem, New ToolBarButton, New ToolBarButton)
        Dim Tree As New MenuTree(New Panel)
        Assert.True(Tree.MenuOpenSample())
        Undo.Dispose()
        Dim EditForm As New frmEditForm("Menu Properties", "MenuProps")
        Dim Props As MenuProperties = Tree.MenuProperties
        Props.CreatePropertiesMenu(EditForm.Panel)
        Dim Questions As Integer = Run(EditForm, Sub() Type(EditForm.Panel, "Main Page", "nopage.htm"))
        ' Closing the design releases the shipped file that it holds locked while open.
        Tree.Close()
        Assert.Equal(1, Questions)
        Assert.Equal("nopage.htm", Props.MainPage)
    End Sub

    <Runtime.InteropServices.DllImport("libX11")>
    Private Shared Function XSetInputFocus(ByVal Display As IntPtr, ByVal Window As IntPtr, ByVal RevertTo As Integer, ByVal Time As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The symbols are read behind a progress window while the symbol dialog opens over the
    ''' style dialog, which has the focus as a window manager gives it (here the test gives it).
    ''' </summary>
    <Fact>
    Public Sub ProgressWindowGoesOnceTheSymbolsAreRead()
        Dim Tree As New MenuTree(New Panel)
        Tree.AddRoot()
        Dim EditForm As New frmEditForm("Menu Style", "Style")
        Tree.MenuStyle.CreatePropertiesMenu(EditForm.Panel)
        Dim Symbol As epSymbolFile = EditForm.Panel.Controls.OfType(Of epSymbolFile).First
        Dim Picker As New Timer With {.Interval = 100}
        AddHandler Picker.Tick, Sub()
                                    For Each F As SymbolDialog In Application.OpenForms.OfType(Of SymbolDialog).ToArray
                                        F.DialogResult = DialogResult.Cancel
                                    Next
                                End Sub
        Picker.Start()
        Run(EditForm, Sub()
                          Dim X11 As System.Type = GetType(Form).Assembly.GetType("System.Windows.Forms.XplatUIX11")
                          XSetInputFocus(X11.GetField("DisplayHandle", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing), EditForm.Handle, 2, IntPtr.Zero)
                          Symbol.GetType.GetMethod("ButtonPress", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Symbol, Nothing)
                      End Sub)
        Picker.Dispose()
        Assert.Empty(Application.OpenForms.OfType(Of ProgressBar))
    End Sub

    <Fact>
    Public Sub PreferenceIsReadAtTheNextStart()
        Dim Prefs As New Preferences()
        Dim Wanted As Boolean = Not Prefs(Preferences.Type.DropIntoFolders)
        Dim EditForm As New frmEditForm("User Preferences", "Pref")
        Prefs.CreatePropertiesMenu(EditForm.Panel)
        Assert.Equal(0, Run(EditForm, Sub() Type(EditForm.Panel, "Drop into Folders", CStr(Wanted))))
        Assert.Equal(Wanted, (New Preferences())(Preferences.Type.DropIntoFolders))
    End Sub

    ''' <summary>
    ''' A new maximum is applied once, with one notice, and kept for the next start.
    ''' </summary>
    <Fact>
    Public Sub MaximumUndosIsAppliedOnceAndKept()
        Dim Undo As New UnDoReDo(5, New MenuItem, New MenuItem, New ToolBarButton, New ToolBarButton)
        Try
            Dim Wanted As String = If(Config.GetSetting(ProgServices.ProgramName, "apiUnDoReDo", "No") = "7", "8", "7")
            Dim EditForm As New frmEditForm(ProgServices.ProgramName, "UNDO")
            Undo.CreatePropertiesMenu(EditForm.Panel)
            Assert.Equal(1, Run(EditForm, Sub() Type(EditForm.Panel, "Maximum no of Undos", Wanted)))
            Assert.Equal(Wanted, Config.GetSetting(ProgServices.ProgramName, "apiUnDoReDo", "No"))
        Finally
            Undo.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub EditFormOpensAtTheSizeItWasClosedAt()
        Dim First As New frmEditForm("Size", "DialogTests")
        Run(First, Sub() First.Size = New Size(600, 400))
        Dim Width As Integer
        Dim Second As New frmEditForm("Size", "DialogTests")
        Run(Second, Sub() Width = Second.Width)
        Assert.Equal(600, Width)
    End Sub

    ''' <summary>
    ''' Mono hands the page to the program named by MONO_HELP_VIEWER; touch stands in for a
    ''' browser and creates the page it is given.
    ''' </summary>
    <Fact>
    Public Sub HelpButtonOpensTheCallersPage()
        Dim Page As String = NewFolder() & "/menustyle.htm"
        Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", "touch")
        Try
            Dim EditForm As New frmEditForm("Menu Style", "Style")
            EditForm.HelpFile = Page
            Run(EditForm, Sub() CType(EditForm.Controls("btnHelp"), Button).PerformClick())
        Finally
            Environment.SetEnvironmentVariable("MONO_HELP_VIEWER", Nothing)
        End Try
        For i As Integer = 1 To 50
            If System.IO.File.Exists(Page) Then Exit For
            Threading.Thread.Sleep(100)
        Next
        Assert.True(System.IO.File.Exists(Page))
    End Sub

End Class
