''' <summary>
''' The rules the jobs rest on: number parsing and display, string length prefixes and script
''' length.
''' </summary>
Public Class RuleTests

    ''' <summary>
    ''' Each form must give the same value from both converters: 0xFA44 is 250 × 256 + 68 = 64068
    ''' and binary 1010 is 10; the last case parses the converters' own display form.
    ''' </summary>
    <Theory>
    <InlineData("0xfa44", 64068)>
    <InlineData("&hfa44", 64068)>
    <InlineData("fa44h", 64068)>
    <InlineData("0b1010", 10)>
    <InlineData("%1010", 10)>
    <InlineData("1443", 1443)>
    <InlineData("0x00FF (255)", 255)>
    Public Sub NumbersAreAcceptedInHexBinaryAndDecimal(ByVal text As String, ByVal expected As Integer)
        Assert.Equal(expected, CType(New myUInt16Converter().ConvertFromString(text), uint16_t).value)
        Assert.Equal(CUInt(expected), CType(New myUInt32Converter().ConvertFromString(text), uint32_t).value)
    End Sub

    <Fact>
    Public Sub InvalidDigitsAndValuesTooBigAreRefused()
        Dim converter16 As New myUInt16Converter
        ' "0b102" fails on the digit 2 in a binary number, and "12z" fails on z in a decimal one.
        Assert.Contains("Invalid Digit '2'", Assert.Throws(Of ArgumentException)(Function() converter16.ConvertFromString("0b102")).Message)
        Assert.Contains("Invalid Digit 'z'", Assert.Throws(Of ArgumentException)(Function() converter16.ConvertFromString("12z")).Message)
        ' 0x10000 is 65536, one past the largest 16-bit value, so it is refused as a format error.
        Assert.Contains("Invalid Number Format", Assert.Throws(Of ArgumentException)(Function() converter16.ConvertFromString("0x10000")).Message)
        ' The 32-bit converter's message names the target type instead.
        Assert.Contains("to type uint32_t", Assert.Throws(Of ArgumentException)(Function() New myUInt32Converter().ConvertFromString("0x1g")).Message)
    End Sub

    <Fact>
    Public Sub NumbersAreShownAsPaddedHexWithDecimal()
        ' Hex is padded to the type's width, 8 digits for 32 bits and 4 for 16, with the decimal
        ' value after it.
        Assert.Equal("0x00001060 (4192)", New myUInt32Converter().ConvertToString(New uint32_t(4192)))
        Assert.Equal("0x00FF (255)", New myUInt16Converter().ConvertToString(New uint16_t(255)))
    End Sub

    <Fact>
    Public Sub SignExtendedRawValuesKeepTheirSign()
        Assert.Equal(-2, CRawConvert.RawToInt32(-2))
        ' &HBF800000 has the sign bit set, exponent 127 and a zero mantissa, which IEEE 754 reads
        ' as -1.0.
        Assert.Equal(-1.0F, CRawConvert.RawToFloat(&HBF800000))
    End Sub

    <Fact>
    Public Sub StringsOver127BytesTakeATwoByteLengthPrefix()
        ' The buffer starts one byte long, so writing must enlarge FileData.
        Dim data As New DataFileAccess With {.FileData = New Byte(0) {}}
        Dim text(1021) As Byte
        For i As Integer = 0 To 299
            ' Only the first 300 bytes are set, and the written length stops at the first zero
            ' byte.
            text(i) = AscW("x"c)
        Next
        data.writeString(text)
        ' 300 is 0x12C: the low 7 bits 0x2C with the high bit set give 0xAC, then 300 >> 7 = 2;
        ' the two prefix bytes plus 300 text bytes leave the pointer at 302.
        Assert.Equal({&HAC, 2, AscW("x"c)}, data.FileData.Take(3).Select(Function(b) CInt(b)))
        Assert.Equal(302, data.FilePointer)

        data.FilePointer = 0
        Dim back(1021) As Byte
        data.readString(back)
        ' Reading back yields the same array and consumes the same 302 bytes.
        Assert.Equal(text, back)
        Assert.Equal(302, data.FilePointer)
    End Sub

    <Fact>
    Public Sub ScriptLengthRunsToTheLastNonZeroWord()
        Dim script As New DataFileAccess.DeviceScripts
        For i As Integer = 0 To script.Script.Length - 1
            script.Script(i) = New uint16_t(If(i = 0 OrElse i = 9, 1, 0))
        Next
        ' Words 0 and 9 are nonzero, so the length is 9 + 1 = 10; the second call returns False
        ' while the length stays 10.
        Assert.True(script.UpdateScriptLength())
        Assert.Equal(10, script.ScriptLength.value)
        Assert.False(script.UpdateScriptLength())

        script.Script(0).value = 0
        script.Script(9).value = 0
        ' With every word zero the length drops to 0, and this call also returns False.
        Assert.False(script.UpdateScriptLength())
        Assert.Equal(0, script.ScriptLength.value)
    End Sub
End Class
