Option Explicit On
Option Strict On

Imports quadaRa.Functions

''' <summary>
''' Named on/off flag stored as "on" or "off" under the program's Indicator section. Each new name
''' registers its instance in a shared collection, so the shared OnOffValue can read or set it by
''' name.
''' </summary>
Public Class OnOffIndicator

	Private mValue As Boolean = True
	Private mIndicator As String
	Private Shared mCollection As Collection

	Sub New(ByVal Indicator As String)
		mIndicator = Indicator
		' Any stored value other than exactly "off", including an empty or missing one, gives
		' True.
		mValue = Not Config.GetSetting(ProgServices.ProgramName, "Indicator", mIndicator) = "off"
		If mCollection Is Nothing Then
			mCollection = New Collection
		End If
		' The first instance built for a name is the one kept. Later ones with the same name are
		' not added, though they read and save the same stored setting. A Nothing name is added
		' without a key.
		If Indicator Is Nothing OrElse Not mCollection.Contains(Indicator) Then
			mCollection.Add(Me, Indicator)
		End If
	End Sub

	''' <summary>
	''' DefaultValue applies only when nothing is stored yet for this name.
	''' </summary>
	Sub New(ByVal Indicator As String, ByVal DefaultValue As Boolean)
		mIndicator = Indicator
		mValue = DefaultValue
		If Not Config.GetSetting(ProgServices.ProgramName, "Indicator", mIndicator) = "" Then
			mValue = Not Config.GetSetting(ProgServices.ProgramName, "Indicator", mIndicator) = "off"
		End If
		If mCollection Is Nothing Then
			mCollection = New Collection
		End If
		If Indicator Is Nothing OrElse Not mCollection.Contains(Indicator) Then
			mCollection.Add(Me, Indicator)
		End If
	End Sub

	Public Property Value() As Boolean
		Get
			Return mValue
		End Get
		Set(ByVal New_Value As Boolean)
			If New_Value Then
				Config.SaveSetting(ProgServices.ProgramName, "Indicator", mIndicator, "on")
				mValue = True
			Else
				Config.SaveSetting(ProgServices.ProgramName, "Indicator", mIndicator, "off")
				mValue = False
			End If
		End Set
	End Property

	''' <summary>
	''' Looks up the first registered instance by name. If no instance was ever built, it reports an
	''' error and returns False, the Boolean default.
	''' </summary>
	Public Shared Property OnOffValue(ByVal Indicator As String) As Boolean
		Get
			Dim tmp As OnOffIndicator = Nothing
			If mCollection Is Nothing Then
				Msg.ProgErr("OnOFF indicator", "Collection object is null", MsgBoxStyle.OkOnly)
			Else
				tmp = If(mCollection.Contains(Indicator), CType(mCollection(Indicator), OnOffIndicator), Nothing)
				If tmp Is Nothing Then
					Msg.ProgErr("OnOFF indicator", "Object not found: " & Indicator, MsgBoxStyle.OkOnly)
					Return (False)
				Else
					Return (tmp.mValue)
				End If
			End If
		End Get
		Set(ByVal Value As Boolean)
			Dim tmp As OnOffIndicator = Nothing
			If mCollection Is Nothing Then
				Msg.ProgErr("OnOFF indicator", "Collection object is null", MsgBoxStyle.OkOnly)
			Else
				tmp = If(mCollection.Contains(Indicator), CType(mCollection(Indicator), OnOffIndicator), Nothing)
				If tmp Is Nothing Then
					Msg.ProgErr("OnOFF indicator", "Object not found: " & Indicator, MsgBoxStyle.OkOnly)
				Else
					' Goes through the instance's Value setter, so the change is also saved.
					tmp.Value = Value
				End If
			End If
		End Set
	End Property
End Class
