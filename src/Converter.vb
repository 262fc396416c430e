Option Compare Text
Option Explicit On

Imports System.Xml
Imports System.IO

''' <summary>
''' Moves a security's quotes between MetaStock data and delimited text or XML files.
''' </summary>
<Microsoft.VisualBasic.ComClass()> Public Class Converter

    ''' <summary>
    ''' Exports a Metastock file to an ascii file
    ''' </summary>
    Public Sub MetaToDelimited(ByVal Sec As Metafile, ByVal Filename As String, ByVal Delimiter As Char)
        Dim stream As FileStream
        Dim sWriter As StreamWriter
        Dim counter As Integer
        Dim alreadyLoaded As Boolean
        'make sure quotes are loaded if not then load, but set back to unloaded after
        alreadyLoaded = Sec.QuotesAreLoaded

        ' Quotes are loaded only if the caller had not loaded them. The Finally block unloads them
        ' again, even after a failure, so the caller's loaded state is kept.
        If Not alreadyLoaded Then Sec.LoadQuotes()
        If Path.GetDirectoryName(Filename) <> "" AndAlso Not Directory.Exists(Path.GetDirectoryName(Filename)) Then
            Directory.CreateDirectory(Path.GetDirectoryName(Filename))
        End If
        'now open our file write data, close file, set sec back to un-loaded
        Try

            stream = New FileStream(Filename, FileMode.Create)
            sWriter = New StreamWriter(stream)

            'write a header record 
            sWriter.WriteLine("DATE" & Delimiter & "OPEN" & Delimiter & "HIGH" & Delimiter & "LOW" & Delimiter & "CLOSE" & Delimiter & "VOLUME" & Delimiter & "OPEN INTEREST")

            For counter = 0 To If(Sec.QuoteData Is Nothing, 0, Sec.QuoteData.Length) - 1

                sWriter.WriteLine(Sec.QuoteData(counter).QDate & Delimiter _
                                  & Sec.QuoteData(counter).QOpen & Delimiter _
                                  & Sec.QuoteData(counter).QHigh & Delimiter _
                                  & Sec.QuoteData(counter).QLow & Delimiter _
                                  & Sec.QuoteData(counter).QClose & Delimiter _
                                  & Sec.QuoteData(counter).QVolume & Delimiter _
                                  & Sec.QuoteData(counter).QInterest)
            Next

        Catch
            Throw
        Finally

            ' Errors while writing reach the caller. The writer and stream are still closed here.
            If sWriter IsNot Nothing Then sWriter.Close()

            If stream IsNot Nothing Then stream.Close()

            If Not alreadyLoaded Then Sec.UnloadQuotes()
        End Try


    End Sub
    ''' <summary>
    ''' Imports a text file into a new format, automatically adds the new security to the portfolio object and updates master to include the new instrument.
    ''' </summary>
    Public Sub DelimitedToMeta(ByVal Symbol As String, ByVal Name As String, ByVal Filename As String, ByRef Portfolio As Portfolio, ByVal Delimiter As Char)
        Dim stream As FileStream
        Dim sReader As StreamReader
        Dim SecFileName As Int64
        Dim linearray() As String
        Dim cellarray() As String
        Dim data As String
        Dim quotedata() As Quote
        Dim security As Metafile
        Dim counter As Integer
        Dim PortfolioPath As String = Portfolio.Path
        ' if the path doesn't end with a backslash add one
        ' we need it for our file names.
        If PortfolioPath.Chars(PortfolioPath.Length - 1) <> "\" Then
            PortfolioPath &= "\"
        End If

        ' don't go any further if the file doesn't exist.
        If Not File.Exists(Filename) Then Throw New Exception("File " & Filename & " not found.")
        ' check to see if paths exist.
        If Not Directory.Exists(PortfolioPath) Then Throw New Exception("The destination directory " & PortfolioPath & " doesn't exist.")
        'Check to see if we are putting this file into the portfolio made up of MASTER, EMASTER and xEMASTER
        If Not File.Exists(PortfolioPath & "MASTER") Then Throw New Exception("The destination directory is not a valid metastock directory.")
        ' set our file name e.g F1 or F240
        SecFileName = Directory.GetFiles(PortfolioPath, "*.dat").Length + Directory.GetFiles(PortfolioPath, "*.mwd").Length + 1
        ' Numbers below 256 are checked against .Dat names and numbers from 256 up against .mwd
        ' names. The number is stepped forward until that name is free.
        While (File.Exists(PortfolioPath & "F" & SecFileName & ".Dat") AndAlso SecFileName < 256) OrElse (File.Exists(PortfolioPath & "F" & SecFileName & ".mwd") AndAlso SecFileName > 255)
            SecFileName += 1
        End While

        Try

            stream = New FileStream(Filename, FileMode.Open)
            sReader = New StreamReader(stream)
            data = sReader.ReadToEnd
            If Not data.EndsWith(vbLf) Then data &= vbLf
            ' Carriage returns are removed before splitting on line feeds. The first line is the
            ' header, and the last piece is the empty text after the final newline.
            linearray = Split(Replace(data, Chr(13), "", 1, -1, CompareMethod.Binary), Chr(10), , CompareMethod.Text)
            ' Header, 3 rows and a trailing newline give 5 pieces, which yields 3 quotes (indices
            ' 0 to 2). The file must hold at least one data row.
            ReDim quotedata(linearray.Length - 3)

            For counter = 1 To linearray.Length - 2
                cellarray = Split(linearray(counter), Delimiter)
                ' Column 6 is passed before column 5 because the Quote constructor takes interest
                ' before volume. The same order is used in XMLToMeta and BSEEODQuote.
                quotedata(counter - 1) = New Quote(CDate(cellarray(0)), CSng(cellarray(1)), CSng(cellarray(2)), CSng(cellarray(3)), CSng(cellarray(4)), CSng(cellarray(6)), CSng(cellarray(5)))
            Next

            ' The first row's date is passed as the security's first date.
            security = New Metafile(PortfolioPath, Symbol, Name, quotedata(0).QDate, SecFileName)
            security.QuoteData = quotedata
            security.DataLoaded = True
            security.Save(True)
            Portfolio.Stocks.Add(security)
            Portfolio.SecCount += 1
        Catch ex As Exception
            Throw
        Finally
            If sReader IsNot Nothing Then sReader.Close()

            If stream IsNot Nothing Then stream.Close()
        End Try
    End Sub
    ''' <summary>
    ''' Converts the provided Metastock Security and writes XML file to the path provided by Filename.  
    ''' XML files created can then be loaded again using XMLToMeta()
    ''' </summary>
    ''' <param name="sec">The Metafile Object to write to disk</param>
    ''' <param name="Filename">The file location or name of the new file.</param>
    Public Sub MetaToXML(ByVal sec As Metafile, ByVal Filename As String)
        Dim counter As Integer
        Dim alreadyLoaded As Boolean

        'make sure quotes are loaded if not then load, but set back to unloaded after
        alreadyLoaded = sec.QuotesAreLoaded
        If Not alreadyLoaded Then sec.LoadQuotes()

        Dim docElement, symElement, nameElement, tfElement As XmlElement
        Dim quoteElement As XmlElement
        Dim Doc As XmlDocument = New XmlDocument()
        Dim RootNode As XmlNode
        Try

            If Path.GetDirectoryName(Filename) <> "" AndAlso Not Directory.Exists(Path.GetDirectoryName(Filename)) Then
                Directory.CreateDirectory(Path.GetDirectoryName(Filename))
            End If

            'build xml document
            Doc.AppendChild(Doc.CreateElement("root"))
            RootNode = Doc.SelectSingleNode("/root")

            ' The XML declaration must come before the root element.
            Doc.InsertBefore(Doc.CreateXmlDeclaration("1.0", "utf-8", "yes"), RootNode)

            docElement = Doc.CreateElement("Security")

            symElement = Doc.CreateElement("Symbol")
            nameElement = Doc.CreateElement("Name")
            tfElement = Doc.CreateElement("Timeframe")

            symElement.AppendChild(Doc.CreateTextNode(sec.Symbol))
            nameElement.AppendChild(Doc.CreateTextNode(sec.Name))
            tfElement.AppendChild(Doc.CreateTextNode(sec.TimeFrame))

            docElement.AppendChild(symElement)
            docElement.AppendChild(nameElement)
            docElement.AppendChild(tfElement)

            RootNode.AppendChild(docElement)

            'quotes
            Dim closeAttribute As XmlAttribute
            Dim dateAttribute As XmlAttribute
            Dim highAttribute As XmlAttribute
            Dim interestAttribute As XmlAttribute
            Dim lowAttribute As XmlAttribute
            Dim openAttribute As XmlAttribute
            Dim volumeAttribute As XmlAttribute

            ' Each Quote element is a sibling of Security directly under root, which matches the
            ' /root/Quote path XMLToMeta reads.
            For counter = 0 To sec.QuoteData.Length - 1

                quoteElement = Doc.CreateElement("Quote")

                closeAttribute = Doc.CreateAttribute("Close")
                dateAttribute = Doc.CreateAttribute("Date")
                highAttribute = Doc.CreateAttribute("High")
                interestAttribute = Doc.CreateAttribute("Interest")
                lowAttribute = Doc.CreateAttribute("Low")
                openAttribute = Doc.CreateAttribute("Open")
                volumeAttribute = Doc.CreateAttribute("Volume")

                ' The numeric values are converted to text implicitly, using the current culture's
                ' number format.
                closeAttribute.Value = sec.QuoteData(counter).QClose
                ' The date is written as yyyymmdd. For example, 5 March 2012 becomes "20120305".
                dateAttribute.Value = CStr(sec.QuoteData(counter).QDate.Year) & sec.QuoteData(counter).QDate.Month.ToString.PadLeft(2, "0"c) & sec.QuoteData(counter).QDate.Day.ToString.PadLeft(2, "0"c)
                highAttribute.Value = sec.QuoteData(counter).QHigh
                interestAttribute.Value = sec.QuoteData(counter).QInterest
                lowAttribute.Value = sec.QuoteData(counter).QLow
                openAttribute.Value = sec.QuoteData(counter).QOpen
                volumeAttribute.Value = sec.QuoteData(counter).QVolume

                quoteElement.Attributes.Append(closeAttribute)
                quoteElement.Attributes.Append(dateAttribute)
                quoteElement.Attributes.Append(highAttribute)
                quoteElement.Attributes.Append(interestAttribute)
                quoteElement.Attributes.Append(lowAttribute)
                quoteElement.Attributes.Append(openAttribute)
                quoteElement.Attributes.Append(volumeAttribute)

                RootNode.AppendChild(quoteElement)

            Next

            'write xmldocument to disk
            Doc.Save(Filename)
        Catch
            Throw
        Finally
            If Not alreadyLoaded Then sec.UnloadQuotes()
        End Try

    End Sub
    ''' <summary>
    ''' Imports a XML file into a new format, automatically adds the new security to the portfolio object and updates master to include the new instrument.
    ''' </summary>
    Public Sub XMLToMeta(ByVal Filename As String, ByVal Portfolio As Portfolio)
        ' This method has no Try block, so parse and file errors reach the caller.
        Dim PortfolioPath As String = Portfolio.Path
        Dim xmlQuoteData() As Quote
        Dim newquotecount As Integer
        Dim xmlDoc As XmlDocument = New XmlDocument()
        Dim sym, name, tradedate As XmlNodeList
        Dim quote As XmlNode
        Dim quotensdata As XmlNodeList
        Dim newsec As Metafile
        Dim SecFileName As Int64

        ' if the path doesn't end with a backslash add one
        If PortfolioPath.Chars(PortfolioPath.Length - 1) <> "\" Then
            PortfolioPath &= "\"
        End If

        ' don't go any further if the file doesn't exist.
        If Not File.Exists(Filename) Then Throw New Exception("File " & Filename & " not found.")
        ' check to see if paths exist.
        If Not Directory.Exists(PortfolioPath) Then Throw New Exception("The destination directory " & PortfolioPath & " doesn't exist.")
        'Check to see if we are putting this file into the portfolio made up of MASTER, EMASTER and xEMASTER
        If Not File.Exists(PortfolioPath & "MASTER") Then Throw New Exception("The destination directory is not a valid metastock directory.")

        ' This index fills xmlQuoteData in the same order the Quote nodes appear.
        newquotecount = 0
        'set the file name.
        SecFileName = Directory.GetFiles(PortfolioPath, "*.dat").Length + Directory.GetFiles(PortfolioPath, "*.mwd").Length + 1

        'Make sure our intended file name is not already used.  This shouldn't happen if the programmer isn't removing mwd files < 256 but we will play it safe.
        While (File.Exists(PortfolioPath & "F" & SecFileName & ".Dat") AndAlso SecFileName < 256) OrElse (File.Exists(PortfolioPath & "F" & SecFileName & ".mwd") AndAlso SecFileName > 255)
            SecFileName += 1
        End While


        'read in our xml file
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(Filename)

        'Get data
        sym = xmlDoc.SelectNodes("/root/Security/Symbol")
        name = xmlDoc.SelectNodes("/root/Security/Name")

        quotensdata = xmlDoc.SelectNodes("/root/Quote")
        ' Zero Quote nodes give an empty array, and xmlQuoteData(0) further down then throws. At
        ' least one quote is required.
        ReDim xmlQuoteData(quotensdata.Count - 1)
        'walk the quote nodes to create quotes
        Dim strdate As String
        Dim itemOpen, itemHigh, itemLow, itemClose, itemInterest, itemVolume As XmlAttribute
        Dim Open, High, Low, Close, Interest, Volume As Single
        For Each quote In quotensdata
            'Date
            strdate = quote.Attributes("Date").Value.Substring(6, 2) & "/" & quote.Attributes("Date").Value.Substring(4, 2) & "/" & quote.Attributes("Date").Value.Substring(0, 4)

            'Open
            itemOpen = quote.Attributes("Open")
            Open = CSng(itemOpen.Value)
            'High
            itemHigh = quote.Attributes("High")
            High = CSng(itemHigh.Value)
            'Low
            itemLow = quote.Attributes("Low")
            Low = CSng(itemLow.Value)
            'Close
            itemClose = quote.Attributes("Close")
            Close = CSng(itemClose.Value)
            'Interest
            itemInterest = quote.Attributes("Interest")
            Interest = CSng(itemInterest.Value)
            'Volume
            itemVolume = quote.Attributes("Volume")
            Volume = CSng(itemVolume.Value)

            xmlQuoteData(newquotecount) = New Quote(DateTime.ParseExact(strdate, "dd/MM/yyyy", Globalization.CultureInfo.InvariantCulture), Open, High, Low, Close, Interest, Volume)
            newquotecount += 1
        Next quote

        'create our metafile object
        newsec = New Metafile(PortfolioPath, sym.Item(0).InnerText, name.Item(0).InnerText, xmlQuoteData(0).QDate, SecFileName)
        newsec.QuoteData = xmlQuoteData
        newsec.DataLoaded = True
        newsec.Save(True)
        Portfolio.Stocks.Add(newsec)
        Portfolio.SecCount += 1

    End Sub

End Class
