Imports System.Windows.Forms.Design
Imports System.ComponentModel
Imports System.Drawing.Design


Public Class DirBrowser
  Inherits FolderNameEditor

#Region " Declares "
  Private folderEditor As FolderNameEditor
  Private _description As String = "Choose Directory"
  Private _returnPath As String = String.Empty
  ''' <summary>
  ''' One FolderBrowser is kept for the life of the object, so Description is copied onto it at each
  ''' ShowDialog.
  ''' </summary>
  Private fb As New FolderNameEditor.FolderBrowser


#End Region

#Region " Properties "
  Public Property Description() As String
    Get
      Return _description
    End Get
    Set(ByVal Value As String)
      _description = Value
    End Set
  End Property

  Public Property StartLocation() As String
    Get
      Return fb.StartLocation.ToString
    End Get
    Set(ByVal Value As String)
      fb.Style = FolderNameEditor.FolderBrowserStyles.RestrictToSubfolders
    End Set
  End Property

  Public ReadOnly Property ReturnPath() As String
    Get
      Return _returnPath
    End Get
  End Property

 
#End Region

#Region " Methods "
  ''' <summary>
  ''' Shadows hides the base member, so this runs only when called through a DirBrowser reference.
  ''' The browser always opens at My Computer, whatever StartLocation holds.
  ''' </summary>
  Public Shadows Function ShowDialog() As DialogResult
    fb.Description = _description
    fb.StartLocation = FolderNameEditor.FolderBrowserFolder.MyComputer
    ' Mono's FolderBrowser cannot show itself, so the standard folder dialog shows its settings.
    Dim Dlg As New FolderBrowserDialog With {.Description = fb.Description, .RootFolder = Environment.SpecialFolder.MyComputer}
    Dim r As DialogResult = Dlg.ShowDialog()
    ' ReturnPath is cleared on any result but OK, so a path from an earlier pick never outlives a
    ' cancel.
    If r = DialogResult.OK Then
      _returnPath = Dlg.SelectedPath
    Else
      _returnPath = String.Empty
    End If

    Return r
  End Function

#End Region
End Class
