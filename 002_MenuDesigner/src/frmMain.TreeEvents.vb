Imports quadaRa
Imports quadaRa.ProgServices
Imports quadaRa.Functions
Imports quadaRa.ixberoWebSite
Imports System.ComponentModel
Imports MenuDesigner.ixberoThisApp
Imports quadaRa.ixberoHTML

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Menu Process - Edit"

    ''' <summary>
    ''' The edit handlers in this region share one shape. Each acts on the selected node, calls
    ''' EndTransaction with a label for the step, and then refreshes MDProperties so the properties
    ''' view matches the changed node. With no selected node each one does nothing, so a call from
    ''' the popup menu with nothing selected has no effect.
    ''' </summary>
    Private Sub MenuEditConvertFP_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuEditConvertFP.Click
        ' Convert file pathname

        If Not MenuTree.SelectedNode Is Nothing Then
            Dim currentNode As MenuNode

            currentNode = MenuTree.SelectedNode
            currentNode.ConvertFP()
            ' EndTransaction is called only after ConvertFP has changed the node, so the step it
            ' closes already contains the conversion.
            EndTransaction("Convert F<>P", "")

            MDProperties.UpdateDisplayStatus()
        End If
    End Sub

    Private Sub MenuEditSortAsc_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MenuEditSortAsc.Click
        ' Sort Ascending

        If Not MenuTree.SelectedNode Is Nothing Then
            Dim currentNode As MenuNode

            currentNode = MenuTree.SelectedNode
            ' This handler follows the same pattern as the conversion handler, using SortAscending
            ' and the label "Sort Ascending".
            currentNode.SortAscending()
            EndTransaction("Sort Ascending", "")

            MDProperties.UpdateDisplayStatus()
        End If
    End Sub

    Private Sub MenuEditSortDes_Click(ByVal sender As Object, ByVal e As System.EventArgs) _
            Handles MenuEditSortDes.Click
        ' Sort Descending

        If Not MenuTree.SelectedNode Is Nothing Then
            Dim currentNode As MenuNode

            currentNode = MenuTree.SelectedNode
            ' This is the mirror of the ascending handler, using SortDescending and its own label.
            currentNode.SortDescending()
            EndTransaction("Sort Descending", "")

            MDProperties.UpdateDisplayStatus()
        End If
    End Sub

#End Region

#Region "Menu Process - File"

    ''' <summary>
    ''' A private CancelEventArgs lets the same CloseProgram used by the Closing event veto the
    ''' exit. End runs only when Cancel stays False, and it stops the application at once without
    ''' raising further form events.
    ''' </summary>
    Private Sub MenuFileExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
         Handles MenuFileExit.Click

        Dim cea As New System.ComponentModel.CancelEventArgs

        CloseProgram(cea)

        If cea.Cancel = False Then
            ' If there are no active forms we can exit
            End
        End If
    End Sub

    Private Sub frmMain_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
        Handles MyBase.Closing
        ' The form position is saved before CloseProgram runs, so it is stored even when the close
        ' is then cancelled.
        Config.SaveFormPosition(Me, "Main")

        CloseProgram(e)
    End Sub
    ''' <summary>
    ''' Shared by the Exit menu item and the form's Closing event. It relies on
    ''' StartMenu(StartMenuType.Close) to clear MenuTree once the open menu has been closed. If
    ''' MenuTree is still set afterwards, the close is refused through e.Cancel.
    ''' </summary>
    Private Sub CloseProgram(ByVal e As System.ComponentModel.CancelEventArgs)
        StartMenu(StartMenuType.Close)

        ' A MenuTree that is still present means the menu was not closed, so the form must stay
        ' open.
        If MenuTree Is Nothing = False Then
            e.Cancel = True
        Else
            ' Forms are allowed to close, and the undo/redo manager is terminated, only after the
            ' menu is gone. The other branch never calls Terminate.
            OKtoCloseForms = True
            mUnDoReDo.Terminate()
        End If
    End Sub
#End Region

#Region "Menu Process - Edit"

    ''' <summary>
    ''' Undo and Redo pass straight to mUnDoReDo, with no check here for an open menu or a selected
    ''' node.
    ''' </summary>
    Private Sub MenuEditUndo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditUndo.Click
        mUnDoReDo.Undo()
    End Sub
    Private Sub MenuEditRedo_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditRedo.Click
        mUnDoReDo.Redo()
    End Sub


