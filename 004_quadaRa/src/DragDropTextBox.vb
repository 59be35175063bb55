Public Class DragDropTextBox
  Inherits Windows.Forms.RichTextBox
  ' http://support.microsoft.com/default.aspx?scid=kb;en-us;327793&sd=tech
  Private dragBoxFromMouseDown As Rectangle
  ' The screenOffset is used to account for any desktop bands 
  ' that may be at the top or left side of the screen when 
  ' determining when to cancel the drag drop operation.
  Private screenOffset As Point
  ''' <summary>
  ''' The selection captured at MouseUp is the source of any drag started from this box, and it is
  ''' cleared once the drag ends.
  ''' </summary>
  Private DragDropText As String = ""
  Private DragDropStart As Integer = 0
  Private DragDropLength As Integer = 0
  ''' <summary>
  ''' Set to -1 while this box runs a drag and filled in by DragDrop if the drop lands here.
  ''' </summary>
  Private DropPosition As Integer = 0

  Private Sub DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles MyBase.DragDrop


    ' Make sure what is being dropped is text.
    If e.Data.GetDataPresent(GetType(System.String)) Then

      ' If the sender is the same as the receiver then
      ' we are dropping inside ourselves, in which case
      ' DoDragDrop should be called with DragDropEffects
      ' as Move but not Copy.
      Dim droppedText As String
      droppedText = CType((e.Data.GetData(GetType(System.String))), String)

      ' The text is inserted into Text at the character under the pointer.
      If Me.AllowDrop Then
        ' get the insertion point as soon as DragDrop event happens
        ' in case another control has no text and the Selection start
        ' would be lost.
        DropPosition = GetPosition(e.X, e.Y)
        ' A drop inside the text being moved leaves it where it is.
        If DragDropText <> "" AndAlso DropPosition > DragDropStart AndAlso DropPosition < DragDropStart + DragDropLength Then
          e.Effect = DragDropEffects.None
          Exit Sub
        End If
        Me.Text = Me.Text.Insert(DropPosition, droppedText)
      Else
        e.Effect = DragDropEffects.None
      End If
    End If

  End Sub

  Private Sub DragOver(ByVal sender As Object, ByVal e As DragEventArgs) Handles MyBase.DragOver
    If Not Me.AllowDrop Then
      e.Effect = DragDropEffects.None
      Exit Sub
    End If

    ' Make sure what is being dragged over is text data.
    If Not e.Data.GetDataPresent(GetType(System.String)) Then
      e.Effect = DragDropEffects.None
      Exit Sub
    End If

    ' The mouse locations are relative to the screen, so they must be 
    ' converted to client coordinates.

    If ((e.KeyState And 40) = 40) And ((e.AllowedEffect And DragDropEffects.Link) = DragDropEffects.Link) Then
      e.Effect = DragDropEffects.Link
    ElseIf ((e.KeyState And 32) = 32) And ((e.AllowedEffect And DragDropEffects.Link) = DragDropEffects.Link) Then
      e.Effect = DragDropEffects.Link
    ElseIf ((e.KeyState And 4) = 4) And ((e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move) Then
      e.Effect = DragDropEffects.Move
    ElseIf ((e.KeyState And 8) = 8) And ((e.AllowedEffect And DragDropEffects.Copy) = DragDropEffects.Copy) Then
      e.Effect = DragDropEffects.Copy
    ElseIf (e.AllowedEffect And DragDropEffects.Move) = DragDropEffects.Move Then
      e.Effect = DragDropEffects.Move
    Else
      e.Effect = DragDropEffects.None
    End If

    ' get the selection points in the text where the DragEnter 
    ' Entered
    Dim pt As Integer = GetPosition(e.X, e.Y)

    ' The marker is redrawn only when the pointer reaches a new character: all text goes black,
    ' the character at the drop point turns red, and the caret collapses there.
    If pt <> Me.SelectionStart Then

      ' 4. Get rid of the original insertion point
      Me.SelectAll()
      Me.SelectionColor = System.Drawing.Color.Black

      ' 5. Set the insertion point at the drop location
      Me.Select(pt, 1)
      Me.SelectionColor = System.Drawing.Color.Red
      Me.Select(pt, 0)

    End If

  End Sub

  ''' <summary>
  ''' X and y are screen coordinates, and a point past the end of the text maps to the last
  ''' character, so a second probe 15 pixels left tells the two apart. Example: in abc, pointing
  ''' right of c gives 2 for both, so 3 is returned and a drop appends.
  ''' </summary>
  Private Function GetPosition(ByVal x As Integer, ByVal y As Integer) As Integer
    Dim currentPosition As Integer
    Dim currentHoverArea As Point = New Point(x, y)
    currentPosition = Me.GetCharIndexFromPosition(Me.PointToClient(currentHoverArea))

    currentHoverArea = New Point(x - 15, y)
    Dim previousPosition As Integer = Me.GetCharIndexFromPosition(Me.PointToClient(currentHoverArea))

    If currentPosition = Me.Text.Length - 1 And currentPosition = previousPosition Then
      ' this is the end of the string
      Return Me.Text.Length
    Else
      Return currentPosition
    End If
  End Function

  Private Sub MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseDown

    ' Remember the point where the mouse down occurred. The DragSize indicates
    ' the size that the mouse can move before a drag event should be started.
    Dim DefaultDragSize As Size = System.Windows.Forms.SystemInformation.DragSize

    ' A drag box is set only when the previous MouseUp left selected text, centred on the press
    ' point with the system DragSize.
    If DragDropText.Length > 0 Then
      ' Create a rectangle using the DragSize, with the mouse position being
      ' at the center of the rectangle.
      dragBoxFromMouseDown = New Rectangle(New Point(e.X - (DefaultDragSize.Width / 2), _
      e.Y - (DefaultDragSize.Height / 2)), DefaultDragSize)
    Else
      ' Reset the rectangle if there is no selected text to drag.
      dragBoxFromMouseDown = Rectangle.Empty
    End If
  End Sub

  Private Sub MouseUp(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseUp
    ' The finished selection is captured for a later press to drag, and clearing the box keeps a
    ' plain click from starting a drag.
    DragDropText = Me.SelectedText
    DragDropStart = Me.SelectionStart
    DragDropLength = Me.SelectionLength
    dragBoxFromMouseDown = Rectangle.Empty
  End Sub

  Private Sub MouseMove(ByVal sender As Object, ByVal e As MouseEventArgs) Handles MyBase.MouseMove

    ' A drag starts only while the left button is held and the pointer has left the box set at
    ' MouseDown.
    If (e.Button And MouseButtons.Left) = MouseButtons.Left Then

      ' If the mouse moves outside the rectangle, start the drag.
      If (DragDropText.Length > 0 And dragBoxFromMouseDown <> Rectangle.Empty And Not dragBoxFromMouseDown.Contains(e.X, e.Y)) Then

        ' The screenOffset is used to account for any desktop bands 
        ' that may be at the top or left side of the screen when 
        ' determining when to cancel the drag drop operation.
        screenOffset = SystemInformation.WorkingArea.Location

        Me.HideSelection = False
        ' Proceed with the drag and drop, passing in the selected text.
        DropPosition = -1
        ' DoDragDrop returns when the drop finishes, after this box's own DragDrop handler may
        ' have set DropPosition.
        Dim rtnEffect As DragDropEffects = Me.DoDragDrop(DragDropText, DragDropEffects.Copy Or DragDropEffects.Move)

        ' If the drag operation was a move then remove the item.
        If (rtnEffect = DragDropEffects.Move) Then
          If DropPosition = -1 Then
            ' drag and drop worked but drop did not land in a text box 
            ' control so do not remove from this control
            Me.Select(DragDropStart, DragDropLength)
          Else
            ' A drop earlier in this box shifted the original text right by its own length.
            ' Example: in abcdef, dragging de (start 3, length 2) to position 1 gives adebcdef,
            ' and the original de now starts at 5.
            If DropPosition < DragDropStart Then
              ' remove from new DragDropStart
              Me.Select(DragDropStart + DragDropLength, DragDropLength)
            Else
              Me.Select(DragDropStart, DragDropLength)
            End If
          End If

          Me.SelectedText = ""
        End If

        ' Drag state is cleared and all text turned black again, removing the red marker left by
        ' DragOver.
        DragDropText = ""
        DragDropStart = 0
        DragDropLength = 0
        Me.SelectAll()
        Me.SelectionColor = System.Drawing.Color.Black

        Me.SelectionLength = 0
      End If
    End If

  End Sub
End Class
