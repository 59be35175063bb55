Namespace Functions
''' <summary>
''' Rotates an integer array right by one place, no times, so {1,2,3} with no = 1 becomes {3,1,2}. A
''' value of no that is zero or less leaves the array unchanged.
''' </summary>
Public Class Arrays

    Public Shared Sub CycleUpElementsInt(ByRef Arr() As Integer, ByVal no As Integer) 'Cycles array one element up
        Dim ix As Integer
        Dim arr1 As Integer
        While no > 0
            arr1 = Arr(UBound(Arr))
            For ix = UBound(Arr) To 1 Step -1
                Arr(ix) = Arr(ix - 1)
            Next
            Arr(0) = arr1
            no -= 1
        End While
    End Sub

End Class
End Namespace
