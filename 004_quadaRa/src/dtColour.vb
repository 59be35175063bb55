Imports System.Windows.Forms

''' <summary>
''' Holds a System.Drawing.Color that converts to and from HTML colour text.
''' </summary>
Public Class dtColour
	Inherits dtType

	' A colour data item ..
	Private m_colour As System.Drawing.Color

	Public Sub New(ByVal val As System.Drawing.Color)
		m_colour = val
	End Sub

	Public Property Value() As System.Drawing.Color
		Get
			Return m_colour
		End Get
		Set(ByVal Value As System.Drawing.Color)
			m_colour = Value
		End Set
	End Property

	Public Overrides Function DataTypeDesc() As String
		' Return description of this data type
		Return "Colour"
	End Function

	Public Overrides ReadOnly Property ToString() As String
    Get
      ' ToHtml gives a name for named colours and "#RRGGBB" for others; Color.Red becomes "Red".
      Return System.Drawing.ColorTranslator.ToHtml(m_colour)
    End Get
	End Property

	Public Overrides WriteOnly Property ValueFromString() As String
    Set(ByVal value As String)
      ' An empty string leaves the colour unchanged, and text that cannot be converted is logged
      ' while the previous colour is kept.
      If Not value = "" Then
        Try
          m_colour = System.Drawing.ColorTranslator.FromHtml(value)
        Catch
          LogFile.Write("ERROR Unable to convert colour, value was :" & value)
        End Try
      End If
    End Set
	End Property

End Class