#End Region

#Region "Menu Process - Help"
    Private Sub MenuHelpContents_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpContents.Click
        ' Opens the help file named by m_HelpFileName. Mono hands this form of ShowHelp to its help
        ' viewer (MONO_HELP_VIEWER); the form with a HelpNavigator does nothing there.
        Help.ShowHelp(Me, m_HelpFileName)
    End Sub
    Private Sub MenuHelpRegistration_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpRegistration.Click
        ' After the registration dialog the commands are set again, because SetCommands applies
        ' the licence check, so a change in ValidLicense shows up at once in the menus and
        ' toolbars. Initial is used when no menu is open and Open otherwise.
        m_Registration.HelpRegistration()

        If MenuTree Is Nothing Then
            SetCommands(CmdStatus.Initial)
        Else
            SetCommands(CmdStatus.Open)
        End If


    End Sub

    Private Sub MenuHelpAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuHelpAbout.Click
        ' A new Splash is built each time and shown modally as the About box. ShowDialog blocks
        ' until it closes, and both the icon and the image come from MenuDesigner.ico in the
        ' application folder.
        Splash = New quadaRa.Splash
        Splash.Copyright = "Copyright 2002-2004 J Q Sample" & vbNewLine & _
            "To obtain further information or the latest version of this program visit http://www.menusoftware.example"
        Splash.ProgramIcon = quadaRa.Functions.File.AppPath() & "\MenuDesigner.ico"
        Splash.ProgramImage = quadaRa.Functions.File.AppPath() & "\MenuDesigner.ico"
        Splash.Title = "Menu Designer"
        Splash.ShowDialog() ' Some delay here
    End Sub

#End Region

#Region "Menu Process - Tree View Events"

    ''' <summary>
    ''' Runs after a node is selected. It shows the node's URL in the status bar, recomputes the
    ''' node-specific commands for it and, when the popup View Web Page option is checked, loads the
    ''' node's page into MDWebSite.
    ''' </summary>
    Private Sub MenuTree_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs)
        Dim tree As MenuTree
        Dim currentNode As MenuNode

        tree = sender
        currentNode = tree.SelectedNode

        MenuStatus.SetBar("URL=" & currentNode.Url, currentNode)

        SetNodeCommands(CmdStatus.Open, currentNode)

        If PopUpViewWebPage.Checked AndAlso Not currentNode Is Nothing Then
            ' A node with an empty Url gets BlankHTML, so the page shown for the previously
            ' selected node does not stay on view.
            If currentNode.Url = "" Then
                MDWebSite.DisplayURL(BlankHTML)
            Else
                MDWebSite.DisplayURL(currentNode.URLobject.FullURL)   ' Update display on the currently selected node into Web site
            End If

        End If

    End Sub

    ''' <summary>
    ''' Opens the modal property editor for the selected node. EditFormNode and EditForm are
    ''' form-level fields because the Next and Last handlers change EditFormNode while the dialog is
    ''' open.
    ''' </summary>
    Private Sub MenuEditProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuEditProperties.Click
        If Not MenuTree.SelectedNode Is Nothing Then
            EditFormNode = MenuTree.SelectedNode
            ' The root is expanded before editing so its children are visible in the tree behind
            ' the dialog.
            If EditFormNode Is MenuTree.RootNode Then MenuTree.RootNode.Expand()
            EditForm = New quadaRa.frmEditForm("Edit Properties", "Node")
            EditForm.HelpFile = HelpFile & "indexeditproperties.htm"
            ' The node fills the dialog's panel with its own property controls.
            ' ValidatePropertiesMenu later reads the same panel back.
            EditFormNode.CreatePropertiesMenu(EditForm.Panel)
            EditForm.ToolbarVisible = True

            ' While the dialog is open, Next and Last may replace EditFormNode, or set it to
            ' Nothing and close the form after stepping past the end.
            EditForm.ShowDialog()
            ' Nothing here means navigation already ran off the end after validating the last
            ' edited node, so no panel is left to validate.
            If Not EditFormNode Is Nothing Then
                EditFormNode.ValidatePropertiesMenu(EditForm.Panel)
            End If
            ' The dialog is disposed and the field cleared, so no reference to a closed form
            ' remains after editing.
            EditForm.Dispose()
            EditForm = Nothing
            MDProperties.UpdateDisplayStatus()
        End If
    End Sub

