Option Compare Text
Option Explicit On

''' <summary>
''' Byte offsets for the EMASTER file. Each field holds its own position, and assigning to it
''' changes only that instance.
''' </summary>
Friend Class EMasterFileDescriptor

    ' This class provides an index to the new field names referred to in
    ' the documentation which are designed to make the structure more easy
    ' to understand for programmers who've not yet realised the advantage of
    ' Object Orientedness. It turns out that the best way to implement the 
    ' rest of the library will be using heavily inherited classes and methods
    ' for generic file handling though, which should make all these fields
    ' defunct. Anyway, here they are in all their glory just in case we ever
    ' do decide to go with them.

    Public MASTER_RECORD_LENGTH As Short = 192 ' record length

    ''' <summary>
    ''' File header offsets: the count bytes at 0 to 3 plus 188 zero bytes at 4 make up the 192-byte
    ''' header.
    ''' </summary>
    Public NUM_FILES_0 As Short = 0            ' 2 byte Num of files 
    Public NUM_FILES_1 As Short = 1
    Public NEXT_FILE_0 As Short = 2            ' 2 byte Nxt available fno
    Public NEXT_FILE_1 As Short = 3
    Public ZEROES_192 As Short = 4             ' 188 zero bytes
    '   Total:                                 = 192

    Public ID_CODE As Short = 0                ' 1 byte ID Code
    ''' <summary>
    ''' A name ending in _LEN gives a byte count, not a position. Fields numbered _0 to _3 are the
    ''' consecutive bytes of one 4-byte value.
    ''' </summary>
    Public ID_CODE_LEN As Short = 1
    Public FILE_NUM As Short = 2               ' 1 byte File #
    Public FILLER1 As Short = 3                ' 2 byte Filler '?'
    Public FILLER1_LEN As Short = 2
    Public RECORD_COUNT As Short = 6           ' 1 byte Number of records
    Public FIELDS As Short = 7                 ' 1 byte fields
    Public FILLER2 As Short = 8                ' 1 byte Filler '?'
    Public FILLER2_LEN As Short = 1
    Public AUTORUN As Short = 9                ' 1 = do not autorun, 0 = autorun
    Public FILLER3 As Short = 10               ' 1 byte filler
    Public SYMBOL_0 As Short = 11              ' 12 byte symbol
    Public SYMBOL_LEN As Short = 13
    Public FILLER4 As Short = 25               ' 6 byte filler
    Public FILLER4_LEN As Short = 6
    Public ISSUE_NAME_0 As Short = 32          ' 44 byte issue name + 1 filler
    Public ISSUE_NAME_LEN As Short = 45
    Public FILLER5 As Short = 49               ' 11 byte filler
    Public FILLER5_LEN As Short = 11
    Public TIME_FRAME As Short = 60
    Public FILLER6 As Short = 61               ' 3 byte filler
    Public FILLER6_LEN As Short = 3
    Public FIRST_DATE_0 As Short = 64          ' 4 byte First data point date
    Public FIRST_DATE_1 As Short = 65
    Public FIRST_DATE_2 As Short = 66
    Public FIRST_DATE_3 As Short = 67
    Public FILLER7 As Short = 69               ' 3 byte filler
    Public FILLER7_LEN As Short = 3
    Public LAST_DATE_0 As Short = 72           ' 4 byte last data point date
    Public LAST_DATE_1 As Short = 73
    Public LAST_DATE_2 As Short = 74
    Public LAST_DATE_3 As Short = 75
    Public FILLER8 As Short = 77              ' 3 byte filler
    Public FILLER8_LEN As Short = 3
    Public START_TIME As Short = 80
    Public STOP_TIME As Short = 84
    Public FILLER8_5 As Short = 88            ' 38 byte filler
    Public FILLER8_5_LEN As Short = 38
    Public FIRST_DATE_LNG_0 As Short = 126    ' 4 bytes first data point date format YYYYDDMM
    Public FIRST_DATE_LNG_1 As Short = 127
    Public FIRST_DATE_LNG_2 As Short = 128
    Public FIRST_DATE_LNG_3 As Short = 129
    Public FILLER9 As Short = 131              ' 1 byte filler 
    Public DIVIDEND_DATE_0 As Short = 131      ' 4 bytes Dividend Payment
    Public DIVIDEND_DATE_1 As Short = 132      ' date in the format YYYYMMDD 
    Public DIVIDEND_DATE_2 As Short = 133
    Public DIVIDEND_DATE_3 As Short = 134
    Public DIVIDEND_RATE_0 As Short = 135      ' 4 bytes Dividend Payment 
    Public DIVIDEND_RATE_1 As Short = 136      ' amount.  The digits to be 
    Public DIVIDEND_RATE_2 As Short = 137      ' read as X.XXX 
    Public DIVIDEND_RATE_3 As Short = 138
    Public FILLER10 As Short = 140             ' 52 byte filler
    Public FILLER10_LEN As Short = 52


End Class
