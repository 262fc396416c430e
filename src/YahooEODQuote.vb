' Fetches stock quotes as CSV text over HTTP from Yahoo Finance endpoints and turns each row into
' a Quote. TodayQuote and DelayedQuote each read a single snapshot line, while GetQuoteRange pages
' backwards through a historical table by moving its end date to the last row received. FixDateMod
' turns the date formats these feeds return into a Date and is called by the other methods. No
' fields are kept, so each call stands alone. Option Compare Text makes string equality, ordering
' and the Replace calls here case-insensitive.
Option Compare Text

Friend Class YahooEODQuote

#Region "Métodos públicos"
    ''' <summary>
    ''' Obtiene la cotización del papel especificado al momento del retardo que tenga la fuente de datos. Se utiliza modelo de fuente de datos EOD e intradía
    ''' </summary>
    ''' <param name="SymbolName">Posta del papel a consultar</param>
    ''' <returns>Estructura con la cotización a la fecha</returns>
    Public Function TodayQuote(ByVal SymbolName As String) As Quote
        Try
            ' The symbol is concatenated into the query unescaped, so characters such as & or
            ' spaces in it change the request.
            Dim req As System.Net.WebRequest = System.Net.WebRequest.Create("http://finance.yahoo.com/d/quotes.csv?s=" & SymbolName & "&f=d1ohgl1v")
            Dim resp As System.Net.WebResponse = req.GetResponse()
            Dim sr As New System.IO.StreamReader(resp.GetResponseStream())
            Dim responseReadToEnd As String = sr.ReadToEnd()
            resp.Close()
            ' Quote marks and line breaks are removed before splitting on commas, so the first
            ' field is the bare date and fields 1 to 5 follow in response order.
            Dim aData() As String = Split(Replace(Replace(Replace(responseReadToEnd, Chr(34), ""), Chr(13), ""), Chr(10), ""), ",")
            Dim dateparts(2) As String
            dateparts = Split(aData(0), "/")
            ' The date comes as month/day/year and is built from its parts, whatever the culture.
            Return New Quote(New Date(dateparts(2), dateparts(0), dateparts(1)), aData(1), aData(2), aData(3), aData(4), 0, aData(5))
        Catch ex As Exception
            ' Any failure, whether network or parsing, is rethrown with its message prefixed and
            ' the original kept as the inner exception.
            Throw New Exception("Error:" & ex.Message, ex)
        End Try


    End Function
    ''' <summary>
    ''' Obtiene los datos de cotización del papel especificado en el rango de fechas especificados. Recibe los datos del último día en forma diferida
    ''' </summary>
    ''' <param name="SymbolName">Posta del papel a consultar</param>
    ''' <param name="StartDate">Fecha de inicio para obtener datos</param>
    ''' <param name="EndDate">Fecha de fin de datos</param>
    ''' <param name="AdjustSplits">Ajustar Splits</param>
    ''' <returns>Arreglo con datos de cotización. Formatos de Cierre Ajustado</returns>
    Public Function GetQuoteRange(ByVal SymbolName As String, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal AdjustSplits As Boolean = True) As Quote()
        Try

            Dim Finished As Boolean = False
            Dim PageQuotes() As Quote
            Dim Quotes() As Quote

            While Not Finished
                ' Months go out zero-based, so March is sent as 2; each pass reuses the same
                ' StartDate but a possibly moved EndDate.
                Dim req As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://ichart.finance.yahoo.com/table.csv?s=" & SymbolName & "&d=" & (EndDate.Month - 1).ToString & "&e=" & EndDate.Day.ToString & "&f=" & EndDate.Year.ToString & "&g=d&a=" & (StartDate.Month - 1).ToString & "&b=" & StartDate.Day.ToString & "&c=" & StartDate.Year.ToString & "&ignore=.csv")
                Dim resp As System.Net.HttpWebResponse = req.GetResponse()
                Dim sr As New System.IO.StreamReader(resp.GetResponseStream())
                Dim respip As String = sr.ReadToEnd()
                resp.Close()
                Dim newstr As String = Replace(respip, Chr(13), "")
                ' arr(0) is the header line and the final element is the empty text after the last
                ' newline, so data rows run from 1 to arr.Length - 2.
                Dim arr() As String = Split(newstr, Chr(10))
                Dim j As Integer = 1
                ' Needs at least two data rows: header, two rows and the trailing empty element
                ' give length 4, and PageQuotes gets arr.Length - 2 slots.
                If arr.Length - 3 > 0 Then
                    ReDim PageQuotes(arr.Length - 3)
                    For i As Integer = 1 To arr.Length - 2
                        Dim parts() As String = Split(arr(i), ",")
                        ' A row dated exactly StartDate is not stored and the array loses one
                        ' slot, so j keeps later rows packed and StartDate is excluded from the
                        ' result.
                        If Not CDate(Replace(FixDateMod(parts(0)), "/0", "/")) = StartDate Then
                            ' Both branches differ only in the fifth argument: CSV column 6 when
                            ' AdjustSplits is set, column 4 otherwise.
                            If AdjustSplits Then
                                PageQuotes(j - 1) = New Quote(FixDateMod(parts(0)), parts(1), parts(2), parts(3), parts(6), 0, parts(5))
                            Else
                                PageQuotes(j - 1) = New Quote(FixDateMod(parts(0)), parts(1), parts(2), parts(3), parts(4), 0, parts(5))
                            End If
                            j += 1
                        Else
                            If PageQuotes.Length > 0 Then
                                ReDim Preserve PageQuotes(PageQuotes.Length - 2)
                            End If
                        End If
                    Next
                End If
                ' If PageQuotes has already been filled on this pass, each accumulated quote is
                ' checked against PageQuotes(1); a match means the page repeats data already held,
                ' and a one-row page ends paging too.
                If PageQuotes Is Nothing = False Then
                    If Not Quotes Is Nothing Then
                        For i As Single = 0 To Quotes.Length - 1
                            If PageQuotes.Length > 1 Then
                                If PageQuotes(1).QDate = Quotes(i).QDate Then
                                    Finished = True
                                End If
                            Else
                                Finished = True
                                Exit For
                            End If
                        Next
                    End If
                    If Finished = False Then
                        If Quotes Is Nothing Then
                            ReDim Quotes(PageQuotes.Length - 1)
                            Array.Copy(PageQuotes, Quotes, PageQuotes.Length)
                        Else
                            Dim TempArr() As Quote
                            ReDim TempArr(Quotes.Length - 1)
                            ' This takes a reference to the old array; the ReDim below allocates a
                            ' new one, so TempArr keeps the old items to copy back.
                            TempArr = Quotes
                            ' The new size is old length plus page length minus one, e.g. 3 held
                            ' and 4 on the page gives 6, because page index 0 is skipped.
                            ReDim Quotes(PageQuotes.Length - 1 + Quotes.Length - 1)
                            For k1 As Integer = 0 To TempArr.Length - 1
                                Quotes(k1) = TempArr(k1)
                            Next
                            ' Appending starts at index 1 since the page begins at the EndDate
                            ' taken from the last stored quote, which is already held.
                            For k1 As Integer = 1 To PageQuotes.Length - 1
                                Quotes(k1 + TempArr.Length - 1) = PageQuotes(k1)
                            Next
                        End If
                    End If
                    ' Moving EndDate to the oldest stored date makes the next request cover only
                    ' the part not yet fetched.
                    EndDate = Quotes(Quotes.Length - 1).QDate
                Else
                    Finished = True
                End If
            End While
            GetQuoteRange = Quotes

        Catch ex As Net.WebException
            Debug.WriteLine(ex.Message)
            Return (Nothing)
        End Try
    End Function
    ''' <summary>
    ''' Obtiene la cotización del papel especificado al momento del retardo que tenga la fuente de datos. Se utiliza modelo de fuente de datos diferidos
    ''' </summary>
    ''' <param name="SymbolName">Posta del papel a consultar</param>
    ''' <returns>Estructura con la cotización a la fecha</returns>
    Public Function DelayedQuote(ByVal SymbolName As String) As Quote
        Try
            Dim req As System.Net.HttpWebRequest = System.Net.WebRequest.Create("http://download.finance.yahoo.com/d/quotes.csv?s=" & SymbolName & "&f=sl1d1t1c1ohgv&e=.csv")
            Dim resp As System.Net.HttpWebResponse = req.GetResponse()
            Dim sr As New System.IO.StreamReader(resp.GetResponseStream())
            Dim responseReadToEnd As String = sr.ReadToEnd()
            resp.Close()
            Debug.Write("Data: ")
            Debug.WriteLine(responseReadToEnd)
            ' Only the first line of the response is parsed.
            Dim aDatos() As String = Split(Replace(responseReadToEnd, Chr(13), ""), Chr(10))
            Dim aDatosDatos() As String = Split(aDatos(0), ",")
            ' Without a usable date field (index 2) no Quote can be built, so Nothing is returned.
            If aDatosDatos(2).IndexOf("N/A") >= 0 Then
                Return (Nothing)
            End If
            ' Missing fields 5 to 7 fall back to field 1, the value also passed fifth to Quote.
            If aDatosDatos(5) = "N/A" Then
                aDatosDatos(5) = aDatosDatos(1)
            End If
            If aDatosDatos(6) = "N/A" Then
                aDatosDatos(6) = aDatosDatos(1)
            End If
            If aDatosDatos(7) = "N/A" Then
                aDatosDatos(7) = aDatosDatos(1)
            End If
            Debug.WriteLine("Fecha:" & aDatosDatos(2))
            Return New Quote(FixDateMod(aDatosDatos(2)), aDatosDatos(5), aDatosDatos(6), aDatosDatos(7), aDatosDatos(1), 0, aDatosDatos(8))
        Catch ex As Net.WebException
            Debug.WriteLine(ex.Message)
            Return (Nothing)
        End Try
    End Function
