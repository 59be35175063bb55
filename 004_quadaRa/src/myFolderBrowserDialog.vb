Option Explicit On
Option Strict On

Imports System.IO
Imports System.Windows.Forms
Imports System.Environment

''' <summary>
''' Wraps the WinForms FolderBrowserDialog and passes its properties through. The one difference is
''' that SelectedPath is moved to an existing directory before it is shown.
''' </summary>
Public Class myFolderBrowserDialog

	Private Dialog As New System.Windows.Forms.FolderBrowserDialog()

	Public Property Description() As String
		Get
			Description = Dialog.Description
		End Get
		Set(ByVal Value As String)
			Dialog.Description = Value
		End Set
	End Property

	Public Property SelectedPath() As String
		Get
			SelectedPath = Dialog.SelectedPath
		End Get
		Set(ByVal Value As String)
			Dialog.SelectedPath = CheckDir(Value)
		End Set
	End Property

	''' <summary>
	''' The dialog result is discarded, so callers read SelectedPath afterwards.
	''' </summary>
	Public Sub Showdialog()
		Dialog.ShowDialog()
	End Sub

	Public Sub Dispose()
		Dialog.Dispose()
	End Sub

	Public Property RootFolder() As Environment.SpecialFolder
		Get
			RootFolder = Dialog.RootFolder
		End Get
		Set(ByVal Value As Environment.SpecialFolder)
			Dialog.RootFolder = Value
		End Set
	End Property

	Public Property ShowNewFolderButton() As Boolean
		Get
			Return Dialog.ShowNewFolderButton
		End Get
		Set(ByVal Value As Boolean)
			Dialog.ShowNewFolderButton = Value
		End Set
	End Property

	''' <summary>
	''' Strips the last backslash segment until an existing directory is found. Example: "C:\a\b\c"
	''' with only "C:\a" present returns "C:\a". When no backslash is left past the first character,
	''' it falls back to the desktop folder.
	''' </summary>
	Private Function CheckDir(ByVal dir As String) As String
		Dim i As Integer = 1
		Do While i > 0
			If Directory.Exists(dir) Then
				Return(dir)
			End If
			i = dir.LastIndexOf("\")
			If i > 0 Then
				dir = dir.Substring(0, i)
			End If
		Loop
		dir = GetFolderPath(Environment.SpecialFolder.Desktop)
		Return(dir)
	End Function

End Class
