' Holds byte positions within 53-byte master records: the first five name positions in the leading
' header record, and the rest name positions within each entry record that MasterFileRecord reads.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class MasterFileDescriptor
	Public MASTER_RECORD_LENGTH As Short = 53
	Public NUM_FILES_0 As Short = 0
	Public NUM_FILES_1 As Short = 1
	Public NEXT_FILE_0 As Short = 2
	Public NEXT_FILE_1 As Short = 3
	Public ZEROES_49 As Short = 4
	
	Public FILE_NUM As Short = 0
	Public FILE_TYPE_0 As Short = 1
	Public FILE_TYPE_1 As Short = 2
	Public RECORD_LENGTH As Short = 3
	Public RECORD_COUNT As Short = 4
	Public RESERVED1_0 As Short = 5
	Public RESERVED1_1 As Short = 6
	''' <summary>
	''' ISSUE_NAME_LEN and SYMBOL_LEN are lengths, not offsets: 7 + 16 reaches RESERVED2 at 23, and
	''' 36 + 14 reaches RESERVED3 at 50.
	''' </summary>
	Public ISSUE_NAME_0 As Short = 7
	Public ISSUE_NAME_LEN As Short = 16
	Public RESERVED2 As Short = 23
	Public CT_V2_8_FLAG As Short = 24
	Public FIRST_DATE_0 As Short = 25
	Public FIRST_DATE_1 As Short = 26
	Public FIRST_DATE_2 As Short = 27
	Public FIRST_DATE_3 As Short = 28
	Public LAST_DATE_0 As Short = 29
	Public LAST_DATE_1 As Short = 30
	Public LAST_DATE_2 As Short = 31
	Public LAST_DATE_3 As Short = 32
	Public TIME_FRAME As Short = 33
	Public IDA_TIME_0 As Short = 34
	Public IDA_TIME_1 As Short = 35
	Public SYMBOL_0 As Short = 36
	Public SYMBOL_LEN As Short = 14
	Public RESERVED3 As Short = 50
	Public FLAG As Short = 51
	''' <summary>
	''' Offset 52 is the last byte of a 53-byte record.
	''' </summary>
	Public RESERVED4 As Short = 52
	
End Class
