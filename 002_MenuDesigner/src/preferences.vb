Option Explicit On
Imports quadaRa
''' <summary>
''' Loads five preferences from the saved configuration when constructed. CreatePropertiesMenu
''' builds editors bound to these values, and each editor's Validated handler writes a changed value
''' back to the field and the configuration.
''' </summary>
Public Class Preferences

    ''' <summary>
    ''' The first entry of these options is the default View when none is saved.
    ''' </summary>
    Dim mViewOptions() As String = WebSiteForm.ViewOptions
    ''' <summary>
    ''' The False given here is always overwritten by the saved setting in New.
    ''' </summary>
    Dim mDeleteFile As New dtBoolean(False, "Confirm Delete", "Do not Confirm Deletes")
    Dim mDropIntoFolders As New dtBoolean(False, "Drop into Folders", "Drop after Folder")
    Dim mWebIgnoreFP As New dtBoolean(False, "Ignore FP Files", "Display FP Files")
    Dim mWebHTMLonly As New dtBoolean(False, "Display only HTML Files", "Display all file types")
    Dim mWebView As New dtString(mViewOptions(0))
    ''' <summary>
    ''' Covers only the Boolean preferences, so the View string cannot be read through
    ''' GetPreference.
    ''' </summary>
    Public Enum Type
        ConfirmDelete
        DropIntoFolders
        IgnoreFp
        HTMLonly
    End Enum

    Public Sub New()
        ' Defaults are asymmetric. ConfirmDelete and DropIntoFolders are on for any stored value
        ' except exactly "Off", while ExcludeFP and HTML are on only for exactly "On".
        mDeleteFile.Value = Config.GetSetting(ProgServices.ProgramName, "Tools", "ConfirmDelete") <> "Off"
        mDropIntoFolders.Value = Config.GetSetting(ProgServices.ProgramName, "Tools", "DropIntoFolders") <> "Off"
        mWebIgnoreFP.Value = Config.GetSetting(ProgServices.ProgramName, "WebSite", "ExcludeFP") = "On"
        mWebHTMLonly.Value = Config.GetSetting(ProgServices.ProgramName, "WebSite", "HTML") = "On"
        mWebView.Value = Config.GetSetting(ProgServices.ProgramName, "WebSite", "View")
        ' An empty saved View falls back to the first option. A non-empty value that is not in the
        ' list is kept as is.
        If mWebView.Value = "" Then
            mWebView.Value = mViewOptions(0)
        End If
    End Sub

    ''' <summary>
    ''' These are WithEvents fields so the Validated handlers below attach to them. They stay
    ''' Nothing until CreatePropertiesMenu runs, and calling it again moves the handlers to the
    ''' newest editors.
    ''' </summary>
    Private WithEvents epDeleteFile As epBoolean
    Private WithEvents epDropIntoFolders As epBoolean
    Private WithEvents epWebIgnoreFP As epBoolean
    Private WithEvents epWebHTMLonly As epBoolean
    Private WithEvents epWebView As epStringList


    Public Sub CreatePropertiesMenu(ByVal Panel As System.Windows.Forms.Panel)
        Dim epStart As New epHeading("Values at start of program", 1, "")
        Dim ehWebSite As epHeading
        Dim ehTools As epHeading

        ehWebSite = New epHeading("Web Site", 2, "Preferences for the Web Site commands")
        ehTools = New epHeading("Tools", 2, "Preferences for the Tool commands")

        epDeleteFile = New epBoolean("Confirm Delete", mDeleteFile, "Should Tools > Confirm Delete be on or off?")
        epDropIntoFolders = New epBoolean("Drop into Folders", mDropIntoFolders, "Should Tools > Drop Into Folders be on or off?")

        epWebIgnoreFP = New epBoolean("Browse > Exclude FrontPage Dir's", mWebIgnoreFP, "Should Web Site > Browse > Exclude FrontPage Dir's command be on or off?")
        epWebHTMLonly = New epBoolean("Browse > HTML Only", mWebHTMLonly, "Should Web Site > Browse > HTML Only be on or off?")
        epWebView = New epStringList("View", mWebView, mViewOptions, "Default option for Web Site > View command")

        ' FindForm needs the panel to already sit on a form, otherwise this call fails. Suspending
        ' layout lets all the controls be added before the form lays them out.
        Panel.FindForm.SuspendLayout()
        Panel.Controls.Add(New epEnd)
        Panel.Controls.Add(epWebView)
        Panel.Controls.Add(epWebIgnoreFP)
        Panel.Controls.Add(epWebHTMLonly)
        Panel.Controls.Add(ehWebSite)
        Panel.Controls.Add(epDropIntoFolders)

        Panel.Controls.Add(epDeleteFile)
        Panel.Controls.Add(ehTools)
        Panel.Controls.Add(epStart)
        ' Passing False resumes layout without forcing an immediate layout pass.
        Panel.FindForm.ResumeLayout(False)

    End Sub

    ''' <summary>
    ''' A value not matched by the cases shows a message and then leaves the getter without a
    ''' Return, so the result is False.
    ''' </summary>
    Default Public ReadOnly Property GetPreference(ByVal Type As Type) As Boolean
        Get
            Select Case Type
                Case Type.ConfirmDelete
                    Return mDeleteFile.Value
                Case Type.DropIntoFolders
                    Return mDropIntoFolders.Value
                Case Type.HTMLonly
                    Return mWebHTMLonly.Value
                Case Type.IgnoreFp
                    Return mWebIgnoreFP.Value
                Case Else
                    MsgBox("Preferences error")

            End Select
        End Get
    End Property

    ''' <summary>
    ''' All five handlers follow this pattern: only when the editor reports a change is its value
    ''' copied into the field and saved, under the same section and key that New reads.
    ''' EndTransaction(True) runs whether or not anything changed.
    ''' </summary>
    Private Sub epDeleteFile_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epDeleteFile.Validated
        If epDeleteFile.HasChanged Then
            mDeleteFile.Value = (epDeleteFile.Value(mDeleteFile))
            ' The value is saved as "On" or "Off", which New reads back unchanged because it
            ' treats any value other than "Off" as on.
            If mDeleteFile.Value Then
                Config.SaveSetting(ProgServices.ProgramName, "Tools", "ConfirmDelete", "On")
            Else
                Config.SaveSetting(ProgServices.ProgramName, "Tools", "ConfirmDelete", "Off")
            End If
        End If
        epDeleteFile.EndTransaction(True)
    End Sub
    Private Sub epDropIntoFolders_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epDropIntoFolders.Validated
        If epDropIntoFolders.HasChanged Then
            mDropIntoFolders.Value = (epDropIntoFolders.Value(mDropIntoFolders))
            If mDropIntoFolders.Value Then
                Config.SaveSetting(ProgServices.ProgramName, "Tools", "DropIntoFolders", "On")
            Else
                Config.SaveSetting(ProgServices.ProgramName, "Tools", "DropIntoFolders", "Off")
            End If
        End If
        epDropIntoFolders.EndTransaction(True)
    End Sub
    ''' <summary>
    ''' New treats only "On" as true, so a saved "Off" reads back as false on the next start.
    ''' </summary>
    Private Sub epWebIgnoreFP_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epWebIgnoreFP.Validated
        If epWebIgnoreFP.HasChanged Then
            mWebIgnoreFP.Value = (epWebIgnoreFP.Value(mWebIgnoreFP))
            If mWebIgnoreFP.Value Then
                Config.SaveSetting(ProgServices.ProgramName, "WebSite", "ExcludeFP", "On")
            Else
                Config.SaveSetting(ProgServices.ProgramName, "WebSite", "ExcludeFP", "Off")
            End If
        End If

        epWebIgnoreFP.EndTransaction(True)
    End Sub

    Private Sub epWebHTMLonly_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epWebHTMLonly.Validated
        If epWebHTMLonly.HasChanged Then
            mWebHTMLonly.Value = (epWebHTMLonly.Value(mWebHTMLonly))
            ' The value is saved under the WebSite section with key HTML, which is the key New
            ' reads.
            If mWebHTMLonly.Value Then
                Config.SaveSetting(ProgServices.ProgramName, "WebSite", "HTML", "On")
            Else
                Config.SaveSetting(ProgServices.ProgramName, "WebSite", "HTML", "Off")
            End If
        End If
        epWebHTMLonly.EndTransaction(True)
    End Sub
    Private Sub epWebView_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles epWebView.Validated
        If epWebView.HasChanged Then
            mWebView.Value = (epWebView.Value(mWebView))
            ' The chosen string itself is saved. If an empty string were saved, New would read it
            ' back as the first view option.
            Config.SaveSetting(ProgServices.ProgramName, "WebSite", "View", mWebView.Value)
        End If

        epWebView.EndTransaction(True)
    End Sub
End Class