#Region "Properties"
    ''' <summary>
    ''' The current node's panel is validated first so its edits are kept before moving, and then
    ''' EditMoveDown supplies the next node. Running past the end gives Nothing, which clears the
    ''' tree selection and closes the dialog, returning control to MenuEditProperties after its
    ''' ShowDialog.
    ''' </summary>
    Private Sub EditForm_NextButtonPressed() Handles EditForm.NextButtonPressed
        ' Next moves down one line

        EditFormNode.ValidatePropertiesMenu(EditForm.Panel)
        EditFormNode = EditFormNode.EditMoveDown

        If EditFormNode Is Nothing Then
            MenuTree.SelectedNode = Nothing
            EditForm.Close()
        Else
            MenuTree.SelectedNode = EditFormNode
            ' The tree selection follows the edited node and the panel is rebuilt for it, so the
            ' tree shows which node the dialog now holds.
            EditFormNode.CreatePropertiesMenu(EditForm.Panel)
        End If

    End Sub
    ''' <summary>
    ''' This is the mirror of the Next handler, stepping with EditMoveUp. Stepping before the first
    ''' node also clears the selection and closes the dialog.
    ''' </summary>
    Private Sub EditForm_LastButtonPressed() Handles EditForm.LastButtonPressed
        ' Last moves up one line

        EditFormNode.ValidatePropertiesMenu(EditForm.Panel)
        EditFormNode = EditFormNode.EditMoveUp

        If EditFormNode Is Nothing Then
            MenuTree.SelectedNode = Nothing
            EditForm.Close()
        Else
            MenuTree.SelectedNode = EditFormNode
            EditFormNode.CreatePropertiesMenu(EditForm.Panel)
        End If

    End Sub
#End Region

#End Region

#Region "Menu Process - Start Menu"

    ''' <summary>
    ''' Each recent-file entry passes its own StartMenuType slot to StartMenu.
    ''' </summary>
    Private Sub Recent4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Recent4.Click
        StartMenu(StartMenuType.Recent4)
    End Sub

    Private Sub Recent3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Recent3.Click
        StartMenu(StartMenuType.Recent3)
    End Sub

    Private Sub Recent2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Recent2.Click
        StartMenu(StartMenuType.Recent2)
    End Sub

    Private Sub Recent1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Recent1.Click
        StartMenu(StartMenuType.Recent1)
    End Sub

#End Region
#Region "PopupMenu - Node"

    Private Sub PopUpProperties_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpProperties.Click
        MenuEditProperties.PerformClick()
    End Sub

    ''' <summary>
    ''' The right button is handled when it is released, so the tree has seen the whole click; the
    ''' node under the pointer is selected and its menu shown in one step, without waiting for
    ''' selection events. Empty space gives Nothing from GetNodeAt, and then no menu appears.
    ''' </summary>
    Private Sub MenuTree_MouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If e.Button = MouseButtons.Right Then
            Dim currentNode As ixberoThisApp.MenuNode

            currentNode = MenuTree.GetNodeAt(e.X, e.Y)

            If Not currentNode Is Nothing Then
                ' The status bar is set here directly, just as AfterSelect would set it after a
                ' full select.
                currentNode.TreeView.SelectedNode = currentNode

                ' Set the status box as if a full select has been done
                MenuStatus.SetBar("URL=" & currentNode.Url, currentNode)
                ' The tree is repainted so the new selection is visible before the context menu
                ' opens.
                currentNode.TreeView.Refresh()
                ContextMenuTV.Show(MenuTree, New Point(e.X, e.Y))

            End If


        End If

    End Sub

