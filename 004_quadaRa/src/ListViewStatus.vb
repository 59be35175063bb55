''' <summary>
''' Saves ListView column widths to Config under the given section and major key with the subkey
''' "Width". The value is CSV-coded: the column count, then each width in order. GetWidths applies
''' stored widths only when the stored count equals the current column count; with 3 saved and 4
''' present, nothing changes.
''' </summary>
Public Class ListViewStatus

   Private Const Key As String = "Width"

   Public Shared Sub SaveWidths(ByVal Section As String, ByVal MajorKey As String, ByVal LV As ListView)
      Dim i As Integer
      Dim s As String = ""

      s = CSV.CodeInteger(LV.Columns.Count)

      For i = 0 To LV.Columns.Count - 1
         s &= CSV.CodeInteger(LV.Columns(i).Width)
      Next

      Config.SaveSetting(Section, MajorKey, Key, s)

   End Sub

   Public Shared Sub GetWidths(ByVal Section As String, ByVal MajorKey As String, ByVal LV As ListView)

      Dim caption As String
      Dim V As CSV
      Dim i As Integer
      Dim w As Integer

      caption = Config.GetSetting(Section, MajorKey, Key)

      V = New CSV(caption)

      i = V.GetInteger

      If i <> LV.Columns.Count Then Exit Sub

      For i = 0 To LV.Columns.Count - 1

         If caption = "" Then
            Exit For
         End If

         w = V.GetInteger
         LV.Columns(i).Width = w
      Next

   End Sub

End Class
