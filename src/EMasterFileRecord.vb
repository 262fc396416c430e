' Parses one fixed-length master record from a byte buffer into public fields, and decodes its
' flag byte into a Fields object. Initialize finds the record's offset from its number, then reads
' each value at offsets from EMasterFileDescriptor using helper readers. getFileName builds its
' name from fileNum, so it reflects a record only after Initialize has run.
Option Compare Text
Option Explicit On

Friend Class EMasterFileRecord
    Const FPREFIX As String = "F"
    Const FSUFFIX As String = ".DAT"
    Public id_code As Short
    Public fileNum As Short
    Public fileType As String
    Public recordCount As Short
    Public issueName As String
    Public v28 As Boolean
    Public firstDate As Date
    Public lastDate As Date
    Public firstdatelng As Date
    Public timeFrame As String
    Public idaTime As Short
    Public symbol As String
    Public autorun As Boolean
    Public Starttime As Single
    Public Stoptime As Single
    Public EMFields As Fields

    Public Function Initialize(ByRef data() As Byte, ByRef recNum As Short)
        Dim MFD As New EMasterFileDescriptor
        ' Any read error jumps to handler and returns at once, so fields read after the failing
        ' one keep their earlier values.
        On Error GoTo handler

        Dim byte_offset As Long
        ' The record number is shifted by one, so recNum 2 reads from 3 * MASTER_RECORD_LENGTH.
        byte_offset = (recNum + 1) * MFD.MASTER_RECORD_LENGTH

        ' record 0 is a dopey record, skip it
        id_code = CShort(readString(data, _
                         byte_offset + MFD.ID_CODE, _
                         MFD.ID_CODE_LEN))
        ' fileNum and recordCount come from a single byte each, so they range 0 to 255.
        fileNum = data(byte_offset + MFD.FILE_NUM)
        recordCount = data(byte_offset + MFD.RECORD_COUNT)
        EMFields = New Fields(data(byte_offset + MFD.FIELDS))

        ' autorun is set only when this byte is an asterisk.
        If (data(byte_offset + MFD.AUTORUN) = Asc("*")) Then
            autorun = True
        Else
            autorun = False
        End If
        symbol = readString(data, _
                 byte_offset + MFD.SYMBOL_0, _
                 MFD.SYMBOL_LEN)

        ' This read starts one byte before the FILLER10 offset.
        issueName = readString(data, _
                               byte_offset + MFD.FILLER10 - 1, _
                               MFD.FILLER10_LEN)

        timeFrame = Chr(data(byte_offset + MFD.TIME_FRAME))
        firstDate = readDate(CVStofloat(data, _
                                        byte_offset + MFD.FIRST_DATE_0))
        lastDate = readDate(CVStofloat(data, _
                                       byte_offset + MFD.LAST_DATE_0))
        firstdatelng = readDateCVSLng(data, _
                                      byte_offset + MFD.FIRST_DATE_LNG_0)

        Starttime = CVStofloat(data, _
                               byte_offset + MFD.START_TIME)
        Stoptime = CVStofloat(data, _
                           byte_offset + MFD.STOP_TIME)

handler:
    End Function

    Public Function getFileName() As String
        ' The number is not padded, so fileNum 5 gives "F5.DAT".
        Return FPREFIX & fileNum & FSUFFIX
    End Function
End Class

Public Class Fields
    Public FieldTime As Boolean
    Public FieldOpenInterest As Boolean
    Public FieldOpenPrice As Boolean
    Public FieldHigh As Boolean
    Public FieldLow As Boolean


    Public Sub New(ByRef FieldByte As Byte)
        SetFields(FieldByte)
    End Sub

    ''' <summary>
    ''' Each of the top five bits sets one flag, and the low three bits are ignored. For example,
    ''' &amp;HA8 sets FieldTime, FieldOpenPrice and FieldLow.
    ''' </summary>
    Private Sub SetFields(ByRef FieldByte As Byte)
        If (FieldByte And &H80) = &H80 Then FieldTime = True Else FieldTime = False
        If (FieldByte And &H40) = &H40 Then FieldOpenInterest = True Else FieldOpenInterest = False
        If (FieldByte And &H20) = &H20 Then FieldOpenPrice = True Else FieldOpenPrice = False
        If (FieldByte And &H10) = &H10 Then FieldHigh = True Else FieldHigh = False
        If (FieldByte And &H8) = &H8 Then FieldLow = True Else FieldLow = False
    End Sub
End Class
