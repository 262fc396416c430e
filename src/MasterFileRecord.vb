' Decodes one entry of a master file byte array into public fields, using the offsets from
' MasterFileDescriptor, and builds the matching data file name from the entry's file number.
Option Compare Text
Option Strict Off
Option Explicit On
Friend Class MasterFileRecord
	Private Const FPREFIX As String = "F" '.DAT file prefix
	Private Const FSUFFIX As String = ".DAT" '.DAT file suffix
	
	Public fileNum As Short
	Public fileType As String
	Public recordLength As Short '  binary div by 8
	Public recordCount As Short
	Public issueName As String
	Public v28 As Boolean ' 28 FLAG
	Public firstDate As Date
	Public lastDate As Date
	Public timeFrame As String
	Public idaTime As Short
	Public symbol As String
	Public autorun As Boolean
	''' <summary>
	''' Entry recNum starts at (recNum + 1) * 53, which skips the header record, so entry 0 begins
	''' at byte 53 and entry 2 at byte 159. Any error, including overflow of the Short index, jumps
	''' to the empty handler and keeps only the fields already read.
	''' </summary>
	Public Function Initialize(ByRef data() As Byte, ByRef recNum As Short)
		Dim d As New MasterFileDescriptor
		On Error GoTo ErrorHandler
		Dim index As Short = ((recNum + 1) * d.MASTER_RECORD_LENGTH)
		
		fileNum = data(index + d.FILE_NUM)
		fileType = readShort(data, index + d.FILE_TYPE_0)
		recordLength = data(index + d.RECORD_LENGTH) ' div 8
		recordCount = data(index + d.RECORD_COUNT)
		issueName = readString(data, index + d.ISSUE_NAME_0, d.ISSUE_NAME_LEN)
		If data(index + d.CT_V2_8_FLAG) = 89 Then v28 = True Else v28 = False
		firstDate = readDate(data, index + d.FIRST_DATE_0)
		lastDate = readDate(data, index + d.LAST_DATE_0)
		timeFrame = Chr(data(index + d.TIME_FRAME)) ' will give c or d or w appropriately
		idaTime = data(index + d.IDA_TIME_0)
		symbol = readString(data, index + d.SYMBOL_0, d.SYMBOL_LEN)
		If data(index + d.FLAG) = Asc("*") Then autorun = True Else autorun = False
		Exit Function
ErrorHandler:
	End Function
	
	''' <summary>
	''' For a fileNum of 7 this gives F7.DAT.
	''' </summary>
	Public Function getFileName() As String
		getFileName = FPREFIX & fileNum & FSUFFIX
	End Function
End Class
