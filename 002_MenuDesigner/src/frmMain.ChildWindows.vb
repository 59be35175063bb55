Imports System.Drawing.Printing

Partial Public Class frmMain
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' The child windows are Private, so only this class reaches them directly. Being WithEvents, a
    ''' handler declared with Handles fires only for the window the field holds at that moment.
    ''' Creating a replacement window and assigning it unhooks the old instance's events, so no
    ''' stale window can raise them here.
    ''' </summary>
    Private WithEvents MDWebSite As quadaRa.WebSiteForm
    Private WithEvents StatusDisplay As quadaRa.ProgServices
    Private WithEvents MDTreeDesign As frmMenuDesign
    Private WithEvents MDProperties As frmProperties
    Private WithEvents EditForm As quadaRa.frmEditForm

#End Region

End Class
