' Fetches stock quotes over HTTP as CSV text and turns reply rows into Quote objects. TodayQuote
' and DelayedQuote each read a single line for one symbol, while GetQuoteRange reads a header plus
' one line per day between two dates. DelayedQuote and GetQuoteRange pass their date text to
' FixDateMod, which accepts slash or hyphen layouts, while TodayQuote splits its own date. Each
' method opens its own request, reads the whole body into a string and closes the response before
' parsing, so the calls share no state.
Option Compare Text
Option Explicit On
Imports System.IO
Imports System.Net

Friend Class GoogleEODQuote
    Function TodayQuote(ByVal SymbolName As String) As Quote
        Dim fields() As String
        Try
            Const CsvExportUrl As String = "http://finance.yahoo.com/d/quotes.csv?s="

            Dim url As String
            url = CsvExportUrl + SymbolName + "&f=d1ohgl1v"

            Dim symbolsRequest0 As WebRequest = WebRequest.Create(url)
            Dim symbolsResponse0 As WebResponse = symbolsRequest0.GetResponse()
            Dim symbolsStream0 As StreamReader = New  _
                StreamReader(symbolsResponse0.GetResponseStream())

            Dim symbolData0 As String
            symbolData0 = symbolsStream0.ReadToEnd()
            symbolsResponse0.Close()
            ' Double quotes and both line-break characters are removed before splitting on commas,
            ' so the reply is treated as one row; fields(0) must hold the date, and fields(1) to
            ' fields(5) go into the Quote in order, with 0 in the sixth position.
            fields = Split(Replace(Replace(Replace(symbolData0, """", ""), vbCr, ""), vbLf, ""), ",")
        Dim dateparts(2) As String
            dateparts = Split(fields(0), "/")
            ' The date comes as month/day/year and is built from its parts, whatever the culture.
            Dim rdate0 As Date = New Date(dateparts(2), dateparts(0), dateparts(1))
            Return New Quote(rdate0, fields(1), fields(2), fields(3), fields(4), 0, fields(5))
        Catch ex As Exception
            ' Any failure, network or parsing, is thrown again with an "Error:" prefix, and the
            ' original exception is kept as the inner one.
            Throw New Exception("Error:" & ex.Message, ex)
        End Try
    End Function
    Function GetQuoteRange(ByVal SymbolName As String, ByVal StartDate As DateTime, ByVal EndDate As DateTime, Optional ByVal AdjustSplits As Boolean = True) As Quote()
        Try
            'Http://finance.google.com/finance/historical?q=ORCL&enddate=Nov+23%2C+2004&startdate=Nov+15%2C+2004&output=csv
            Const CsvExportUrl0 As String = "http://finance.google.com/finance/historical?q="
            Dim url As String
            ' Each date is written as the abbreviated month name, the day and the year, joined by
            ' plus signs; MonthName follows the current culture.
            url = CsvExportUrl0 & SymbolName & "&enddate=" & MonthName(EndDate.Month, True) & "+" & EndDate.Day & "+" & EndDate.Year _
            & "&startdate=" & MonthName(StartDate.Month, True) & "+" & StartDate.Day & "+" & StartDate.Year & "&output=csv"
            Dim quotes As Quote()
            Dim symbolsRequest As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            Dim symbolsResponse As HttpWebResponse = CType(symbolsRequest.GetResponse(), HttpWebResponse)
            Dim symbolsStream As StreamReader = New StreamReader(symbolsResponse.GetResponseStream())
            Dim symbolData As String = symbolsStream.ReadToEnd()
            symbolsResponse.Close()
            Dim output0() As String
            Dim outputelement() As String
            Dim i As Integer

            ' assigni is the 1-based number of the next free slot, so kept rows fill quotes from
            ' index 0 without gaps.
            Dim assigni As Integer
            assigni = 1
            ' Carriage returns are dropped and the body is split on line feeds; element 0 is the
            ' CSV header, which the loop skips by starting at 1.
            output0 = Split(Replace(symbolData, vbCr, ""), vbLf)
            ' With three or fewer elements, quotes is never allocated and Nothing is returned.
            If output0.Length - 3 > 0 Then
                ' Each data line gets one slot. The reply ends with a line break, so its N lines
                ' (the last one empty) give N - 2 slots, at indices 0 to N - 3.
                ReDim quotes(output0.Length - 3)
                ' For a reply with a header, two data lines and a final line break, the split
                ' gives 4 elements, so quotes gets upper bound 1 (2 slots) and i runs from 1 to 2.
                For i = 1 To output0.Length - 2
                    outputelement = Split(output0(i), ",")

                    ' A row dated exactly StartDate is not stored. Instead the array loses its
                    ' last slot, so its length still matches the number of rows kept.
                    If CDate(Replace(FixDateMod(outputelement(0)), "/0", "/")) <> StartDate Then
                        If AdjustSplits Then
                            quotes(assigni - 1) = New Quote(FixDateMod(outputelement(0)), outputelement(1), outputelement(2), outputelement(3), outputelement(4), 0, outputelement(5))
                        Else
                            quotes(assigni - 1) = New Quote(FixDateMod(outputelement(0)), outputelement(1), outputelement(2), outputelement(3), outputelement(4), 0, outputelement(5))
                        End If
                        assigni = assigni + 1
                    ElseIf quotes.Length > 0 Then
                        ReDim Preserve quotes(quotes.Length - 2)
                    End If
                Next i
            End If
            Return quotes
        Catch wex As WebException
            Debug.WriteLine(wex.Message)
            Return Nothing
        End Try
    End Function
    Function DelayedQuote(ByVal SymbolName As String) As Quote
        Try
            Const CsvExportUrl As String = "http://download.finance.yahoo.com/d/quotes.csv?s="
            Const suffix As String = "&f=sl1d1t1c1ohgv&e=.csv"
            Dim url As String
            url = CsvExportUrl + SymbolName + suffix

            Dim symbolsRequest0 As HttpWebRequest = CType(WebRequest.Create(url), HttpWebRequest)
            Dim symbolsResponse0 As HttpWebResponse = CType(symbolsRequest0.GetResponse(), HttpWebResponse)
            Dim symbolsStream0 As StreamReader = New StreamReader(symbolsResponse0.GetResponseStream())
            Dim symbolData0 As String
            symbolData0 = symbolsStream0.ReadToEnd()
            symbolsResponse0.Close()
            System.Diagnostics.Debug.Write("Data: ")
            System.Diagnostics.Debug.WriteLine(symbolData0)
            Dim output0() As String
            Dim outputelement() As String
            output0 = Split(Replace(symbolData0, vbCr, ""), vbLf)
            ' Only the first line is used. Fields are split on commas with their quotes left in,
            ' and FixDateMod strips the quotes from the date itself.
            outputelement = Split(output0(0), ",")
            ' A date field containing N/A means there is no quote, so Nothing is returned.
            If outputelement(2).IndexOf("N/A") >= 0 Then Return Nothing

            ' Fields 5, 6 and 7 fall back to the value of field 1 when they read N/A.
            If outputelement(5) = "N/A" Then outputelement(5) = outputelement(1)

            If outputelement(6) = "N/A" Then outputelement(6) = outputelement(1)

            If outputelement(7) = "N/A" Then outputelement(7) = outputelement(1)

            System.Diagnostics.Debug.WriteLine("Fecha:" & outputelement(2))
            ' The Quote is built from fields 5, 6, 7 and then 1, a fixed 0, and field 8.
            Return New Quote(FixDateMod(outputelement(2)), outputelement(5), outputelement(6), outputelement(7), outputelement(1), 0, outputelement(8))

        Catch wex As WebException
            Debug.WriteLine(wex.Message)

            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Parses year/month/day, month/day/year or hyphenated day-month-year text once double quotes
    ''' are removed; text with neither separator after its first character falls through and returns
    ''' the default Date value.
    ''' </summary>
    Private Function FixDateMod(ByVal datefix As String) As DateTime
        datefix = datefix.Replace("""", "")

        If datefix.IndexOf("/") > 0 Then
            ' A slash at index 4 means a four-digit year comes first.
            If datefix.IndexOf("/") = 4 Then
                Dim thedate() As String
                thedate = Split(datefix, "/")
                Return New Date(CInt(thedate(0)), CInt(thedate(1)), CInt(thedate(2)))

            Else

                Dim thedate() As String
                thedate = Split(datefix, "/")
                Return New Date(CInt(thedate(2)), CInt(thedate(0)), CInt(thedate(1)))

            End If

        ElseIf datefix.IndexOf("-") > 0 Then
            ' Month abbreviations become two-digit numbers so that every part can be read with
            ' CInt; under Option Compare Text the matching ignores case.
            datefix = Replace(datefix, "Jan", "01")
            datefix = Replace(datefix, "Feb", "02")
            datefix = Replace(datefix, "Mar", "03")
            datefix = Replace(datefix, "Apr", "04")
            datefix = Replace(datefix, "May", "05")
            datefix = Replace(datefix, "Jun", "06")
            datefix = Replace(datefix, "Jul", "07")
            datefix = Replace(datefix, "Aug", "08")
            datefix = Replace(datefix, "Sep", "09")
            datefix = Replace(datefix, "Oct", "10")
            datefix = Replace(datefix, "Nov", "11")
            datefix = Replace(datefix, "Dec", "12")
            Dim thedate() As String
            thedate = Split(datefix, "-")
            ' Two-digit years are widened by text comparison with the current year's last two
            ' digits: a higher value gets the previous century's prefix, otherwise the current
            ' one. After the first widening the length is 4, so the second check cannot apply
            ' again.
            If thedate(0).Length <= 2 AndAlso thedate(1).Length <= 2 AndAlso thedate(2).Length <= 2 Then
                If thedate(2).Length = 2 Then
                    If thedate(2) > Now.Year.ToString.Substring(2) Then

                        thedate(2) = CStr(Val(Now.Year.ToString.Substring(0, 2)) - 1) & thedate(2)
                    End If
                End If
                If thedate(2).Length = 2 Then
                    If thedate(2) <= Now.Year.ToString.Substring(2) Then

                        thedate(2) = CStr(Val(Now.Year.ToString.Substring(0, 2))) & thedate(2)
                    End If
                End If
            End If

            ' A four-character first part means the year comes first, so it is swapped with the
            ' last part to get day-month-year order.
            If thedate(0).Length = 4 Then

                Dim tdate As String
                tdate = thedate(0)
                thedate(0) = thedate(2)
                thedate(2) = tdate
            End If
            Return New Date(CInt(thedate(2)), CInt(thedate(1)), CInt(thedate(0)))
        End If

    End Function

    ''' <summary>
    ''' GetDay, GetMonth and GetYear split the culture-formatted text of a date on slashes, so they
    ''' assume a month/day/year layout.
    ''' </summary>
    Private Function GetDay(ByVal datetosplit As Date) As String
        Dim thedate() As String
        thedate = Split(CStr(datetosplit), "/")
        Return thedate(1)
    End Function

    Private Function GetMonth(ByVal datetosplit As Date) As String
        Dim thedate() As String
        thedate = Split(CStr(datetosplit), "/")
        ' The month is returned zero-based, so 3 becomes 2, converted back to text.
        Return thedate(0) - 1
    End Function

    Private Function GetYear(ByVal datetosplit As Date) As String
        Dim thedate() As String
        thedate = Split(CStr(datetosplit), "/")
        Return thedate(2)
    End Function
End Class
