Public Class dtBoolean
  Inherits dtType

#Region " Declares "
  Private m_Logical As Boolean
#End Region

#Region " Constructors "
  Sub New(ByVal Logical As Boolean)
    m_Logical = Logical
  End Sub

  ''' <summary>
  ''' Each check only shows a message; the given strings are stored even when they fail it.
  ''' </summary>
  Sub New(ByVal logical As Boolean, ByVal TrueString As String, ByVal FalseString As String)
    m_Logical = logical
    If TrueString = FalseString Then MsgBox("Program error in dtBoolean")
    If TrueString = "" Then MsgBox("Program error in dtBoolean")
    If FalseString = "" Then MsgBox("Program error in dtBoolean")
    mTrue = TrueString
    mFalse = FalseString
  End Sub

#End Region

#Region " Methods "
  Public Overrides Function DataTypeDesc() As String
    Return "Logical"
  End Function

#End Region

#Region " Properties "
  Public Property Value() As Boolean
    Get
      Return m_Logical
    End Get
    Set(ByVal Value As Boolean)
      m_Logical = Value
    End Set
  End Property

  ''' <summary>
  ''' Uses the custom wording, so false shows as FalseString, "No" by default.
  ''' </summary>
  Public Overrides ReadOnly Property ToString() As String
    Get
      If m_Logical Then Return mTrue
      Return mFalse
    End Get
  End Property

  ''' <summary>
  ''' False gives an empty string, so only true values show text.
  ''' </summary>
  Public ReadOnly Property ToShortString() As String
    Get
      If m_Logical Then Return mTrue
      Return ""
    End Get
  End Property

  Public Overrides WriteOnly Property ValueFromString() As String
    Set(ByVal Value As String)
      Try
        ' Comparison ignores case. TrueString, yes, true and t give True; anything else, including
        ' 1 or an empty string, gives False. Example: with TrueString "On", the text "ON" reads as
        ' True.
        Select Case LCase$(Value)
          Case LCase$(mTrue), "yes", "true", "t"
            m_Logical = True
          Case Else
            m_Logical = False
        End Select
      Catch
        quadaRa.Functions.Msg.ProgErr("Boolean", "ValueFromString - Invalid value " & Value, MsgBoxStyle.OKOnly)
      End Try
    End Set
  End Property

#End Region

#Region " READ ONLY Properties "

  ''' <summary>
  ''' Field initializers run before the constructor body, so the three-argument constructor replaces
  ''' these defaults.
  ''' </summary>
  Private mTrue As String = "Yes"
  Private mFalse As String = "No"

  Public ReadOnly Property TrueString() As String
    Get
      Return mTrue
    End Get
  End Property
  Public ReadOnly Property FalseString() As String
    Get
      Return mFalse
    End Get
  End Property
#End Region

End Class
