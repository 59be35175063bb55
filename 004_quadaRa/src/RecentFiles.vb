''' <summary>
''' Keeps an ordered list of existing files, newest first, mirrored to registry values
''' RecentFile1, RecentFile2 and so on.
''' </summary>
Public Class RecentFiles
	Private Const ThisKey As String = "Recent Files" ' in registry
       Dim m_Program As String
	Dim m_NoRecentFiles As Integer
	Dim m_RecentFiles As ArrayList = New ArrayList

	''' <summary>
	''' NoRecentFiles caps the list length when it is written. The list is loaded from the
	''' registry at construction.
	''' </summary>
	Public Sub New(ByVal NoRecentFiles As Integer)
		MyBase.New()
           m_Program = ProgServices.ProgramName
		m_NoRecentFiles = NoRecentFiles
		GetRecentFiles()
	End Sub

	''' <summary>
	''' Moves an already listed file to the front instead of adding a duplicate. It then
	''' reloads, which drops files that no longer exist.
	''' </summary>
	Public Sub AddRecentFile(ByRef Filename As String)

		If Trim(Filename) = "" Then Exit Sub
		Dim iPosition As Integer = InRecentFilesList(Filename)

		WriteRecentFiles(Filename, iPosition)
		GetRecentFiles()

	End Sub

	''' <summary>
	''' Returns the internal list itself, so callers' changes last until the next reload.
	''' </summary>
	Public ReadOnly Property GetFileList() As ArrayList
		Get
			GetFileList = m_RecentFiles
		End Get
	End Property


	''' <summary>
	''' Fills up to four menu items in list order. The separator is shown only when at least one
	''' file exists.
	''' </summary>
	Public Sub ResetRecentList(ByVal MenuRecentSep As System.Windows.Forms.MenuItem, ByVal MenuRecent1 As System.Windows.Forms.MenuItem, ByVal MenuRecent2 As System.Windows.Forms.MenuItem, ByVal MenuRecent3 As System.Windows.Forms.MenuItem, ByVal MenuRecent4 As System.Windows.Forms.MenuItem)

		Dim FF As ArrayList = GetFileList

		MenuRecent1.Visible = False
		MenuRecent2.Visible = False
		MenuRecent3.Visible = False
		MenuRecent4.Visible = False
		MenuRecentSep.Visible = False

		For i As Short = 0 To 3
			If i + 1 > FF.Count Then Exit For
			Select Case i
				Case 0
					MenuRecent1.Visible = True
					MenuRecent1.Text = FF(i).ToString
				Case 1
					MenuRecent2.Visible = True
					MenuRecent2.Text = FF(i).ToString
				Case 2
					MenuRecent3.Visible = True
					MenuRecent3.Text = FF(i).ToString
				Case 3
					MenuRecent4.Visible = True
					MenuRecent4.Text = FF(i).ToString
			End Select
			MenuRecentSep.Visible = True
		Next


	End Sub


#Region " Helpers "

	''' <summary>
	''' Reads only values 1 to 4, whatever the cap. It skips empty entries, files Dir cannot
	''' find and duplicates, and swallows errors Dir raises on bad paths.
	''' </summary>
	Private Sub GetRecentFiles()

		m_RecentFiles.Clear()

		For i As Integer = 1 To 4
			Dim sKey As String = "RecentFile" & Trim(Str(i))
			Dim sFile As String = Config.GetSetting(m_Program, ThisKey, sKey)
			Try
                   If sFile <> "" Then
                       If Dir(sFile, FileAttribute.Normal) <> "" Then ' does not return "" if file exists
                           If InRecentFilesList(sFile) < 0 Then m_RecentFiles.Add(sFile)
                       End If
                   End If
			Catch
			End Try
		Next

	End Sub

	''' <summary>
	''' Returns the zero-based index of the first equal entry, or -1.
	''' </summary>
	Private Function InRecentFilesList(ByRef Filename As String) As Integer
           Dim i As Integer
           Dim ipos As Integer = -1

		For i = 0 To m_RecentFiles.Count - 1
			If CStr(m_RecentFiles(i)) = Filename Then
				ipos = i
				Exit For
			End If
		Next

		Return ipos

	End Function

	''' <summary>
	''' Drops the last entry when the cap is exceeded. Only values 1 to Count are written, so
	''' higher-numbered values from a longer earlier list remain.
	''' </summary>
	Private Sub WriteRecentFiles(ByRef OpenFileName As String, ByRef ipos As Integer)
		If ipos > -1 Then
			m_RecentFiles.RemoveAt(ipos)
		End If

		m_RecentFiles.Insert(0, OpenFileName)
		If m_RecentFiles.Count > m_NoRecentFiles Then m_RecentFiles.RemoveAt(m_RecentFiles.Count - 1)

		For i As Integer = 1 To m_RecentFiles.Count
			Dim sKey As String = "RecentFile" & Trim(Str(i))
			Dim sFile As String = CStr(m_RecentFiles(i - 1))

			Config.SaveSetting(m_Program, ThisKey, sKey, sFile)
		Next


	End Sub

#End Region

End Class
