Imports System.Math
Imports Microsoft.VisualBasic.Information
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.ErrObject
Imports Microsoft.VisualBasic.VBMath
Imports Microsoft.VisualBasic

''' <summary>
''' A keyed list kept in two parts: a sorted part and an unsorted buffer that Add appends to. Item,
''' Key and FindKey sort first, so their indexes follow sorted order and may shift after any Add.
''' Both parts are 1-based, and slot 0 is unused.
''' </summary>
Public Class clsSortedList

    Private SortedItems() As Object
    Private SortedKeys() As String
    Private NumSorted As Integer
    Private SortedSize As Integer

    Private UnsortedItems() As Object
    Private UnsortedKeys() As String
    Private NumUnsorted As Integer
    Private UnsortedSize As Integer

    Public Sub Clear()
        SortedItems = Nothing
        SortedKeys = Nothing
        NumSorted = 0
        SortedSize = 0
        UnsortedItems = Nothing
        UnsortedKeys = Nothing
        NumUnsorted = 0
        UnsortedSize = 0
    End Sub

    ''' <summary>
    ''' Returns the index of the matching key. With no match, it returns the index of the last key
    ''' that sorts before key_value, or 0 if none does. An empty list also yields 0.
    ''' </summary>
    Public Function FindKey(key_value As String) As Integer

        Sort()

        ' Perform a binary search.
        Dim min, max, mid, comparison As Integer
        min = 1
        max = NumSorted
        Do While min <= max
            ' The / operator yields a Double that is rounded on assignment. For example, min 1 and
            ' max 2 give 1.5, which rounds to 2. The result always stays between min and max.
            mid = (max + min) / 2
            ' The search compares ordinally, while sorting uses the < and > operators, which
            ' follow Option Compare. Both must order keys the same way, or lookups can miss.
            comparison = StrComp(key_value, SortedKeys(mid), CompareMethod.Binary)

            ' See if this is it.
            If comparison = 0 Then
                ' This is it.
                FindKey = mid
                Exit Function
            ElseIf comparison < 0 Then
                ' This key comes before key number mid.
                max = mid - 1
            Else
                ' This key comes after key number mid.
                min = mid + 1
            End If
        Loop

        ' We didn't find it.
        If comparison < 0 Then
            FindKey = mid - 1
        Else
            FindKey = mid
        End If
    End Function

    Public Function Item(i As Integer) As Object
        Sort()
        If (i < 1) Or (i > NumSorted) Then
            ' Out of range returns the integer 0, not Nothing.
            Item = 0
        Else
            Item = SortedItems(i)
        End If
    End Function

    Public Function Key(i As Integer) As String
        Sort()
        If (i < 1) Or (i > NumSorted) Then
            Key = ""
        Else
            Key = SortedKeys(i)
        End If
    End Function

    Public Sub SelectionSort(min As Integer, max As Integer)
        Dim i As Integer, j As Integer
        Dim small_key As String
        Dim small_j As Integer

        For i = min To max - 1
            ' Find the smallest item.
            small_key = UnsortedKeys(i)
            small_j = i
            For j = i + 1 To max
                If UnsortedKeys(j) < small_key Then
                    small_key = UnsortedKeys(j)
                    small_j = j
                End If
            Next j

            ' Swap it with the ith item.
            If small_j <> i Then
                UnsortedKeys(small_j) = UnsortedKeys(i)
                UnsortedKeys(i) = small_key
                Dim temp_item As Object = UnsortedItems(small_j)
                UnsortedItems(small_j) = UnsortedItems(i)
                UnsortedItems(i) = temp_item
            End If
        Next i
    End Sub

    ''' <summary>
    ''' Counts both parts without sorting.
    ''' </summary>
    Public Function Count() As Integer
        Count = NumSorted + NumUnsorted
    End Function

    Private Sub MergeLists()
        ' Combine the lists.
        Dim new_size As Integer = NumSorted + NumUnsorted
        ReDim Preserve SortedKeys(new_size)
        ReDim Preserve SortedItems(new_size)
        Dim i As Integer = NumSorted
        Dim j As Integer = NumUnsorted
        Dim num_used As Integer = new_size
        Do While i > 0 And j > 0
            ' Merges from the back into the enlarged sorted arrays, so writes never overtake
            ' unread sorted entries. On equal keys the new entry goes later, keeping older entries
            ' first. Once only sorted entries remain, they are already in place.
            If SortedKeys(i) > UnsortedKeys(j) Then
                ' Copy from the first part of the array.
                SortedKeys(num_used) = SortedKeys(i)
                SortedItems(num_used) = SortedItems(i)
                i = i - 1
            Else
                ' Copy from the end of the array.
                SortedKeys(num_used) = UnsortedKeys(j)
                SortedItems(num_used) = UnsortedItems(j)
                j = j - 1
            End If
            num_used = num_used - 1
        Loop
        For j = j To 1 Step -1
            ' Copy from the end of the array.
            SortedKeys(num_used) = UnsortedKeys(j)
            SortedItems(num_used) = UnsortedItems(j)
            num_used = num_used - 1
        Next j

        ' Save the new size.
        NumSorted = new_size

        ' Free the unsorted arrays.
        UnsortedItems = Nothing
        UnsortedKeys = Nothing
        NumUnsorted = 0
        UnsortedSize = 0
    End Sub

    Private Sub Quicksort(min As Integer, max As Integer)
        ' Sort small sublists directly.
        Const SMALL_SUBLIST_SIZE As Integer = 50
        ' This also covers the empty ranges produced by the recursive calls, where max is below
        ' min and the loops do not run.
        If max - min <= SMALL_SUBLIST_SIZE Then
            SelectionSort(min, max)
            Exit Sub
        End If

        ' Partition the list.
        ' Find a partition value (pivot).
        Dim pivot_entry As Integer = CInt((max - min + 1) * Rnd() + min)
        If pivot_entry > max Then pivot_entry = max
        Dim pivot_item As Object = UnsortedItems(pivot_entry)
        Dim pivot_key As String = UnsortedKeys(pivot_entry)

        ' Swap the pivot entry with entry min.
        UnsortedItems(pivot_entry) = UnsortedItems(min)
        UnsortedKeys(pivot_entry) = UnsortedKeys(min)

        ' Partition the list into sublists.
        Dim lo As Integer = min
        Dim hi As Integer = max
        Do
            ' Look down from the high end of the list
            ' for a value < the pivot Key.
            Do While UnsortedKeys(hi) >= pivot_key
                hi = hi - 1
                If hi <= lo Then Exit Do
            Loop
            If hi <= lo Then
                ' We're out of values to switch.
                ' Put the pivot value in position lo.
                UnsortedItems(lo) = pivot_item
                UnsortedKeys(lo) = pivot_key
                Exit Do
            End If

            ' Found a value < the pivot value.
            ' Move it down.
            UnsortedItems(lo) = UnsortedItems(hi)
            UnsortedKeys(lo) = UnsortedKeys(hi)
            lo = lo + 1

            ' Look up from lo for a value > pivot_key.
            Do While UnsortedKeys(lo) < pivot_key
                lo = lo + 1
                If lo >= hi Then Exit Do
            Loop
            If lo >= hi Then
                lo = hi
                ' We're out of values to switch.
                ' Put the pivot value in position hi.
                UnsortedItems(hi) = pivot_item
                UnsortedKeys(hi) = pivot_key
                Exit Do
            End If

            ' Found a value > the pivot value.
            ' Move it up.
            UnsortedItems(hi) = UnsortedItems(lo)
            UnsortedKeys(hi) = UnsortedKeys(lo)
        Loop

        ' Sort the two sublists.
        Quicksort(min, lo - 1)
        Quicksort(lo + 1, max)
    End Sub

    Public Sub Add(value As Object, Optional key_value As Object = Nothing)
        Dim my_key As String
        ' A missing key is stored as an empty string.
        If IsNothing(key_value) Then
            my_key = ""
        Else
            my_key = key_value
        End If

        ' Add an item to the end of the unsorted list.
        NumUnsorted = NumUnsorted + 1
        If NumUnsorted > UnsortedSize Then
            ' Growth is at least 100 slots, otherwise 2.1 times the current size: 0 to 100, 100 to
            ' 210, 210 to 441.
            Dim extra As Integer = UnsortedSize * 1.1
            If extra < 100 Then extra = 100
            UnsortedSize = UnsortedSize + extra
            ReDim Preserve UnsortedItems(UnsortedSize)
            ReDim Preserve UnsortedKeys(UnsortedSize)
        End If
        UnsortedItems(NumUnsorted) = value
        UnsortedKeys(NumUnsorted) = my_key
    End Sub

    ''' <summary>
    ''' Does nothing when no unsorted entries are waiting. A single waiting entry skips the
    ''' quicksort and goes straight to the merge.
    ''' </summary>
    Public Sub Sort()
        ' Quit if we don't have anything to do.
        If NumUnsorted < 1 Then Exit Sub

        ' If we have something to sort, do it.
        If NumUnsorted > 1 Then Quicksort(1, NumUnsorted)

        ' Merge the sorted and unsorted portions.
        MergeLists()
    End Sub
End Class
