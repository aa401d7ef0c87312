''' <summary>
''' Fixed-shape Single buffers, each wrapped in a structure whose Initialize method allocates fd
''' with ReDim to the same bounds that its VBFixedArray attribute declares. The bounds are
''' zero-based inclusive upper limits, so each dimension holds one more slot than the number
''' written. For example, (30, 8783) gives 31 by 8784. Until Initialize runs, fd is Nothing, so
''' callers must call it before indexing. Calling it again allocates a fresh zero-filled array and
''' drops the old contents.
''' </summary>
Public Class mnd_class1
    ''' <summary>
    ''' Initialize allocates 31 × 8784 = 272,304 Singles, about 1.09 MB at 4 bytes each.
    ''' </summary>
    Public Structure f8784_31s
        Public Sub Initialize()
            ' ReDim without Preserve, so every call replaces fd with a new array of zeros.
            ReDim fd(30, 8783)
        End Sub
        ''' <summary>
        ''' VBFixedArray only records the size for fixed-length file I/O and allocates nothing. Keep
        ''' its bounds identical to the ReDim in Initialize.
        ''' </summary>
        <VBFixedArray(30, 8783)> Public fd(,) As Single
    End Structure
    Public Structure f8784_37s
        Public Sub Initialize()
            ReDim fd(36, 8783)
        End Sub
        <VBFixedArray(36, 8783)> Public fd(,) As Single
    End Structure
    Public Structure f8784_21s
        Public Sub Initialize()
            ReDim fd(20, 8783)
        End Sub
        <VBFixedArray(20, 8783)> Public fd(,) As Single
    End Structure
    Public Structure f8784_2s
        Public Sub Initialize()
            ReDim fd(1, 8783)
        End Sub
        <VBFixedArray(1, 8783)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' Initialize allocates 10 × 527,043 = 5,270,430 Singles, roughly 21 MB, so allocating several
    ''' of these at once can strain memory.
    ''' </summary>
    Public Structure f527043_10s
        Public Sub Initialize()
            ReDim fd(9, 527042)
        End Sub
        <VBFixedArray(9, 527042)> Public fd(,) As Single
    End Structure
    Public Structure f1232_168s
        Public Sub Initialize()
            ReDim fd(167, 1231)
        End Sub
        <VBFixedArray(167, 1231)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' Initialize allocates an 11 × 12 grid, 132 values, with the first index 0 to 10 and the
    ''' second 0 to 11.
    ''' </summary>
    Public Structure impdata
        Public Sub Initialize()
            ReDim fd(10, 11)
        End Sub
        <VBFixedArray(10, 11)> Public fd(,) As Single
    End Structure
    Public Structure get_sp_data
        Public Sub Initialize()
            ReDim fd(2, 8783)
        End Sub
        <VBFixedArray(2, 8783)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' One-dimensional: ReDim fd(2) gives three elements, indexes 0 to 2.
    ''' </summary>
    Public Structure pa2
        Public Sub Initialize()
            ReDim fd(2)
        End Sub
        <VBFixedArray(2)> Public fd() As Single
    End Structure
    Public Structure f367_15s
        Public Sub Initialize()
            ReDim fd(14, 366)
        End Sub
        <VBFixedArray(14, 366)> Public fd(,) As Single
    End Structure
    Public Structure f15_15s
        Public Sub Initialize()
            ReDim fd(14, 14)
        End Sub
        <VBFixedArray(14, 14)> Public fd(,) As Single
    End Structure
    Public Structure f39_15s
        Public Sub Initialize()
            ReDim fd(14, 38)
        End Sub
        <VBFixedArray(14, 38)> Public fd(,) As Single
    End Structure
    Public Structure f8762_15s
        Public Sub Initialize()
            ReDim fd(14, 8761)
        End Sub
        <VBFixedArray(14, 8761)> Public fd(,) As Single
    End Structure
    Public Structure f26282_15s
        Public Sub Initialize()
            ReDim fd(14, 28281)
        End Sub
        <VBFixedArray(14, 28281)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' ReDim fd(3) gives four elements, indexes 0 to 3.
    ''' </summary>
    Public Structure pa3
        Public Sub Initialize()
            ReDim fd(3)
        End Sub
        <VBFixedArray(3)> Public fd() As Single
    End Structure
    Public Structure f8764_4s
        Public Sub Initialize()
            ReDim fd(3, 8783)
        End Sub
        <VBFixedArray(3, 8783)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' The first index runs 0 to 80 and the second 0 to 12, so the array holds 81 × 13 = 1,053
    ''' values.
    ''' </summary>
    Public Structure f13_81s
        Public Sub Initialize()
            ReDim fd(80, 12)
        End Sub
        <VBFixedArray(80, 12)> Public fd(,) As Single
    End Structure
    Public Structure f8784_64s
        Public Sub Initialize()
            ReDim fd(63, 8783)
        End Sub
        <VBFixedArray(63, 8783)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' ReDim fd(39) gives forty elements, indexes 0 to 39.
    ''' </summary>
    Public Structure f40s
        Public Sub Initialize()
            ReDim fd(39)
        End Sub
        <VBFixedArray(39)> Public fd() As Single
    End Structure
    ''' <summary>
    ''' Initialize allocates 15 × 525,602 = 7,884,030 Singles, about 31.5 MB, the largest buffer
    ''' here. Assigning one structure variable to another copies only the array reference, so both
    ''' copies then read and write the same data.
    ''' </summary>
    Public Structure f525602_15s
        Public Sub Initialize()
            ReDim fd(14, 525601)
        End Sub
        <VBFixedArray(14, 525601)> Public fd(,) As Single
    End Structure
    Public Structure f8762_6s
        Public Sub Initialize()
            ReDim fd(5, 8761)
        End Sub
        <VBFixedArray(5, 8761)> Public fd(,) As Single
    End Structure
    Public Structure f87840_4s
        Public Sub Initialize()
            ReDim fd(3, 87839)
        End Sub
        <VBFixedArray(3, 87839)> Public fd(,) As Single
    End Structure
    Public Structure f8784_3s
        Public Sub Initialize()
            ReDim fd(3, 8783)
        End Sub
        <VBFixedArray(3, 8783)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' Initialize allocates 2 × 14 values, first index 0 to 1, second 0 to 13.
    ''' </summary>
    Public Structure f14_2s
        Public Sub Initialize()
            ReDim fd(1, 13)
        End Sub
        <VBFixedArray(1, 13)> Public fd(,) As Single
    End Structure
    Public Structure f8761_2s
        Public Sub Initialize()
            ReDim fd(1, 8760)
        End Sub
        <VBFixedArray(1, 8760)> Public fd(,) As Single
    End Structure
    Public Structure f8761_12s
        Public Sub Initialize()
            ReDim fd(11, 8760)
        End Sub
        <VBFixedArray(11, 8760)> Public fd(,) As Single
    End Structure
    Public Structure f8760_11s
        Public Sub Initialize()
            ReDim fd(10, 8759)
        End Sub
        <VBFixedArray(10, 8759)> Public fd(,) As Single
    End Structure
    Public Structure f8760_14s
        Public Sub Initialize()
            ReDim fd(13, 8759)
        End Sub
        <VBFixedArray(13, 8759)> Public fd(,) As Single
    End Structure
    Public Structure f525603_4s
        Public Sub Initialize()
            ReDim fd(3, 525602)
        End Sub
        <VBFixedArray(3, 525602)> Public fd(,) As Single
    End Structure
    Public Structure f525602_4s
        Public Sub Initialize()
            ReDim fd(3, 525601)
        End Sub
        <VBFixedArray(3, 525601)> Public fd(,) As Single
    End Structure
    Public Structure f52560_12s
        Public Sub Initialize()
            ReDim fd(11, 52559)
        End Sub
        <VBFixedArray(11, 52559)> Public fd(,) As Single
    End Structure
    Public Structure f525600_15s
        Public Sub Initialize()
            ReDim fd(14, 525599)
        End Sub
        <VBFixedArray(14, 525599)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' Initialize allocates 2 × 525,601 = 1,051,202 Singles, about 4.2 MB.
    ''' </summary>
    Public Structure f525601_2s
        Public Sub Initialize()
            ReDim fd(1, 525600)
        End Sub
        <VBFixedArray(1, 525600)> Public fd(,) As Single
    End Structure
    ''' <summary>
    ''' ReDim fd(13) gives fourteen elements, indexes 0 to 13.
    ''' </summary>
    Public Structure f14s
        Public Sub Initialize()
            ReDim fd(13)
        End Sub
        <VBFixedArray(13)> Public fd() As Single
    End Structure
    ''' <summary>
    ''' Initialize allocates 4 × 8,763 = 35,052 values, first index 0 to 3, second 0 to 8762.
    ''' </summary>
    Public Structure f8763_4s
        Public Sub Initialize()
            ReDim fd(3, 8762)
        End Sub
        <VBFixedArray(3, 8762)> Public fd(,) As Single
    End Structure

End Class
