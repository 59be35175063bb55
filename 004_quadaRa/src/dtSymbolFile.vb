Public Class dtSymbolFile
    Inherits dtType
    '
    Private m_text As String
    Private m_Exists As Boolean = False
    '
    Public Sub New(ByVal text As String)
        MyBase.New()
        Value = text
    End Sub
    '
    Public Property Value() As String
        Get
            Return m_text
        End Get
        Set(ByVal Value As String)
            ' Existence is checked once, here, with Dir on the trimmed path. Exists returns that
            ' cached result and is not refreshed if the file later appears or disappears. An empty
            ' value counts as existing.
            If Value = Nothing Then Value = ""
            m_text = Trim(Value)
            If m_text <> "" Then
                m_Exists = (Dir(m_text) <> "")
            Else
                m_Exists = True
            End If
        End Set
    End Property
    '
    Public ReadOnly Property Exists() As Boolean
        '
        Get
            Return m_Exists
        End Get
        '
    End Property
    '
    Public Overrides Function DataTypeDesc() As String
        Return "Symbol"
    End Function
    '
    Public Overrides ReadOnly Property ToString() As String
        '
        Get
            Return m_text
        End Get
        '
    End Property
    '
    Public Overrides WriteOnly Property ValueFromString() As String
        '
        Set(ByVal Value As String)
            ' Stores the text untrimmed and refreshes the cached Exists flag for it.
            m_text = Value
            If Trim(m_text) <> "" Then
                m_Exists = (Dir(Trim(m_text)) <> "")
            Else
                m_Exists = True
            End If
        End Set
        '
    End Property
    '
End Class
