Option Compare Text
Option Explicit On

''' <summary>
''' Downloads a symbol's daily quotes from the BSE charting service. DelayedQuote always returns
''' Nothing.
''' </summary>
Friend Class BSEEODQuote
    ''' <summary>
    ''' Retrieves historical quotes for a symbol from the BSE charting service and returns them as an array.
    ''' </summary>
    Public Function GetQuoteRange(ByVal SymbolName As String, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal AdjustSplits As Boolean = False) As Quote()
        Try

            Dim stringline() As String
            Dim tmpstring() As String
            Dim NewQuotes() As Quote
            Dim newquotecount As Integer
            Dim Counter As Integer
            Dim QuoteCount As Integer
            Dim QuoteData() As Quote


            Dim WebRequestObject As Net.WebRequest
            Dim WebResponseObject As Net.WebResponse
            Dim BSEStreamReader As System.IO.StreamReader
            Dim Begin_Date As Date
            Dim End_Date As Date
            Dim StringRetrieved As String
            Dim ReadQuotes() As Quote

            ' GetMonth, GetDay and GetYear split the date text, written day/month/year whatever the
            ' culture, on "/". For example, "25/12/2012" becomes ENDDATE=12-25-2012.
            WebRequestObject = Net.WebRequest.Create("http://charting.bseindia.com/charting/history.asp?SYMBOL=" & SymbolName & "&period=days&ENDDATE=" & GetMonth(Format(EndDate, "dd\/MM\/yyyy")) & "-" & GetDay(Format(EndDate, "dd\/MM\/yyyy")) & "-" & GetYear(Format(EndDate, "dd\/MM\/yyyy")) & "&STARTDATE=" & GetMonth(Format(StartDate, "dd\/MM\/yyyy")) & "-" & GetDay(Format(StartDate, "dd\/MM\/yyyy")) & "-" & GetYear(Format(StartDate, "dd\/MM\/yyyy")) & "&CHARTTYPE=0")
            ' Any exception from here on is caught below, and the function then returns Nothing.
            WebResponseObject = WebRequestObject.GetResponse
            BSEStreamReader = New System.IO.StreamReader(WebResponseObject.GetResponseStream)
            StringRetrieved = BSEStreamReader.ReadToEnd()
            WebResponseObject.Close()
            QuoteCount = 2
            'Strip the last char
            StringRetrieved = Left(StringRetrieved, Len(StringRetrieved) - 1)
            'load into array
            stringline = Split(StringRetrieved, vbLf & "History:", , CompareMethod.Text)
            ' At least three pieces are needed for a row. QuoteData gets one slot per piece from
            ' index 2 on, so 5 pieces give 3 slots.
            If stringline.Length - 2 > 0 Then
                ReDim QuoteData(stringline.Length - 3)
                'walk through each line and add to quote history
                For Counter = 2 To stringline.Length - 1
                    ' split the data
                    tmpstring = Split(stringline(Counter), ",")
                    ' A row dated StartDate is left out. The array then shrinks by one so no empty
                    ' slot is left at the end.
                    If FixDate(tmpstring(0)) <> StartDate Then
                        QuoteData(QuoteCount - 2) = New Quote(FixDate(tmpstring(0)), CSng(tmpstring(1)), CSng(tmpstring(2)), CSng(tmpstring(3)), CSng(tmpstring(4)), CSng(0), CSng(tmpstring(5)))
                        QuoteCount += 1
                    Else
                        If QuoteData.Length > 0 Then
                            ReDim Preserve QuoteData(QuoteData.Length - 2)
                        End If
                    End If

                Next

            End If


            ' The rows are copied in reverse, so the last row parsed comes first in the result.
            If QuoteData.Length > 0 Then
                ReDim ReadQuotes(QuoteData.Length - 1)

                For Counter = 0 To QuoteData.Length - 1
                    ReadQuotes(Counter) = QuoteData(QuoteData.Length - 1 - Counter)
                Next

            End If


            GetQuoteRange = ReadQuotes
        Catch ex As Exception
            If InStr(1, ex.ToString(), "not found", CompareMethod.Binary) > 0 Then
            End If

        End Try
    End Function

    Public Function DelayedQuote(ByVal SymbolName As String) As Quote
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads the "/" parts as month/day/year, whatever the culture. For example, "05/03/2012" is
    ''' 3 May 2012.
    ''' </summary>
    Private Function FixDate(ByVal Datefix As String) As Date
        Dim DateParts() As String = Split(Datefix, "/")
        FixDate = New Date(DateParts(2), DateParts(0), DateParts(1))
    End Function

    ''' <summary>
    ''' Takes the first "/" part of the date text, which the caller writes day first.
    ''' </summary>
    Private Function GetDay(ByVal datetosplit As String) As String
        Dim OutputDate() As String

        OutputDate = Split(datetosplit, "/")

        GetDay = OutputDate(0)
    End Function

    Private Function GetMonth(ByVal datetosplit As String) As String
        Dim OutputDate() As String

        OutputDate = Split(datetosplit, "/")

        GetMonth = OutputDate(1)
    End Function

    Private Function GetYear(ByVal datetosplit As String) As String
        Dim OutputDate() As String

        OutputDate = Split(datetosplit, "/")

        GetYear = OutputDate(2)
    End Function
End Class
