Namespace myClipboard
Public Class Text
  Dim m_TextString As String
  Dim TB As TextBox
  Dim EPanel As epPanel
  Dim LV As ListView

  ''' <summary>
  ''' Cut returns early for a Nothing control without touching the clipboard. It matches the exact
  ''' runtime type of a TextBox or ListView, so a class derived from those is not handled; every
  ''' ep* editor is handled as an epPanel. Selected text is
  ''' removed from text boxes and panels, but ListView rows are only copied, never removed.
  ''' </summary>
  Public Sub Cut(ByVal cntl As Control)
    m_TextString = ""
    Try
      If cntl Is Nothing Then Exit Sub

      If cntl.GetType Is GetType(TextBox) Then
        TB = CType(cntl, TextBox)
        m_TextString = TB.SelectedText
        TB.SelectedText = ""
      End If
      If TypeOf cntl Is epPanel Then
        EPanel = CType(cntl, epPanel)
        m_TextString = EPanel.SelectedText
        EPanel.SelectedText = ""
      End If

      If cntl.GetType Is GetType(ListView) Then
        LV = CType(cntl, ListView)
        m_TextString = LVSelectedText(LV)
      End If

    Catch ex As Exception
      Functions.Msg.FatalErrMsg(ex)
    End Try

    ' An empty selection, or a control of an unhandled type, leaves the existing clipboard
    ' contents unchanged. After an exception, whatever text was read before the failure is still
    ' placed on the clipboard.
    If m_TextString <> "" Then
      Clipboard.SetDataObject(m_TextString)
    End If
  End Sub

  ''' <summary>
  ''' Copy works like Cut but leaves the selection in place.
  ''' </summary>
  Public Sub Copy(ByVal cntl As Control)
    m_TextString = ""
    Try
      If cntl Is Nothing Then Exit Sub

      If cntl.GetType Is GetType(TextBox) Then
        TB = CType(cntl, TextBox)
        m_TextString = TB.SelectedText
      End If
      If TypeOf cntl Is epPanel Then
        EPanel = CType(cntl, epPanel)
        m_TextString = EPanel.SelectedText
      End If

      If cntl.GetType Is GetType(ListView) Then
        LV = CType(cntl, ListView)
        m_TextString = LVSelectedText(LV)
      End If

    Catch ex As Exception
      Functions.Msg.FatalErrMsg(ex)
    End Try

    If m_TextString <> "" Then
      Clipboard.SetDataObject(m_TextString)
    End If
  End Sub

  ''' <summary>
  ''' Paste reads only the plain text format. ListView is not handled, so pasting into a list does
  ''' nothing.
  ''' </summary>
  Public Sub Paste(ByVal cntl As Control)
    Dim iData As IDataObject
    iData = Clipboard.GetDataObject()
    If iData.GetDataPresent(DataFormats.Text) Then
      m_TextString = CType(iData.GetData(DataFormats.Text), String)
      Try
        If cntl Is Nothing Then Exit Sub

        If cntl.GetType Is GetType(TextBox) Then
          TB = CType(cntl, TextBox)
          TB.SelectedText = m_TextString
        End If
        If TypeOf cntl Is epPanel Then
          EPanel = CType(cntl, epPanel)
          EPanel.SelectedText = m_TextString
        End If
      Catch ex As Exception
        Functions.Msg.FatalErrMsg(ex)
      End Try
    Else
      ' m_TextString is cleared when the clipboard holds no text.
      m_TextString = ""
    End If

  End Sub

  ''' <summary>
  ''' Each selected row becomes one CRLF-terminated line. SubItems(0) is the item's own text, so
  ''' every column is included, each passed through CSV.CodeString and joined in column order. With
  ''' no selection the result is an empty string.
  ''' </summary>
  Private Function LVSelectedText(ByVal LV As ListView) As String
    Dim I As Integer
    Dim J As Integer

    If LV.SelectedItems.Count = 0 Then Return ""

    Dim Txt As String = ""
    For I = 0 To LV.SelectedItems.Count - 1
      For J = 0 To LV.SelectedItems(I).SubItems.Count - 1
        Txt &= CSV.CodeString(LV.SelectedItems(I).SubItems(J).Text)
      Next
      Txt &= vbCrLf
    Next I
    Return Txt
  End Function

End Class
End Namespace
