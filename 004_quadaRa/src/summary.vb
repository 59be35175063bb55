Option Strict

Imports System.Drawing.Printing

''' <summary>
''' Counts are kept in two parallel arrays, with the item text in mArray and its count at the same
''' index in mNumber. Both start with one empty slot and a count of zero.
''' </summary>
Public Class Summary
    Private mArray() As String = {""}
    Private mNumber() As Integer = {0}

    'SummaryInitialise is used to Initialise the Summary List
    '-----------------------------------------------------
    Public Sub SummaryInitialise()
        ReDim mArray(0)
        ReDim mNumber(0)
        Dim i As Integer

        ' After the ReDim there is only slot 0, so this loop clears just that slot.
        For i = mArray.GetLowerBound(0) To mArray.GetUpperBound(0)
            mArray(i) = ""
            mNumber(i) = 0
        Next

    End Sub

    'SummaryItem is used to Summary the item passed into the Summary List
    '--------------------------------------------------------------------
    Public Sub SummaryItem(ByVal Item As String)
        Dim i As Integer

        ' An unused slot is taken by the item, so the first item fills slot 0 instead of adding a
        ' new one. For example, "a", "b", "a" gives {"a","b"} with counts {2,1}. When the last
        ' slot doesn't match, both arrays grow by one and the new item starts at a count of 1.
        For i = mArray.GetLowerBound(0) To mArray.GetUpperBound(0)
            If mArray(i) = "" AndAlso mNumber(i) = 0 Then mArray(i) = Item
            If mArray(i) = Item Then
                mNumber(i) += 1
                Exit For
            End If
            If i = mArray.GetUpperBound(0) Then
                ReDim Preserve mArray(i + 1)
                ReDim Preserve mNumber(i + 1)
                mArray(i + 1) = Item
                mNumber(i + 1) = 1
            End If
        Next

    End Sub

    Public Sub SummaryDebug()
        Dim i As Integer

        For i = mArray.GetLowerBound(0) To mArray.GetUpperBound(0)
        Next

    End Sub

    Public Sub SummaryPrint(ByVal e As PrintPageEventArgs, ByVal xPos As Single, _
    ByRef yPos As Single, ByVal LineHeight As Single, ByVal PrintFont As Font)
        Dim i As Integer
        Dim PadString As String

        ' Sorts by item text and moves the counts with their items, so the stored order stays
        ' sorted after printing.
        System.Array.Sort(mArray, mNumber)

        For i = mArray.GetLowerBound(0) To mArray.GetUpperBound(0)
            If mArray(i) = "" Then
                ' Str puts a space before a non-negative count, so "apple" with 3 prints "apple
                ' 3".
                PadString = "[blank]" & Str(mNumber(i))
            Else
                PadString = mArray(i) & Str(mNumber(i))
            End If
            e.Graphics.DrawString(PadString, PrintFont, Brushes.Black, xPos, yPos)
            ' yPos is passed ByRef, so the caller gets back the position below the last printed
            ' line.
            yPos += LineHeight
        Next

    End Sub

End Class
