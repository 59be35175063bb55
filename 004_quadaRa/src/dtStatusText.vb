''' <summary>
''' Free text used as status information. Value, ToString and ValueFromString all read or replace
''' the same string unchanged, so text round-trips exactly, with no trimming, case handling or
''' validation.
''' </summary>
Public Class dtStatusText
    Inherits dtType
    '
    Private m_text As String
    '
    Public Sub New(ByVal text As String)
        MyBase.New()
        m_text = text
    End Sub
    '
    Public Property Value() As String
        Get
            Return m_text
        End Get
        Set(ByVal Value As String)
            m_text = Value
        End Set
    End Property
    '
    Public Overrides Function DataTypeDesc() As String
        Return "Status Information"
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        Get
            Return m_text
        End Get
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        Set(ByVal Value As String)
            m_text = Value
        End Set
    End Property
    '
End Class
