Option Explicit On
Option Strict On

Imports System
Imports System.ComponentModel
Imports System.Windows.Forms


Partial Public Class ProgressBar

	''' <summary>
	''' The bar is hidden when Min equals Max, leaving only the title and the text line. Refresh
	''' repaints at once, so the window updates while the caller keeps working.
	''' </summary>
	Public Sub New(ByVal Title As String, ByVal Min As Integer, ByVal Max As Integer)
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call
		Label1.Text = Title
		TextBox1.Text = ""
		ProgressBar1.Visible = Not (Min = Max)
		ProgressBar1.Minimum = Min
		ProgressBar1.Maximum = Max
		ProgressBar1.Value = Min
		Me.Refresh()
	End Sub

	''' <summary>
	''' The new value and range are applied only to a visible bar. Visibility is recomputed only
	''' when min is not 0, so with min 0 the bar keeps its current visibility.
	''' </summary>
	Public Sub Reset(ByVal Text As String, ByVal value As Integer, ByVal min As Integer, ByVal max As Integer)
		SetText(Text)
		If ProgressBar1.Visible Then
			ProgressBar1.Minimum = min
			ProgressBar1.Maximum = max
			ProgressBar1.Value = value
		End If
		If Not min = 0 Then
			ProgressBar1.Visible = min < max
		End If
		Me.Refresh()
	End Sub

	Public Sub Reset(ByVal Text As String, Optional ByVal Value As Integer = 0)
		SetText(Text)
		If ProgressBar1.Visible Then
			If Value > ProgressBar1.Maximum Then
				Value = ProgressBar1.Minimum
			End If
			ProgressBar1.Value = Value
		End If
		Me.Refresh()
	End Sub

	''' <summary>
	''' Steps the bar by one and wraps back to Minimum past Maximum. Example: with range 0 to 10 and
	''' value 10, the next step shows 0.
	''' </summary>
	Public Sub Reset(ByVal Text As String, ByVal AutoValue As Boolean)
		SetText(Text)
		If AutoValue Then
			Dim tmp As Integer = ProgressBar1.Value + 1
			If tmp > ProgressBar1.Maximum Then
				tmp = ProgressBar1.Minimum
			End If
			ProgressBar1.Value = tmp
		End If
		Me.Refresh()
	End Sub

	''' <summary>
	''' Long text keeps the first 25 and last 30 characters with " ... " between, 60 characters in
	''' all.
	''' </summary>
	Private Sub SetText(ByVal Text As String)
		'    Rem To show start and last characters only
		If Text.Length > 60 Then
			Text = Text.Substring(0, 25) & " ... " & Text.Substring(Text.Length - 30)
		End If
		TextBox1.Text = Text
	End Sub

	''' <summary>
	''' Fills the bar to its maximum before the window goes away.
	''' </summary>
	Private Sub ProgressBar_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		If ProgressBar1.Visible Then
			ProgressBar1.Value = ProgressBar1.Maximum
			Me.Refresh()
		End If
	End Sub

End Class
