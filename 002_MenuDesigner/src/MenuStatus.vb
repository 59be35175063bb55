Option Explicit On 

''' <summary>
''' Keeps the four status-bar panels passed to Init. SetBar and UpdateDateTime write into them, so
''' Init must run first.
''' </summary>
Friend Module MenuStatus
    Private PanelText As System.Windows.Forms.StatusBarPanel
    Private PanelNew As System.Windows.Forms.StatusBarPanel
    Private PanelCaps As System.Windows.Forms.StatusBarPanel
    Private PanelIns As System.Windows.Forms.StatusBarPanel

    ''' <summary>
    ''' SetBar checks only PanelText before use. UpdateDateTime checks nothing, so calling it before
    ''' Init fails on a Nothing panel.
    ''' </summary>
    Public Sub Init(ByVal mPanelText As System.Windows.Forms.StatusBarPanel, ByVal mPanelNew As System.Windows.Forms.StatusBarPanel, ByVal mPanelCaps As System.Windows.Forms.StatusBarPanel, ByVal mPanelIns As System.Windows.Forms.StatusBarPanel)
        PanelText = mPanelText
        PanelNew = mPanelNew
        PanelCaps = mPanelCaps
        PanelIns = mPanelIns
    End Sub
    ''' <summary>
    ''' When a node is given, its URL text replaces the caller's Status. When no node is given, both
    ''' icons are cleared and Status is shown as passed.
    ''' </summary>
    Public Sub SetBar(ByVal Status As String, Optional ByVal Node As ixberoThisApp.MenuNode = Nothing)
        Dim mIconName As String
        Dim NodeSet As Boolean = False
        Dim mNewFlag As Boolean = False

        If PanelText Is Nothing Then
            MsgBox("Program error - Status bar panels not set")
            Exit Sub
        End If
        NodeSet = Not Node Is Nothing
        If NodeSet Then
            mNewFlag = Node.NewFlag

            If Node.Url = "" Then
                Status = "No web page defined"
            Else
                Status = "URL=" & Node.Url
            End If

            ' Each later test overrides the earlier ones, so priority rises from green to blue
            ' (external), red (missing), amber (unsafe or outside base) and green-red (empty URL).
            ' For example, an external URL that does not exist shows red, and an unsafe missing
            ' URL shows amber.
            mIconName = "zgreen.ico"
            If Node.URLobject.External Then
                mIconName = "zblue.ico"
            End If

            If Not Node.URLobject.Exists Then
                mIconName = "zred.ico"
            End If

            If Node.URLobject.isUnsafe Then
                mIconName = "zamber.ico"
            End If
            If Node.URLobject.isOutsideBase Then
                mIconName = "zamber.ico"
            End If

            If Node.Url = "" Then
                mIconName = "zgreenred.ico"
            End If

            ' If the icon file cannot be loaded, the error is ignored and the panel keeps its
            ' previous icon.
            Try
                Dim mOldTextIcon As System.Drawing.Icon = PanelText.Icon
                PanelText.Icon = New System.Drawing.Icon(quadaRa.Functions.File.AppPath & "\images\" & mIconName)
                If Not mOldTextIcon Is Nothing Then mOldTextIcon.Dispose()
            Catch
            End Try

            Try
                Dim mOldNewIcon As System.Drawing.Icon = PanelNew.Icon
                If mNewFlag Then
                    PanelNew.Icon = New System.Drawing.Icon(quadaRa.Functions.File.AppPath & "\images\z_new_small.ico")
                Else
                    PanelNew.Icon = New System.Drawing.Icon(quadaRa.Functions.File.AppPath & "\images\z_new_small_grey.ico")
                End If
                If Not mOldNewIcon Is Nothing Then mOldNewIcon.Dispose()
            Catch
                ' If neither new-flag icon can be loaded, the flag is shown as text instead.
                PanelNew.Text = Str(mNewFlag)
            End Try
        Else
            PanelText.Icon = Nothing
            PanelNew.Icon = Nothing
            PanelText.Text = ""
            PanelNew.Text = ""
        End If
        ' This runs on both branches, so the blank text set when there is no node is replaced by
        ' Status.
        PanelText.Text = Status
    End Sub

    Public Sub UpdateDateTime()
        ' Day and month names follow the current culture. The date goes into PanelCaps and the
        ' 24-hour time into PanelIns.
        PanelCaps.Text = Date.Now.ToString("dddd, d MMMM yyyy")
        PanelIns.Text = Date.Now.ToString("HH:mm:ss")
    End Sub
End Module
