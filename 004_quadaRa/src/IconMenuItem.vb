' Makes a Windows Forms menu item that paints itself, with an icon, a checkmark, a separator line
' or text and shortcut. Every constructor ends up in the six-argument one, which turns on owner
' drawing and stores the font and icon. Windows then calls OnMeasureItem to size the item and
' OnDrawItem to paint it. Both use m_font and the item text, and both treat the text "-" as a
' separator. Icons named by file are loaded from the File.AppResources folder, and a load failure
' is reported through Msg.ProgErr.
Imports quadaRa.Functions

Public Class IconMenuItem
     Inherits System.Windows.Forms.MenuItem

     Private m_icon As Icon = Nothing
     Private m_font As Font

     Public Sub New()
         ' Each shorter constructor passes defaults on: empty text, no icon, no handler, a zero
         ' shortcut and, through the six-argument overload, a Nothing font that becomes the
         ' default font.
         Me.New(0, "", Nothing, CType(Nothing, System.EventHandler), 0)
     End Sub

     Public Sub New(ByVal Index As Integer)
         Me.New(Index, "", Nothing, CType(Nothing, System.EventHandler), 0)
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String)
         Me.New(Index, Cmd, Nothing, CType(Nothing, System.EventHandler), 0)
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String, ByVal shortcut As Shortcut)
         Me.New(Index, Cmd, Nothing, CType(Nothing, System.EventHandler), shortcut)
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String, ByVal icon As Icon)
         Me.New(Index, Cmd, icon, CType(Nothing, Font), CType(Nothing, System.EventHandler), 0)
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String, ByVal icon As Icon, ByVal onClick As EventHandler, ByVal shortcut As Shortcut)
         Me.New(Index, Cmd, icon, CType(Nothing, Font), onClick, shortcut)
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String, ByVal IconName As String, ByVal shortcut As Shortcut)
         ' The chained call leaves the icon as Nothing, and the file is loaded afterwards. If
         ' loading fails, the item has no icon and paints a checkmark only when Checked.
         Me.New(Index, Cmd, Nothing, CType(Nothing, Font), CType(Nothing, EventHandler), shortcut)
         Try
             ' The path is the resources folder, a backslash and the given name, so IconName is a
             ' file name relative to that folder.
             m_icon = New Icon(File.AppResources & "\" & IconName)
         Catch ex As System.Exception
             Msg.ProgErr("Installation error", "Reading Icon " & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
         End Try
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String, ByVal IconName As String)
         Me.New(Index, Cmd, Nothing, CType(Nothing, Font), CType(Nothing, EventHandler), 0)
         Try
             m_icon = New Icon(File.AppResources & "\" & IconName)
         Catch ex As System.Exception
             Msg.ProgErr("Installation error", "Reading Icon " & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
         End Try
     End Sub

     Public Sub New(ByVal Index As Integer, ByVal Cmd As String, ByVal icon As Icon, ByVal font As Font, ByVal onclick As EventHandler, ByVal shortcut As Shortcut)
         ' The base MenuItem keeps the caption, click handler and shortcut; this class adds only
         ' the drawing state.
         MyBase.New(Cmd, onclick, shortcut)

         ' Force owner drawing in order to draw an icon rather than a checkmark.
         '
         OwnerDraw = True
         If (Not font Is Nothing) Then
             ' Cloning gives the item its own Font, which Dispose later frees without touching the
             ' caller's instance.
             m_font = CType(font.Clone, Font)
         Else
             ' Default control font.
             '
             m_font = New Font("MS Sans Serif", 8)
         End If
         ' The icon is stored by reference, so Dispose will dispose the caller's Icon object.
         m_icon = icon

     End Sub

     ' ***********************************************************************

     Public Overloads Property Text() As String
         Get
             Return MyBase.Text
         End Get
         Set(ByVal Value As String)
             ' An item placed directly on a MainMenu bar stops owner drawing when its text is set,
             ' so the system draws the bar caption. The check compares the exact type name, so a
             ' class derived from MainMenu does not match.
             If Me.Parent IsNot Nothing AndAlso Me.Parent.GetType.ToString = "System.Windows.Forms.MainMenu" Then
                 Me.OwnerDraw = False
             End If
             MyBase.Text = Value
         End Set

     End Property

     Public Overloads Sub Dispose()

         ' The constructor always sets m_font, but the Font property can replace it with any
         ' reference, and that one is disposed here.
         m_font.Dispose()
         If (Not m_icon Is Nothing) Then
             m_icon.Dispose()
         End If

         MyBase.Dispose()

     End Sub

     ' ***********************************************************************

     Public Overloads Property Icon() As Icon
         Get
             Return m_icon
         End Get
         Set(ByVal Value As Icon)
             ' The setter does not clone the icon, and the old icon is not disposed.
             m_icon = Value
         End Set

     End Property

     ''' <summary>
     ''' On failure the previous icon is kept, because m_icon is assigned only after the Icon
     ''' constructor succeeds.
     ''' </summary>
     Public Overloads Sub SetIcon(ByVal IconName As String)
         Try
             m_icon = New Icon(File.AppResources & "\" & IconName)
         Catch ex As System.Exception
             Msg.ProgErr("Installation error", "Reading Icon " & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
         End Try
     End Sub

     ' ***********************************************************************

     Public Property Font() As Font
         Get
             Return m_font
         End Get
         Set(ByVal Value As Font)
             ' The assigned font is stored as is, not cloned, and Dispose will dispose it.
             m_font = Value
         End Set

     End Property

     ''' <summary>
     ''' Builds the text used for measuring, so the measured width includes the shortcut. For
     ''' example, "&amp;Open" with CtrlO gives "&amp;Open", two spaces, a tab, then the converter's
     ''' rendering of Ctrl+O.
     ''' </summary>
     Private Function GetDisplayText() As String

         Dim sText As String = Me.Text
         If Me.ShowShortcut And Me.Shortcut <> 0 Then
             Dim converter As System.ComponentModel.TypeConverter

             ' Shortcut values are Keys combinations, so the cast lets the Keys type converter
             ' render a readable key name.
             Dim k As Keys = Me.Shortcut
             converter = System.ComponentModel.TypeDescriptor.GetConverter(k)
             Dim keyString As String = converter.ConvertToString(k)

             sText = sText & "  " & vbTab & keyString
         End If

         Return sText

     End Function

     ' ***********************************************************************

     '
     ' Method override.
     '
     Protected Overrides Sub OnDrawItem(ByVal e As System.Windows.Forms.DrawItemEventArgs)

         MyBase.OnDrawItem(e)

         Dim rBack As Rectangle = e.Bounds
         Dim rIcon As Rectangle = e.Bounds
         Dim ExcludeArea As Rectangle = e.Bounds
         Dim backBrush As Brush
         Dim foreBrush As Brush
         Dim foreColor As Color = e.ForeColor
         Dim stringFormat As StringFormat


         '
         ' NOTE: The following code excludes the area where the
         ' icon will be drawn. If you want to draw the icon over the
         ' menu background rect. just comment the following two lines out.
         '
         rBack.X = rBack.X + 20
         ' The 20-pixel left strip is left unfilled, so the icon or checkmark sits on the menu's
         ' own background.
         ExcludeArea = rBack


         '
         ' If selected, fill the background with highlight color.
         '
         If (e.State And DrawItemState.Selected) <> 0 Then
             ' The system brushes are shared and must not be disposed, so a clone is taken and
             ' disposed at the end of the method.
             backBrush = CType(SystemBrushes.Highlight.Clone, Brush)
         Else
             backBrush = CType(SystemBrushes.ControlLightLight.Clone, Brush)
         End If
         e.Graphics.FillRectangle(backBrush, rBack)

         '
         ' Draw icon
         '

         If (Not m_icon Is Nothing) Then
             ' The icon is drawn at its own size, 2 pixels in from the top-left of the item; it
             ' takes precedence over the checkmark.
             e.Graphics.DrawIcon(m_icon, e.Bounds.Left + 2, e.Bounds.Top + 2)
         ElseIf Me.Checked Then
             ' The checkmark file is loaded on every paint of a checked item without an icon, and
             ' Using disposes it each time.
             Try

                 'Draw tick
                 Using checkIcon As New Icon(File.AppResources & "\checkmrk.ico")
                     e.Graphics.DrawIcon(checkIcon, e.Bounds.Left + 2, e.Bounds.Top + 2)
                 End Using

             Catch ex As System.Exception
                 Msg.ProgErr("Installation error", ex.Message, MsgBoxStyle.OkOnly)
             End Try
         End If


         '
         ' Prepare Color to draw the text
         '
         If Me.Enabled Then
             foreColor = e.ForeColor
         Else
             ' Disabled items use a fixed gray rather than a system color.
             foreColor = Color.Gray
         End If

         '
         ' Prepare StringFormat to draw the text for correct Windows XP appearance.
         '
         stringFormat = New StringFormat

         ' Show makes "&" underline the next character instead of printing the ampersand.
         stringFormat.HotkeyPrefix = Drawing.Text.HotkeyPrefix.Show

         ' The tab stops affect only tabs inside Me.Text; the shortcut is positioned separately
         ' below.
         stringFormat.SetTabStops(50, New Single() {50})

         If Me.Text = "-" Then

             '
             ' Separator? -> Draw a separator. 
             '
             Dim iTempBottom As Double = rBack.Y + ((rBack.Height) / 2)
             Dim iBottom As Single = iTempBottom
             Using separatorPen As New Pen(Color.DarkGray)
                 e.Graphics.DrawLine(separatorPen, rBack.X, iBottom, rBack.X + rBack.Width, iBottom)
             End Using

         Else
             '
             ' No? -> Draw item text...
             '
             foreBrush = New SolidBrush(foreColor)
             ' The text starts 25 pixels in, just past the 20-pixel icon column.
             e.Graphics.DrawString(Me.Text, m_font, foreBrush, e.Bounds.Left + 25, e.Bounds.Top + 2, stringFormat)

             '
             ' Draw shortcut...
             '
             If Me.ShowShortcut And Me.Shortcut <> 0 Then
                 Dim converter As System.ComponentModel.TypeConverter
                 Dim k As Keys = Me.Shortcut

                 converter = System.ComponentModel.TypeDescriptor.GetConverter(k)
                 Dim keyString As String = converter.ConvertToString(k)
                 ' A maximum width of 10000 keeps the key name on one line while measuring.
                 Dim s As SizeF = e.Graphics.MeasureString(keyString, m_font, 10000, stringFormat)
                 Dim keyStringWidth As Integer = CType(s.Width, Integer)
                 ' The shortcut is right-aligned 10 pixels from the right edge; for Right = 200
                 ' and a width of 40 it starts at x = 150.
                 e.Graphics.DrawString(keyString, m_font, foreBrush, e.Bounds.Right - keyStringWidth - 10, e.Bounds.Top + 2, stringFormat)

             End If
             foreBrush.Dispose()
         End If

         stringFormat.Dispose()
         backBrush.Dispose()

     End Sub

     '
     ' Method override.
     '
     Protected Overrides Sub OnMeasureItem(ByVal e As System.Windows.Forms.MeasureItemEventArgs)

         ' The height is set to 20, or 4 for a separator. The width is the measured text plus
         ' shortcut, plus 15.
         MyBase.OnMeasureItem(e)
         '
         ' Prepare StringFormat to measure the correct width of the text.
         '
         Dim stringFormat As StringFormat = New StringFormat
         ' This StringFormat is used only for measuring; its tab stops decide how far the tab in
         ' GetDisplayText advances.
         stringFormat.SetTabStops(50, New Single() {0})

         '
         ' Assign the height for the MenuItem.
         '
         e.ItemHeight = 20

         '
         ' Adjust the height for separator to half the size.
         '
         If Me.Text = "-" Then
             ' Separator items keep the measured width but get a thin row.
             e.ItemHeight = 4
         End If


         '
         ' Assign the width for the MenuItem.
         '
         e.ItemWidth = CType(e.Graphics.MeasureString(Me.GetDisplayText, Me.m_font, 10000, stringFormat).Width, Integer) + 15

         '
         ' Adjust the width, if the item is a top menuitem.
         '
         If ((CType(Me, Menu)).MenuItems.Count > 0) Then
             ' Items with child items get 15 more pixels. For a measured width of 80, that makes
             ' 95, then 110.
             e.ItemWidth = e.ItemWidth + 15
         End If

         ' The format is created anew on each measure and disposed here.
         stringFormat.Dispose()

     End Sub

 End Class
