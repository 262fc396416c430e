' Decodes entries of a Metastock extended master file, which is laid out as fixed 150-byte
' records. XMasterFileDescriptor holds the byte position of each field within a record.
' XMasterFileRecord.Initialize reads those fields from the shared byte array and passes only the
' first byte position of each date to Functions.readDateCVSLng. getFileName then turns the decoded
' file number into a data file name.
Option Compare Text

Class XMasterFileDescriptor

    'EXTENDED MASTER FILE DESCRIPTOR-----------------------------------------------------------------------------
    Public MASTER_RECORD_LENGTH As Short

    ''' <summary>
    ''' Each numbered _0 and _1 pair gives the individual byte positions of one multi-byte value.
    ''' </summary>
    Public NUM_FILES_0 As Short
    Public NUM_FILES_1 As Short
    Public NNUM_FILES_0 As Short
    Public NNUM_FILES_1 As Short
    Public NEXT_FILE_0 As Short
    Public NEXT_FILE_1 As Short

    Public ZEROES_49 As Short

    Public FILLER_1 As Short

    ''' <summary>
    ''' The positions below are byte offsets within one record, and each _LEN field is a length in
    ''' bytes.
    ''' </summary>
    Public SYMBOL_0 As Short
    Public SYMBOL_LEN As Short
    Public ISSUE_NAME_0 As Short
    Public ISSUE_NAME_LEN As Short
    Public FILLER_2 As Short
    Public FILLER_3 As Short
    Public FILLER_4 As Short
    Public FILLER_4_LEN As Short
    Public FILLER_5 As Short
    Public FILLER_6 As Short
    Public FILLER_6_LEN As Short
    Public TIME_FRAME As Short
    Public FILLER_7 As Short
    Public FILLER_7_LEN As Short
    Public FILE_NUM_0 As Short
    Public FILE_NUM_1 As Short
    Public FILLER_8 As Short
    Public FILLER_8_LEN As Short
    Public FIELDS As Short
    Public FILLER_10 As Short
    Public FILLER_10_LEN As Short
    Public START_DATE_0 As Short
    Public START_DATE_1 As Short
    Public START_DATE_2 As Short
    Public START_DATE_3 As Short
    Public SHORT_START_DATE_0 As Short
    Public SHORT_START_DATE_1 As Short
    Public SHORT_START_DATE_2 As Short
    Public FILLER_11 As Short
    Public FILLER_11_LEN As Short
    Public FIRST_DATE_0 As Short
    Public FIRST_DATE_1 As Short
    Public FIRST_DATE_2 As Short
    Public FIRST_DATE_3 As Short
    Public LAST_DATE_0 As Short
    Public LAST_DATE_1 As Short
    Public LAST_DATE_2 As Short
    Public LAST_DATE_3 As Short
    Public FILLER_12 As Short
    Public FILLER_12_LEN As Short
    Public LLAST_DATE_0 As Short
    Public LLAST_DATE_1 As Short
    Public LLAST_DATE_2 As Short
    Public LLAST_DATE_3 As Short
    Public FILLER_13 As Short
    Public FILLER_13_LEN As Short
    'EXTENDED MASTER FILE DESCRIPTOR-----------------------------------------------------------------------------

#Region "Extended Master file constructor"
    Public Sub New()
        'ATTENTION: ADVANCED PROPERTIES ARE STORED IN XMASTER FILE FROM (NNUM_FILES - NUM_FILES) RECORD PER 1(ONE) BYTE

        MASTER_RECORD_LENGTH = 150

        NUM_FILES_0 = 10
        NUM_FILES_1 = 11
        NNUM_FILES_0 = 14
        NNUM_FILES_1 = 15
        NEXT_FILE_0 = 18
        NEXT_FILE_1 = 19

        FILLER_1 = 0

        SYMBOL_0 = 1
        SYMBOL_LEN = 14

        ISSUE_NAME_0 = 16
        ISSUE_NAME_LEN = 45
        FILLER_2 = 40
        FILLER_3 = 41
        FILLER_4 = 42
        FILLER_4_LEN = 3
        FILLER_5 = 46
        FILLER_6 = 47
        FILLER_6_LEN = 13
        TIME_FRAME = 62
        FILLER_7 = 63
        FILLER_7_LEN = 1
        FILE_NUM_0 = 65
        FILE_NUM_1 = 66
        FILLER_8 = 67
        FILLER_8_LEN = 2

        FIELDS = 70

        FILLER_10 = 71
        FILLER_10_LEN = 7
        START_DATE_0 = 80
        START_DATE_1 = 81
        START_DATE_2 = 82
        START_DATE_3 = 83
        SHORT_START_DATE_0 = 84
        SHORT_START_DATE_1 = 85
        SHORT_START_DATE_2 = 86
        FILLER_11 = 87
        FILLER_11_LEN = 16
        FIRST_DATE_0 = 104
        FIRST_DATE_1 = 105
        FIRST_DATE_2 = 106
        FIRST_DATE_3 = 107
        LAST_DATE_0 = 108
        LAST_DATE_1 = 109
        LAST_DATE_2 = 110
        LAST_DATE_3 = 111
        FILLER_12 = 112
        FILLER_12_LEN = 3
        LLAST_DATE_0 = 116
        LLAST_DATE_1 = 117
        LLAST_DATE_2 = 118
        LLAST_DATE_3 = 119
        FILLER_13 = 120
        FILLER_13_LEN = 29
    End Sub
#End Region

End Class

Class XMasterFileRecord

#Region "Offset and const Variables"

    Const FPREFIX As String = "F"
    Const FSUFFIX As String = ".MWD"


#End Region

#Region "Member Variables"
    Public fileNum As Short
    Public fileType As String
    Public recordLength As Short
    Public recordCount As Short
    Public issueName As String
    Public v28 As Boolean

    Public StartDate As String
    Public ShortStartDate As Date
    Public firstDate As Date
    Public lastDate As Date
    Public timeFrame As String
    Public idaTime As Short
    Public symbol As String
    Public autorun As Boolean
    Public XMFields As Fields
#End Region

#Region "Initialize xMaster File"
    Public Function Initialize(ByRef data() As Byte, ByRef recNum As Short)
        Dim rec As New XMasterFileDescriptor
        Dim OFFSET As Int64

        ' Any error, such as an index past the end of data, jumps to L0 and returns quietly;
        ' fields read before the error keep their values and the rest keep their defaults.
        On Error GoTo L0

        ' The + 1 skips the first 150-byte record, so record 0 starts at byte 150 and its symbol
        ' is read from bytes 151 to 164.
        OFFSET = CLng((recNum + 1) * rec.MASTER_RECORD_LENGTH)

        fileNum = readShort(data, OFFSET + rec.FILE_NUM_0)
        XMFields = New Fields(data(OFFSET + rec.FIELDS))

        ' These two values are fixed and are not read from the record.
        recordLength = 28
        recordCount = 7

        issueName = readXString(data, OFFSET + rec.ISSUE_NAME_0, rec.ISSUE_NAME_LEN)

        firstDate = Functions.readDateCVSLng(data, OFFSET + rec.FIRST_DATE_0)
        lastDate = Functions.readDateCVSLng(data, OFFSET + rec.LAST_DATE_0)
        ' The time frame is the single byte at position 62 of the record.
        timeFrame = readChar(data, OFFSET + rec.TIME_FRAME)

        ' The unqualified readXString calls resolve to this class's private version.
        symbol = readXString(data, OFFSET + rec.SYMBOL_0, rec.SYMBOL_LEN)


L0:
    End Function
#End Region

#Region "Base package functions"

    Public Function getFileName() As String

        ' No padding is added: file number 7 gives F7.MWD and 1234 gives F1234.MWD.
        getFileName = FPREFIX & CStr(fileNum) & FSUFFIX

    End Function


    ''' <summary>
    ''' Converts each byte to one character with Chr up to the first zero byte, then trims spaces,
    ''' so the bytes A, B, space, 0, Z give "AB". Every byte in the range is still indexed, so the
    ''' buffer must hold offset + length bytes.
    ''' </summary>
    Private Function readXString(ByRef buffer() As Byte, ByRef offset As Integer, ByRef length As Integer) As String
        Dim i As Integer
        Dim outstr As String = ""
        Dim read As Boolean = False

        For i = 0 To length - 1
            If buffer(offset + i) = 0 Then read = True
            If Not read Then outstr = outstr + Chr(buffer(offset + i))
        Next

        readXString = Trim(outstr)

    End Function

    Private Function readChar(ByRef buffer() As Byte, ByRef offset As Integer) As String

        readChar = Chr(buffer(offset))

    End Function
#End Region

End Class
