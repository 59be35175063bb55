Imports Microsoft.VisualBasic
''' <summary>
''' Hands out keys made of a fixed prefix and a rising number; existing keys can be reported so
''' that later keys come after the highest number seen.
''' </summary>
Public Class UniqueKey
    Private m_Prefix As String
    Private m_iKey As Integer = 0
    Public Sub New(ByVal Prefix As String)
        If Prefix <> "" Then
            m_Prefix = Prefix
        End If
    End Sub
    ''' <summary>
    ''' The key must start with the prefix, and the rest is read as a number that raises the
    ''' counter only if higher. Example: prefix N and key N12 give 12, so NextKey then returns
    ''' N13.
    ''' </summary>
    Public Sub SetHighest(ByVal Key As String)
        Dim iCnt As Integer
        iCnt = InStr(Key, m_Prefix)
        If iCnt <> 1 Then
            MsgBox("Program error setting highest key, prefix =" & m_Prefix & " Key =" & Key)
            Exit Sub
        End If
        Dim iRef As Integer
        Try
            iRef = CInt(Mid$(Key, iCnt + Len(m_Prefix)))
            If iRef > m_iKey Then m_iKey = iRef
        Catch
            MsgBox("Program error setting highest key, prefix =" & m_Prefix & " Key =" & Key)
        End Try
    End Sub
    Public Function NextKey() As String
        m_iKey = m_iKey + 1
        ' Str$ puts a leading space before positive numbers, which Trim$ removes.
        Return m_Prefix & Trim$(Str$(m_iKey))
    End Function
End Class
