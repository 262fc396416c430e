Option Compare Text

Imports System.Net
Imports System.IO

''' <summary>
''' Downloads quote CSV replies and turns each line into Quote records; only WebException is caught,
''' so parse or index errors reach the caller.
''' </summary>
Class YahooIntradayQuote
    '<summary>
    'PUBLIC: delivers a Quote instance with the live quote, fills all properties
    '</summary>
    Function LiveQuote(ByVal SymbolName As String) As Quote
        Try
            'set the request, get the response and the stream
            Dim webRequest As HttpWebRequest = HttpWebRequest.Create("http://quote.yahoo.com/d/quotes.csv?s=" & SymbolName & "&F=l1baohgpp2vd1t1&e=.csv")
            Dim webResponse As HttpWebResponse = webRequest.GetResponse()
            Dim webread As New StreamReader(webResponse.GetResponseStream())
            'get the stream, close response
            Dim resp As String = webread.ReadToEnd()
            ' The whole body is read into resp before the response is closed, so closing here
            ' loses nothing.
            webResponse.Close()

            'lines
            Dim lines As String() = Split(Replace(resp, ControlChars.Cr, "", Compare:=CompareMethod.Binary), ControlChars.Lf)

            'fill list
            Dim items As String() = Split(lines(0), ",")
            ' Fields 9 and 10 carry the date and time; the helpers strip their double quotes.
            Dim DateMod As Date = FixDateMod(items(9))
            Dim TimeMod As Single = FixTime(items(10))

            'return the quote
            Return New Quote(DateMod, TimeMod, _
                  items(3), items(4), items(5), items(0), 0, items(8))
        Catch ex As WebException
            Debug.WriteLine(ex.Message)
            ' A failed request yields Nothing rather than a Quote, so callers must check for it.
            Return Nothing
        End Try
    End Function

    '<summary>
    'PUBLIC: delivers a fresh yahoo range quote for a symbol (all days)
    '</summary>
    Function GetQuoteRange(ByVal SymbolName As String) As Quote()
        Try
            'set the request, get the response and the stream
            Dim webRequest As HttpWebRequest = HttpWebRequest.Create("http://chartapi.finance.yahoo.com/instrument/1.0/" & SymbolName & "/chartdata;type=quote;range=1d/csv/")
            Dim webResponse As HttpWebResponse = webRequest.GetResponse()
            Dim webread As New StreamReader(webResponse.GetResponseStream())

            'get the stream
            Dim resp As String = webread.ReadToEnd()
            'close response for now
            webResponse.Close()
            'lines
            Dim itemslen As Integer = 1 'actual array count

            Dim lines As String() = Split(Replace(resp, ControlChars.Cr, "", Compare:=CompareMethod.Binary), ControlChars.Lf)
            Dim items As String()

            'conform quote array to length
            Dim i As Integer
            Dim qu() As Quote
            Dim gmtoffset As Long = Split(lines(4), ":", Compare:=CompareMethod.Binary)(1)
            ' With 15 or fewer lines qu is never sized, and Nothing is returned.
            If (lines.Length - 15) > 0 Then
                ReDim qu(0 To lines.Length - 17)

                'fill list
                For i = 15 To lines.Length - 2
                    'items
                    items = Split(lines(i), ",")
                    ' Fills from the end, so the last data line lands in qu(0) and the array is
                    ' reversed against the reply.
                    qu(qu.Length - 1 - i + 15) = New Quote(CalcDate(items(0)), _
                                                           CalcTime(items(0), gmtoffset), _
                                                           items(4), items(2), items(3), items(1), 0, items(5))
                Next
            End If

            'return it
            Return qu
        Catch ex As WebException
            Debug.WriteLine(ex.Message)
            Return Nothing
        End Try
    End Function


    'takes in long YahooPOSIX string and determines date
    Private Function CalcDate(ByVal datestring As String) As Date
        'see closest number of days
        Dim days As Single = ((CSng(datestring) + 2209161600) / 24 / 60 / 60)
        'fix days offset
        Dim newdate As Date = DateAdd(DateInterval.Day, days - 2, #1/1/1900#)
        'return the date
        Return New Date(newdate.Year, newdate.Month, newdate.Day)
    End Function

    'takes in long YahooPOSIX string and determines time HHMM00
    Private Function CalcTime(ByVal datestring As String, ByVal gmtoffset As String) As Single
        'calculate the openly freaked out time and return as single
        Dim offsettimestring As Long = CLng(datestring) + CLng(gmtoffset)
        ' The 60-second step back shifts each bar time; e.g. 52,560 s into the day becomes 52,500
        ' s, which is 14:35 and returns 143500.
        Dim newdate As Date = DateAdd(DateInterval.Second, (offsettimestring - 60), #12:00:00 AM#)
        Return (newdate.Hour * 10000) + (newdate.Minute * 100)
    End Function

    'takes in a time string and converts time to HHMM00
    Private Function FixTime(ByVal timestring As String) As Single
        'calculate the openly freaked out time and return as single
        Dim timenum As Date = Date.Parse("1/1/1900 " & Replace(timestring, ControlChars.Quote, ""))
        ' Seconds are dropped: 14:35:20 gives 143500.
        Return (timenum.Hour * 10000) + (timenum.Minute * 100)
    End Function

    'takes in strings and converts dates to YYYY,MM,DD format
    Private Function FixDateMod(ByVal datefix As String) As Date
        'date fix
        datefix = datefix.Replace(ControlChars.Quote, "")
        'do a date and year fix             
        If datefix.IndexOf("/") > 0 Then
            'assume / is MM/DD/YYYY - first condition
            If datefix.IndexOf("/") = 4 Then
                'year pattern - assume /YYYY/MM/DD/
                'XXXX/XX/XX
                Dim fixarr As String() = Split(datefix, "/")
                ' "2024/03/15" has its first "/" at index 4 and becomes Date(2024, 3, 15).
                Return New Date(fixarr(0), fixarr(1), fixarr(2))
            Else
                'regular pattern - assume /MM/DD/YYYY/
                'XX/XX/XXXX
                Dim fixarr As String() = Split(datefix, "/")
                ' "03/15/2024" becomes Date(2024, 3, 15).
                Return New Date(fixarr(2), fixarr(0), fixarr(1))
            End If
        ElseIf datefix.IndexOf("-") > 0 Then
            'first key off a dash
            'assume - is DD-MMM-YY format if comes from yahoo article - first condition
            datefix = Replace(datefix, "Jan", "01", Compare:=CompareMethod.Binary)
            ' Binary compare overrides Option Compare Text, so only these exact capitalisations
            ' are replaced.
            datefix = Replace(datefix, "Feb", "02", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Mar", "03", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Apr", "04", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "May", "05", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Jun", "06", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Jul", "07", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Aug", "08", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Sep", "09", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Oct", "10", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Nov", "11", Compare:=CompareMethod.Binary)
            datefix = Replace(datefix, "Dec", "12", Compare:=CompareMethod.Binary)
            Dim fixarr As String() = Split(datefix, "-")
            'check for short format date (DD-MM-YY) where you can be a collision with YY --
            If fixarr(0).Length <= 2 AndAlso fixarr(1).Length <= 2 AndAlso fixarr(2).Length <= 2 Then
                If fixarr(2).Length = 2 Then
                    'date fix if length = 2
                    If fixarr(2) > Now.Year.ToString.Substring(2) Then
                        ' A two-digit year above the current one goes to the previous century: in
                        ' 2024, "98" becomes "1998".
                        fixarr(2) = Val(Now.Year.ToString.Substring(0, 2)) - 1 & fixarr(2)
                    End If
                End If
                ' A year widened above is now 4 characters and skips this branch.
                If fixarr(2).Length = 2 Then
                    'date fix if length = 2
                    If fixarr(2) <= Now.Year.ToString.Substring(2) Then
                        ' In 2024, "15" becomes "2015".
                        fixarr(2) = Val(Now.Year.ToString.Substring(0, 2)) & fixarr(2)
                    End If
                End If
            End If


            'check for standard date (YYYY-MM-DD)
            If fixarr(0).Length = 4 Then
                ' Swapping puts YYYY-MM-DD into the day, month, year order that the Return
                ' expects: "2024-03-15" gives 15, 03, 2024.
                Dim b As String
                b = fixarr(0)
                fixarr(0) = fixarr(2)
                fixarr(2) = b
            End If
            Return New Date(fixarr(2), fixarr(1), fixarr(0))
        End If
    End Function


End Class
