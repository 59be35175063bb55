Option Explicit On
Option Strict On

Imports System

''' <summary>
''' international functions for the international settings of windows
''' </summary>
''' <remarks>
''' </remarks>
Public Class Metric

	''' <summary>
	''' ANSI entry point. The String buffer is marshalled as a writable character buffer of cchData
	''' characters.
	''' </summary>
	Public Declare Function GetLocaleInfo Lib "kernel32" Alias "GetLocaleInfoA" ( _
	ByVal Locale As Integer, _
	ByVal LCType As Integer, _
	ByVal lpLCData As String, _
	ByVal cchData As Integer) As Integer
	

	''' <summary>
	''' Calls twice: with length 0 to get the needed size, then with a buffer of that size. A
	''' LOCALE_IMEASURE value of "0" means metric, so only that result returns True.
	''' </summary>
	Public Shared Function IsCurrentUserUsingMetric() As Boolean
		' Returns the units of measurement used 
		Const LOCALE_USER_DEFAULT As Integer = 1024
		Const LOCALE_IMEASURE As Integer = 13
		Dim blen As Integer
		Dim buf As String
		Dim Temp As String

		Temp = vbNullString
		blen = GetLocaleInfo(LOCALE_USER_DEFAULT, LOCALE_IMEASURE, Temp, 0)
		buf = New String("."c, blen)
		GetLocaleInfo(LOCALE_USER_DEFAULT, LOCALE_IMEASURE, buf, blen)
		Return (buf.StartsWith("0"))
	End Function

End Class