#End Region
#Region "Treeview Drag and Drop"

    ''' <summary>
    ''' Only left-button drags are handled. The dragged item is selected and the status bar updated
    ''' before MenuTree.DragStart begins the drag, so the selection matches the node being carried.
    ''' </summary>
    Private Sub MenuTree_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) _
        Handles MenuTree.ItemDrag
        Dim currentNode As ixberoThisApp.MenuNode

        If e.Button = MouseButtons.Left Then
            currentNode = e.Item

            If Not currentNode Is Nothing Then
                currentNode.TreeView.SelectedNode = currentNode

                ' Set the status box as if a full select has been done
                MenuStatus.SetBar("URL=" & currentNode.Url, currentNode)

                ' Look for a mouse grabbing DragStart
                MenuTree.DragStart(currentNode)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Raised repeatedly while a drag is over the tree. DragEventArgs gives screen coordinates, so
    ''' they are converted with PointToClient before GetNodeAt. Over a node, that node is
    ''' highlighted light blue and the drop effect is chosen. Off any node, the highlight is dropped
    ''' and the tree may scroll.
    ''' </summary>
    Private Sub MenuTree_DragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim dragNode As MenuNode
        Dim longPoint As Point
        Dim shortPoint As Point

        longPoint.X = e.X
        longPoint.Y = e.Y
        ' Convert to client co-ordinates
        shortPoint = MenuTree.PointToClient(longPoint)

        dragNode = MenuTree.GetNodeAt(shortPoint)

        If Not dragNode Is Nothing Then
            ' We are over the valid drop zone
            If Not HighlightNode Is dragNode Then
                ' Reset the highlighted background
                If Not HighlightNode Is Nothing Then
                    ' Setting BackColor to Nothing gives the empty colour, so the node falls back
                    ' to the tree's default background.
                    HighlightNode.BackColor = Nothing
                End If

                HighlightNode = dragNode
                If HighlightNode.BackColor.Equals(Color.LightBlue) = False Then
                    HighlightNode.BackColor = Color.LightBlue

                    ' States copied from the dragDrop procedure
                    If e.Data.GetDataPresent(DataFormats.CommaSeparatedValue) Then
                        If (e.KeyState And 8) = 8 Then
                            ' ctrl key pressed - therefore turn on copy mode
                            e.Effect = DragDropEffects.Copy
                        Else
                            e.Effect = DragDropEffects.Move
                        End If
                    ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
                        e.Effect = DragDropEffects.Copy
                    Else
                        e.Effect = DragDropEffects.None
                    End If
                End If
            End If
        Else
            ' We are not over a valid drop zone
            If e.Data.GetDataPresent(DataFormats.FileDrop) Then
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.None
            End If

            ' Check for place needing scrolling
            If shortPoint.Y < 0 Then
                ixberoTreeNode.ScrollUp(MenuTree)
            End If
            If shortPoint.Y > MenuTree.ClientSize.Height - 4 Then
                ixberoTreeNode.ScrollDown(MenuTree)
            End If
            ' Release the current node if it was set
            If Not HighlightNode Is Nothing Then
                HighlightNode.BackColor = Nothing
            End If
            HighlightNode = Nothing
        End If

    End Sub

    ''' <summary>
    ''' Leaving the tree during a drag clears the highlight, so no node stays light blue.
    ''' </summary>
    Private Sub MenuTree_DragLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTree.DragLeave
        ' Release the current node if it was set
        If Not HighlightNode Is Nothing Then
            HighlightNode.BackColor = Nothing
            HighlightNode = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Sets the first effect when a drag enters the tree, using the same format and Ctrl rules that
    ''' DragOver repeats later.
    ''' </summary>
    Private Sub MenuTree_DragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        If e.Data.GetDataPresent(DataFormats.CommaSeparatedValue) Then
            If (e.KeyState And 8) = 8 Then
                ' ctrl key pressed - therefore turn on copy mode
                e.Effect = DragDropEffects.Copy
            Else
                e.Effect = DragDropEffects.Move
            End If
        ElseIf e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    ''' <summary>
    ''' Completes a drop. The target node is found the same way as in DragOver, and it is Nothing
    ''' when the drop lands on empty space.
    ''' </summary>
    Private Sub MenuTree_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs)
        Dim dragNode As MenuNode
        Dim longPoint As Point
        Dim shortPoint As Point

        ' Check position in tree
        longPoint.X = e.X
        longPoint.Y = e.Y
        shortPoint = MenuTree.PointToClient(longPoint)

        dragNode = MenuTree.GetNodeAt(shortPoint)

        ' Look for a Menu node drag Drop
        If e.Data.GetDataPresent(DataFormats.CommaSeparatedValue) Then
            ' Drag processing here
            MenuTree.DragMenuNode(dragNode, (Control.ModifierKeys = Keys.Control))
            ' if key pressed then copy (Mono leaves KeyState empty at the drop)
        Else
            ' Look for a Windows List node drag drop
            Dim filePaths As Array
            ' Trapper keeper to hold multiple file paths and names. 
            filePaths = e.Data.GetData(DataFormats.FileDrop, True)

            MenuTree.DropAtPoint(dragNode, filePaths, (e.KeyState = 8))

            ' anyURLChanged is shared MenuNode state. When it is set, the site view is recoloured,
            ' and the per-URL colours come from WebSiteColour through the ColourNode event.
            If MenuNode.anyURLChanged Then MDWebSite.ReColour(True, Nothing)
        End If
        ' Release the highlightNode
        If Not HighlightNode Is Nothing Then
            HighlightNode.BackColor = Nothing
            HighlightNode = Nothing
        End If

        ' Update the display
        MDProperties.UpdateDisplayStatus()

    End Sub

#End Region

#Region "PopupMenu Events"
    ''' <summary>
    ''' The popup items forward to the matching main menu items through PerformClick, so each action
    ''' and its selection check live in one handler.
    ''' </summary>
    Private Sub PopUpConvertFP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpConvertFP.Click
        MenuEditConvertFP.PerformClick()
    End Sub

    Private Sub PopUpMoveUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpMoveUp.Click
        MenuEditMoveUp.PerformClick()
    End Sub

    Private Sub PopUpMoveDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpMoveDown.Click
        MenuEditMoveDown.PerformClick()
    End Sub

    Private Sub PopUpMoveLeft_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpMoveLeft.Click
        MenuEditMoveLeft.PerformClick()
    End Sub

    Private Sub PopUpMoveRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpMoveRight.Click
        MenuEditMoveRight.PerformClick()
    End Sub

    Private Sub PopUpExcludefromMenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpExcludefromMenu.Click
        MenuEditExcludefromMenu.PerformClick()
    End Sub

    Private Sub PopUpSortAscending_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpSortAscending.Click
        MenuEditSortAsc.PerformClick()
    End Sub

    Private Sub PopUpSortDescending_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpSortDescending.Click
        MenuEditSortDes.PerformClick()
    End Sub

    ''' <summary>
    ''' Toggles NewFlag on the selected node and copies the result into the check mark, so the popup
    ''' reflects the node's state. The change is then closed with EndTransaction like the other
    ''' edits.
    ''' </summary>
    Private Sub PopUpNewFlag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpNewFlag.Click
        Dim currentNode As MenuNode

        currentNode = MenuTree.SelectedNode
        If Not currentNode Is Nothing Then
            currentNode.NewFlag = Not currentNode.NewFlag
            PopUpNewFlag.Checked = currentNode.NewFlag
            EndTransaction("Toggle New Flag", "")
            MDProperties.UpdateDisplayStatus()
        End If

    End Sub

    ''' <summary>
    ''' Toggles whether selected pages are previewed. Turning it on shows the current node's page at
    ''' once. Turning it off leaves the last page on view and stops AfterSelect from loading new
    ''' ones.
    ''' </summary>
    Private Sub PopUpViewWebPage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpViewWebPage.Click
        Dim currentNode As MenuNode

        PopUpViewWebPage.Checked = Not PopUpViewWebPage.Checked
        If PopUpViewWebPage.Checked Then
            currentNode = MenuTree.SelectedNode

            If Not currentNode Is Nothing Then
                ' Update display on the currently selected node into Web site
                If currentNode.Url = "" Then
                    MDWebSite.DisplayURL(BlankHTML)
                Else
                    MDWebSite.DisplayURL(currentNode.URLobject.FullURL)
                End If

            End If
        End If

    End Sub

    Private Sub PopUpDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpDelete.Click
        MenuEditDelete.PerformClick()
    End Sub

    Private Sub PopUpCrossRef_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PopUpCrossRef.Click
        MsgBox("Not implemented")
    End Sub

#End Region

#Region "Menu Process - View"
    ''' <summary>
    ''' The view handlers set the text or symbol mode on MenuTree and then resynchronise every check
    ''' mark from that state.
    ''' </summary>
    Private Sub MenuViewTextTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewTextTitle.Click
        MenuTree.MenuViewText = MenuTree.ViewText.Title
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewTextURl_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewTextURl.Click
        MenuTree.MenuViewText = MenuTree.ViewText.URL
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewTextMouseOver_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewTextMouseOver.Click
        MenuTree.MenuViewText = MenuTree.ViewText.MouseOver
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewTextTarget_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewTextTarget.Click
        MenuTree.MenuViewText = MenuTree.ViewText.Target
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewTextSymbolClosed_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewTextSymbolClosed.Click
        MenuTree.MenuViewText = MenuTree.ViewText.ClosedSymbol
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewTextSymbolOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewTextSymbolOpen.Click
        MenuTree.MenuViewText = MenuTree.ViewText.OpenSymbol
        SetMenuViewCheckMark()
    End Sub
    Private Sub MenuViewReset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewReset.Click
        ' Reset returns both modes to Title and Normal, the only pair for which
        ' SetMenuViewCheckMark checks the Reset item.
        MenuTree.MenuViewText = MenuTree.ViewText.Title
        MenuTree.MenuViewSymbol = MenuTree.ViewSymbol.Normal
        SetMenuViewCheckMark()
    End Sub
    Private Sub MenuViewSymbolNormal_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewSymbolNormal.Click
        MenuTree.MenuViewSymbol = MenuTree.ViewSymbol.Normal
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewSymbolURLStatus_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewSymbolURLStatus.Click
        MenuTree.MenuViewSymbol = MenuTree.ViewSymbol.URLStatus
        SetMenuViewCheckMark()
    End Sub

    Private Sub MenuViewSymbolNewFlag_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuViewSymbolNewFlag.Click
        MenuTree.MenuViewSymbol = MenuTree.ViewSymbol.NewFlag
        SetMenuViewCheckMark()
    End Sub

    ''' <summary>
    ''' Clears every check and then sets at most one per group from MenuTree's current modes, so the
    ''' menu always reflects the tree rather than the last item clicked. For example, Normal with
    ''' URL checks Normal and URL but not Reset.
    ''' </summary>
    Private Sub SetMenuViewCheckMark()
        ' Set the correct text mode in the menu
        MenuViewReset.Checked = False
        MenuViewTextMouseOver.Checked = False
        MenuViewTextSymbolClosed.Checked = False
        MenuViewTextSymbolOpen.Checked = False
        MenuViewTextTarget.Checked = False
        MenuViewTextTitle.Checked = False
        MenuViewTextURl.Checked = False
        MenuViewSymbolNewFlag.Checked = False
        MenuViewSymbolNormal.Checked = False
        MenuViewSymbolURLStatus.Checked = False

        Select Case MenuTree.MenuViewSymbol
            Case MenuTree.ViewSymbol.NewFlag
                MenuViewSymbolNewFlag.Checked = True
            Case MenuTree.ViewSymbol.Normal
                MenuViewSymbolNormal.Checked = True
                If MenuTree.MenuViewText = MenuTree.ViewText.Title Then MenuViewReset.Checked = True
            Case MenuTree.ViewSymbol.URLStatus
                MenuViewSymbolURLStatus.Checked = True
        End Select

        Select Case MenuTree.MenuViewText
            Case MenuTree.ViewText.ClosedSymbol
                MenuViewTextSymbolClosed.Checked = True
            Case MenuTree.ViewText.MouseOver
                MenuViewTextMouseOver.Checked = True
            Case MenuTree.ViewText.OpenSymbol
                MenuViewTextSymbolOpen.Checked = True
            Case MenuTree.ViewText.Target
                MenuViewTextTarget.Checked = True
            Case MenuTree.ViewText.Title
                MenuViewTextTitle.Checked = True
            Case MenuTree.ViewText.URL
                MenuViewTextURl.Checked = True
        End Select
    End Sub

