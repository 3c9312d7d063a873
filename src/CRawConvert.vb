''' <summary>
''' Reinterprets a value's bits as another numeric type, without numeric conversion, by writing one
''' field of an explicit-layout structure and reading another. Each Raw function stores a Long and
''' returns its leading bytes as the target type, and FloatToRaw does the reverse for a Single.
''' </summary>
Public Class CRawConvert
    'TEMPORARY CLASS-----------------------------------------------------------------------------------------

    <Runtime.InteropServices.StructLayout(Runtime.InteropServices.LayoutKind.Explicit)> _
    Private Structure RCvt
        ''' <summary>
        ''' Every field starts at offset zero, so each one is a view of the same leading bytes.
        ''' </summary>
        <Runtime.InteropServices.FieldOffset(0)> Public i8 As Byte
        <Runtime.InteropServices.FieldOffset(0)> Public ui8 As Byte
        <Runtime.InteropServices.FieldOffset(0)> Public i16 As Int16
        <Runtime.InteropServices.FieldOffset(0)> Public ui16 As UInt16
        <Runtime.InteropServices.FieldOffset(0)> Public i32 As Int32
        <Runtime.InteropServices.FieldOffset(0)> Public ui32 As UInt32
        <Runtime.InteropServices.FieldOffset(0)> Public i64 As Int64
        <Runtime.InteropServices.FieldOffset(0)> Public f As Single
    End Structure

    ''' <summary>
    ''' Returns the IEEE 754 bit pattern, so 1.0 gives &amp;H3F800000.
    ''' </summary>
    Public Shared Function FloatToRaw(ByVal f As Single) As UInt32
        Dim r As New RCvt
        r.f = f
        Return r.ui32
    End Function
    ''' <summary>
    ''' On a little-endian machine only the low 32 bits matter, so &amp;H3F800000 gives 1.0.
    ''' </summary>
    Public Shared Function RawToFloat(ByVal i As Long) As Single
        Dim r As New RCvt
        r.i64 = i
        Return r.f
    End Function
    Public Shared Function RawToInt32(ByVal i As Long) As Int32
        Dim r As New RCvt
        r.i64 = i
        Return r.i32
    End Function
    Public Shared Function RawToUInt32(ByVal i As Long) As UInt32
        Dim r As New RCvt
        r.i64 = i
        Return r.ui32
    End Function
    ''' <summary>
    ''' Higher bits are dropped and the rest is read as signed, so &amp;H1FFFF gives -1.
    ''' </summary>
    Public Shared Function RawToInt16(ByVal i As Long) As Int16
        Dim r As New RCvt
        r.i64 = i
        Return r.i16
    End Function
    Public Shared Function RawToUInt16(ByVal i As Long) As UInt16
        Dim r As New RCvt
        r.i64 = i
        Return r.ui16
    End Function
    ''' <summary>
    ''' Keeps only the lowest byte, so &amp;H1FF gives 255.
    ''' </summary>
    Public Shared Function RawToUInt8(ByVal i As Long) As Byte
        Dim r As New RCvt
        r.i64 = i
        Return r.ui8
    End Function
    '-------------------------------------------------------------------------------------------------------

End Class
