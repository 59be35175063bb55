Imports System.Windows.Forms

Public Class dtDouble
  Inherits dtType

  Private m_Dble As Double

  Public Sub New(ByVal value As Double)
    m_Dble = value
  End Sub

  Public Overloads Property Value() As Double
    Get
      Return m_Dble
    End Get
    Set(ByVal Value As Double)
      m_Dble = Value
    End Set
  End Property

  Public Overrides Function DataTypeDesc() As String
    ' Return description of this data type
    Return "Real number (Double)"
  End Function

  Public Overrides ReadOnly Property ToString() As String
    Get
      ' Str always uses a period as the decimal separator and puts a leading space before
      ' non-negative numbers, which Trim removes; 2.5 gives "2.5".
      Return Trim(Str(m_Dble))
    End Get
  End Property

  Public Overrides WriteOnly Property ValueFromString() As String
    Set(ByVal value As String)
      Try
        ' The text is read with the invariant culture, matching ToString, and text that cannot
        ' be converted is ignored, so the previous value is kept.
        m_Dble = Double.Parse(value, System.Globalization.CultureInfo.InvariantCulture)
      Catch ex As Exception
      End Try
    End Set
  End Property

End Class
