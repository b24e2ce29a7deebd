''' <summary>
''' Sorting of option codes with their descriptions.
''' </summary>
Public Module mSort
    ''' <summary>
    ''' Sorts array1 ascending between first and last inclusive, and moves array2's entry at the
    ''' same index along with it, so each code keeps its description.
    ''' </summary>
    Public Sub QuickSort(ByVal array1() As String, ByVal array2() As String, ByVal first As Long, ByVal last As Long)
        Dim low As Long = first
        Dim high As Long = last
        Dim pivot As String = array1((first + last) \ 2)
        Dim tmp As String

        While low <= high
            While array1(low) < pivot
                low += 1
            End While
            While array1(high) > pivot
                high -= 1
            End While
            If low <= high Then
                tmp = array1(low) : array1(low) = array1(high) : array1(high) = tmp
                tmp = array2(low) : array2(low) = array2(high) : array2(high) = tmp
                low += 1
                high -= 1
            End If
        End While

        If first < high Then QuickSort(array1, array2, first, high)
        If low < last Then QuickSort(array1, array2, low, last)
    End Sub
End Module
