Public Class dtTime
	Inherits dtType
	'
	Private mTime As Date
	''' <summary>
	''' Sentinel for "no time": a date in 1800 that a successful parse cannot produce, since every
	''' parse fixes the date to 1 January 2000.
	''' </summary>
	Private Shared Invalid As Date = New Date(1800, 1, 1)
	'
	Public Sub New(ByVal Time As String)
		MyBase.New()
		mTime = Nothing
		If Time = "" Then
			mTime = Invalid
		Else
			Try
				' Empty or unparseable text gives Invalid. Otherwise only the time of day matters
				' because the date part is always the same.
				mTime = CDate("#01/01/2000 " & Time & "#")
			Catch
				mTime = Invalid
			End Try
		End If
	End Sub
	'
	Friend Function asDate() As Date
		Return mTime
	End Function
	'
	Public Property Value() As String
		Get
			' Value is routed through ToString and ValueFromString, so it reads back in 24-hour
			' "HH:mm" form, or "" when unset.
			Return ToString
		End Get
		Set(ByVal Value As String)
			ValueFromString = Value
		End Set
	End Property
	'
	Public Overrides Function DataTypeDesc() As String
		Return "Time of Day"
	End Function
	'
	Public Overrides ReadOnly Property ToString() As String
		Get
			If mTime = Invalid Then
				Return ""
			Else
				Dim str As String = Format(mTime, "HH:mm")
                Return str
			End If
		End Get
	End Property
	'
	Public Overrides WriteOnly Property ValueFromString() As String
		Set(ByVal Value As String)
			mTime = Nothing
			If Value = "" Then
				mTime = Invalid
			Else
				Try
					mTime = CDate("#01/01/2000 " & Value & "#")
				Catch
					mTime = Invalid
				End Try
			End If
		End Set
	End Property
	'
	Public ReadOnly Property IsSet() As Boolean
		Get
			Return (mTime <> Invalid)
		End Get
	End Property
	'
	Public ReadOnly Property ToSortString() As String
		Get
			If mTime = Invalid Then
				Return ""
			Else
				Return Format(mTime, "HH:mm")
			End If
		End Get
	End Property
	'
	Public ReadOnly Property XMLTime() As String
		Get
			If mTime = Invalid Then
				Return ""
			Else
				Return Format(mTime, "HH:mm")
			End If
		End Get
	End Property
	'
	Public ReadOnly Property AMPMTime() As String
		Get
			If mTime = Invalid Then
				Return ""
			Else
				If mTime.Minute = 0 Then
					' Whole hours drop the minutes and the result is lower-cased, so 14:00 gives
					' "2pm" and 09:05 gives "9:05am".
					Return LCase(Format(mTime, "htt"))
				Else
					Return LCase(Format(mTime, "h:mmtt"))
				End If
			End If
		End Get
	End Property
	'
End Class
