''' <summary>
''' Implements IComparer for ListView items, comparing subitem text by the chosen column type. A
''' first sort column, if set, is compared first and always ascending. Only when those texts are
''' equal does the main Column decide, in the SortOrder direction. Setting Column to the current
''' value flips the direction, and ResetColoumHeadings strips " &gt;" and " &lt;" from all headers
''' and marks the sorted one. A conversion failure makes two items compare equal.
''' </summary>
Public Class ListViewColumnComparer
   Implements System.Collections.IComparer

   ''' <summary>
   ''' -1 means no main sort column, and Compare then returns 0 once the first column ties.
   ''' </summary>
   Private mCol As Integer = -1

   Private mOrder As System.Windows.Forms.SortOrder = SortOrder.Ascending

   Private mSortType As SortColType = SortColType.colText

   ''' <summary>
   ''' -1 disables the first sort column.
   ''' </summary>
   Private mFirstCol As Integer = -1

   Private mFirstSortType As SortColType = SortColType.colText

   Private mSortNullToEnd As Boolean = False

   Public Function Compare(ByVal x As Object, ByVal y As Object) As Integer _
       Implements System.Collections.IComparer.Compare

      Dim lvi1 As System.Windows.Forms.ListViewItem = x
      Dim lvi2 As System.Windows.Forms.ListViewItem = y

      Dim direction As Integer

      Select Case mOrder
         Case System.Windows.Forms.SortOrder.Ascending
            direction = 1
         Case System.Windows.Forms.SortOrder.Descending
            direction = -1
         Case System.Windows.Forms.SortOrder.None
            ' SortOrder.None makes every pair equal, even when a first sort column is set.
            Return 0
      End Select
      Dim t1 As String
      Dim t2 As String
      If mFirstCol > -1 Then
         t1 = lvi1.SubItems(mFirstCol).Text
         t2 = lvi2.SubItems(mFirstCol).Text
         If t1 <> t2 Then
            ' The first column always uses direction 1, so it stays ascending while the main
            ' column flips.
            Return Which(t1, t2, 1, mFirstSortType)
         End If
      End If

      If mCol = -1 Then
         Return 0
      End If
      t1 = lvi1.SubItems(mCol).Text
      t2 = lvi2.SubItems(mCol).Text

      Return Which(t1, t2, direction, mSortType)

   End Function

   Private Function Which(ByVal text1 As String, _
                          ByVal text2 As String, _
                          ByVal order As Integer, _
                          ByVal SortType As SortColType) As Integer

      Try
         Select Case SortType
            Case SortColType.colText
               ' Blank or space-only text returns 1 or -1 without the direction factor, so blanks
               ' go last in both directions.
               If mSortNullToEnd Then
                  If text1.Replace(" ", "").Length = 0 AndAlso text2.Replace(" ", "").Length = 0 Then Return 0
                  If text1.Replace(" ", "").Length = 0 Then Return 1
                  If text2.Replace(" ", "").Length = 0 Then Return -1
               End If
               ' Upper-casing both texts makes the text comparison ignore case.
               Return text1.ToUpper.CompareTo(text2.ToUpper) * order
            Case SortColType.colFileName
               ' File names are compared without upper-casing, so case matters.
               Return text1.CompareTo(text2) * order
            Case SortColType.colDate
               ' CDate parses with the current culture; unparsable text ends in the Catch and
               ' gives 0.
               Dim t1 As Date = CDate(text1)
               Dim t2 As Date = CDate(text2)
               Return t1.CompareTo(t2) * order
            Case SortColType.colInteger
               ' Padding to 20 places aligns digits by length; "9" and "10" become 19 spaces plus
               ' 9 and 18 spaces plus 10, so 9 sorts first.
               text1 = text1.PadLeft(20)
               text2 = text2.PadLeft(20)
               Return text1.CompareTo(text2) * order
            Case SortColType.colDouble
               Dim t1 As Double = CDbl(text1)
               Dim t2 As Double = CDbl(text2)
               Return t1.CompareTo(t2) * order
            Case SortColType.colBoolean
               Dim t1 As Boolean = CBool(text1)
               Dim t2 As Boolean = CBool(text2)
               Return t1.CompareTo(t2) * order
         End Select

      Catch
         ' Any conversion error makes the pair equal. A SortType not listed also falls through and
         ' returns the default 0.
         Return 0

      End Try

   End Function


   Public Property Column() As Integer
      Get
         Return mCol
      End Get

      Set(ByVal Value As Integer)

         If mCol = Value Then
            ' Values 1 and 2 are Ascending and Descending. Choosing column 3 twice gives
            ' Ascending, then Descending.
            If mOrder = 1 Then
               mOrder = 2
            Else
               mOrder = 1
            End If
         Else
            mOrder = 1
         End If
         mCol = Value

      End Set
   End Property

   Public Property SortOrder() As System.Windows.Forms.SortOrder
      Get
         Return mOrder
      End Get

      Set(ByVal Value As System.Windows.Forms.SortOrder)
         mOrder = Value
      End Set
   End Property

   Public Property SortType() As SortColType
      Get
         Return mSortType
      End Get

      Set(ByVal Value As SortColType)
         mSortType = Value
      End Set
   End Property

   Public Property FirstSortCol() As Integer
      Get
         Return mFirstCol
      End Get

      Set(ByVal Value As Integer)
         mFirstCol = Value
      End Set
   End Property

   Public Property FirstSortType() As SortColType
      Get
         Return mFirstSortType
      End Get

      Set(ByVal Value As SortColType)
         mFirstSortType = Value
      End Set
   End Property

   Public ReadOnly Property AddCharToColoumnHeading() As String
      Get
         ' Descending and None both give " <".
         If Me.SortOrder = SortOrder.Ascending Then
            Return " >"
         Else
            Return " <"
         End If
      End Get
   End Property


   Public Sub ResetColoumHeadings(ByVal ListView As System.Windows.Forms.ListView)
      Dim s As String
      Dim i As Integer
      Dim p As Integer
      Dim c As System.Windows.Forms.ColumnHeader

      For i = 0 To ListView.Columns.Count - 1
         s = ListView.Columns(i).Text
         ' InStrRev is 1-based, so Mid keeps the text before the marker; both marker kinds are
         ' removed in turn.
         p = InStrRev(s, " >")
         If p > 0 Then
            s = Mid(s, 1, p - 1)
         End If

         p = InStrRev(s, " <")
         If p > 0 Then
            s = Mid(s, 1, p - 1)
         End If

         ListView.Columns(i).Text = s
      Next

      i = Column
      ' A marker is added only when Column names an existing column, so -1 leaves every header
      ' plain.
      If i >= 0 AndAlso i < ListView.Columns.Count Then

         c = ListView.Columns(i)

         c.Text = c.Text & AddCharToColoumnHeading
      End If

   End Sub

   Public Property SortNullToEnd() As Boolean
      Get
         Return mSortNullToEnd
      End Get

      Set(ByVal Value As Boolean)
         mSortNullToEnd = Value
      End Set
   End Property

End Class
