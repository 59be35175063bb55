''' <summary>
''' A single-precision number with an optional Units label that is kept alongside the value but not
''' included in ToString.
''' </summary>
Public Class dtSingle
    Inherits dtType
    '
    Private m_Sngle As Single
    Private mUnits As String = ""
    '
    Public Sub New(ByVal value As Single)
        MyBase.New()
        m_Sngle = value
    End Sub
    '
    Public Property Value() As Single
        Get
            Return m_Sngle
        End Get
        Set(ByVal Value As Single)
            m_Sngle = Value
        End Set
    End Property
    '
    Public Property Units() As String
        Get
            Return mUnits
        End Get
        Set(ByVal Value As String)
            mUnits = Value
        End Set
    End Property
    '
    Public Overrides Function DataTypeDesc() As String
        Return "Real number (Single)"
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        Get
            ' Str puts a leading space before non-negative numbers, which Trim removes; for
            ' example, 2.5 gives "2.5".
            Return Trim(Str(m_Sngle))
        End Get
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            ' The text is read with the invariant culture, matching ToString. Text that cannot be
            ' converted leaves the current value unchanged. The bad text is logged and the user
            ' hears a beep instead of getting an exception.
            Try
                m_Sngle = Single.Parse(Value, System.Globalization.CultureInfo.InvariantCulture)
            Catch
                LogFile.Write("Sngle ValueFromSTring - Invalid value " & Value)
                Beep()
            End Try
        End Set
    End Property
End Class
