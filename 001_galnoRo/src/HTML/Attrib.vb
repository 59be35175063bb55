Namespace HTML
Public Class Attrib

    Private m_Name As String
    Private m_Value As String

    Public Sub New(ByVal Name As String)
        ' The name is stored in upper case so that the comparison in Type matches the upper-case
        ' entries of Attribs whatever case the caller used.
        m_Name = UCase(Name)
    End Sub

    Public Enum AttribTypes
        UNKNOWN = 0
        HREF = 1
        SRC = 2
        BACKGROUND = 3
        ONCLICK = 4
        ONMOUSEOUT = 5
        ONMOUSEOVER = 6
        ONLOAD = 7
        ONUNLOAD = 8
        ONBLUR = 9
        ONFOCUS = 10
    End Enum

    ''' <summary>
    ''' Types and Attribs are parallel arrays: the name at an index of Attribs maps to the enum
    ''' value at the same index here, so both must keep the same order and length.
    ''' </summary>
    Public Shared Types() As AttribTypes = {AttribTypes.UNKNOWN, _
       AttribTypes.HREF, AttribTypes.SRC, AttribTypes.BACKGROUND, _
       AttribTypes.ONCLICK, AttribTypes.ONMOUSEOUT, AttribTypes.ONMOUSEOVER, _
       AttribTypes.ONLOAD, AttribTypes.ONUNLOAD, AttribTypes.ONBLUR, AttribTypes.ONFOCUS}

    Public Shared Attribs() As String = {"Unknown", _
       "HREF", "SRC", "BACKGROUND", "ONCLICK", "ONMOUSEOUT", "ONMOUSEOVER", _
       "ONLOAD", "ONUNLOAD", "ONBLUR", "ONFOCUS"}

    Public ReadOnly Property Name() As String
        Get
            Name = m_Name
        End Get
    End Property


    Public Property Value() As String
        Get
            Value = m_Value
        End Get
        Set(ByVal Value As String)
            m_Value = Value
        End Set
    End Property

    ''' <summary>
    ''' If m_Value cannot be converted, a message box is shown and the conversion error is passed on to the caller.
    ''' </summary>
    Public Property iValue() As Integer
        Get
            Try
                iValue = CInt(m_Value)
            Catch
                MsgBox("Error")
                Throw
            End Try

        End Get
        Set(ByVal Value As Integer)
            m_Value = Trim(CStr(Value))
        End Set
    End Property

    Public ReadOnly Property Type() As AttribTypes
        Get
            Dim idx As Integer
            Dim idxFound As Integer
            idxFound = 0
            ' The search starts at 1, skipping the "Unknown" slot; an unmatched name leaves
            ' idxFound at 0 and gives UNKNOWN. For example, "onclick" is stored as "ONCLICK",
            ' found at index 4, and gives Types(4), which is ONCLICK.
            For idx = 1 To Attribs.GetUpperBound(0)
                If Attribs(idx) = m_Name Then
                    idxFound = idx
                    Exit For
                End If
            Next
            Type = Types(idxFound)
        End Get
    End Property

    Public ReadOnly Property isLink() As Boolean
        Get
            Select Case Type
                Case AttribTypes.BACKGROUND
                    Return True
                Case AttribTypes.HREF
                    Return True
                Case AttribTypes.SRC
                    Return True
                Case Else
                    Return False
            End Select
        End Get
    End Property

    ''' <summary>
    ''' Default property. For a non-link attribute it exits before assigning a result, so it returns
    ''' Nothing.
    ''' </summary>
    Default Public ReadOnly Property ischrValidLink(ByVal Base As String) As String
        Get
            Dim sFile As String
            Dim iAnchor As Integer
            Dim mpURL As quadaRa.dtURL
            If Not isLink Then
               Exit Property
            End If
            mpURL = New quadaRa.dtURL("")
            ' For "page.htm#top", iAnchor is 9 and sFile is "page.htm". For "#top", sFile is
            ' empty.
            iAnchor = InStr(m_Value, "#")
            If iAnchor > 0 Then
                sFile = Mid(m_Value, 1, iAnchor - 1)
            Else
                sFile = m_Value
            End If
            mpURL.OffSetURL(Base) = sFile
            ' Later checks overwrite earlier ones, so "Exists" beats "External", which beats
            ' "INVALID".
            ischrValidLink = "INVALID "
            If mpURL.External Then
                ischrValidLink = "External"
            End If
            If mpURL.Exists Then
                ischrValidLink = "Exists  "
            End If
            If iAnchor > 0 Then
                If sFile <> "" Then
                    ischrValidLink = ischrValidLink + " (Anchor not checked)"
                Else
                    ' For an anchor-only link, this replaces the status set above.
                    ischrValidLink = "Anchor not checked"
                End If
            End If
            ' Every result for a link ends with " :".
            ischrValidLink = ischrValidLink + " :"
        End Get
    End Property

End Class
End Namespace
