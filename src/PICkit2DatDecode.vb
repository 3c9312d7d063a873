' Loads a device data file into memory, decodes it into a header plus lists of device families,
' parts and scripts, and encodes those lists back into the same byte layout. DataFileAccess keeps
' the whole file in FileData and walks it with the single FilePointer cursor. ReadDeviceFile calls
' readString and the ReadValue overloads field by field, and WriteDeviceFile calls writeString and
' the WriteValue overloads in the same order before CommitFileDataToFile trims the buffer and
' saves it. Numbers are stored little-endian with no tags or padding, and names are stored as
' length-prefixed ASCII held in fixed-size, NUL-padded byte arrays. The header counts, which
' UpdateCounts sets, decide how many records are written. The uint32_t and uint16_t wrappers,
' their TypeConverters and the string helpers let values be shown and edited as hex, decimal or
' binary text, and ObjectCopy deep-copies any serializable record.
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.IO
Imports System.Text
Imports System.ComponentModel
Imports System.Collections.ObjectModel

Public Module PICkit2DatDecode
    ''' <summary>
    ''' Deep-copies obj by serializing it with BinaryFormatter into a memory stream and
    ''' deserializing it again, so the result shares no object references with the source. Every
    ''' object in the graph must be serializable, which is why the record and wrapper classes carry
    ''' the Serializable attribute. 5000 is only the stream's starting capacity, and the stream
    ''' grows as needed.
    ''' </summary>
    Public Function ObjectCopy(ByVal obj As Object) As Object
        Dim mem As New MemoryStream(5000)
        Dim context As New System.Runtime.Serialization.StreamingContext(Runtime.Serialization.StreamingContextStates.Clone)
        ' Passing Nothing as the surrogate selector gives default serialization for every type,
        ' with the context marked as a clone operation.
        Dim b As New BinaryFormatter(Nothing, context)
        b.Serialize(mem, obj)
        ' Serialize leaves the position at the end of the stream and Deserialize reads from the
        ' current position, so the stream must be rewound first.
        mem.Seek(0, SeekOrigin.Begin)
        ObjectCopy = b.Deserialize(mem)
        mem.Close()
    End Function


    ''' <summary>
    ''' Holds one device file both as raw bytes and as decoded objects. ReadDeviceFile fills Info,
    ''' Families, PartsList and Scripts from FileData, and WriteDeviceFile turns them back into
    ''' FileData. WriteDeviceFile refuses to run until FileData holds at least one byte.
    ''' </summary>
    Public Class DataFileAccess
        ''' <summary>
        ''' Whole-file byte image. ReadDeviceFile replaces it, WriteByte grows it in steps of 65,536
        ''' bytes while writing, and CommitFileDataToFile cuts it to the bytes actually written.
        ''' </summary>
        Public FileData() As Byte
        ''' <summary>
        ''' One cursor is shared by reading and writing. WriteDeviceFile and ReadDeviceFile reset
        ''' it to 0.
        ''' </summary>
        Public FilePointer As Integer = 0
        ''' <summary>
        ''' Set only when ReadDeviceFile loads a file; WriteDeviceFile takes its own target name and
        ''' leaves this unchanged.
        ''' </summary>
        Public FileName As String = "No File Loaded"


        '==================================================================================================================================================
        '                                            Classes to match PICkit 2 device data file structure and definitions
        '==================================================================================================================================================
        <Serializable()> Public Class DeviceFileParams
            ''' <summary>
            ''' The file header. Both directions handle it as three UInt32 version numbers, the
            ''' notes string, three UInt32 counts, then Compatibility, UNUSED1A, UNUSED1B and
            ''' UNUSED2, which makes 32 fixed bytes plus the length-prefixed notes. The array is
            ''' fixed at 512 bytes: readString fills it in place, and writeString stores it only up
            ''' to its last non-zero byte.
            ''' </summary>
            Friend m_VersionNotes(511) As Byte
            Public Property VersionMajor As UInt32
            Public Property VersionMinor As UInt32
            Public Property VersionDot As UInt32
            Public Property VersionNotes As String
                Get
                    ' Decodes up to the first NUL byte, so the padding left by the setter never
                    ' becomes part of the text.
                    Return ByteArrayToStr(m_VersionNotes)
                End Get
                Set(value As String)
                    ' Truncation keeps at most 512 characters. StrToByteArray then pads with zero
                    ' bytes or cuts to exactly that length, so the array size that the reader and
                    ' writer rely on never changes. ASCIIEncoding stores characters outside ASCII
                    ' as '?'.
                    If value.Length > m_VersionNotes.Length Then MsgBox("Specified VersionNotes is too large. Truncated to " & m_VersionNotes.Length & " characters") : value = Left(value, m_VersionNotes.Length)
                    m_VersionNotes = StrToByteArray(value, m_VersionNotes.Length)
                End Set
            End Property
            ''' <summary>
            ''' Both ReadDeviceFile and WriteDeviceFile use this as the loop bound for the family
            ''' records. In this class it changes only through ReadDeviceFile or UpdateCounts, so
            ''' call UpdateCounts after editing Families and before writing.
            ''' </summary>
            <Description("This count reflects the number of items in the Device Families section. It's automatically updated whenever a new family is added or removed.")> _
            Public Property NumberFamilies As UInt32
            <Description("This count reflects the number of items in the Parts List section. It's automatically updated whenever a new part is added or removed.")> _
            Public Property NumberParts As UInt32
            <Description("This count reflects the number of items in the Scripts section. It's automatically updated whenever a new script is added or removed.")> _
            Public Property NumberScripts As UInt32
            Public Property Compatibility As Byte
            Public Property UNUSED1A As Byte
            Public Property UNUSED1B As UInt16
            Public Property UNUSED2 As UInt32
        End Class

        ' Info holds the device file header
        Public Info As New DeviceFileParams

        ''' <summary>
        ''' One family record. In the file it is FamilyID, FamilyType, SearchPriority, the name
        ''' string, then the remaining properties in declaration order from ProgEntryScript to Vpp,
        ''' which makes 44 fixed bytes plus the name.
        ''' </summary>
        <Serializable()> Public Class DeviceFamilyParams    ' m_FamilyName is an array of 24 bytes, used for UI comboboxes
            Friend m_FamilyName(23) As Byte
            Public Property FamilyID As UInt16
            Public Property FamilyType As UInt16
            Public Property SearchPriority As UInt16
            Public Property FamilyName As String
                Get
                    Return ByteArrayToStr(m_FamilyName)
                End Get
                Set(value As String)
                    ' The same fixed-length rule as VersionNotes, with 24 bytes here: a
                    ' 30-character name is cut to its first 24 characters after the message box.
                    If value.Length > m_FamilyName.Length Then MsgBox("Specified FamilyName is too large. Truncated to " & m_FamilyName.Length & " characters") : value = Left(value, m_FamilyName.Length)
                    m_FamilyName = StrToByteArray(value, m_FamilyName.Length)
                End Set
            End Property
            Public Function GetText() As String
                Return FamilyName
            End Function
            Public Property ProgEntryScript As UInt16       ' references into script buffer. Value = 65535 (0xFFFF) if this script does not exist. 
            Public Property ProgExitScript As UInt16
            Public Property ReadDevIDScript As UInt16
            ''' <summary>
            ''' Wrapper properties start with their own instance because ReadValue(uint32_t) writes
            ''' into the object's value field and WriteValue reads that field. A property left as
            ''' Nothing would fail at both points.
            ''' </summary>
            Public Property DeviceIDMask As New uint32_t
            Public Property BlankValue As New uint32_t
            Public Property BytesPerLocation As Byte
            Public Property AddressIncrement As Byte
            ''' <summary>
            ''' Stored as one byte. The reader treats any non-zero byte as True, and the writer
            ''' emits 1 or 0.
            ''' </summary>
            Public Property PartDetect As Boolean
            Public Property ProgEntryVPPScript As UInt16
            Public Property UNUSED1 As UInt16
            Public Property EEMemBytesPerWord As Byte
            Public Property EEMemAddressIncrement As Byte
            Public Property UserIDHexBytes As Byte
            Public Property UserIDBytes As Byte
            Public Property ProgMemHexBytes As Byte
            Public Property EEMemHexBytes As Byte
            Public Property ProgMemShift As Byte
            Public Property TestMemoryStart As New uint32_t
            Public Property TestMemoryLength As New uint16_t
            ''' <summary>
            ''' Stored as the four bytes of a UInt32, which CRawConvert converts to and from Single.
            ''' </summary>
            Public Property Vpp As Single
        End Class

        ''' <summary>
        ''' One part record. The file stores the name string first, then Family and the remaining
        ''' properties in declaration order. ConfigMasks and ConfigBlank each appear as eight UInt16
        ''' values right after BandGapMask.
        ''' </summary>
        <Serializable()> Public Class DevicePartParams
            Friend m_PartName(27) As Byte                     'part name is a byte array of 28 bytes, used for UI comboboxes
            Public Property PartName As String
                Get
                    Return ByteArrayToStr(m_PartName)
                End Get
                Set(value As String)
                    If value.Length > m_PartName.Length Then MsgBox("Specified PartName is too large. Truncated to " & m_PartName.Length & " characters") : value = Left(value, m_PartName.Length)
                    m_PartName = StrToByteArray(value, m_PartName.Length)
                End Set
            End Property
            Public Function GetText() As String
                Return PartName
            End Function
            Public Property Family As UInt16
            Public Property DeviceID As New uint32_t
            Public Property ProgramMem As New uint32_t
            Public Property EEMem As New uint16_t
            Public Property EEAddr As New uint32_t
            Public Property ConfigWords As Byte
            Public Property ConfigAddr As New uint32_t
            Public Property UserIDWords As Byte
            Public Property UserIDAddr As New uint32_t
            Public Property BandGapMask As New uint32_t
            ''' <summary>
            ''' Eight entries that start as Nothing. ReadDeviceFile puts a new uint16_t in each
            ''' before reading into it, and WriteDeviceFile reads the value of every entry, so a
            ''' part built in code needs all eight set before it is written.
            ''' </summary>
            Friend m_ConfigMasks(7) As uint16_t
            Friend m_ConfigBlank(7) As uint16_t
            ''' <summary>
            ''' Only an array of exactly eight entries is accepted, because the reader and writer
            ''' loop over the array's length and a different size would shift every later field of
            ''' the record. The accepted array is kept by reference.
            ''' </summary>
            Public Property ConfigMasks() As uint16_t()
                Get
                    Return m_ConfigMasks
                End Get
                Set(ByVal Value() As uint16_t)
                    If Value.Length = m_ConfigMasks.Length Then
                        m_ConfigMasks = Value
                    Else
                        MsgBox("You cannot change the number of elements in ConfigMasks")
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Same eight-entry rule and by-reference storage as ConfigMasks.
            ''' </summary>
            Public Property ConfigBlank() As uint16_t()
                Get
                    Return m_ConfigBlank
                End Get
                Set(ByVal Value() As uint16_t)
                    If Value.Length = m_ConfigBlank.Length Then
                        m_ConfigBlank = Value
                    Else
                        MsgBox("You cannot change the number of elements in ConfigBlank")
                    End If
                End Set
            End Property
            Public Property CPMask As New uint16_t
            Public Property CPConfig As Byte
            Public Property OSSCALSave As Boolean
            Public Property IgnoreAddress As New uint32_t
            Public Property VddMin As Single
            Public Property VddMax As Single
            Public Property VddErase As Single
            Public Property CalibrationWords As Byte
            Public Property ChipEraseScript As UInt16           ' references into script buffer. Value = 65535 (0xFFFF) if this script does not exist. 
            Public Property ProgMemAddrSetScript As UInt16
            Public Property ProgMemAddrBytes As Byte
            Public Property ProgMemRdScript As UInt16
            Public Property ProgMemRdWords As New uint16_t
            Public Property EERdPrepScript As UInt16
            Public Property EERdScript As UInt16
            Public Property EERdLocations As New uint16_t
            Public Property UserIDRdPrepScript As UInt16
            Public Property UserIDRdScript As UInt16
            Public Property ConfigRdPrepScript As UInt16
            Public Property ConfigRdScript As UInt16
            Public Property ProgMemWrPrepScript As UInt16
            Public Property ProgMemWrScript As UInt16
            Public Property ProgMemWrWords As New uint16_t
            Public Property ProgMemPanelBufs As Byte
            Public Property ProgMemPanelOffset As New uint32_t
            Public Property EEWrPrepScript As UInt16
            Public Property EEWrScript As UInt16
            Public Property EEWrLocations As New uint16_t
            Public Property UserIDWrPrepScript As UInt16
            Public Property UserIDWrScript As UInt16
            Public Property ConfigWrPrepScript As UInt16
            Public Property ConfigWrScript As UInt16
            Public Property OSCCALRdScript As UInt16
            Public Property OSCCALWrScript As UInt16
            Public Property DPMask As New uint16_t
            Public Property WriteCfgOnErase As Boolean
            Public Property BlankCheckSkipUsrIDs As Boolean
            Public Property IgnoreBytes As New uint16_t
            Public Property ChipErasePrepScript As UInt16
            Public Property BootFlash As New uint32_t
            Public Property UNUSED4 As UInt32
            ' if a part does not have the erase script, set to 0xFFFF
            Public Property ProgMemEraseScript As UInt16
            Public Property EEMemEraseScript As UInt16
            Friend m_ConfigMemEraseScript As UInt16
            Public Property ConfigMemEraseScript As UInt16
                Get
                    Return m_ConfigMemEraseScript
                End Get
                Set(value As UInt16)
                    m_ConfigMemEraseScript = value
                End Set
            End Property
            Public Property reserved1EraseScript As UInt16
            Public Property reserved2EraseScript As UInt16

            Public Property TestMemoryRdScript As UInt16
            Public Property TestMemoryRdWords As New uint16_t
            Public Property EERowEraseScript As UInt16
            Public Property EERowEraseWords As New uint16_t

            Public Property ExportToMPLAB As Boolean

            Public Property DebugHaltScript As UInt16
            Public Property DebugRunScript As UInt16
            Public Property DebugStatusScript As UInt16
            Public Property DebugReadExecVerScript As UInt16
            Public Property DebugSingleStepScript As UInt16
            Public Property DebugBulkWrDataScript As UInt16
            Public Property DebugBulkRdDataScript As UInt16
            Public Property DebugWriteVectorScript As UInt16
            Public Property DebugReadVectorScript As UInt16
            Public Property DebugRowEraseScript As UInt16
            Public Property DebugRowEraseSize As New uint16_t
            Public Property DebugReserved5Script As UInt16
            Public Property DebugReserved6Script As UInt16
            Public Property DebugReserved7Script As UInt16
            Public Property DebugReserved8Script As UInt16
            Public Property DebugReserved9Script As UInt16
        End Class
        ''' <summary>
        ''' One script record: ScriptNumber, the name string, ScriptVersion, UNUSED1, ScriptLength,
        ''' then ScriptLength UInt16 words of m_Script, then the comment string. Unlike the other
        ''' arrays, m_Script is not written in full; only its first ScriptLength entries reach the
        ''' file.
        ''' </summary>
        <Serializable()> Public Class DeviceScripts
            Public Property ScriptNumber As UInt16
            Friend m_ScriptName(31) As Byte
            Public Property ScriptName As String
                Get
                    Return ByteArrayToStr(m_ScriptName)
                End Get
                Set(value As String)
                    If value.Length > m_ScriptName.Length Then MsgBox("Specified ScriptName is too large. Truncated to " & m_ScriptName.Length & " characters") : value = Left(value, m_ScriptName.Length)
                    m_ScriptName = StrToByteArray(value, m_ScriptName.Length)
                End Set
            End Property
            Public Function GetText() As String
                Return ScriptName
            End Function
            Public Property ScriptVersion As UInt16
            Public Property UNUSED1 As UInt32
            ''' <summary>
            ''' Decides how many m_Script words are read and written, so it has to stay in step with
            ''' the script body; UpdateScriptLength recomputes it from the words.
            ''' </summary>
            Private m_ScriptLength As New uint16_t
            Public Property ScriptLength As uint16_t
                Get
                    Return m_ScriptLength
                End Get
                Set(value As uint16_t)
                    m_ScriptLength = value
                End Set
            End Property

            ''' <summary>
            ''' 64 words, all Nothing until ReadDeviceFile creates them. Words past ScriptLength
            ''' hold 0 after a read.
            ''' </summary>
            Friend m_Script(63) As uint16_t
            Public Property Script() As uint16_t()
                Get
                    Return m_Script
                End Get
                Set(ByVal Value() As uint16_t)
                    ' A replacement must have exactly 64 entries, and it is stored by reference.
                    If Value.Length = m_Script.Length Then
                        m_Script = Value
                    Else
                        MsgBox("You cannot change the number of elements in Script")
                    End If
                End Set
            End Property
            ''' <summary>
            ''' Scans down from index 63 and sets ScriptLength to one past the highest index whose
            ''' word exists and is non-zero. For example, non-zero words 0 to 9 and zeros after give
            ''' 10, while a single non-zero word at index 40 would give 41. Trailing zero or Nothing
            ''' words are never counted. It returns True only when it stores a new non-zero length;
            ''' when no word qualifies, the length becomes 0 and the result is False.
            ''' </summary>
            Protected Friend Function UpdateScriptLength() As Boolean
                Dim i As Short
                For i = m_Script.Length - 1 To 0 Step -1
                    If m_Script(i) IsNot Nothing Then
                        If m_Script(i).value > 0 Then
                            If m_ScriptLength.value <> i + 1 Then m_ScriptLength.value = CUInt(i + 1) : Return True Else Return False
                        End If
                    End If
                Next
                m_ScriptLength.value = 0 : Return False
            End Function
            ''' <summary>
            ''' 1022 bytes, so a full comment needs the two-byte length prefix: writeString emits
            ''' 254 then 7, and readString rebuilds 126 + 7 * 128 = 1022.
            ''' </summary>
            Friend m_Comment(1021) As Byte
            Public Property Comment As String
                Get
                    Return ByteArrayToStr(m_Comment)
                End Get
                Set(value As String)
                    If value.Length > m_Comment.Length Then MsgBox("Specified Comment is too large. Truncated to " & m_Comment.Length & " characters") : value = Left(value, m_Comment.Length)
                    m_Comment = StrToByteArray(value, m_Comment.Length)
                End Set
            End Property
        End Class
        '================================================================================================================================================================


        ''' <summary>
        ''' This class uses a TypeConverter to expand the class uint32_t. It adds methods to convert between properly formatted
        ''' Hex, Decimal, and Binary strings and its numeric value.
        ''' </summary>
        Public Class myUInt32Converter
            Inherits TypeConverter

            ''' <summary>
            ''' Adds uint32_t to the targets the base converter already reports, which include
            ''' String.
            ''' </summary>
            Public Overloads Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean

                ' We can convert to an myUInt32
                If destinationType Is GetType(uint32_t) Then
                    Return True
                End If

                ' Always call the base to see if it can perform the conversion.
                Return MyBase.CanConvertTo(context, destinationType)

            End Function
            Public Overloads Overrides Function ConvertTo(context As ITypeDescriptorContext, _
                            culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object

                ' Convert to a string in the default form. For example, 255 as 0x000000FF (255)
                If destinationType Is GetType(String) AndAlso _
                  TypeOf value Is uint32_t Then
                    ' Formatting goes through UInt32ToHexString, so the text always has eight hex
                    ' digits followed by the decimal value in parentheses.
                    Return PICkit2DatDecode.DataFileAccess.UInt32ToHexString(CType(value, uint32_t).value)
                End If

                ' Always call the base to see if it can perform the conversion.
                Return MyBase.ConvertTo(context, culture, value, destinationType)

            End Function
            Public Overloads Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean

                ' We can convert from a string (in hex, decimal or binary form)
                If sourceType Is GetType(String) Then
                    Return True
                End If

                ' Always call the base to see if it can perform the conversion.
                Return MyBase.CanConvertFrom(context, sourceType)

            End Function
            Public Overloads Overrides Function ConvertFrom(context As ITypeDescriptorContext, _
                                        culture As System.Globalization.CultureInfo, value As Object) As Object

                ' Convert from an string (in the form 0x00000000)
                ' by parsing out the values.
                If TypeOf value Is String Then
                    Try
                        ' Accepts any text StringToNum accepts, including the ConvertTo output,
                        ' because the parenthesised decimal is dropped before parsing.
                        Return PICkit2DatDecode.DataFileAccess.NumStringToUInt32(CStr(value))
                    Catch
                        ' Every failure, including the detailed ArgumentException from
                        ' NumStringToUInt32, is replaced here by one generic message naming the
                        ' text.
                        Throw New System.ArgumentException( _
                            "Can not convert '" & CStr(value) & _
                            "' to type uint32_t")
                    End Try
                End If

                ' Always call the base method in case it can do the conversion.
                Return MyBase.ConvertFrom(context, culture, value)

            End Function
        End Class
        ''' <summary>
        ''' A mutable reference wrapper around a UInt32. Records can hand it to ReadValue so its
        ''' value field is filled in place, and components that look up converters through
        ''' TypeDescriptor use myUInt32Converter for it. Assigning one instance to two properties
        ''' shares it; ObjectCopy gives an independent copy.
        ''' </summary>
        <Serializable(), TypeConverterAttribute(GetType(myUInt32Converter))> _
        Public Class uint32_t
            Public value As UInt32
            Public Sub New(ByVal value As UInt32)
                Me.value = value
            End Sub
            ''' <summary>
            ''' Leaves value at 0. The New initialisers on the record properties use this
            ''' constructor.
            ''' </summary>
            Public Sub New()
                MyBase.New()
            End Sub
        End Class
        ''' <summary>
        ''' This class uses a TypeConverter to expand the class uint16_t. It adds methods to convert between properly formatted
        ''' Hex, Decimal, and Binary strings and its numeric value.
        ''' </summary>
        Public Class myUInt16Converter
            Inherits TypeConverter

            Public Overloads Overrides Function CanConvertTo(context As ITypeDescriptorContext, destinationType As Type) As Boolean

                ' We can convert to an uint16_t.
                If destinationType Is GetType(uint16_t) Then
                    Return True
                End If

                ' Always call the base to see if it can perform the conversion.
                Return MyBase.CanConvertTo(context, destinationType)

            End Function
            Public Overloads Overrides Function ConvertTo(context As ITypeDescriptorContext, _
                            culture As System.Globalization.CultureInfo, value As Object, destinationType As Type) As Object

                ' Convert to a string in the default form. For example, 255 as 0x00FF (255)
                If destinationType Is GetType(String) AndAlso _
                  TypeOf value Is uint16_t Then
                    ' The same format and parse pair as the 32-bit converter, at four hex digits.
                    Return PICkit2DatDecode.DataFileAccess.UInt16ToHexString(CType(value, uint16_t).value)
                End If

                ' Always call the base to see if it can perform the conversion.
                Return MyBase.ConvertTo(context, culture, value, destinationType)

            End Function
            Public Overloads Overrides Function CanConvertFrom(context As ITypeDescriptorContext, sourceType As Type) As Boolean

                ' We can convert from a string (in hex, decimal or binary form)
                If sourceType Is GetType(String) Then
                    Return True
                End If

                ' Always call the base to see if it can perform the conversion.
                Return MyBase.CanConvertFrom(context, sourceType)

            End Function
            Public Overloads Overrides Function ConvertFrom(context As ITypeDescriptorContext, _
                                        culture As System.Globalization.CultureInfo, value As Object) As Object

                ' Convert from an string (in the form 0x0000)
                ' by parsing out the values.
                If TypeOf value Is String Then
                    Try
                        Return PICkit2DatDecode.DataFileAccess.NumStringToUInt16(CStr(value))
                    Catch ex As System.ArgumentException
                        Throw ex
                    Catch
                        Throw New System.ArgumentException( _
                            "Can not convert '" & CStr(value) & _
                            "' to type uint16_t")
                    End Try
                End If

                ' Always call the base method in case it can do the conversion.
                Return MyBase.ConvertFrom(context, culture, value)

            End Function
        End Class
        ''' <summary>
        ''' The 16-bit counterpart of uint32_t, with the same in-place filling, sharing and
        ''' converter lookup.
        ''' </summary>
        <Serializable(), TypeConverterAttribute(GetType(myUInt16Converter))> _
        Public Class uint16_t
            Public value As UInt16
            Public Sub New(ByVal value As UInt16)
                Me.value = value
            End Sub
            Public Sub New()
                MyBase.New()
            End Sub
        End Class
        '==================================================================================================================================================


        '=================================================================================================================================================================================
        '   (1)     BASIC array access methods:  ReadValue and WriteValue
        ' These are the only methods that should manipulate and access the data FileData() array bytes.
        ' The FilePointer is automatically incremented according to the size of the class type or value argument.
        ' If the methods cannot access the FileData() array bytes (ie increment exceeds the end of the array) then return a false, else return true.
        ' ReadValue assumes user already checked if FileData array has been initialized.
        ' WriteValue will automatically increase array size if it is initialized but too small.
        ' 
        '   (2)     ByteArray Methods:  StrToByteArray and ByteArrayToStr.
        ' These methods convert names (string) to byte arrays for the DeviceFileParams class. 
        ' Only name fields in the DeviceFileParams class must deal with byte arrays because Unicode format is unsupported.
        '
        '   (3)     UI Support Methods:
        ' These methods are used by main form or UI support routines.
        ' They convert variables to strings to put in UI text boxes with proper formats. They also convert strings to numbers.
        '=================================================================================================================================================================================

        Public Shared Function StrToByteArray(ByVal str As String, Optional ByVal count As Integer = -1) As Byte()
            ' ASCII-encodes str. With a count of 0 or more, the array is resized to exactly count
            ' bytes, zero-padding or cutting the end: "PIC" with count 5 gives P, I, C, 0, 0. The
            ' default of -1 keeps the natural length, and a count of 0 gives an empty array.
            Dim ascii As New ASCIIEncoding()
            Dim dBytes() As Byte = ascii.GetBytes(str)
            If count >= 0 Then ReDim Preserve dBytes(count - 1)
            Return dBytes
        End Function
        ' Converts a byte array to a string.
        ' If string is shorter than the full array length, a NULL is used as a terminator.
        Public Shared Function ByteArrayToStr(ByVal dBytes() As Byte) As String
            Dim ascii As New ASCIIEncoding()
            Dim str As String = ascii.GetString(dBytes)
            ' InStr is 1-based and returns 0 when there is no NUL, which keeps the whole array as
            ' text. Bytes A, B, 0, C give position 3 and the result "AB", so anything after the
            ' first NUL is ignored.
            Dim pos As Integer = InStr(str, vbNullChar)
            If pos Then str = Left(str, pos - 1)
            Return str
        End Function

        ''' <summary>
        ''' Copies the three collection sizes into the header. WriteDeviceFile writes these counts
        ''' and also uses them as loop bounds, so call this after adding or removing records and
        ''' before writing to keep the header and the written records in agreement.
        ''' </summary>
        Public Sub UpdateCounts()
            Info.NumberFamilies = Families.Count
            Info.NumberParts = PartsList.Count
            Info.NumberScripts = Scripts.Count
        End Sub
        ''' <summary>
        ''' Decoded records in file order. ReadDeviceFile clears and refills all three collections,
        ''' and index i in each matches the i-th record of its section.
        ''' </summary>
        Public Families As New Collection(Of DeviceFamilyParams)
        Public PartsList As New Collection(Of DevicePartParams)
        Public Scripts As New Collection(Of DeviceScripts)
        '------------------------------------------------------------------   Reading functions    -----------------------------------------------------------------------------
        ' Reading file data functions
        Public Function ReadValue(ByRef variable As Boolean) As Boolean
            If FilePointer + 1 > FileData.Length Then Return False
            variable = CRawConvert.RawToUInt8(FileData(FilePointer)) <> 0
            FilePointer += 1
            Return True
        End Function
        Public Function ReadValue(ByRef variable As Byte) As Boolean
            If FilePointer + 1 > FileData.Length Then Return False
            variable = CRawConvert.RawToUInt8(FileData(FilePointer))
            FilePointer += 1
            Return True
        End Function
        Public Function ReadValue(ByRef variable As Int16) As Boolean
            If FilePointer + 2 > FileData.Length Then Return False
            ' Little-endian: the first byte is the low one, so bytes 0x34 then 0x12 give 0x34 +
            ' 0x12 * 256 = 0x1234. The combined number goes through CRawConvert to produce the
            ' typed value.
            variable = CRawConvert.RawToInt16(FileData(FilePointer) + CInt(FileData(FilePointer + 1)) * 256)
            FilePointer += 2
            Return True
        End Function
        Public Function ReadValue(ByRef variable As UInt16) As Boolean
            If FilePointer + 2 > FileData.Length Then Return False
            variable = CRawConvert.RawToUInt16(FileData(FilePointer) + CInt(FileData(FilePointer + 1)) * 256)
            FilePointer += 2
            Return True
        End Function
        Public Function ReadValue(ByRef variable As uint16_t) As Boolean
            If FilePointer + 2 > FileData.Length Then Return False
            ' Writes into the wrapper's field, so the object must already exist; the caller's
            ' reference itself is not replaced.
            variable.value = CRawConvert.RawToUInt16(FileData(FilePointer) + CInt(FileData(FilePointer + 1)) * 256)
            FilePointer += 2
            Return True
        End Function
        Public Function ReadValue(ByRef variable As Int32) As Boolean
            If FilePointer + 4 > FileData.Length Then Return False
            ' The top byte is multiplied as a Long so that byte values of 128 and up cannot
            ' overflow Integer arithmetic. The Long sum is handed to CRawConvert.RawToInt32.
            variable = CRawConvert.RawToInt32(FileData(FilePointer) + CInt(FileData(FilePointer + 1)) * 256 + CInt(FileData(FilePointer + 2)) * 256 * 256 + CLng(FileData(FilePointer + 3)) * 256 * 256 * 256)
            FilePointer += 4
            Return True
        End Function
        Public Function ReadValue(ByRef variable As UInt32) As Boolean
            If FilePointer + 4 > FileData.Length Then Return False
            ' 65536L makes the last product a Long for the same reason. Bytes 0x78, 0x56, 0x34,
            ' 0x12 give 0x12345678.
            variable = CRawConvert.RawToUInt32(FileData(FilePointer) + CInt(FileData(FilePointer + 1)) * 256 + CLng(FileData(FilePointer + 2)) * 65536 + CInt(FileData(FilePointer + 3)) * 256 * 65536L)
            FilePointer += 4
            Return True
        End Function
        Public Function ReadValue(ByRef variable As uint32_t) As Boolean
            ' Passes the wrapper's value field ByRef, so the UInt32 overload fills it in place.
            Return ReadValue(variable.value)
        End Function
        Public Function ReadValue(ByRef variable As Single) As Boolean
            Dim varUint32 As UInt32
            If Not ReadValue(varUint32) Then Return False
            ' The four bytes are read as a UInt32, and CRawConvert.RawToFloat turns that raw value
            ' into the Single. WriteValue(Single) reverses this through FloatToRaw.
            variable = CRawConvert.RawToFloat(varUint32)
            Return True
        End Function
        ''' <summary>
        ''' Loads the whole file into FileData, then decodes it from the start into emptied
        ''' Families, PartsList and Scripts. The order of the calls below is the file
        ''' layout. It must match WriteDeviceFile exactly, since no field carries a tag or size.
        ''' </summary>
        Public Function ReadDeviceFile(ByVal DatFilename As String)
            Dim i As Integer

            ' A missing file shows a message and returns False before FileData, FileName or the
            ' collections are touched, so whatever was loaded before stays loaded.
            If Not IO.File.Exists(DatFilename) Then
                MsgBox("Could not find file " & DatFilename)
                ReadDeviceFile = False
                Exit Function
            End If
            FileData = IO.File.ReadAllBytes(DatFilename)
            ' FileName changes only after the bytes have been read, so it names the file that
            ' FileData came from.
            FileName = DatFilename
            FilePointer = 0
            ' Info is not replaced; its fields are overwritten one by one by the reads below.
            Families.Clear() : PartsList.Clear() : Scripts.Clear()

            '// Read Version Numbers
            ReadValue(Info.VersionMajor)
            ReadValue(Info.VersionMinor)
            ReadValue(Info.VersionDot)

            ' readString consumes the length prefix and the string bytes, and fills the fixed
            ' 512-byte array in place.
            readString(Info.m_VersionNotes)
            ReadValue(Info.NumberFamilies)
            ReadValue(Info.NumberParts)
            ReadValue(Info.NumberScripts)
            ReadValue(Info.Compatibility)
            ReadValue(Info.UNUSED1A)
            ReadValue(Info.UNUSED1B)
            ReadValue(Info.UNUSED2)

            ' Device Family Array
            For i = 0 To Info.NumberFamilies - 1
                ' The header counts decide how many records follow, and a count of zero skips the
                ' section. Families(i) is the record just added, as the collection starts out empty.
                Families.Add(New DeviceFamilyParams)
                ' An auto-property passed ByRef is copied into a temporary, and VB writes the
                ' value read back into the property after the call. Wrapper properties such as
                ' DeviceIDMask are instead filled in place through the instance their getter
                ' returns.
                ReadValue(Families(i).FamilyID)
                ReadValue(Families(i).FamilyType)
                ReadValue(Families(i).SearchPriority)

                ' The family name's prefix and bytes sit between SearchPriority and
                ' ProgEntryScript, and fill the 24-byte array in place.
                readString(Families(i).m_FamilyName)

                ReadValue(Families(i).ProgEntryScript)
                ReadValue(Families(i).ProgExitScript)
                ReadValue(Families(i).ReadDevIDScript)
                ReadValue(Families(i).DeviceIDMask)
                ReadValue(Families(i).BlankValue)
                ReadValue(Families(i).BytesPerLocation)
                ReadValue(Families(i).AddressIncrement)
                ReadValue(Families(i).PartDetect)
                ReadValue(Families(i).ProgEntryVPPScript)
                ReadValue(Families(i).UNUSED1)
                ReadValue(Families(i).EEMemBytesPerWord)
                ReadValue(Families(i).EEMemAddressIncrement)
                ReadValue(Families(i).UserIDHexBytes)
                ReadValue(Families(i).UserIDBytes)
                ReadValue(Families(i).ProgMemHexBytes)
                ReadValue(Families(i).EEMemHexBytes)
                ReadValue(Families(i).ProgMemShift)
                ReadValue(Families(i).TestMemoryStart)
                ReadValue(Families(i).TestMemoryLength)
                ReadValue(Families(i).Vpp)
            Next

            '// Part List -- read data from file into structure
            For i = 0 To Info.NumberParts - 1
                PartsList.Add(New DevicePartParams)
                ' The part record opens with its name, unlike the family and script records, which
                ' start with numeric fields.
                readString(PartsList(i).m_PartName)
                ReadValue(PartsList(i).Family)
                ReadValue(PartsList(i).DeviceID)
                ReadValue(PartsList(i).ProgramMem)
                ReadValue(PartsList(i).EEMem)
                ReadValue(PartsList(i).EEAddr)
                ReadValue(PartsList(i).ConfigWords)
                ReadValue(PartsList(i).ConfigAddr)
                ReadValue(PartsList(i).UserIDWords)
                ReadValue(PartsList(i).UserIDAddr)
                ReadValue(PartsList(i).BandGapMask)
                ' The loop takes its count of eight words from the array length, so the record
                ' size stays tied to the fixed array size.
                For j As Integer = 0 To PartsList(i).m_ConfigMasks.Length - 1
                    ' The entry must exist before ReadValue(uint16_t) writes its value field.
                    PartsList(i).m_ConfigMasks(j) = New uint16_t
                    ReadValue(PartsList(i).m_ConfigMasks(j))
                Next
                For j As Integer = 0 To PartsList(i).m_ConfigBlank.Length - 1
                    PartsList(i).m_ConfigBlank(j) = New uint16_t
                    ReadValue(PartsList(i).m_ConfigBlank(j))
                Next
                ReadValue(PartsList(i).CPMask)
                ReadValue(PartsList(i).CPConfig)
                ReadValue(PartsList(i).OSSCALSave)
                ReadValue(PartsList(i).IgnoreAddress)
                ReadValue(PartsList(i).VddMin)
                ReadValue(PartsList(i).VddMax)
                ReadValue(PartsList(i).VddErase)
                ReadValue(PartsList(i).CalibrationWords)
                ReadValue(PartsList(i).ChipEraseScript)
                ReadValue(PartsList(i).ProgMemAddrSetScript)
                ReadValue(PartsList(i).ProgMemAddrBytes)
                ReadValue(PartsList(i).ProgMemRdScript)
                ReadValue(PartsList(i).ProgMemRdWords)
                ReadValue(PartsList(i).EERdPrepScript)
                ReadValue(PartsList(i).EERdScript)
                ReadValue(PartsList(i).EERdLocations)
                ReadValue(PartsList(i).UserIDRdPrepScript)
                ReadValue(PartsList(i).UserIDRdScript)
                ReadValue(PartsList(i).ConfigRdPrepScript)
                ReadValue(PartsList(i).ConfigRdScript)
                ReadValue(PartsList(i).ProgMemWrPrepScript)
                ReadValue(PartsList(i).ProgMemWrScript)
                ReadValue(PartsList(i).ProgMemWrWords)
                ReadValue(PartsList(i).ProgMemPanelBufs)
                ReadValue(PartsList(i).ProgMemPanelOffset)
                ReadValue(PartsList(i).EEWrPrepScript)
                ReadValue(PartsList(i).EEWrScript)
                ReadValue(PartsList(i).EEWrLocations)
                ReadValue(PartsList(i).UserIDWrPrepScript)
                ReadValue(PartsList(i).UserIDWrScript)
                ReadValue(PartsList(i).ConfigWrPrepScript)
                ReadValue(PartsList(i).ConfigWrScript)
                ReadValue(PartsList(i).OSCCALRdScript)
                ReadValue(PartsList(i).OSCCALWrScript)
                ReadValue(PartsList(i).DPMask)
                ReadValue(PartsList(i).WriteCfgOnErase)
                ReadValue(PartsList(i).BlankCheckSkipUsrIDs)
                ReadValue(PartsList(i).IgnoreBytes)
                ReadValue(PartsList(i).ChipErasePrepScript)
                ReadValue(PartsList(i).BootFlash)
                ReadValue(PartsList(i).UNUSED4)
                ReadValue(PartsList(i).ProgMemEraseScript)
                ReadValue(PartsList(i).EEMemEraseScript)
                ReadValue(PartsList(i).ConfigMemEraseScript)
                ReadValue(PartsList(i).reserved1EraseScript)
                ReadValue(PartsList(i).reserved2EraseScript)
                ReadValue(PartsList(i).TestMemoryRdScript)
                ReadValue(PartsList(i).TestMemoryRdWords)
                ReadValue(PartsList(i).EERowEraseScript)
                ReadValue(PartsList(i).EERowEraseWords)
                ReadValue(PartsList(i).ExportToMPLAB)

                ReadValue(PartsList(i).DebugHaltScript)
                ReadValue(PartsList(i).DebugRunScript)
                ReadValue(PartsList(i).DebugStatusScript)
                ReadValue(PartsList(i).DebugReadExecVerScript)
                ReadValue(PartsList(i).DebugSingleStepScript)
                ReadValue(PartsList(i).DebugBulkWrDataScript)
                ReadValue(PartsList(i).DebugBulkRdDataScript)
                ReadValue(PartsList(i).DebugWriteVectorScript)
                ReadValue(PartsList(i).DebugReadVectorScript)
                ReadValue(PartsList(i).DebugRowEraseScript)
                ReadValue(PartsList(i).DebugRowEraseSize)
                ReadValue(PartsList(i).DebugReserved5Script)
                ReadValue(PartsList(i).DebugReserved6Script)
                ReadValue(PartsList(i).DebugReserved7Script)
                ReadValue(PartsList(i).DebugReserved8Script)
                ReadValue(PartsList(i).DebugReserved9Script)
            Next i

            '// Read Script Buffer data from file
            For i = 0 To Info.NumberScripts - 1
                Scripts.Add(New DeviceScripts)
                ReadValue(Scripts(i).ScriptNumber)

                readString(Scripts(i).m_ScriptName)

                ReadValue(Scripts(i).ScriptVersion)
                ReadValue(Scripts(i).UNUSED1)
                ReadValue(Scripts(i).ScriptLength)
                ' All 64 words are created first, so every entry is an object holding 0 even where
                ' the file has no word for it.
                For j As Integer = 0 To Scripts(i).m_Script.Length - 1
                    Scripts(i).m_Script(j) = New uint16_t
                Next
                ' Only ScriptLength words are stored in the file. For a script of length 10, the
                ' loop reads 20 bytes and leaves words 10 to 63 at 0.
                For j As Integer = 0 To Scripts(i).ScriptLength.value - 1
                    ReadValue(Scripts(i).m_Script(j))
                Next
                ' The comment string follows immediately after the last script word.
                readString(Scripts(i).m_Comment)
            Next i
            Return True
        End Function

        ''' <summary>
        ''' Reads the length prefix that writeString produces. A length of 0 to 127 takes one byte;
        ''' otherwise a first byte with the high bit set carries the low seven bits, and a second
        ''' byte counts the 128s. For example, 0x85 then 0x02 gives 5 + 2 * 128 = 261. All strLen
        ''' bytes are consumed so FilePointer stays aligned, but only the first stringArray.Length
        ''' bytes are stored: for a 24-byte name, a length of 30 stores 24 bytes and skips 6.
        ''' </summary>
        Public Function readString(ByRef stringArray() As Byte) As Boolean
            Dim strLen As Integer
            Dim j As Integer
            Dim tempByte As Byte
            ReadValue(tempByte)
            strLen = tempByte And &H7F
            If tempByte > &H7F Then ReadValue(tempByte) : strLen += CInt(tempByte) * 128
            Try
                For j = 0 To strLen - 1
                    ReadValue(tempByte)
                    If j < stringArray.Length Then stringArray(j) = tempByte
                Next
                ' A NUL goes right after a shorter string, so ByteArrayToStr ignores leftover
                ' bytes from an earlier value. A string that fills the array gets no NUL and is
                ' read to its end.
                If strLen < stringArray.Length Then stringArray(strLen) = 0
            Catch ex As Exception

            End Try
        End Function
        ''' <summary>
        ''' Uppercases the ASCII letters a to z in place by adding the distance from 'a' to 'A',
        ''' which is -32: 98 ('b') becomes 66 ('B'). Every other byte, NUL padding included, is left
        ''' as it is.
        ''' </summary>
        Public Sub ByteArrayToUpper(ByRef stringArray() As Byte)
            For i As Integer = 0 To stringArray.Length - 1
                If stringArray(i) >= AscW("a"c) And stringArray(i) <= AscW("z"c) Then stringArray(i) += AscW("A"c) - AscW("a"c)
            Next
        End Sub

        '------------------------------------------------------------------   Writing functions    -----------------------------------------------------------------------------
        Public Function WriteDeviceFile(ByVal DatFilename As String)
            Dim i As Integer

            ' Encodes Info and the three collections into FileData in exactly the order
            ' ReadDeviceFile decodes them, then saves through CommitFileDataToFile. A loaded
            ' buffer is required: writing reuses it from position 0 and grows it as needed, and
            ' the final trim drops whatever part of the old image lies past the new end.
            If FileData Is Nothing Then MsgBox("File is not loaded") : Return False
            If FileData.Length <= 0 Then MsgBox("File is not loaded") : Return False
            ' Resetting the cursor makes the new image overwrite the old one from the first byte.
            FilePointer = 0

            ' // Write Device File Structure data to file
            WriteValue(Info.VersionMajor)
            WriteValue(Info.VersionMinor)
            WriteValue(Info.VersionDot)

            writeString(Info.m_VersionNotes)
            ' The counts are written as they stand and also bound the loops below, so they must
            ' match the collections. A count above a collection's size makes Families(i),
            ' PartsList(i) or Scripts(i) throw, and a smaller count leaves the extra records out
            ' of the file.
            WriteValue(Info.NumberFamilies)
            WriteValue(Info.NumberParts)
            WriteValue(Info.NumberScripts)
            WriteValue(Info.Compatibility)
            WriteValue(Info.UNUSED1A)
            WriteValue(Info.UNUSED1B)
            WriteValue(Info.UNUSED2)


            ' Device Family Array
            For i = 0 To Info.NumberFamilies - 1
                ' Mirrors the family read field for field. Changing the type of any property
                ' changes which overload is chosen, and so its byte width, on both sides.
                WriteValue(Families(i).FamilyID)
                WriteValue(Families(i).FamilyType)
                WriteValue(Families(i).SearchPriority)

                writeString(Families(i).m_FamilyName)

                WriteValue(Families(i).ProgEntryScript)
                WriteValue(Families(i).ProgExitScript)
                WriteValue(Families(i).ReadDevIDScript)
                WriteValue(Families(i).DeviceIDMask)
                WriteValue(Families(i).BlankValue)
                WriteValue(Families(i).BytesPerLocation)
                WriteValue(Families(i).AddressIncrement)
                WriteValue(Families(i).PartDetect)
                WriteValue(Families(i).ProgEntryVPPScript)
                WriteValue(Families(i).UNUSED1)
                WriteValue(Families(i).EEMemBytesPerWord)
                WriteValue(Families(i).EEMemAddressIncrement)
                WriteValue(Families(i).UserIDHexBytes)
                WriteValue(Families(i).UserIDBytes)
                WriteValue(Families(i).ProgMemHexBytes)
                WriteValue(Families(i).EEMemHexBytes)
                WriteValue(Families(i).ProgMemShift)
                WriteValue(Families(i).TestMemoryStart)
                WriteValue(Families(i).TestMemoryLength)
                WriteValue(Families(i).Vpp)
            Next

            '// Part List -- write data to file from structure
            For i = 0 To Info.NumberParts - 1

                ' The name comes first in a part record, matching the read order, and writeString
                ' drops its trailing zero padding.
                writeString(PartsList(i).m_PartName)

                WriteValue(PartsList(i).Family)
                WriteValue(PartsList(i).DeviceID)
                WriteValue(PartsList(i).ProgramMem)
                WriteValue(PartsList(i).EEMem)
                WriteValue(PartsList(i).EEAddr)
                WriteValue(PartsList(i).ConfigWords)
                WriteValue(PartsList(i).ConfigAddr)
                WriteValue(PartsList(i).UserIDWords)
                WriteValue(PartsList(i).UserIDAddr)
                WriteValue(PartsList(i).BandGapMask)
                ' All eight entries are written, and each must be a uint16_t that is not Nothing.
                For j As Integer = 0 To PartsList(i).m_ConfigMasks.Length - 1
                    WriteValue(PartsList(i).m_ConfigMasks(j))
                Next
                For j As Integer = 0 To PartsList(i).m_ConfigBlank.Length - 1
                    WriteValue(PartsList(i).m_ConfigBlank(j))
                Next
                WriteValue(PartsList(i).CPMask)
                WriteValue(PartsList(i).CPConfig)
                WriteValue(PartsList(i).OSSCALSave)
                WriteValue(PartsList(i).IgnoreAddress)
                WriteValue(PartsList(i).VddMin)
                WriteValue(PartsList(i).VddMax)
                WriteValue(PartsList(i).VddErase)
                WriteValue(PartsList(i).CalibrationWords)
                WriteValue(PartsList(i).ChipEraseScript)
                WriteValue(PartsList(i).ProgMemAddrSetScript)
                WriteValue(PartsList(i).ProgMemAddrBytes)
                WriteValue(PartsList(i).ProgMemRdScript)
                WriteValue(PartsList(i).ProgMemRdWords)
                WriteValue(PartsList(i).EERdPrepScript)
                WriteValue(PartsList(i).EERdScript)
                WriteValue(PartsList(i).EERdLocations)
                WriteValue(PartsList(i).UserIDRdPrepScript)
                WriteValue(PartsList(i).UserIDRdScript)
                WriteValue(PartsList(i).ConfigRdPrepScript)
                WriteValue(PartsList(i).ConfigRdScript)
                WriteValue(PartsList(i).ProgMemWrPrepScript)
                WriteValue(PartsList(i).ProgMemWrScript)
                WriteValue(PartsList(i).ProgMemWrWords)
                WriteValue(PartsList(i).ProgMemPanelBufs)
                WriteValue(PartsList(i).ProgMemPanelOffset)
                WriteValue(PartsList(i).EEWrPrepScript)
                WriteValue(PartsList(i).EEWrScript)
                WriteValue(PartsList(i).EEWrLocations)
                WriteValue(PartsList(i).UserIDWrPrepScript)
                WriteValue(PartsList(i).UserIDWrScript)
                WriteValue(PartsList(i).ConfigWrPrepScript)
                WriteValue(PartsList(i).ConfigWrScript)
                WriteValue(PartsList(i).OSCCALRdScript)
                WriteValue(PartsList(i).OSCCALWrScript)
                WriteValue(PartsList(i).DPMask)
                WriteValue(PartsList(i).WriteCfgOnErase)
                WriteValue(PartsList(i).BlankCheckSkipUsrIDs)
                WriteValue(PartsList(i).IgnoreBytes)
                WriteValue(PartsList(i).ChipErasePrepScript)
                WriteValue(PartsList(i).BootFlash)
                WriteValue(PartsList(i).UNUSED4)

                WriteValue(PartsList(i).ProgMemEraseScript)
                WriteValue(PartsList(i).EEMemEraseScript)
                WriteValue(PartsList(i).ConfigMemEraseScript)
                WriteValue(PartsList(i).reserved1EraseScript)
                WriteValue(PartsList(i).reserved2EraseScript)

                WriteValue(PartsList(i).TestMemoryRdScript)
                WriteValue(PartsList(i).TestMemoryRdWords)
                WriteValue(PartsList(i).EERowEraseScript)
                WriteValue(PartsList(i).EERowEraseWords)
                WriteValue(PartsList(i).ExportToMPLAB)

                WriteValue(PartsList(i).DebugHaltScript)
                WriteValue(PartsList(i).DebugRunScript)
                WriteValue(PartsList(i).DebugStatusScript)
                WriteValue(PartsList(i).DebugReadExecVerScript)
                WriteValue(PartsList(i).DebugSingleStepScript)
                WriteValue(PartsList(i).DebugBulkWrDataScript)
                WriteValue(PartsList(i).DebugBulkRdDataScript)
                WriteValue(PartsList(i).DebugWriteVectorScript)
                WriteValue(PartsList(i).DebugReadVectorScript)
                WriteValue(PartsList(i).DebugRowEraseScript)
                WriteValue(PartsList(i).DebugRowEraseSize)
                WriteValue(PartsList(i).DebugReserved5Script)
                WriteValue(PartsList(i).DebugReserved6Script)
                WriteValue(PartsList(i).DebugReserved7Script)
                WriteValue(PartsList(i).DebugReserved8Script)
                WriteValue(PartsList(i).DebugReserved9Script)
            Next i

            '// Write Script Buffer data to file
            For i = 0 To Info.NumberScripts - 1
                WriteValue(Scripts(i).ScriptNumber)

                writeString(Scripts(i).m_ScriptName)

                WriteValue(Scripts(i).ScriptVersion)
                WriteValue(Scripts(i).UNUSED1)
                ' ScriptLength is written and then used as the word count, so words past it are
                ' not saved and it cannot exceed the 64 entries of m_Script. UpdateScriptLength
                ' recomputes it from the words.
                WriteValue(Scripts(i).ScriptLength)
                For j As Integer = 0 To Scripts(i).ScriptLength.value - 1
                    WriteValue(Scripts(i).m_Script(j))
                Next
                writeString(Scripts(i).m_Comment)
            Next i
            Return CommitFileDataToFile(DatFilename)
        End Function
        ''' <summary>
        ''' Cuts FileData to the FilePointer bytes written so far and writes exactly those bytes to
        ''' filename, replacing any existing file. ReDim takes an upper bound, so FilePointer - 1
        ''' leaves FilePointer elements: after 10,000 bytes, the array holds indexes 0 to 9,999.
        ''' Afterwards FileData equals the saved file.
        ''' </summary>
        Public Function CommitFileDataToFile(ByVal filename As String)
            ReDim Preserve FileData(FilePointer - 1)
            IO.File.WriteAllBytes(filename, FileData)
            Return True
        End Function
        ''' <summary>
        ''' Appends one byte at FilePointer and grows FileData when the cursor reaches the last
        ''' slot. ReDim to an upper bound of FilePointer + 65536 leaves room for 65,536 more bytes
        ''' after the current one: with 100 bytes and FilePointer at 99, the buffer grows to 65,636
        ''' before the write. FileData must not be Nothing, which WriteDeviceFile checks.
        ''' </summary>
        Public Sub WriteByte(ByVal value As Byte)
            If FilePointer + 1 >= FileData.Length Then
                ReDim Preserve FileData(FilePointer + 65536)
            End If
            FileData(FilePointer) = value
            FilePointer += 1
        End Sub
        Public Sub WriteValue(ByVal value As Byte)
            WriteByte(value)
        End Sub
        Public Sub WriteValue(ByVal value As Boolean)
            If value = True Then
                WriteByte(1)
            Else
                WriteByte(0)
            End If
        End Sub
        Public Sub WriteValue(ByVal value As Int16)
            ' Goes through CRawConvert.RawToUInt16, then writes the low byte and then the high
            ' byte, which is the order ReadValue(Int16) expects.
            Dim temp As UInt16 = CRawConvert.RawToUInt16(value)
            WriteByte(CByte(temp And 255))
            WriteByte(CByte(temp \ 256))
        End Sub
        Public Sub WriteValue(ByVal value As UInt16)
            ' \ is integer division, so value \ 256 is the high byte: 0x1234 is written as 0x34
            ' then 0x12.
            WriteByte(CByte(value And 255))
            WriteByte(CByte(value \ 256))
        End Sub
        Public Sub WriteValue(ByVal value As uint16_t)
            WriteByte(CByte(value.value And 255))
            WriteByte(CByte(value.value \ 256))
        End Sub
        Public Sub WriteValue(ByVal value As Int32)
            Dim temp As UInt32 = CRawConvert.RawToUInt32(value)
            ' \ binds tighter than And, so each term is the shifted value masked to one byte, and
            ' the bytes go lowest first.
            WriteByte(CByte(temp And 255))
            WriteByte(CByte(temp \ 256 And 255))
            WriteByte(CByte(temp \ 256 \ 256 And 255))
            WriteByte(CByte(temp \ 256 \ 256 \ 256 And 255))
        End Sub
        Public Sub WriteValue(ByVal value As UInt32)
            ' 0x12345678 is written as 0x78, 0x56, 0x34, 0x12, mirroring ReadValue(UInt32).
            WriteByte(CByte(value And 255))
            WriteByte(CByte(value \ 256 And 255))
            WriteByte(CByte(value \ 256 \ 256 And 255))
            WriteByte(CByte(value \ 256 \ 256 \ 256 And 255))
        End Sub
        Public Sub WriteValue(ByVal value As uint32_t)
            WriteValue(value.value)
        End Sub
        Public Sub WriteValue(ByVal value As Single)
            ' The raw form that CRawConvert.FloatToRaw gives is written through the matching
            ' integer overload, and ReadValue(Single) reverses it with RawToFloat.
            WriteValue(CRawConvert.FloatToRaw(value))
        End Sub

        ' WriteString requires length of string to precede bytes in file
        ' Lengths <= 127 are written as one length byte followed by the string
        ' Longer lengths are written as (low 7 bits of length + 128), then length \ 128, then the string
        Public Function writeString(ByRef stringArray() As Byte) As Boolean
            Dim strLen As Integer
            ' The stored length ends at the last non-zero byte, so NUL padding is not written. A
            ' 24-byte name holding "PIC16F" and 18 zeros is written as 6 followed by six bytes,
            ' and an all-zero array as a single 0 byte. Only trailing zeros are cut, so bytes
            ' after an inner NUL are kept up to the last non-zero byte.
            strLen = stringArray.Length
            While (strLen >= 1)
                ' A non-zero byte converts to True here, which ends the scan.
                If stringArray(strLen - 1) Then Exit While
                strLen -= 1
            End While
            ' Worked case: a length of 200 gives (200 And 127) + 128 = 200, then 200 \ 128 = 1,
            ' and readString rebuilds 72 + 1 * 128 = 200. The second byte holds at most 255, so
            ' this form covers lengths up to 32,767.
            If strLen > 127 Then
                WriteByte(CByte((strLen And 127) + 128))
                WriteByte(CByte(strLen \ 128))
            Else
                ' Lengths from 0 to 127 fit in one byte with the high bit clear, which is how
                ' readString tells the two forms apart.
                WriteByte(CByte(strLen And 127))
            End If
            For j As Integer = 0 To strLen - 1
                WriteByte(stringArray(j))
            Next
        End Function
        '------------------------------------------------------------------------------------------------------------------------------
        '   Conversion Utilities
        '------------------------------------------------------------------------------------------------------------------------------
        ' 32-bit functions
        Public Shared Function UInt32ToHexString(ByVal x As UInt32) As String
            ' Seven zeros are prepended and the last eight characters kept, so the hex part always
            ' has eight digits: 4096 gives 0x00001000 (4096). StringToNum parses this form back
            ' and ignores the parenthesised part.
            Return "0x" & Right("0000000" & UCase(Hex(x)), 8) & " (" & x & ")"
        End Function
        Public Shared Function Int32ToHexString(ByVal x As Int32) As String
            ' Formats the raw UInt32 that CRawConvert.RawToUInt32 gives for the Int32.
            Return UInt32ToHexString(CRawConvert.RawToUInt32(x))
        End Function
        ''' <summary>
        ''' Fills 32 ASCII '0' or '1' bytes from the right, one bit per step, so the most
        ''' significant bit comes first: 5 gives % followed by 29 zeros and 101. StringToNum reads
        ''' the % prefix as binary. No byte is NUL, so ByteArrayToStr returns all 32 characters.
        ''' </summary>
        Public Shared Function UInt32ToBinString(ByVal x As UInt32) As String
            Dim i As Int16
            Dim strBytes(31) As Byte
            For i = 31 To 0 Step -1
                strBytes(i) = CByte((x And 1) + AscW("0"c))
                x = x \ 2
            Next
            Return "%" & ByteArrayToStr(strBytes)
        End Function
        Public Shared Function Int32ToBinString(ByVal x As Int32) As String
            Return UInt32ToBinString(CRawConvert.RawToUInt32(x))
        End Function
        ''' <summary>
        ''' An ArgumentException from parsing, such as an invalid digit, is rethrown unchanged. Any
        ''' other exception becomes an ArgumentException naming the text, so callers only need to
        ''' catch ArgumentException.
        ''' </summary>
        Public Shared Function NumStringToUInt32(ByVal st As String) As uint32_t
            Try
                Return New uint32_t(StringToNum(st))
            Catch ex As ArgumentException
                Throw
            Catch ex As Exception
                Throw New ArgumentException("Invalid Number Format in '" & st & "'")
            End Try
        End Function

        ' 16-bit functions
        Public Shared Function UInt16ToHexString(ByVal x As UInt16) As String
            ' The four-digit form: 4660 gives 0x1234 (4660).
            Return "0x" & Right("000" & UCase(Hex(x)), 4) & " (" & x & ")"
        End Function
        Public Shared Function Int16ToHexString(ByVal x As Int16) As String
            Return UInt16ToHexString(CRawConvert.RawToUInt16(x))
        End Function
        ''' <summary>
        ''' The same bit loop as UInt32ToBinString over 16 places: 5 gives % followed by 13 zeros
        ''' and 101.
        ''' </summary>
        Public Shared Function UInt16ToBinString(ByVal x As UInt16) As String
            Dim i As Int16
            Dim strBytes(15) As Byte
            For i = 15 To 0 Step -1
                strBytes(i) = CByte((x And 1) + AscW("0"c))
                x = x \ 2
            Next
            Return "%" & ByteArrayToStr(strBytes)
        End Function
        Public Shared Function Int16ToBinString(ByVal x As Int16) As String
            Return UInt16ToBinString(CRawConvert.RawToUInt16(x))
        End Function
        Public Shared Function NumStringToUInt16(ByVal st As String) As uint16_t
            ' StringToNum returns a UInt32, which is narrowed to UInt16 for the constructor. Any
            ' exception raised there is not an ArgumentException, so it surfaces as the Invalid
            ' Number Format message.
            Try
                Return New uint16_t(StringToNum(st))
            Catch ex As ArgumentException
                Throw
            Catch ex As Exception
                Throw New ArgumentException("Invalid Number Format in '" & st & "'")
            End Try
        End Function

        ' Parse string method
        Private Shared Function StringToNum(ByVal st As String) As UInt32
            ' The text is normalised before a base is chosen: it is lowercased and trimmed, then
            ' cut at the first '(' and at the first space. "0x00FF (255)" becomes "0x00ff", which
            ' is parsed as hex 255. Hex is chosen by a 0x or &h prefix or an h suffix, binary by a
            ' 0b or % prefix, and anything else is decimal. An empty string parses as 0.
            st = LCase(Trim(st))
            If InStr(st, "(") Then st = Trim(Left(st, InStr(st, "(") - 1))
            If InStr(st, " ") Then st = Trim(Left(st, InStr(st, " ") - 1))
            ' Hex is tested first, so text ending in h is hex even if it begins with 0b: "0b1h" is
            ' parsed as the hex digits 0, b and 1, giving 177.
            If Left(st, 2) = "0x" Or Left(st, 2) = "&h" Or Right(st, 1) = "h" Then
                If Right(st, 1) = "h" Then st = Left(st, st.Length - 1)
                ' The h suffix is removed before the prefix, so "0xffh" also reads as 255.
                If Left(st, 2) = "0x" Or Left(st, 2) = "&h" Then st = Mid(st, 3)
                Return ParseNumberString(st, 16)
            ElseIf Left(st, 2) = "0b" Or Left(st, 1) = "%" Then
                If Left(st, 1) = "%" Then st = Mid(st, 2)
                ' Both "%101" and "0b101" give 5.
                If Left(st, 2) = "0b" Then st = Mid(st, 3)
                Return ParseNumberString(st, 2)
            End If
            Return ParseNumberString(st, 10)
        End Function
        '==============================
        '   parseNumberString method
        ' Based on a number stored as a string, convert it to a number based on the specified number base.
        ' It checks if the string contains invalid characters throughout the process.
        '==============================
        Private Shared Function ParseNumberString(ByVal st As String, ByVal base As Short) As UInt32
            ' Each character is valued by Val on "&H" plus that character, which gives 0 to 15 for
            ' a hex digit and 0 for anything else. A 0 from a character other than '0', or a digit
            ' not below base, throws. Digits accumulate as retVal * base + digit: "1f" in base 16
            ' gives 1, then 31. "12" in base 2 fails on '2', and "1a" in base 10 fails on 'a'.
            Dim i As Short
            Dim charVal As Short
            Dim retVal As UInt32
            For i = 0 To st.Length - 1
                retVal = retVal * base
                charVal = CShort(Val("&H" & st(i)))
                If (charVal = 0 And st(i) <> "0") Or charVal >= base Then
                    Throw New ArgumentException("Invalid Digit '" & st(i) & "' in '" & st & "'")
                End If
                retVal += charVal
            Next
            Return retVal
        End Function
    End Class

End Module
