' Reads a Metastock symbol database file into an array of records, then builds the list of
' distinct exchanges found in it. SymbolList picks the file and its format version.
' SymbolFileDescriptor supplies the record length and field positions for that version.
' SymbolFileRecord slices each record's issue name, symbol and exchange out of the shared byte
' array. With Option Compare Text, the string equality in the exchange scan ignores case.
Option Compare Text

''' <summary>
''' Metastock symbol database files
''' </summary>
Class SymbolFileDescriptor

    'SYMBOL FILE ('C:\Metastock\DATA\SymbolDatabase90.dta') DESCRIPTOR---------------------------------
    Public SYMBOL_RECORD_LENGTH As Short

    Public ISSUE_NAME_0 As Short
    Public ISSUE_NAME_LEN As Short
    Public SYMBOL_0 As Short
    Public SYMBOL_LEN As Short
    Public EXCHANGE_0 As Short
    Public EXCHANGE_LEN As Short
    'SYMBOL FILE DESCRIPTOR-----------------------------------------------------------------------------

#Region "Symbol file constructor"
    ''' <summary>
    ''' Versions 9 and 10 share every field position and differ only in record length, 128 against
    ''' 140 bytes; any other version leaves all fields at zero.
    ''' </summary>
    Sub New(ByVal symbollistversion As Integer)
        If (symbollistversion = 9) Then
            SYMBOL_RECORD_LENGTH = 128
            ISSUE_NAME_0 = 12
            ISSUE_NAME_LEN = 17
            SYMBOL_0 = 58
            SYMBOL_LEN = 9
            EXCHANGE_0 = 73
            EXCHANGE_LEN = 7

        ElseIf (symbollistversion = 10) Then
            SYMBOL_RECORD_LENGTH = 140
            ISSUE_NAME_0 = 12
            ISSUE_NAME_LEN = 17
            SYMBOL_0 = 58
            SYMBOL_LEN = 9
            EXCHANGE_0 = 73
            EXCHANGE_LEN = 7

        End If
    End Sub
#End Region

End Class

''' <summary>
''' Metastock symbol database file record
''' </summary>
Public Class SymbolFileRecord

#Region "Member Variables"
    Public issueName As String
    Public symbol As String
    Public exchange As String
    Public symlistVersion As Integer
#End Region


#Region "Initialize Symbol File"
    ''' <summary>
    ''' Fields are read at fixed positions from the start of record recNum; for version 9, record 3
    ''' starts at byte 384, so the symbol is read from bytes 442 to 450.
    ''' </summary>
    Public Function Initialize(ByRef data() As Byte, ByRef recNum As Int64, ByVal symbollistversion As Integer)
        Dim offset As Long
        Dim rec As New SymbolFileDescriptor(symbollistversion)

        offset = recNum * rec.SYMBOL_RECORD_LENGTH
        issueName = Functions.readString(data, offset + rec.ISSUE_NAME_0, rec.ISSUE_NAME_LEN)
        symbol = Functions.readString(data, offset + rec.SYMBOL_0, rec.SYMBOL_LEN)
        ' Removes the four listed characters wherever they occur in the symbol, not only at its
        ' ends.
        symbol = Replace(symbol, Chr(&H2), "")
        symbol = Replace(symbol, Chr(&H9), "")
        symbol = Replace(symbol, Chr(&H7C), "")
        symbol = Replace(symbol, ChrW(&H2018), "")

        ' Unlike the issue name and symbol, the exchange is read with readXString.
        exchange = Functions.readXString(data, offset + rec.EXCHANGE_0, rec.EXCHANGE_LEN)

    End Function
#End Region
End Class

''' <summary>
''' Metastock symbol database decoder
''' </summary>
Public Class SymbolList

#Region "Member Variables"
    Private slist As SymbolFileRecord()

    Private ExchangeList() As String

#End Region

#Region "Initialize and Read Symbol List"
    Public Sub New(ByVal Path As String)
        Dim data() As Byte
        Dim num_files As Integer
        Dim i As Long
        Dim j As Long
        Dim key As Long
        Dim correct As Boolean
        Dim rec As SymbolFileDescriptor
        Dim symbollistversion As Integer


        ' Ensures a trailing backslash so file names can be appended directly; an empty Path has
        ' no last character and throws here.
        If Path.Chars(Path.Length - 1) <> "\" Then Path += "\"

        If Not IO.Directory.Exists(Path) Then Throw New System.Exception("Path does not exist: " + Path)

        If Not IO.File.Exists(Path + "SymbolDatabase90.dta") And Not IO.File.Exists(Path + "SymbolDatabase10.dta") _
        Then Throw New System.Exception("SymbolDatabase90.dta or SymbolDatabase10.dta does not exist at this path: " + Path)

        ' When both database files exist, the version 9 file is the one read.
        If Not IO.File.Exists(Path + "SymbolDatabase90.dta") Then
            data = ReadFile(Path + "SymbolDatabase10.dta")
            symbollistversion = 10
        Else
            data = ReadFile(Path + "SymbolDatabase90.dta")
            symbollistversion = 9
        End If




        rec = New SymbolFileDescriptor(symbollistversion)

        ' The record count is the byte length divided by the record length, less one; a 1280-byte
        ' version 9 file gives 10 - 1 = 9 records, numbered 0 to 8.
        num_files = (data.Length / rec.SYMBOL_RECORD_LENGTH) - 1
        ReDim slist(0 To num_files - 1)
        For i = 0 To num_files - 1
            slist(i) = New SymbolFileRecord
            slist(i).Initialize(data, i, symbollistversion)
        Next

        '---------GET EXCHANGE LIST------------------------
        key = 0
        ' ExchangeList keeps first-seen order: the first record seeds a one-slot array, and each
        ' later exchange not already present adds one slot, so key always equals the next free
        ' index; with no records the list stays Nothing.
        For j = 0 To num_files - 1
            If ExchangeList Is Nothing Then
                ReDim ExchangeList(0)
                ExchangeList(key) = slist(j).exchange
                key = key + 1
            Else
                correct = False
                For i = 0 To ExchangeList.Length - 1
                    If ExchangeList(i) = slist(j).exchange Then
                        correct = True
                        ' Setting i to the last index makes this pass of the For loop its last, so
                        ' the search ends at the first match.
                        i = ExchangeList.Length - 1
                    End If
                Next
                If correct = False Then
                    ReDim Preserve ExchangeList(ExchangeList.Length)
                    ExchangeList(key) = slist(j).exchange
                    key = key + 1
                End If
            End If
        Next
        '---------GET EXCHANGE LIST------------------------

    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Exchange list from Metastock symbol database file
    ''' </summary>
    Public ReadOnly Property SExchangeList() As String()
        Get
            ' Nothing when no records were decoded.
            Return ExchangeList
        End Get
    End Property

    ''' <summary>
    ''' List of symbols. Type _SymbolFileRecord_
    ''' </summary>
    Public ReadOnly Property GetSymbolList() As SymbolFileRecord()
        Get
            Return slist
        End Get
    End Property
#End Region
End Class
