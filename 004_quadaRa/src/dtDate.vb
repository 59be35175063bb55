Imports System.Windows.Forms
Imports System.Runtime.InteropServices

Public Class dtDate
  Inherits dtType

  Private m_Date As Date = Nothing
  ''' <summary>
  ''' This minimum marks a date as not set, and any date at or before it counts as unset.
  ''' </summary>
  Private Shared Invalid As Date = DateTimePicker.MinDateTime

  Public Sub New(ByVal mDate As Date)
    m_Date = mDate
  End Sub

  ''' <summary>
  ''' Empty or unparsable text gives the not-set date instead of an error. CDate reads the text
  ''' using the current culture.
  ''' </summary>
  Public Sub New(ByVal vDate As String)
    If vDate = "" Then
      m_Date = Invalid
    Else
      Try
        m_Date = CDate(vDate)
      Catch
        m_Date = Invalid
      End Try
    End If
  End Sub

  Public Shared Function UnknownDate() As Date
    Return Invalid
  End Function

  Public Overloads Property Value() As System.DateTime
    Get
      Return m_Date
    End Get
    Set(ByVal Value As System.DateTime)
      m_Date = Value
    End Set
  End Property

  Public Overrides Function DataTypeDesc() As String
    ' Return description of this data type
    Return "Calendar Date"
  End Function

  ''' <summary>
  ''' The "/" in the pattern is the culture's date separator, and an unset date gives an empty
  ''' string.
  ''' </summary>
  Public Overrides ReadOnly Property ToString() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        Return Format(m_Date, "dd/MM/yyyy")
      End If
    End Get
  End Property

  Public WriteOnly Property FromString() As String
    Set(ByVal value As String)
      ValueFromString = value
    End Set
  End Property

  ' Values must be entered in a format accepted by the Date.Parse method. 
  ' This can include simple representations such as: "10/1/2005", 
  ' "10:00 PM, October 1, 2005", "10/1/2005 23:00 GMT", and "Sat, Oct 1, 2005 10:00 PM". 

  Public Overrides WriteOnly Property ValueFromString() As String
    Set(ByVal value As String)
      Try
        ' ISO text such as "2005-10-01" is built from its year, month and day fields; other text
        ' goes to CDate. Any text that cannot be converted, including Nothing (whose Length
        ' throws), ends as the not-set date.
        If (value.Length = 10) AndAlso (value.Substring(4, 1) = "-" And value.Substring(7, 1) = "-") Then
          m_Date = New Date(CInt(value.Substring(0, 4)), CInt(value.Substring(5, 2)), CInt(value.Substring(8, 2)))
        Else
          m_Date = CDate(value)
        End If
      Catch
        m_Date = Invalid
      End Try
    End Set
  End Property

  ' -----------------------------------------------------------------------------------
  ' Utility functions

  Public ReadOnly Property IsSet() As Boolean
    Get
      ' The comparison is strictly greater, so a date equal to the sentinel counts as not set;
      ' IsNotSet is its exact opposite.
      Return (m_Date > Invalid)
    End Get
  End Property

  Public ReadOnly Property IsNotSet() As Boolean
    Get
      Return (m_Date <= Invalid)
    End Get
  End Property

  ''' <summary>
  ''' Year comes first and every field has a fixed width, so these strings sort in date order; an
  ''' unset date gives "" and sorts first.
  ''' </summary>
  Public ReadOnly Property ToSortString() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        Dim Tmp As String = Format(m_Date, "yyyy/MM/dd")
        Return Tmp
      End If
    End Get
  End Property

  Public ReadOnly Property DDth() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        ' "%d" makes the single "d" a custom specifier, giving the day without a leading zero.
        ' Days 11, 12 and 13 fall to Case Else, so 12 gives "12th" and 22 gives "22nd".
        Dim S As String = Format(m_Date, "%d")
        Select Case S
          Case "1", "21", "31"
            S &= "st"
          Case "2", "22"
            S &= "nd"
          Case "3", "23"
            S &= "rd"
          Case Else
            S &= "th"
        End Select
        Return S
      End If
    End Get
  End Property

  ''' <summary>
  ''' Unlike the other formats, this one and DMMMYYYY return "Not Set" rather than "" for an unset
  ''' date.
  ''' </summary>
  Public ReadOnly Property YYYYMMMD() As String
    Get
      If IsNotSet Then
        Return "Not Set"
      Else
        Return Format(m_Date, "yyyy MMM d")
      End If
    End Get
  End Property

  Public ReadOnly Property YYYY() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        Return Format(m_Date, "yyyy")
      End If
    End Get
  End Property

  Public ReadOnly Property DMMMYYYY() As String
    Get
      If IsNotSet Then
        Return "Not Set"
      Else
        Return Format(m_Date, "d MMM yyyy")
      End If
    End Get
  End Property

  Public ReadOnly Property XMLDate() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        ' Gives the dash form that ValueFromString recognises and rearranges when reading.
        Return Format(m_Date, "yyyy-MM-dd")
      End If
    End Get
  End Property

  Public ReadOnly Property MMMM() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        Return Format(m_Date, "MMMM")
      End If
    End Get
  End Property

  Public ReadOnly Property DDDD() As String
    Get
      If IsNotSet Then
        Return ""
      Else
        Return Format(m_Date, "dddd")
      End If
    End Get
  End Property

End Class