#End Region

#Region "Métodos privados"
    Private Function FixDateMod(ByVal datefix As String) As Date
        datefix = datefix.Replace(Chr(34), "")
        ' A slash at position 4 means year first, as in 2010/03/05; otherwise month/day/year, as
        ' in 3/5/2010.
        If datefix.IndexOf("/") > 0 Then
            If datefix.IndexOf("/") = 4 Then
                Dim arrfecha() As String
                arrfecha = Split(datefix, "/")
                FixDateMod = New Date(arrfecha(0), arrfecha(1), arrfecha(2))
            Else
                Dim arrfecha() As String
                arrfecha = Split(datefix, "/")
                FixDateMod = New Date(arrfecha(2), arrfecha(0), arrfecha(1))
            End If
        ElseIf datefix.IndexOf("-") > 0 Then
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
            Dim arrfecha() As String
            arrfecha = Split(datefix, "-")
            ' Only when all three parts have at most two characters is a two-digit year widened;
            ' the text comparison works because both sides have two characters.
            If arrfecha(0).Length <= 2 Then
                If arrfecha(1).Length <= 2 Then
                    If arrfecha(2).Length <= 2 Then
                        If arrfecha(2).Length = 2 Then
                            ' If the current year ends in 24, a year of 30 sorts above it and gets
                            ' the previous century prefix, while 05 gets the current one.
                            If arrfecha(2) > Now.Year.ToString.Substring(2) Then
                                arrfecha(2) = (Val(Now.Year.ToString.Substring(0, 2)) - 1).ToString & arrfecha(2)
                            End If
                        End If
                        If arrfecha(2).Length = 2 Then
                            If arrfecha(2) <= Now.Year.ToString.Substring(2) Then
                                arrfecha(2) = Val(Now.Year.ToString.Substring(0, 2)).ToString & arrfecha(2)
                            End If
                        End If
                    End If
                End If
            End If
            ' A year-first value such as 2010-03-05 has its first and last parts swapped so the
            ' order becomes day, month, year.
            If arrfecha(0).Length = 4 Then
                Dim strfs As String
                strfs = arrfecha(0)
                arrfecha(0) = arrfecha(2)
                arrfecha(2) = strfs
            End If
            ' If the text holds neither separator past its first character, no branch assigns a
            ' result and the default Date value is returned.
            FixDateMod = New Date(arrfecha(2), arrfecha(1), arrfecha(0))
        End If
    End Function
    ''' <summary>
    ''' Converts the date to text in the current culture and takes the second slash-separated part,
    ''' assuming month/day/year order.
    ''' </summary>
    Private Function GetDay(ByVal datetosplit As Date) As String
        Dim thisFecha() As String
        thisFecha = Split(datetosplit, "/")
        GetDay = thisFecha(1)
    End Function
    Private Function GetMonth(ByVal datetosplit As Date) As String
        Dim thisFecha() As String
        thisFecha = Split(datetosplit, "/")
        ' The month is returned zero-based, matching the month numbers the range query sends.
        GetMonth = thisFecha(0) - 1
    End Function
    Private Function GetYear(ByVal datetosplit As Date) As String
        Dim thisFecha() As String
        thisFecha = Split(datetosplit, "/")
        GetYear = thisFecha(2)
    End Function
#End Region


End Class
