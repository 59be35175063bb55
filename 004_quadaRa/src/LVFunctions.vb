''' <summary>
''' Sizes ListView columns. The shared ColWidth measures the header plus a sort marker and every
''' cell, caps the result and adds padding, and SetColWidths applies it to all columns. AdjustWidths
''' rebuilds the edit form's panel with one numeric editor per column, each bound to a dtInteger
''' holding the current width. It shows the form modally, then writes the dtInteger values back to
''' the columns. epWidth_Validated copies each changed editor value into its dtInteger. The
''' constructor creates the form once, and every AdjustWidths call reuses it.
''' </summary>
Public Class LVFunctions

    Public Sub New()
        Form = New frmEditForm("Adjust width of columns", "ixberoLVAdjust")
    End Sub

    Public Overloads Shared Function ColWidth(ByVal listview As System.Windows.Forms.ListView, _
                                              ByVal g As System.Drawing.Graphics, _
                                              ByVal iCol As Integer) As Integer

        Dim Temp As Integer = 0
        ' " >" is added so the header still fits once ListViewColumnComparer appends its sort
        ' marker.
        Dim s As String = listview.Columns(iCol).Text & " >"
        Dim ss As SizeF = g.MeasureString(s, listview.Font)
        If ss.Width > Temp Then Temp = CInt(ss.Width)
        Dim i As Integer
        For i = 0 To listview.Items.Count - 1
            If iCol = 0 Then
                s = listview.Items(i).Text
            Else
                ' Every item must have a subitem at iCol, or indexing fails.
                s = listview.Items(i).SubItems(iCol).Text
            End If
            ss = g.MeasureString(s, listview.Font)
            If ss.Width > Temp Then Temp = CInt(ss.Width)
        Next
        ' Widths are capped at 500 before 8 pixels of padding; a widest text of 620 gives 508.
        If Temp > 500 Then Temp = 500
        If Temp > 0 Then Temp = Temp + 8

        Return Temp

    End Function

    Public Overloads Shared Sub SetColWidths(ByVal LV As System.Windows.Forms.ListView)
        ' The ListView must be on a form, because the Graphics comes from FindForm.
        Dim g As Graphics = LV.FindForm.CreateGraphics

        LV.BeginUpdate()
        Dim i As Integer
        For i = 0 To LV.Columns.Count - 1
            Dim w As Integer
            w = ColWidth(LV, g, i)
            LV.Columns(i).Width = w
        Next
        LV.EndUpdate()
        g.Dispose()

    End Sub
    Private mWidth As dtInteger
    Private WithEvents epWidth As epNumeric
    Private WithEvents Form As frmEditForm

    Public Sub AdjustWidths(ByVal LV As ListView)

        Dim iLast As Integer = LV.Columns.Count - 1
        Dim wseg(iLast) As dtInteger
        Dim wedit(iLast) As epNumeric
        Dim hp As epHeading
        With Form.panel
            Dim oldControls(.Controls.Count - 1) As Control
            .Controls.CopyTo(oldControls, 0)
            .Controls.Clear()
            For Each c As Control In oldControls
                ' Handlers are removed and the old controls disposed, so repeated calls do not
                ' pile up editors or handlers.
                If TypeOf c Is epNumeric Then RemoveHandler CType(c, epNumeric).Validated, AddressOf epWidth_Validated
                c.Dispose()
            Next
            .Enabled = False
            .Controls.Add(New epEnd)

            hp = New epHeading("Adjust Column Widths", 1, "")

            Dim i As Integer
            ' Editors are added from the last column to the first, after the epEnd marker and
            ' before the heading.
            For i = iLast To 0 Step -1
                mWidth = New dtInteger(LV.Columns(i).Width)
                Dim s As String = LV.Columns(i).Text
                ' Sort markers are stripped so editor captions show the plain column name.
                s = s.Replace("<", "")
                s = s.Replace(">", "")
                ' Each editor allows widths from 0 to 1000, which is wider than the 500 cap of
                ' ColWidth.
                epWidth = New epNumeric(s, mWidth, "Width of column", 0, 1000)
                wseg.SetValue(mWidth, i)
                wedit.SetValue(epWidth, i)
                .Controls.Add(epWidth)
                AddHandler epWidth.Validated, AddressOf epWidth_Validated
            Next

            .Controls.Add(hp)
            .Enabled = True
        End With

        ' After the dialog closes, widths are read back from the dtIntegers, whatever result it
        ' closed with.
        Form.ShowDialog()

        LV.BeginUpdate()

        Dim iWidth As Integer
        For i As Integer = iLast To 0 Step -1
            iWidth = wseg(i).Value
            LV.Columns(i).Width = iWidth
        Next

        LV.EndUpdate()

    End Sub

    Private Sub epWidth_Validated(ByVal sender As Object, ByVal e As System.EventArgs)

        Dim Test As Integer = 1
        Dim IP As epNumeric = CType(sender, epNumeric)
        Dim Seg As dtInteger
        ' The editor's TypeObject is the dtInteger it was built with, and a changed value is
        ' stored back into it.
        Dim tempO As Object = IP.TypeObject
        Seg = CType(tempO, dtInteger)
        If IP.HasChanged Then
            Seg.Value = IP(Seg)
        End If
        IP.EndTransaction(False)

    End Sub

End Class
