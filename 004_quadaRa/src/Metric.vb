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
	''' The user's region tells whether the metric system is used; kernel32's locale call is not
	''' to be had here.
	''' </summary>
	Public Shared Function IsCurrentUserUsingMetric() As Boolean
		Return System.Globalization.RegionInfo.CurrentRegion.IsMetric
	End Function

End Class
