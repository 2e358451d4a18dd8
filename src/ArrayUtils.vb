''' <summary>
''' Byte-array helpers used by the registration code: comparison, concatenation, single-byte XOR
''' masking, element rotation, and taking the first or last bytes. Every function returns a new
''' array and leaves its inputs unchanged.
''' </summary>
Public Class ArrayUtils
    Public Shared Function EqualBytes(ByVal b1 As Byte(), ByVal b2 As Byte()) As Boolean
        If b1.Length <> b2.Length Then
            Return False
        End If
        ' This loop is reached only when the lengths are equal, so indexing b2 by i stays in
        ' range; the first differing byte ends the loop.
        For i As Integer = 0 To b1.Length - 1
            If b1(i) <> b2(i) Then
                Return False
            End If
        Next
        Return True
    End Function
    Public Shared Function ConcatBytes(ByVal b1 As Byte(), ByVal b2 As Byte()) As Byte()
        Dim result() As Byte
        ' The upper bound is the total length minus one. Two empty inputs give ReDim result(-1),
        ' which is an empty array.
        ReDim result(b1.Length + b2.Length - 1)
        Array.Copy(b1, result, b1.Length)
        Array.Copy(b2, 0, result, b1.Length, b2.Length)
        Return result
    End Function
    Public Shared Function ByteXor(ByVal b As Byte(), ByVal mask As Byte) As Byte()
        Dim masked() As Byte
        ReDim masked(b.Length - 1)
        For i As Integer = 0 To b.Length - 1
            masked(i) = b(i) Xor mask
        Next
        Return masked
    End Function

    ''' <summary>
    ''' Moves each element realshift places toward the front, wrapping around. For example,
    ''' {A,B,C,D,E} with shift 7 gives realshift 2 and {C,D,E,A,B}. An empty array makes the Mod
    ''' divide by zero.
    ''' </summary>
    Public Shared Function ByteRotateLeft(ByVal b As Byte(), ByVal shift As Integer) As Byte()
        Dim shifted() As Byte
        Dim realshift As Integer     ''実際のシフト量(数要素繰り上がるかを表す)
        realshift = shift Mod b.Length
        ReDim shifted(b.Length - 1)
        Array.Copy(b, realshift, shifted, 0, b.Length - realshift)
        Array.Copy(b, 0, shifted, b.Length - realshift, realshift)

        Return shifted
    End Function

    ''' <summary>
    ''' Inverse of ByteRotateLeft for the same shift: rotating {C,D,E,A,B} right by 2 restores
    ''' {A,B,C,D,E}.
    ''' </summary>
    Public Shared Function ByteRotateRight(ByVal b As Byte(), ByVal shift As Integer) As Byte()
        Dim shifted() As Byte
        Dim realshift As Integer     ''実際のシフト量(数要素繰り上がるかを表す)
        realshift = shift Mod b.Length
        ReDim shifted(b.Length - 1)
        Array.Copy(b, 0, shifted, realshift, b.Length - realshift)
        Array.Copy(b, b.Length - realshift, shifted, 0, realshift)
        Return shifted
    End Function
    Public Shared Function LeftByte(ByVal b As Byte(), ByVal num As Integer) As Byte()
        Dim b1() As Byte
        ReDim b1(num - 1)
        Array.Copy(b, 0, b1, 0, num)
        Return b1
    End Function
    Public Shared Function RightByte(ByVal b As Byte(), ByVal num As Integer) As Byte()
        Dim b1() As Byte
        ReDim b1(num - 1)
        Array.Copy(b, b.Length - num, b1, 0, num)
        Return b1
    End Function
End Class