#End Region

#Region "Command Status"
    ''' <summary>
    ''' Handles MDWebSite.ColourNode by filling the ByRef colour with the colour MenuTree gives that
    ''' URL, so the site view and the menu tree use the same colours.
    ''' </summary>
    Private Sub WebSiteColour(ByVal url As String, ByRef colour As System.Drawing.Color) Handles MDWebSite.ColourNode
        colour = MenuTree.GetURLDisplayColour(url)
    End Sub
    ''' <summary>
    ''' Sets every command for the given state. Initial, with no menu open, leaves only New, Open
    ''' and Open Sample usable, while Open enables editing, viewing and saving. The licence block
    ''' must come after the general enables so that it overrides them. For example, Open with an
    ''' invalid licence ends with Save, Save As, Generate and Save &amp; Generate switched off.
    ''' </summary>
    Private Sub SetCommands(ByVal Status As CmdStatus)
        MenuFileNew.Enabled = True
        MenuFileOpen.Enabled = True
        MenuFileOpenSample.Enabled = True
        MenuEdit.Enabled = Status = CmdStatus.Open
        MenuFileClose.Enabled = Status = CmdStatus.Open
        MenuFileGenerate.Enabled = Status = CmdStatus.Open
        MenuFilePreview.Enabled = Status = CmdStatus.Open
        MenuFilePrint.Enabled = Status = CmdStatus.Open
        MenuFilePrintPreview.Enabled = Status = CmdStatus.Open
        MenuFilePrintSetup.Enabled = Status = CmdStatus.Open
        MenuFileMenu.Enabled = Status = CmdStatus.Open
        MenuFileSave.Enabled = Status = CmdStatus.Open
        MenuFileSaveAs.Enabled = Status = CmdStatus.Open
        MenuFileSaveGenerate.Enabled = Status = CmdStatus.Open
        MenuInsert.Enabled = Status = CmdStatus.Open
        MenuViewReset.Enabled = Status = CmdStatus.Open
        MenuViewText.Enabled = Status = CmdStatus.Open
        MenuViewSymbol.Enabled = Status = CmdStatus.Open
        MenuViewNodes.Enabled = Status = CmdStatus.Open
        MenuWindow.Enabled = Status = CmdStatus.Open

        ToolBarFileSave.Enabled = Status = CmdStatus.Open
        ToolBarFileSaveGenerate.Enabled = Status = CmdStatus.Open
        ToolBarFilePreview.Enabled = Status = CmdStatus.Open
        ToolBarWebDisplay.Enabled = Status = CmdStatus.Open
        ToolBarMenu.Enabled = Status = CmdStatus.Open
        ' Edit Node toolbar icons will be set in MenuTreeView function
        ToolBarFileOpen.Enabled = True
        ToolFileNew.Enabled = True

        ' Do not allow saves / Generates etc on an unregistered copy
        If Not m_Registration.ValidLicense Then
            MenuFileSave.Enabled = False
            MenuFileSaveAs.Enabled = False
            MenuFileSaveGenerate.Enabled = False
            MenuFileGenerate.Enabled = False

            ToolBarFileSave.Enabled = False
            ToolBarFileSaveGenerate.Enabled = False
            ToolBarFilePreview.Enabled = False
        End If

        ' If status open then pass current selected node in case this is from a frmd&d
        Dim currentNode As MenuNode

        ' The selected node is passed on only when a menu is open. Otherwise SetNodeCommands gets
        ' Nothing and switches every node command off.
        If Status = CmdStatus.Open Then
            currentNode = MenuTree.SelectedNode
        Else
            currentNode = Nothing
        End If

        ' Insert node icons
        ToolBarEditInsertFolder.Enabled = Status = CmdStatus.Open
        ToolBarEditInsertPage.Enabled = Status = CmdStatus.Open
        ' Drop into folders icons
        ToolBarEditDropIntoFolders.Enabled = Status = CmdStatus.Open
        MenuToolsDropIntoFolders.Enabled = Status = CmdStatus.Open
        ' The toolbar button's pushed state copies the menu check, so both show the same
        ' drop-into-folders setting.
        ToolBarEditDropIntoFolders.Pushed = MenuToolsDropIntoFolders.Checked
        ToolBarViewExpand.Enabled = Status = CmdStatus.Open
        SetNodeCommands(Status, currentNode)

    End Sub

    ''' <summary>
    ''' Enables node-specific commands from the node's own capabilities. In the Nothing branch the
    ''' individual Move submenu items are left alone, because disabling MenuEditMove already makes
    ''' them unreachable.
    ''' </summary>
    Private Sub SetNodeCommands(ByVal Status As CmdStatus, ByVal node As MenuNode)
        If node Is Nothing Then
            ' Turn all the node specific menu items and toolbar icons off
            MenuEditConvertFP.Enabled = False
            MenuEditDelete.Enabled = False
            MenuEditExcludefromMenu.Enabled = False
            MenuEditMove.Enabled = False
            MenuEditProperties.Enabled = False
            MenuEditSort.Enabled = False

            ToolBarEditMoveUp.Enabled = False
            ToolBarEditMoveDown.Enabled = False
            ToolBarEditMoveLeft.Enabled = False
            ToolBarEditMoveRight.Enabled = False
            ToolBarEditDelete.Enabled = False
            ToolBarEditSortAsc.Enabled = False

            ToolBarEditNode.Enabled = False

            PopUpConvertFP.Enabled = False
            PopUpCrossRef.Enabled = False
            PopUpDelete.Enabled = False
            PopUpExcludefromMenu.Enabled = False
            PopUpMove.Enabled = False
            PopUpMoveDown.Enabled = False
            PopUpMoveLeft.Enabled = False
            PopUpMoveRight.Enabled = False
            PopUpMoveUp.Enabled = False
            PopUpNewFlag.Enabled = False
            PopUpProperties.Enabled = False
            PopUpSort.Enabled = False
            PopUpViewWebPage.Enabled = False
            PopupFindURLinWebSite.Enabled = False
        Else
            ' Set all the above based on the current node
            MenuEditConvertFP.Enabled = node.CanConvertFP
            ' The root node can never be deleted, whether from the menu, the toolbar or the popup.
            MenuEditDelete.Enabled = Not (node.NodeType = MenuNode.MenuNodeType.Root)
            MenuEditExcludefromMenu.Enabled = True
            MenuEditExcludefromMenu.Checked = node.ExcludedFromMenu
            MenuEditMove.Enabled = True
            MenuEditMoveUp.Enabled = node.CanMoveUp
            MenuEditMoveDown.Enabled = node.CanMoveDown
            MenuEditMoveLeft.Enabled = node.CanMoveLeft
            MenuEditMoveRight.Enabled = node.CanMoveRight
            MenuEditProperties.Enabled = True
            MenuEditSort.Enabled = node.CanSort

            ToolBarEditMoveUp.Enabled = node.CanMoveUp
            ToolBarEditMoveDown.Enabled = node.CanMoveDown
            ToolBarEditMoveLeft.Enabled = node.CanMoveLeft
            ToolBarEditMoveRight.Enabled = node.CanMoveRight
            ToolBarEditDelete.Enabled = Not (node.NodeType = MenuNode.MenuNodeType.Root)
            ToolBarEditSortAsc.Enabled = node.CanSort

            ToolBarEditNode.Enabled = True

            PopUpConvertFP.Enabled = node.CanConvertFP
            ' The cross-reference item is always disabled, whichever node is selected.
            PopUpCrossRef.Enabled = False
            PopUpDelete.Enabled = Not (node.NodeType = MenuNode.MenuNodeType.Root)
            PopUpExcludefromMenu.Enabled = True
            PopUpExcludefromMenu.Checked = node.ExcludedFromMenu
            PopUpMove.Enabled = True
            PopUpMoveDown.Enabled = node.CanMoveDown
            PopUpMoveLeft.Enabled = node.CanMoveLeft
            PopUpMoveRight.Enabled = node.CanMoveRight
            PopUpMoveUp.Enabled = node.CanMoveUp
            PopUpNewFlag.Enabled = True
            PopUpNewFlag.Checked = node.NewFlag
            PopUpProperties.Enabled = True
            PopUpSort.Enabled = node.CanSort
            'Only enable view page for pages with an address attached
            PopUpViewWebPage.Enabled = node.Url <> ""
            PopupFindURLinWebSite.Enabled = node.Url <> ""
        End If

    End Sub
#End Region
    Private Sub MenuFileImport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuFileImport.Click
        ' Import is handed entirely to MenuTree.
        MenuTree.Import()
    End Sub


    Private Sub MenuTree_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuTree.DoubleClick
        ' A double click opens the property editor through the same path as the Edit Properties
        ' command.
        MenuEditProperties.PerformClick()
    End Sub

End Class
