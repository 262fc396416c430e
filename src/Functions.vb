' Converts between byte buffers and the values in a price-quote database's MASTER, EMASTER and
' XMASTER index files and its quote files, and reads, writes and locks those files on disk. The
' readers decode four-byte Microsoft Binary Format (MBF) floats, IEEE singles and little-endian
' integers. They turn the stored numbers (year - 1900) * 10000 + month * 100 + day, or the
' full-year form, back into dates. The writers reverse that path: DatetoMBF and floattoMBF re-pack
' IEEE bits as MBF, the three record builders fill zeroed buffers at descriptor offsets with text
' padded by Pad, and WriteTo puts a finished buffer into a file. The module keeps no fields, so
' each call works only on its arguments and the files it names.
Option Compare Text
Module Functions
    Friend Function ReadFile(ByVal file As String) As Byte()
        Dim ex As Exception
        Try
            ReadFile = System.IO.File.ReadAllBytes(file)
        Catch ex
            ' The message goes only to the debug output; the caller sees nothing but the Nothing
            ' result and must check for it.
            Debug.Print(ex.Message)
            ReadFile = Nothing
        End Try
        'NOTE: Readfile method provides you with the byte representation of the file given in its parameter. 
        'The first parameter is the name of the packed QuoteFile to read. If it could not be read an exceptio is generated and appropriate message is displayed. 
        'If file was opened then it returns a Byte() object containing the raw data.
    End Function
    ''' <summary>
    ''' Decodes a four-byte MBF float stored low byte first, the form floattoMBF and DatetoMBF
    ''' write.
    ''' </summary>
    Friend Function readMicrosoftBASICfloat(ByRef buffer() As Byte, ByRef offset As Int32) As Single
        Dim b0 As Single = buffer(offset) And &HFF
        Dim b1 As Single = buffer(offset + 1) And &HFF
        Dim b2 As Single = buffer(offset + 2) And &HFF
        Dim b3 As Single = buffer(offset + 3) And &HFF

        Dim i As Int64, exp, sign As Int64, mant, result As Single

        i = b3 << 24 Or b2 << 16 Or b1 << 8 Or b0

        ' Bits 0-22 are the mantissa without its implied leading one, byte 3 is the exponent and
        ' bit 23 (the top bit of byte 2) is the sign; subtracting 2 here and 150 below gives an
        ' effective bias of 129 for a value of the form 1.mantissa.
        mant = i And 8388607
        exp = ((i >> 24) And 255) - 2
        sign = (i >> 16) And 128

        If sign = 0 Then
            sign = 1
        Else
            sign = -1
        End If

        ' Only four zero bytes decode as 0, and OR-ing in bit 23 restores the implied one.
        ' Example: bytes 00 00 00 81 give mant 0 and exp 127, so 8388608 * 2^-23 = 1.
        If b0 = 0 And b1 = 0 And b2 = 0 And b3 = 0 Then
            result = 0
        Else
            result = sign * (mant Or 8388608) * (2 ^ (exp - 150))
        End If

        readMicrosoftBASICfloat = result

    End Function
    ''' <summary>
    ''' Decodes a number of the form (year - 1900) * 10000 + month * 100 + day, as written by
    ''' DatetoMBF and DatetoCVS. Assigning the Single to a Long rounds it to a whole number.
    ''' </summary>
    Friend Function SingleToDate(ByRef f As Single) As Date
        Dim l As Long = f
        Dim day As Long
        Dim month As Long
        Dim year As Short
        ' Dividing a Long with / gives a Double that is rounded back on assignment; day and month
        ' are at most 31 and 12, so the fraction stays below .5 and is dropped. Example: 1050315
        ' gives day 15, then 10503 gives month 3, then 105 gives year 2005.
        If l > 0 Then
            day = l Mod 100
            l = l / 100
            month = l Mod 100
            l = l / 100
            year = l + 1900
        Else
            ' Zero and negative values (years before 1900) take this branch: adding 1000000 makes
            ' the low four digits positive, while the year comes from f itself. Example:
            ' 1899-12-31 is -8769; 991231 yields day 31 and month 12, and -8769 / 100 rounds to
            ' -88, then -88 / 100 rounds to -1, giving 1899.
            l = 1000000 + l
            day = l Mod 100
            l = l / 100
            month = l Mod 100
            l = f
            l = l / 100
            l = l / 100
            year = l + 1900
        End If

        ' An input of 0 comes out as month 0 and day 0, which these defaults turn into 1900-01-01
        ' so the Date constructor does not throw.
        If month = 0 Then month = 1
        If day = 0 Then day = 1
        If year = 0 Then year = 1900

        SingleToDate = New Date(year, month, day)

    End Function
    ''' <summary>
    ''' Reads a 16-bit value with the low byte at offset and the high byte at offset + 1. The shift
    ''' is done on a Short, so a high byte of 128 or more gives a negative result.
    ''' </summary>
    Friend Function readShort(ByRef buffer() As Byte, ByRef offset As Int64) As Integer
        Dim A As Object, B As Short

        B = buffer(offset + 1)
        A = buffer(offset)

        Return B << 8 Or A

    End Function
    ''' <summary>
    ''' Reads length + 1 bytes, from offset + length down to offset, and prepends each non-zero byte
    ''' so the text keeps its order. Zero bytes are skipped wherever they fall, and spaces are
    ''' trimmed from both ends. length is ByRef and is counted down, so the caller's variable is -1
    ''' afterwards. Example: bytes 41 00 42 with length 2 give "AB".
    ''' </summary>
    Friend Function readString(ByRef buffer() As Byte, ByRef offset As Int32, ByRef length As Int32) As String
        Dim y As String
        While (length + 1) > 0
            If buffer(offset + length) <> 0 Then
                y = Chr(buffer(offset + length)) & y
            End If
            length = length - 1
        End While
        readString = Trim(y)
    End Function
    ''' <summary>
    ''' Decodes the MBF float at offset and hands the number to the Single overload below.
    ''' </summary>
    Friend Function readDate(ByRef buffer() As Byte, ByRef offset As Short) As Date

        readDate = readDate(readMicrosoftBASICfloat(buffer, offset))
    End Function
    ''' <summary>
    ''' Follows SingleToDate step for step, so a change to either one has to be made to both for
    ''' them to keep agreeing.
    ''' </summary>
    Friend Function readDate(ByRef f As Single) As Date

        Dim l As Long = f
        Dim day As Long
        Dim month As Long
        Dim year As Short
        If l > 0 Then
            day = l Mod 100
            l = l / 100
            month = l Mod 100
            l = l / 100
            year = l + 1900
        Else
            l = 1000000 + l
            day = l Mod 100
            l = l / 100
            month = l Mod 100
            l = f
            l = l / 100
            l = l / 100
            year = l + 1900
        End If

        If month = 0 Then month = 1
        If day = 0 Then day = 1
        If year = 0 Then year = 1900

        readDate = New Date(year, month, day)

    End Function
    ''' <summary>
    ''' Reads four bytes as an IEEE single in the machine's byte order, the form DatetoCVS writes.
    ''' Unlike readMicrosoftBASICfloat, it does no exponent conversion.
    ''' </summary>
    Friend Function CVStofloat(ByRef buffer() As Byte, ByRef offset As Int32) As Single
        Dim bytes(3) As Byte
        bytes(0) = Convert.ToSingle(buffer(offset) And &HFF)
        bytes(1) = Convert.ToSingle(buffer(offset + 1) And &HFF)
        bytes(2) = Convert.ToSingle(buffer(offset + 2) And &HFF)
        bytes(3) = Convert.ToSingle(buffer(offset + 3) And &HFF)
        Return BitConverter.ToSingle(bytes, 0)
    End Function
    ''' <summary>
    ''' Reads a little-endian 32-bit integer of the form year * 10000 + month * 100 + day with the
    ''' full year, as DatetoCVSLng writes it. Example: 20050315 gives day 15, month 3 and year 2005.
    ''' </summary>
    Friend Function readDateCVSLng(ByRef buffer() As Byte, ByRef offset As Int32) As Date
        Dim b0 As Single = buffer(offset) And &HFF
        Dim b1 As Single = buffer(offset + 1) And &HFF
        Dim b2 As Single = buffer(offset + 2) And &HFF
        Dim b3 As Single = buffer(offset + 3) And &HFF

        Dim day As Long, month As Long
        Dim l As Long = b3 << 24 Or b2 << 16 Or b1 << 8 Or b0
        day = l Mod 100
        l = l / 100
        month = l Mod 100
        l = l / 100
        Dim year As Short = CShort(l)
        ' If the Date constructor throws, for example on an all-zero field with year, month and
        ' day 0, the error is ignored and the function returns the default Date, 1 January of year
        ' 1.
        On Error Resume Next
        readDateCVSLng = New Date(year, CInt(month), CInt(day))
    End Function
    ''' <summary>
    ''' Encodes a date as the MBF float (year - 1900) * 10000 + month * 100 + day, which readDate
    ''' decodes. The value stays below 2^24 for years up to 3577, so the Single holds it exactly.
    ''' </summary>
    Friend Function DatetoMBF(ByRef sinput As Date) As Byte()
        Dim bytes(3) As Byte
        Dim day As Integer = sinput.Day
        Dim month As Integer = (sinput.Month)
        Dim year As Integer = (sinput.Year - 1900)

        Dim DateFloat As Single = year * 10000.0F + month * 100.0F + day

        Dim DateInt As Int32 = BitConverter.ToInt32(BitConverter.GetBytes(DateFloat), 0)

        ' The top 16 bits hold the IEEE sign (bit 15), the exponent (bits 14-7) and the top of the
        ' mantissa (bits 6-0). Shifting left by one puts the exponent in the high byte, and adding
        ' &H200 raises it by 2, from bias 127 to the MBF bias of 129.
        Dim i1 As Integer = DateInt >> 16, i2 As Integer
        i2 = ((i1 << 1) And &HFF00) + &H200 'add extra byte and bits
        ' The mantissa top stays in bits 6-0 and the sign moves from bit 15 to bit 7, so the
        ' exponent ends up in byte 3 and the sign in bit 23. Example: 1.0 is IEEE &H3F800000; i1 =
        ' &H3F80 becomes &H8100, giving bytes 00 00 00 81.
        i1 = (i1 And &H7F) Or ((i1 >> 8) And &H80)
        i1 = i1 Or i2
        DateInt = (DateInt And &HFFFF) Or (i1 << 16)

        bytes(0) = Convert.ToByte(DateInt And &HFF)
        bytes(1) = Convert.ToByte((DateInt >> 8) And &HFF)
        bytes(2) = Convert.ToByte((DateInt >> 16) And &HFF)
        bytes(3) = Convert.ToByte((DateInt >> 24) And &HFF)
        Return bytes
    End Function
    ''' <summary>
    ''' Writes the same (year - 1900) * 10000 + month * 100 + day number as DatetoMBF, but as a
    ''' plain IEEE single in machine byte order. CVStofloat followed by readDate(Single) reads it
    ''' back.
    ''' </summary>
    Friend Function DatetoCVS(ByRef sinput As Date) As Byte()
        Dim bytes(3) As Byte
        Dim day As Integer = sinput.Day
        Dim month As Integer = (sinput.Month)
        Dim year As Integer = (sinput.Year - 1900)

        Dim DateFloat As Single = year * 10000.0F + month * 100.0F + day

        bytes = BitConverter.GetBytes(DateFloat)
        Return bytes
    End Function
    ''' <summary>
    ''' Re-packs any non-zero Single as MBF with the same bit moves as DatetoMBF;
    ''' readMicrosoftBASICfloat reverses it.
    ''' </summary>
    Friend Function floattoMBF(ByRef sinput As Single) As Byte()
        Dim bytes(3) As Byte

        ' Zero is four zero bytes, which readMicrosoftBASICfloat reads back as 0.
        If sinput = 0 Then Return bytes
        Dim DateInt As Int32 = BitConverter.ToInt32(BitConverter.GetBytes(sinput), 0)

        Dim i1 As Integer = DateInt >> 16, i2 As Integer
        i2 = ((i1 << 1) And &HFF00) + &H200 'add extra byte and bits
        i1 = (i1 And &H7F) Or ((i1 >> 8) And &H80)
        i1 = i1 Or i2
        DateInt = (DateInt And &HFFFF) Or (i1 << 16)

        bytes(0) = Convert.ToByte(DateInt And &HFF)
        bytes(1) = Convert.ToByte((DateInt >> 8) And &HFF)
        bytes(2) = Convert.ToByte((DateInt >> 16) And &HFF)
        bytes(3) = Convert.ToByte((DateInt >> 24) And &HFF)


        Return bytes
    End Function
    ''' <summary>
    ''' Turns each character into one byte, and Convert.ToByte throws OverflowException for a
    ''' character code above 255. An empty string gives an empty array, since the upper bound is -1.
    ''' </summary>
    Friend Function StringtoByteArray(ByRef value As String) As Byte()
        Dim bytes(Len(value) - 1) As Byte
        For I As Integer = 0 To Len(value) - 1 'put the bytes together

            bytes(I) = Convert.ToByte(Convert.ToChar(Mid(value, I + 1, 1)))

        Next
        Return bytes
    End Function
    ''' <summary>
    ''' Parses the string as a number and returns its low 16 bits high byte first, the reverse of
    ''' the order readShort reads; higher bits are dropped. Example: "258" gives bytes 01 02.
    ''' </summary>
    Friend Function ShorttoByteArray(ByRef value As String) As Byte()
        Dim bytes(1) As Byte
        bytes(1) = CLng(value) And 255L
        bytes(0) = (CLng(value) And 65280) >> 8

        Return bytes
    End Function
    ''' <summary>
    ''' Writes year * 10000 + month * 100 + day with the full year as a 64-bit Long, so the array
    ''' has eight bytes. Callers copy four or fewer, which on a little-endian machine are the low
    ''' bytes holding the value, e.g. 20050315 for 2005-03-15.
    ''' </summary>
    Friend Function DatetoCVSLng(ByRef sinput As Date) As Byte()
        Dim bytes(3) As Byte
        Dim day As Integer = sinput.Day
        Dim month As Integer = (sinput.Month)
        Dim year As Integer = (sinput.Year)

        Dim DateLng As Long = year * 10000 + month * 100 + day

        bytes = BitConverter.GetBytes(DateLng)
        Return bytes
    End Function
    Friend Function MasterByteArray(ByRef mfr As MasterFileRecord) As Byte()
        'purpose of this function is to take as input a MasterFileRecord and output a data section for write to the masterfile

        Dim mfd As New MasterFileDescriptor
        ' The 53 bytes (index 0 to 52) start as zero. Convert.ToByte throws for a file number,
        ' record length or record count above 255.
        Dim bytes(52) As Byte
        bytes(mfd.FILE_NUM) = Convert.ToByte(mfr.fileNum) 'byte 0 file master file number
        Array.Copy(ShorttoByteArray(mfr.fileType), 0, bytes, mfd.FILE_TYPE_0, 2) 'byte 1-2 e-master file number
        bytes(mfd.RECORD_LENGTH) = Convert.ToByte(mfr.recordLength) 'byte 3 record length (24) if autorun is active
        bytes(mfd.RECORD_COUNT) = Convert.ToByte(mfr.recordCount) 'byte 4 record count is never 0

        bytes(mfd.RESERVED1_0) = 0 'bytes 5-6  fill with 0x00
        bytes(mfd.RESERVED1_1) = 0


        Array.Copy(Pad(StringtoByteArray(mfr.issueName), mfd.ISSUE_NAME_LEN), 0, bytes, mfd.ISSUE_NAME_0, mfd.ISSUE_NAME_LEN) 'bytes 7-32  ' symbol padded to 26
        'cant live with out symbol
        bytes(mfd.RESERVED2) = 0 ' byte 33  maybe these should be set  = &h7f or 255



        Dim bval As Integer
        ' The autorun flag is the asterisk (42) when set and 0 otherwise; it is stored at FLAG
        ' further down.
        If mfr.autorun = True Then
            bval = Asc("*")
        Else
            bval = 0
        End If
        bytes(mfd.CT_V2_8_FLAG) = If(mfr.v28, 89, 0) 'byte 24  "Y" for a v2.8 record

        ' Both dates are MBF floats of (year - 1900) * 10000 + month * 100 + day, which readDate
        ' reads back.
        Array.Copy(DatetoMBF(mfr.firstDate), 0, bytes, mfd.FIRST_DATE_0, 4) 'start date
        Array.Copy(DatetoMBF(mfr.lastDate), 0, bytes, mfd.LAST_DATE_0, 4) 'update date

        bytes(mfd.TIME_FRAME) = Convert.ToByte(Convert.ToChar(mfr.timeFrame)) '"I" if intraday
        bytes(mfd.IDA_TIME_0) = Convert.ToByte(mfr.idaTime)  'intraday time


        Array.Copy(Pad(StringtoByteArray(mfr.symbol), mfd.SYMBOL_LEN), 0, bytes, mfd.SYMBOL_0, mfd.SYMBOL_LEN) 'symbol padded
        bytes(mfd.RESERVED3) = 0

        bytes(mfd.FLAG) = Convert.ToByte(bval) 'byte 51  "*" for autorun
        bytes(mfd.RESERVED4) = 0
        Return bytes

    End Function
    Friend Function EMasterByteArray(ByRef emfr As EMasterFileRecord) As Byte()

        ' The 192-byte record is filled at EMasterFileDescriptor offsets. id_code must have at
        ' least two characters, or the two-byte copy from it throws.
        Dim bytes(191) As Byte
        Dim emfd As New EMasterFileDescriptor

        Array.Copy(StringtoByteArray(emfr.id_code), 0, bytes, emfd.ID_CODE, 2) 'bytes 0-1
        bytes(emfd.FILE_NUM) = Convert.ToByte(emfr.fileNum) 'byte 2

        Dim filler1() As Byte = {&H0, &H0, &H0}
        Array.Copy(filler1, 0, bytes, emfd.FILLER1, emfd.FILLER1_LEN)  'bytes 3 - 5 %00 0 forced for future addresses > 65000
        bytes(emfd.RECORD_COUNT) = Convert.ToByte(emfr.recordCount)

        bytes(emfd.FIELDS) = &H7F 'used to determine the content of the e-master record bit mask
        Dim byte7() As Byte = {&H0}
        bytes(emfd.FILLER2) = byte7(0)

        Dim bval As Integer
        ' Autorun here is the byte 1 or 0, not the asterisk that MasterByteArray writes.
        If emfr.autorun = True Then
            bval = 1
        Else
            bval = 0
        End If
        bytes(emfd.AUTORUN) = Convert.ToByte(bval) 'byte 9  autorun flag
        bytes(emfd.FILLER3) = 0 'filled with %00 for futre use
        Dim Sym() As Byte = Pad(StringtoByteArray(emfr.symbol), emfd.SYMBOL_LEN)
        Array.Copy(Sym, 0, bytes, emfd.SYMBOL_0, emfd.SYMBOL_LEN) 'bytes 12-18
        Dim filler4() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Array.Copy(filler4, 0, bytes, emfd.FILLER4, emfd.FILLER4_LEN) 'used to align some fields within the record
        Dim iname() As Byte = Pad(StringtoByteArray(emfr.issueName), emfd.ISSUE_NAME_LEN)
        Array.Copy(iname, 0, bytes, emfd.ISSUE_NAME_0, emfd.ISSUE_NAME_LEN) 'issue name holds space and symbol information
        Dim filler5() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Array.Copy(filler5, 0, bytes, emfd.FILLER5, emfd.FILLER5_LEN) 'used to align fields
        bytes(emfd.TIME_FRAME) = Convert.ToByte(Convert.ToChar(emfr.timeFrame)) 'variable length 1 or 5 
        Dim filler6() As Byte = {&H0, &H0, &H0}
        Array.Copy(filler6, 0, bytes, emfd.FILLER6, emfd.FILLER6_LEN) 'filler
        ' The first and last dates are IEEE singles from DatetoCVS, while firstdatelng below holds
        ' the full-year integer from DatetoCVSLng.
        Array.Copy(DatetoCVS(emfr.firstDate), 0, bytes, emfd.FIRST_DATE_0, 4) 'copy for limited period end of 20th century ***** needs to be long condition
        Dim filler7() As Byte = {&H0, &H0, &H0}
        Array.Copy(filler7, 0, bytes, emfd.FILLER7, emfd.FILLER7_LEN) 'filler
        Array.Copy(DatetoCVS(emfr.lastDate), 0, bytes, emfd.LAST_DATE_0, 4) ' copy for limitedperiod end of 20th century
        '******************NOTE THAT THE USAGE OF THE FLOAT CVS FORMAT IS NOT APPROPRIATE AT THIS CENTURY
        Dim filler8() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                 &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                 &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                 &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                 &H0, &H0, &H0, &H0, &H0, &H0}
        Array.Copy(filler8, 0, bytes, emfd.FILLER8, emfd.FILLER8_LEN) 'filler
        Array.Copy(DatetoCVSLng(emfr.firstdatelng), 0, bytes, emfd.FIRST_DATE_LNG_0, 4)
        Dim filler9() As Byte = {&H0}
        bytes(emfd.FILLER9) = filler9(0)
        ' The dividend date and rate are always written as four zero bytes.
        Dim dividenddate() As Byte = {&H0, &H0, &H0, &H0}
        Dim dividend() As Byte = {&H0, &H0, &H0, &H0}
        Dim filler10() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                   &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Array.Copy(dividenddate, 0, bytes, emfd.DIVIDEND_DATE_0, 4)
        Array.Copy(dividend, 0, bytes, emfd.DIVIDEND_RATE_0, 4)

        ' This filler copy must come before the long name copy, which writes over the same bytes;
        ' in the other order the name would be zeroed.
        Array.Copy(filler10, 0, bytes, emfd.FILLER10, emfd.FILLER10_LEN)
        ' The long name lies from the byte before FILLER10 to the end of the record.
        Array.Copy(Pad(StringtoByteArray(emfr.issueName), emfd.FILLER10_LEN), 0, bytes, emfd.FILLER10 - 1, emfd.FILLER10_LEN + 1)
        Return bytes

    End Function
    Friend Function XMasterByteArray(ByRef xmfr As XMasterFileRecord) As Byte()
        'Purpose of this function is to convert a xmfr record structure which represents a Metastock database 
        'XMASTER QuoteFile record into a byte buffer that is suitable for writing to a xmaster record to
        'the XMASTER file.  

        Dim bytes(149) As Byte
        ' The 150-byte buffer is filled at XMasterFileDescriptor offsets. Every date here is the
        ' full-year integer year * 10000 + month * 100 + day from DatetoCVSLng.
        Dim xmfd As New XMasterFileDescriptor
        Dim filler1() As Byte = {&H1}
        bytes(xmfd.FILLER_1) = filler1(0)
        'Offset 'bytes 0
        Array.Copy(Pad(StringtoByteArray(xmfr.symbol), xmfd.SYMBOL_LEN), 0, bytes, xmfd.SYMBOL_0, xmfd.SYMBOL_LEN) 'bytes 1-43
        Array.Copy(Pad(StringtoByteArray(xmfr.issueName), xmfd.ISSUE_NAME_LEN), 0, bytes, xmfd.ISSUE_NAME_0, xmfd.ISSUE_NAME_LEN) 'bytes 44-115
        Dim filler2() As Byte = {&H0}
        bytes(xmfd.FILLER_2) = filler2(0)
        Dim filler3() As Byte = {&HFF}
        bytes(xmfd.FILLER_3) = filler3(0) 'this is the byte to which can be set different compression options
        Dim filler4() As Byte = {&H0, &H0, &H0, &H0}
        Array.Copy(filler4, 0, bytes, xmfd.FILLER_4, xmfd.FILLER_4_LEN)  'filler
        Dim filler5() As Byte = {&H7F} 'bytes 126-127
        bytes(xmfd.FILLER_5) = filler5(0)

        Dim filler6() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Array.Copy(filler6, 0, bytes, xmfd.FILLER_6, xmfd.FILLER_6_LEN) 'filler
        bytes(xmfd.TIME_FRAME) = Convert.ToByte(Convert.ToChar(xmfr.timeFrame))
        Dim filler7() As Byte = {&H0, &H0}
        Array.Copy(filler7, 0, bytes, xmfd.FILLER_7, xmfd.FILLER_7_LEN) 'filler

        ' The file number is stored low byte first, the same order GetFreeFilenum reads NEXT_FILE
        ' in. Example: 300 gives &H2C then &H01.
        bytes(xmfd.FILE_NUM_0) = Convert.ToByte(xmfr.fileNum And 255) 'file number low byte
        bytes(xmfd.FILE_NUM_1) = Convert.ToByte((xmfr.fileNum And 65280) >> 8) 'file number high byte

        Dim filler8() As Byte = {&H0, &H0, &H0, &H0}
        Array.Copy(filler8, 0, bytes, xmfd.FILLER_8, xmfd.FILLER_8_LEN)  'filler 128-131
        Dim filler9() As Byte = {&H7F}
        bytes(xmfd.FIELDS) = filler9(0)

        Dim filler10() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

        Array.Copy(filler10, 0, bytes, xmfd.FILLER_8, xmfd.FILLER_8_LEN)

        Array.Copy(DatetoCVSLng(xmfr.firstDate), 0, bytes, xmfd.START_DATE_0, 4) 'date for 'short' form with no time element 132-133


        ' SHORT_START_DATE takes only the three low bytes of the first date, and each line calls
        ' DatetoCVSLng again for its byte.
        bytes(xmfd.SHORT_START_DATE_0) = DatetoCVSLng(xmfr.firstDate)(0)

        bytes(xmfd.SHORT_START_DATE_1) = DatetoCVSLng(xmfr.firstDate)(1)

        bytes(xmfd.SHORT_START_DATE_2) = DatetoCVSLng(xmfr.firstDate)(2)

        Dim filler11() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}
        Array.Copy(filler11, 0, bytes, xmfd.FILLER_11, xmfd.FILLER_11_LEN) 'filler 138-154
        'Add first date here for faster detection
        Array.Copy(DatetoCVSLng(xmfr.firstDate), 0, bytes, xmfd.FIRST_DATE_0, 4)
        Array.Copy(DatetoCVSLng(xmfr.lastDate), 0, bytes, xmfd.LAST_DATE_0, 4) 'bytes 159-162
        Dim filler12() As Byte = {&H0, &H0, &H0, &H0}
        Array.Copy(filler12, 0, bytes, xmfd.FILLER_12, xmfd.FILLER_12_LEN) 'filler 163-166
        ' LLAST_DATE receives the same last date as LAST_DATE.
        Array.Copy(DatetoCVSLng(xmfr.lastDate), 0, bytes, xmfd.LLAST_DATE_0, 4)  'bytes 167-170

        Dim filler13() As Byte = {&H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                  &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, _
                                  &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0, &H0}

        Array.Copy(filler13, 0, bytes, xmfd.FILLER_13, xmfd.FILLER_13_LEN) 'filler 171-200


        XMasterByteArray = bytes
    End Function
    ''' <summary>
    ''' Returns a zero-filled array of length + 1 bytes, since VB array bounds are inclusive, with
    ''' the input at its start; callers copy only the field length from it. Input longer than length
    ''' + 1 makes Array.Copy throw.
    ''' </summary>
    Friend Function Pad(ByRef bytearray() As Byte, ByRef length As Int32) As Byte()
        Dim origlen As Integer = bytearray.Length
        Dim b(length) As Byte
        Array.Copy(bytearray, 0, b, 0, origlen)
        Pad = b
    End Function
    ''' <summary>
    ''' Creates an empty file at path &amp; filename, adding no separator, unlike WriteTo.
    ''' FileMode.CreateNew throws if the file exists and nothing here catches it, so the result is
    ''' True whenever the call returns.
    ''' </summary>
    Friend Function CreateFile(ByRef path As String, ByRef filename As String) As Boolean

        Dim fw As New IO.FileStream(path & filename, System.IO.FileMode.CreateNew)
        fw.Close()
        Return True
    End Function
    ''' <summary>
    ''' Reads at most length bytes from offset, stops at the first zero byte and ignores all that
    ''' follow, then trims spaces. Example: bytes 41 42 00 43 with length 4 give "AB", where
    ''' readString with length 3 would give "ABC".
    ''' </summary>
    Friend Function readXString(ByRef buffer() As Byte, ByRef offset As Int32, ByRef length As Int32) As String
        Dim x As Integer
        Dim EndOfstringFound As Boolean = False
        Dim y As String
        For x = 0 To length - 1
            If buffer(offset + x) = 0 Then
                EndOfstringFound = True
            End If
            If EndOfstringFound = False Then
                y = y & Chr(buffer(offset + x))
            End If
        Next
        readXString = Trim(y)
    End Function
    ''' <summary>
    ''' Writes data into a file in binary mode, either at the 1-based byte position offset or, when
    ''' AppendToFile is True, just past the current end (LOF + 1). It returns False after printing
    ''' to the debug output if opening or writing fails. path is ByRef, so a backslash added here
    ''' also changes the caller's string.
    ''' </summary>
    Friend Function WriteTo(ByRef data() As Byte, ByRef path As String, ByRef filename As String, ByRef offset As Int32, ByRef AppendToFile As Boolean) As Boolean
        If path(path.Length - 1) <> "\" Then
            path = path & "\"
        End If
        Dim filenum As Short
        Try
            filenum = FreeFile()
            FileOpen(filenum, path & filename, OpenMode.Binary, OpenAccess.Write, , data.Length)
            Dim x As Integer
            If AppendToFile = False Then
                x = offset
            Else
                ' nooffset
                x = LOF(filenum) + 1
            End If
            ' ArrayIsDynamic False makes FilePut write only the array's bytes, with no descriptor
            ' in front.
            FilePut(filenum, data, x, False)
            FileClose(filenum)
            Return True
        Catch ex As Exception
            FileClose(filenum)
            Debug.Print(ex.Message)
            Return False
        End Try
    End Function
    ''' <summary>
    ''' Returns True only when MASTER and EMASTER each have exactly the ReadOnly attribute and
    ''' ~MSFL.LCK exists. = compares the whole attribute value, so ReadOnly combined with Archive
    ''' returns False. And does not short-circuit, so a missing MASTER or EMASTER makes
    ''' GetAttributes throw.
    ''' </summary>
    Friend Function IsLocked(ByRef path As String) As Boolean
        If path(path.Length - 1) <> "\" Then
            path = path & "\"
        End If
        If (System.IO.File.GetAttributes(path & "MASTER") = IO.FileAttributes.ReadOnly And System.IO.File.GetAttributes(path & "EMASTER") = IO.FileAttributes.ReadOnly) And FileIO.FileSystem.FileExists(path & "~MSFL.LCK") = True Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Any of MASTER and EMASTER whose attributes are exactly ReadOnly get Archive alone instead.
    ''' The EMASTER check runs last and overwrites the result, so the function returns True exactly
    ''' when EMASTER was changed.
    ''' </summary>
    Friend Function UnLock(ByRef path As String) As Boolean
        If path(path.Length - 1) <> "\" Then
            path = path & "\"
        End If
        If System.IO.File.GetAttributes(path & "MASTER") = IO.FileAttributes.ReadOnly Then
            System.IO.File.SetAttributes(path & "MASTER", IO.FileAttributes.Archive)
            UnLock = True
        Else
            UnLock = False
        End If
        If System.IO.File.GetAttributes(path & "EMASTER") = IO.FileAttributes.ReadOnly Then
            System.IO.File.SetAttributes(path & "EMASTER", IO.FileAttributes.Archive)
            UnLock = True
        Else
            UnLock = False
        End If

    End Function

    ''' <summary>
    ''' Returns the next file number as an Int16 boxed in Object, since no return type is declared.
    ''' If the index file cannot be read, ReadFile returns Nothing and the indexing below throws.
    ''' </summary>
    Friend Function GetFreeFilenum(ByVal path As String)
        If path(path.Length - 1) <> "\" Then
            path = path & "\"
        End If
        Dim nextfile As Integer
        Dim xmfd As XMasterFileDescriptor
        If System.IO.File.Exists(path & "XMASTER") = True Then
            Dim buffer() As Byte = ReadFile(path & "XMASTER")
            xmfd = New XMasterFileDescriptor
            nextfile = 0
            ' XMASTER holds the number as 16 bits, low byte first: bytes &H2C and &H01 give 300.
            ' Convert.ToInt16 throws above 32767.
            Return Convert.ToInt16(buffer(xmfd.NEXT_FILE_0) + (buffer(xmfd.NEXT_FILE_1) * 256))
        Else
            Dim buffer() As Byte = ReadFile(path & "MASTER")
            Dim mfd As New MasterFileDescriptor
            nextfile = 0
            Dim filenums As New ArrayList
            ' Without XMASTER, the result is the MASTER byte at NEXT_FILE_0 plus one.
            Return Convert.ToInt16(buffer(mfd.NEXT_FILE_0) + 1)
        End If
    End Function
    Friend Function QuoteByteArray(ByVal QuoteData() As Quote, ByVal RecCount As Short, ByVal StoredFields As Fields) As Byte()

        ' Each quote takes RecCount four-byte MBF fields, so record x starts at x * RecCount * 4.
        ' RecCount must equal the number of fields written: date, close and volume always, plus
        ' time, open, high, low and open interest when flagged. With fewer, a record spills into
        ' the next one and the last throws; with more, each record ends in zero bytes.
        Dim y(QuoteData.Length * RecCount * 4 - 1) As Byte
        Dim tempbytes(3) As Byte
        Dim x As Integer
        Dim bytecounter As Integer = 0
        ' Example: with only high and low flagged, RecCount is 5 and each record is 20 bytes, with
        ' date at 0, high at 4, low at 8, close at 12 and volume at 16, so the second record's
        ' close lands at byte 32.
        For x = 0 To QuoteData.Length - 1
            tempbytes = DatetoMBF(QuoteData(x).QDate)
            Array.Copy(tempbytes, 0, y, (x * RecCount * 4), 4)
            bytecounter = bytecounter + 4
            If StoredFields.FieldTime = True Then
                tempbytes = floattoMBF(QuoteData(x).QTime)
                Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
                bytecounter = bytecounter + 4
            End If
            If StoredFields.FieldOpenPrice = True Then
                tempbytes = floattoMBF(QuoteData(x).QOpen)
                Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
                bytecounter = bytecounter + 4
            End If
            If StoredFields.FieldHigh = True Then
                tempbytes = floattoMBF(QuoteData(x).QHigh)
                Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
                bytecounter = bytecounter + 4
            End If
            If StoredFields.FieldLow = True Then
                tempbytes = floattoMBF(QuoteData(x).QLow)
                Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
                bytecounter = bytecounter + 4
            End If
            tempbytes = floattoMBF(QuoteData(x).QClose)
            Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
            bytecounter = bytecounter + 4
            tempbytes = floattoMBF(QuoteData(x).QVolume)
            Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
            bytecounter = bytecounter + 4
            If StoredFields.FieldOpenInterest = True Then
                ' A zero interest is written as four zero bytes, which readMicrosoftBASICfloat
                ' reads back as 0.
                If QuoteData(x).QInterest = 0.0 Then
                    Dim y2() As Byte = {&H0, &H0, &H0, &H0}
                    Array.Copy(y2, 0, y, (x * RecCount * 4) + bytecounter, 4)

                Else
                    tempbytes = floattoMBF(QuoteData(x).QInterest)
                    Array.Copy(tempbytes, 0, y, (x * RecCount * 4) + bytecounter, 4)
                End If
            End If
            ' bytecounter is the offset within the current record, so it goes back to 0 before the
            ' next quote.
            bytecounter = 0
        Next
        Return y
    End Function ''quotebytearray
End Module
