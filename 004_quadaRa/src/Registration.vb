Option Strict Off
Option Explicit On 

Imports System.Windows.Forms

''' <summary>
''' Constructing an instance stores it in the shared field, so CurrentRegistration returns the
''' most recently constructed Registration. The full check then runs at once, so DaysLeft and
''' ValidLicense are set as soon as New returns.
''' </summary>
Public Class Registration
	'General singleton pattern
       Private m_Program As String = quadaRa.ProgServices.ProgramName ' key for registration
       ''' <summary>
       ''' Joined with m_Program in GetScambledName to form the registry application name that
       ''' holds the second copy of the evaluation date. A new version therefore reads a different
       ''' location.
       ''' </summary>
       Private m_Version As String = quadaRa.ProgServices.ProgramVersion ' key for registration
	Private m_Company As String
	Private m_RegString As String
	Private m_ValidLicense As Boolean
	''' <summary>
	''' Holds m_Days minus the days since the stored start date. It goes negative once the trial
	''' is exceeded.
	''' </summary>
	Private m_Daysleft As Integer
       Private m_Days As Integer
       Private Shared m_currentRegistration As Registration

       ' static settings
	Const cMajorKey As String = "Registration" ' in registry
       ''' <summary>
       ''' Value names under the Registration section for the encrypted company, key and start
       ''' date.
       ''' </summary>
       Private Const mKeyRegCompany As String = "Key1"
       Private Const mKeyRegistration As String = "Key2"
	Private Const mKeyDate As String = "Key3"

	''' <summary>
	''' Days is the trial length in days. ValidRegistration reloads company and key from the
	''' encrypted settings, so values assigned before construction are replaced.
	''' </summary>
	Public Sub New(ByVal Days As Integer)
		MyBase.New()
           m_currentRegistration = Me
		m_Days = Days
           Me.ValidRegistration()
	End Sub

	Public WriteOnly Property RegKey() As String
		Set(ByVal Value As String)
			m_RegString = Value
		End Set
	End Property

	Public ReadOnly Property Program() As String
		Get
               Return m_Program
		End Get
	End Property

       ''' <summary>
       ''' Returns the hex-encrypted program name plus version. It is used only as the application
       ''' name for the VB GetSetting and SaveSetting calls.
       ''' </summary>
       Private Function GetScambledName() As String
           Dim sName As String = ""
           Dim sProgram As String = m_Program & m_Version
           sProgram = quadaRa.Krypto.EncryptStringToHex(sProgram)
           Return sProgram
       End Function


	Public Property Company() As String
		Get
			Company = m_Company
		End Get
		Set(ByVal Value As String)
			m_Company = Value
		End Set
	End Property

       Public ReadOnly Property ValidLicense() As Boolean
           Get
               Return m_ValidLicense
           End Get
       End Property

       Public ReadOnly Property DaysLeft() As Integer
           Get
               Return m_Daysleft
           End Get
       End Property

       Public Shared ReadOnly Property CurrentRegistration() As Registration
           Get
               Return m_currentRegistration
           End Get
       End Property

	''' <summary>
	''' Works only on the m_Company and m_RegString fields, not on the stored settings. A key
	''' that is not exactly 12 characters fails before any settings are touched.
	''' </summary>
	Private Function ValidKey() As Boolean
		Dim sMonth As String

		If Len(m_RegString) <> 12 Then
               Return False
		End If

		ValidKey = False

		Try

			Dim ivalC As Integer
			Dim ivalP As Integer
			Dim itot As Integer
			Dim ivalsC(12) As Integer
			Dim ivalsP(12) As Integer
			Dim iMonth As Integer
			Dim iYear As Integer
			Dim sDate As String
			Dim lDayDiff As Integer

			ivalC = CalcValues(Company, ivalsC)
			ivalP = CalcValues(Program, ivalsC)

			' CInt rounds halves to even. For example, (5+6)/2 = 5.5 gives 6, while (4+5)/2 =
			' 4.5 gives 4.
			ivalC = CInt((ivalC + ivalP) / 2)

			itot = CalcValues(m_RegString, ivalsP)

			' The checksum of the key must equal the rounded average of the company and
			' program checksums. Each of the two sums below adds two digits from 0 to 9, so
			' each lies between 0 and 18.
			If itot = ivalC Then
				iMonth = ivalsP(ivalsP(1) + 4) + ivalsP(ivalsP(2) + 4) 'months
				iYear = ivalsP(ivalsP(3) + 4) + ivalsP(ivalsP(4) + 4) 'years

				' A month sum from 10 to 14 stores today as the start date, restarting the
				' count. Otherwise a year sum under 13 builds a date such as iYear 5 and
				' iMonth 7 giving "5/5/2007". Any other result returns False even though the
				' checksum matched.
				If iMonth >= 10 And iMonth < 15 Then
                       Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyDate, CStr(Today))
					ValidKey = True
				ElseIf iYear < 13 Then
					sMonth = Trim(Str(iYear))
					sDate = sMonth & "/" & sMonth & "/200" & Trim(Str(iMonth))

					' CDate parses with the current culture. A string it cannot parse throws
					' into the Catch below.
					lDayDiff = DateDiff(DateInterval.Day, CDate(sDate), Today)

                       Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyDate, sDate)
					ValidKey = True
				End If
			End If


		Catch ex As Exception
			' On any exception the stored key and company are cleared and the function returns
			' False.
			quadaRa.Functions.Msg.ProgMsg(cMajorKey, "Error validating registration key" & vbCrLf & ex.Message, MsgBoxStyle.OkOnly)
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegistration, "")
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegCompany, "")
		End Try

	End Function

       ''' <summary>
       ''' Maps each character to its first 1-based position in the lookup string, mod 10.
       ''' Characters not found count 0. For example, "abc" gives 1+2+3 = 6. The first twelve
       ''' digits go into ivals(1) to ivals(12), leaving index 0 unused, so the array needs at
       ''' least 13 elements.
       ''' </summary>
       Public Shared Function CalcValues(ByVal Key As String, ByRef ivals() As Integer) As Integer
           Dim i As Integer
           Dim iCh As String
           Dim j As Integer
           Dim ival As Integer

           For i = 1 To Len(Key)
               iCh = Mid(Key, i, 1)
               j = InStr(1, "abcedefghijklmnopqrstuvwxyz1234567890ABCDEFGHIJKLMNOPQRSTUVWXYZ-'", iCh)
               Dim k As Integer = j Mod 10
               ival = ival + k
               If i < 13 Then
                   ivals(i) = k
               End If
           Next

           Return ival
       End Function

	''' <summary>
	''' An invalid stored key reports an error and exits with ValidLicense False, before any
	''' date is read or DaysLeft recomputed.
	''' </summary>
	Public Sub ValidRegistration()
           Dim sEval As String
           Dim sKeyDate As String
           Dim iDate As Integer
           Dim sMsg As String

		'assume no license
		Dim bValid As Boolean = False
		m_ValidLicense = False

		m_RegString = Config.GetDecryptedSetting(m_Program, cMajorKey, MKeyRegistration)
           m_Company = Config.GetDecryptedSetting(m_Program, cMajorKey, MKeyRegCompany)

		If m_RegString <> "" Then
			bValid = ValidKey()
			If Not bValid Then
				sMsg = "'KEY' is INVALID"
				quadaRa.Functions.Msg.ProgErr("Registration", sMsg, MsgBoxStyle.OkOnly)
                   ProgServices.DisplayStatusText = "Registration - Application registration key expires in" & Str(m_Daysleft) & " days"
				Exit Sub
			End If
		End If

           sKeyDate = Config.GetDecryptedSetting(m_Program, cMajorKey, MKeyDate)
           sEval = GetSetting(GetScambledName(), "Eval", MKeyDate, "") ' Get scrambled date

           ' A 10-character value is taken as a plain date. Anything else is hex-decrypted.
           If sEval.Length <> 10 Then sEval = quadaRa.Krypto.DecryptStringFromHex(sEval)


           ' Restoring from the evaluation copy means removing only the Registration date does
           ' not restart the trial.
           If sKeyDate = "" Then
               ' if no invalid key and eval date in grpkey then use that date
               If sEval <> "" Then
                   Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyDate, sEval)
                   sKeyDate = Config.GetDecryptedSetting(m_Program, cMajorKey, MKeyDate)
               End If
           End If

           If sKeyDate = "" Then
               ' if no date or save eval date then this is a new install
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyDate, CStr(Today))
               iDate = 0
           Else
               iDate = DateDiff(DateInterval.Day, CDate(sKeyDate), Today)
           End If

           ' For example, with m_Days 30 and a start date 40 days ago, DaysLeft is -10.
           m_Daysleft = m_Days - iDate

		' A clock set earlier than the start date, with no valid key, overwrites date, key and
		' company with fixed values and leaves ValidLicense False.
		If iDate < 0 And Not bValid Then
			quadaRa.Functions.Msg.ProgErr(cMajorKey, "The date on your computer has been set back in time - program will not operate", MsgBoxStyle.OkOnly)
               ProgServices.DisplayStatusText = "Registration - The date on your computer has been set back in time - program will not operate"
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyDate, "01/01/2000")
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegistration, "AAAAAAAAAAAA")
			m_Company = "Computer date set back"
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegCompany, m_Company)

			Exit Sub
		ElseIf iDate > m_Days Then
			If m_RegString = "" Then ' cant be a valid key
				sMsg = "Application out of" & Str(m_Days) & " day trial period"
			Else
				sMsg = "'KEY' out of time, Only valid until " & sKeyDate
			End If
			quadaRa.Functions.Msg.ProgErr(cMajorKey, sMsg, MsgBoxStyle.OkOnly)
               ProgServices.DisplayStatusText = "Registration - " & sMsg
			Exit Sub
		ElseIf iDate > 15 Then
               ProgServices.DisplayStatusText = "Registration - Application registration key expires in" & Str(m_Daysleft) & " days"
			If sEval = "" Then
                   Dim sTemp As String = CStr(Today.AddDays(-15))
                   sTemp = quadaRa.Krypto.EncryptStringToHex(sTemp)
                   SaveSetting(GetScambledName(), "Eval", MKeyDate, sTemp)
			End If
		End If

		' Reached only when none of the branches above exited.
		m_ValidLicense = True

	End Sub

       ''' <summary>
       ''' An empty company or key from the dialog changes nothing. The old values are read after
       ''' any "delete" clearing, so a rejected key restores what remains.
       ''' </summary>
       Public Sub HelpRegistration()
           Dim form As New quadaRa.frmRegistration()
		Dim psRegister As String
		Dim sRegLocalKey As String

		form.ShowDialog()

		If form.RegComp = "" Or form.RegKey = "" Then Exit Sub

		If form.RegComp = "delete" Then
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegistration, "")
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegCompany, "")
		End If

           sRegLocalKey = Config.GetDecryptedSetting(m_Program, cMajorKey, MKeyRegistration)
		psRegister = Config.GetDecryptedSetting(m_Program, cMajorKey, MKeyRegCompany)
           ' The new values are saved before validation. ValidKey then checks the fields, and a
           ' failure writes the previous pair back.
           Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegCompany, form.RegComp)
           Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegistration, form.RegKey)

		Company = form.RegComp
           RegKey = form.RegKey

		If ValidKey() Then
			quadaRa.Functions.Msg.ProgMsg(cMajorKey, "Key accepted", MsgBoxStyle.OkOnly)
		Else
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegCompany, psRegister)
               Config.SaveEncryptedSetting(Me.m_Program, cMajorKey, MKeyRegistration, sRegLocalKey)
			Company = psRegister
               RegKey = sRegLocalKey
			'return the old key
		End If

           ' Rerun so that DaysLeft and ValidLicense reflect the stored values.
           Me.ValidRegistration()

       End Sub

	''' <summary>
	''' Builds a modal form at runtime holding a single docked multiline text box.
	''' </summary>
	Public Sub Status()

           Dim frmRegistration As New Form()
           Dim sStatus As String
           Dim txtMain As New TextBox

           Call frmRegistration.Controls.Add(txtMain)
           txtMain.Dock = DockStyle.Fill
           txtMain.Multiline = True
           txtMain.ScrollBars = ScrollBars.Vertical
           txtMain.Text = "Status" & vbCrLf

           sStatus = "Company ----- : " & Config.GetDecryptedSetting(Me.m_Program, cMajorKey, MKeyRegCompany)
           txtMain.Text = txtMain.Text & vbCrLf & sStatus
           sStatus = "Date -------- : " & Config.GetDecryptedSetting(Me.m_Program, cMajorKey, MKeyDate)
           txtMain.Text = txtMain.Text & vbCrLf & sStatus
           sStatus = "Days left ----: " & Str(DaysLeft)
           txtMain.Text = txtMain.Text & vbCrLf & sStatus
           ' Calls ValidKey again, which can rewrite the stored start date when the key decodes.
           sStatus = "Valid key --- : " & Str(ValidKey)
           txtMain.Text = txtMain.Text & vbCrLf & sStatus
           sStatus = "Valid license : " & Str(ValidLicense)
           txtMain.Text = txtMain.Text & vbCrLf & sStatus
           ' Shows the raw stored value, which is hex-encrypted unless it is 10 characters long.
           sStatus = "Reinstall date: " & GetSetting(GetScambledName(), "Eval", MKeyDate, "")
           txtMain.Text = txtMain.Text & vbCrLf & sStatus
           txtMain.SelectionLength = 0
           frmRegistration.ShowDialog()
       End Sub

End Class
   
