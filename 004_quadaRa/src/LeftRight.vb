Option Explicit On
Option Strict On

Imports System.Runtime.InteropServices

Public Class LeftRight

	''' <summary>
	''' Pads a 100-space buffer. The left text goes in front and the right text is inserted so that
	''' it ends at column len, and only the first len characters are returned. Example: "AB", "CD",
	''' len 10 gives "AB", 6 spaces and "CD".
	''' </summary>
	Public Shared Function getLeftRight(ByVal LeftText As String, ByVal RightText As String, ByVal len As Short) As String

		Dim buffer As String
		Dim inlen As Short
		Const buflen As Short = 100

		buffer = New String(" "c, buflen)
		inlen = CType(LeftText.Length, Short)
		If inlen > 0 Then
			buffer = buffer.Insert(0, LeftText.Substring(0, inlen))
		End If
		inlen = CType(RightText.Length, Short)
		If inlen > 0 Then
			buffer = buffer.Insert(len - inlen, RightText)
		End If
		buffer = buffer.Substring(0, len)
		getLeftRight = buffer
	End Function

	Public Shared Sub SplitText(ByVal Text As String, ByRef Line1 As String, ByRef Line2 As String)
		'**********************************************************************
		' Purpose : To split 1 line in to 2 Line1 is either the whole line or
		' the stirng upto a space Line2 is the balance
		'
		' Inputs  : Text  - String to be split
		'
		' Outputs : Line1 - Ouput line at a space of the max text size
		'           Line2 - the remaining text or ""
		'
		' Calls   : none
		'**********************************************************************
		Line2 = ""
		Line1 = Text
		' Scan text looking for a space at least 75% of the way through
		Dim l As Short = CType(Line1.Length, Short)
		' Starting point for the backward search for a space. Example: length 101 gives 75.75,
		' which CShort rounds to 76, and the scan goes back from there.
		Dim p As Short = CShort(l * 0.75)
		' Text of 75 characters or fewer stays whole in Line1.
		If l <= 75 Then Exit Sub
		Do While p > 0
			' Is this a space
			If Mid(Line1, p, 1) = " " Then
				' setup the line to split at p
				If p < l Then Line1 = Left(Text, p)
				' Mid is 1-based, so Line1 keeps the space at p and Line2 starts right after it.
				Line2 = Mid(Text, p + 1)
				Exit Do
			End If
			p -= 1S
		Loop

	End Sub
End Class
