' Stand-in for the web servers the program calls at fixed addresses: the vendor's download servers
' (downloads.example, www.downloads.example, www.groupdownloads.example, www.sbcmsolutions.example,
' www.updates-server.example), NSE's site (www.nseindia.com) and the quote services used by
' YahooEODQuote, GoogleEODQuote, BSEEODQuote and YahooIntradayQuote. stubs/setup.sh points those names
' at 127.0.0.1 in /etc/hosts and starts this server:
'     mono StubServer.exe <data-folder> <server.pfx> [pfx-password]
' It listens on 127.0.0.1:80 (http) and 127.0.0.1:443 (https) and closes each connection after one reply.
'
' Data folder layout:
'   <data>/<host>/<path>                 static files, e.g. <data>/downloads.example/download/mdu2.csv,
'                                        <data>/www.updates-server.example/download/Meta-Data_Setup.exe.
'                                        GET/HEAD, with Last-Modified = the file's time. Anything missing
'                                        is 404 with the one-line body "404 Not Found".
'   <data>/quotes/<SYMBOL>.csv           daily bars of a symbol or an NSE index (name in upper case, as
'                                        in the URL or the posted IndexType, e.g. "S&P CNX NIFTY.csv"):
'                                        lines yyyy-MM-dd,Open,High,Low,Close,Volume (others are skipped)
'   <data>/quotes/<SYMBOL>.intraday.csv  minute bars: yyyy-MM-dd HH:mm,Open,High,Low,Close,Volume, the
'                                        time being the bar's exchange time (IST, GMT+5:30)
'
' Generated replies (from the quote files; as dynamic content, without Last-Modified):
'   POST www.nseindia.com/<any> IndexType=..&FromDate=..&ToDate=.. (Data.Execute) writes
'        <data>/www.nseindia.com/content/indices/histdata/<IndexType><FromDate>-<ToDate>.csv,
'        the file Form1.Button1 then downloads (rows FromDate..ToDate, dd-MMM-yyyy, oldest first).
'   GET {finance,download.finance,quote}.yahoo.com/d/quotes.csv?s=SYM&f=<field codes>  one snapshot
'        line of the latest day (intraday file if there is one, else the daily file).
'   GET ichart.finance.yahoo.com/table.csv?s=&a=&b=&c=&d=&e=&f=     daily rows, newest first
'   GET finance.google.com/finance/historical?q=&startdate=&enddate= daily rows, newest first
'   GET charting.bseindia.com/charting/history.asp?SYMBOL=&STARTDATE=&ENDDATE=  "History:" rows
'   GET chartapi.finance.yahoo.com/instrument/1.0/SYM/chartdata;type=quote;range=1d/csv/  last day's bars
Imports System.Globalization
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Authentication
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading

Module StubServer
    Private DataDir As String
    Private Cert As X509Certificate2
    Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture
    Private Const GmtOffset As Integer = 19800   ' IST, the time zone of the quote files
    Private Const CloseTime As String = "3:30pm" ' time of a snapshot taken from a daily bar

    Private Class Reply
        Public Status As String = "200 OK"
        Public Type As String = "text/plain"
        Public Body As Byte()
        Public Modified As Date?
    End Class

    Private Class Bar
        Public T As Date
        Public O, H, L, C, V As Double
    End Class

    Sub Main(ByVal args() As String)
        DataDir = Path.GetFullPath(args(0))
        Cert = New X509Certificate2(args(1), If(args.Length > 2, args(2), ""))
        Dim https As New Thread(Sub() Listen(443, True))
        https.Start()
        Listen(80, False)
    End Sub

    Private Sub Listen(ByVal port As Integer, ByVal tls As Boolean)
        Dim l As New TcpListener(IPAddress.Loopback, port)
        l.Start()
        Console.WriteLine("listening on 127.0.0.1:" & port & ", data " & DataDir)
        Do
            Dim th As New Thread(AddressOf Serve)
            th.IsBackground = True
            th.Start(New Object() {l.AcceptTcpClient(), tls})
        Loop
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim st = CType(state, Object()), client As TcpClient = st(0)
        Try
            Using client
                Dim s As Stream = client.GetStream()
                If st(1) Then
                    Dim ss As New SslStream(s, False)
                    ss.AuthenticateAsServer(Cert, False, SslProtocols.Tls12, False)
                    s = ss
                End If
                ' Request line and headers, up to the empty line.
                Dim head As New StringBuilder()
                Do Until head.Length >= 4 AndAlso head.ToString(head.Length - 4, 4) = vbCrLf & vbCrLf
                    Dim b = s.ReadByte()
                    If b < 0 Then Exit Sub
                    head.Append(ChrW(b))
                Loop
                Dim lines = head.ToString().Split(New String() {vbCrLf}, StringSplitOptions.RemoveEmptyEntries)
                Dim req = lines(0).Split(" "c)
                Dim hdr As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                For Each ln In lines.Skip(1)
                    Dim k = ln.IndexOf(":"c)
                    If k > 0 Then hdr(ln.Substring(0, k).Trim()) = ln.Substring(k + 1).Trim()
                Next
                Dim body = ""
                If hdr.ContainsKey("Content-Length") Then
                    If hdr.ContainsKey("Expect") Then Write(s, "HTTP/1.1 100 Continue" & vbCrLf & vbCrLf)
                    Dim buf(CInt(hdr("Content-Length")) - 1) As Byte, got = 0
                    Do While got < buf.Length
                        Dim n = s.Read(buf, got, buf.Length - got)
                        If n <= 0 Then Exit Do
                        got += n
                    Loop
                    body = Encoding.UTF8.GetString(buf, 0, got)
                End If
                Dim host = If(hdr.ContainsKey("Host"), hdr("Host").Split(":"c)(0).ToLowerInvariant(), "")
                Dim target = req(1), query = ""
                If target.Contains("://") Then
                    Dim u As New Uri(target)
                    host = u.Host.ToLowerInvariant()
                    target = u.PathAndQuery
                End If
                If target.Contains("?") Then
                    query = target.Substring(target.IndexOf("?"c) + 1)
                    target = target.Substring(0, target.IndexOf("?"c))
                End If
                Dim method = req(0).ToUpperInvariant()
                Dim r = Route(method, host, Uri.UnescapeDataString(target), Form(query), body)
                Console.WriteLine(method & " " & host & req(1) & " -> " & r.Status)
                Write(s, "HTTP/1.1 " & r.Status & vbCrLf & "Content-Type: " & r.Type & vbCrLf & _
                      "Content-Length: " & r.Body.Length & vbCrLf & If(r.Modified.HasValue, "Last-Modified: " & r.Modified.Value.ToString("r", Inv) & vbCrLf, "") & _
                      "Connection: close" & vbCrLf & vbCrLf)
                If method <> "HEAD" Then s.Write(r.Body, 0, r.Body.Length)
                s.Flush()
                s.Close()
            End Using
        Catch ex As Exception
            Console.WriteLine("error: " & ex.Message)
        End Try
    End Sub

    Private Sub Write(ByVal s As Stream, ByVal text As String)
        Dim b = Encoding.ASCII.GetBytes(text)
        s.Write(b, 0, b.Length)
    End Sub

    ' Splits a query string or form body into decoded fields ("+" is a space); names ignore case.
    Private Function Form(ByVal text As String) As Dictionary(Of String, String)
        Dim d As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For Each pair In text.Split("&"c)
            Dim k = pair.IndexOf("="c)
            If k > 0 Then d(Uri.UnescapeDataString(pair.Substring(0, k))) = Uri.UnescapeDataString(pair.Substring(k + 1).Replace("+", " ")).Trim()
        Next
        Return d
    End Function

    Private Function Arg(ByVal d As Dictionary(Of String, String), ByVal name As String) As String
        Return If(d.ContainsKey(name), d(name), "")
    End Function

    Private Function Route(ByVal method As String, ByVal host As String, ByVal p As String, ByVal q As Dictionary(Of String, String), ByVal body As String) As Reply
        Dim text As String = Nothing
        If method = "POST" AndAlso host = "www.nseindia.com" Then Return NsePost(Form(body))
        Select Case host
            Case "finance.yahoo.com", "download.finance.yahoo.com", "quote.yahoo.com"
                If p = "/d/quotes.csv" Then text = YahooSnapshot(Arg(q, "s"), Arg(q, "f"))
            Case "ichart.finance.yahoo.com"
                If p = "/table.csv" Then text = YahooTable(Arg(q, "s"), New Date(CInt(Arg(q, "c")), CInt(Arg(q, "a")) + 1, CInt(Arg(q, "b"))), New Date(CInt(Arg(q, "f")), CInt(Arg(q, "d")) + 1, CInt(Arg(q, "e"))))
            Case "finance.google.com"
                If p = "/finance/historical" Then text = GoogleTable(Arg(q, "q"), ParseDate(Arg(q, "startdate")), ParseDate(Arg(q, "enddate")))
            Case "charting.bseindia.com"
                If p = "/charting/history.asp" Then text = BseHistory(Arg(q, "SYMBOL"), ParseDate(Arg(q, "STARTDATE"), "M-d-yyyy"), ParseDate(Arg(q, "ENDDATE"), "M-d-yyyy"))
            Case "chartapi.finance.yahoo.com"
                If p.StartsWith("/instrument/1.0/") Then text = YahooChart(p.Split("/"c)(3))
            Case Else
                Dim f = Path.Combine(DataDir, host, p.TrimStart("/"c))
                If method <> "POST" AndAlso File.Exists(f) Then
                    Return New Reply With {.Type = "application/octet-stream", .Body = File.ReadAllBytes(f), .Modified = File.GetLastWriteTimeUtc(f)}
                End If
        End Select
        If text Is Nothing Then Return New Reply With {.Status = "404 Not Found", .Body = Encoding.ASCII.GetBytes("404 Not Found")}
        Return New Reply With {.Body = Encoding.UTF8.GetBytes(text)}
    End Function

    ' Dates as the callers send them: d-M-yyyy (NSE form), M-d-yyyy (BSE, asked first), "Nov 23 2004"
    ' (Google), d/M/yyyy (the program's dd/MM/yyyy dates), else M/d/yyyy.
    Private Function ParseDate(ByVal s As String, Optional ByVal first As String = "d-M-yyyy") As Date
        Dim formats = {"d-M-yyyy", "MMM d yyyy", "MMM d, yyyy", "d/M/yyyy", "M/d/yyyy", "d/M/yyyy H:mm:ss", "M/d/yyyy h:mm:ss tt"}
        Dim d As Date
        If Date.TryParseExact(s.Trim(), first, Inv, DateTimeStyles.None, d) Then Return d
        If Date.TryParseExact(s.Trim(), formats, Inv, DateTimeStyles.None, d) Then Return d.Date
        Return Date.Parse(s, Inv).Date
    End Function

    ' Bars of a quote file in time order, or Nothing when the file is missing.
    Private Function Bars(ByVal sym As String, ByVal intraday As Boolean) As List(Of Bar)
        Dim f = Path.Combine(DataDir, "quotes", sym.ToUpperInvariant() & If(intraday, ".intraday.csv", ".csv"))
        If Not File.Exists(f) Then Return Nothing
        Dim list As New List(Of Bar)
        For Each ln In File.ReadAllLines(f)
            Dim x = ln.Split(","c), t As Date
            If x.Length >= 6 AndAlso Date.TryParseExact(x(0).Trim(), {"yyyy-MM-dd", "yyyy-MM-dd HH:mm"}, Inv, DateTimeStyles.None, t) Then
                list.Add(New Bar With {.T = t, .O = Num(x(1)), .H = Num(x(2)), .L = Num(x(3)), .C = Num(x(4)), .V = Num(x(5))})
            End If
        Next
        Return list.OrderBy(Function(b) b.T).ToList()
    End Function

    Private Function Num(ByVal s As String) As Double
        Return Double.Parse(s.Trim(), Inv)
    End Function

    Private Function N(ByVal x As Double) As String
        Return x.ToString(Inv)
    End Function

    Private Function Between(ByVal sym As String, ByVal s As Date, ByVal e As Date) As List(Of Bar)
        Dim all = Bars(sym, False)
        If all Is Nothing Then Return Nothing
        Return all.Where(Function(b) b.T >= s AndAlso b.T <= e).ToList()
    End Function

    ' Close of the last daily bar before the given day, or the fallback.
    Private Function PrevClose(ByVal sym As String, ByVal day As Date, ByVal fallback As Double) As Double
        Dim before = If(Bars(sym, False), New List(Of Bar)).Where(Function(b) b.T < day).ToList()
        Return If(before.Count > 0, before.Last().C, fallback)
    End Function

    ' One CSV line with Yahoo's field codes (s, l1, d1, t1, c1, o, h, g, v, b, a, p, p2) in the order asked.
    Private Function YahooSnapshot(ByVal sym As String, ByVal codes As String) As String
        Dim src = Bars(sym, True)
        Dim intraday = src IsNot Nothing AndAlso src.Count > 0
        If Not intraday Then src = Bars(sym, False)
        If src Is Nothing OrElse src.Count = 0 Then Return Nothing
        Dim day = src.Last().T.Date
        Dim bs = src.Where(Function(b) b.T.Date = day).ToList()
        Dim o = bs.First().O, c = bs.Last().C, prev = PrevClose(sym, day, o)
        Dim tm = If(intraday, bs.Last().T.ToString("h:mmtt", Inv).ToLowerInvariant(), CloseTime)
        Dim out As New List(Of String), i = 0
        Do While i < codes.Length
            Dim code As String = codes(i)
            i += 1
            If i < codes.Length AndAlso Char.IsDigit(codes(i)) Then code &= codes(i) : i += 1
            Select Case code.ToLowerInvariant()
                Case "s" : out.Add("""" & sym & """")
                Case "l1", "b", "a" : out.Add(N(c))
                Case "d1" : out.Add("""" & day.ToString("M/d/yyyy", Inv) & """")
                Case "t1" : out.Add("""" & tm & """")
                Case "c1" : out.Add((c - prev).ToString("+0.00;-0.00;0.00", Inv))
                Case "o" : out.Add(N(o))
                Case "h" : out.Add(N(bs.Max(Function(b) b.H)))
                Case "g" : out.Add(N(bs.Min(Function(b) b.L)))
                Case "v" : out.Add(N(bs.Sum(Function(b) b.V)))
                Case "p" : out.Add(N(prev))
                Case "p2" : out.Add("""" & If(prev = 0, 0, (c - prev) / prev * 100).ToString("+0.00;-0.00;0.00", Inv) & "%""")
                Case Else : out.Add("N/A")
            End Select
        Loop
        Return String.Join(",", out) & vbCrLf
    End Function

    Private Function YahooTable(ByVal sym As String, ByVal s As Date, ByVal e As Date) As String
        Dim rows = Between(sym, s, e)
        If rows Is Nothing Then Return Nothing
        Dim sb As New StringBuilder("Date,Open,High,Low,Close,Volume,Adj Close" & vbLf)
        For Each b In Enumerable.Reverse(rows)
            sb.Append(b.T.ToString("yyyy-MM-dd", Inv) & "," & N(b.O) & "," & N(b.H) & "," & N(b.L) & "," & N(b.C) & "," & N(b.V) & "," & N(b.C) & vbLf)
        Next
        Return sb.ToString()
    End Function

    ' Rows end with a line break, the last one too, as Google's reply does.
    Private Function GoogleTable(ByVal sym As String, ByVal s As Date, ByVal e As Date) As String
        Dim rows = Between(sym, s, e)
        If rows Is Nothing Then Return Nothing
        Return String.Join(vbLf, {"Date,Open,High,Low,Close,Volume"}.Concat(Enumerable.Reverse(rows).Select( _
            Function(b) b.T.ToString("d-MMM-yy", Inv) & "," & N(b.O) & "," & N(b.H) & "," & N(b.L) & "," & N(b.C) & "," & N(b.V)))) & vbLf
    End Function

    ' BSEEODQuote drops the last character, splits at LF & "History:" and reads the pieces from the third on.
    Private Function BseHistory(ByVal sym As String, ByVal s As Date, ByVal e As Date) As String
        Dim rows = Between(sym, s, e)
        If rows Is Nothing Then Return Nothing
        Dim sb As New StringBuilder(sym & vbLf & "History:Date,Open,High,Low,Close,Volume")
        For Each b In rows
            sb.Append(vbLf & "History:" & b.T.ToString("M/d/yyyy", Inv) & "," & N(b.O) & "," & N(b.H) & "," & N(b.L) & "," & N(b.C) & "," & N(b.V))
        Next
        Return sb.Append(vbLf).ToString()
    End Function

    ' Last day's minute bars. YahooIntradayQuote reads gmtoffset from line 5, bars from line 16 to the
    ' line before the final empty one, as Timestamp,close,high,low,open,volume; it takes 60 s off each
    ' timestamp, so a bar is sent with the Unix time of its end.
    Private Function YahooChart(ByVal sym As String) As String
        Dim all = Bars(sym, True)
        If all Is Nothing OrElse all.Count = 0 Then Return Nothing
        Dim day = all.Last().T.Date
        Dim bs = all.Where(Function(b) b.T.Date = day).ToList()
        Dim ts = bs.Select(Function(b) CLng((b.T - New Date(1970, 1, 1)).TotalSeconds) - GmtOffset + 60).ToList()
        Dim mm = Function(f As Func(Of Bar, Double)) N(bs.Min(f)) & "," & N(bs.Max(f))
        Dim sb As New StringBuilder()
        For Each ln In {"uri:/instrument/1.0/" & sym & "/chartdata;type=quote;range=1d/csv/", "ticker:" & sym.ToLowerInvariant(), _
                        "unit:MIN", "timezone:IST", "gmtoffset:" & GmtOffset, "previous_close:" & N(PrevClose(sym, day, bs(0).O)), _
                        "range:" & day.ToString("yyyyMMdd", Inv) & "," & ts.First() & "," & ts.Last(), "Timestamp:" & ts.First() & "," & ts.Last(), _
                        "labels:" & String.Join(",", ts.Where(Function(t, k) bs(k).T.Minute = 0)), "values:Timestamp,close,high,low,open,volume", _
                        "close:" & mm(Function(b) b.C), "high:" & mm(Function(b) b.H), "low:" & mm(Function(b) b.L), _
                        "open:" & mm(Function(b) b.O), "volume:" & mm(Function(b) b.V)}
            sb.Append(ln & vbLf)
        Next
        For k = 0 To bs.Count - 1
            sb.Append(ts(k) & "," & N(bs(k).C) & "," & N(bs(k).H) & "," & N(bs(k).L) & "," & N(bs(k).O) & "," & N(bs(k).V) & vbLf)
        Next
        Return sb.ToString()
    End Function

    ' NSE's historical-indices form: writes the CSV that the download after the post fetches, named
    ' as Form1 names it (index, FromDate and ToDate as posted; the URL's "%20" are spaces here).
    Private Function NsePost(ByVal f As Dictionary(Of String, String)) As Reply
        Dim ndx = Arg(f, "IndexType")
        If ndx = "" Then ndx = Arg(f, "inputtext")
        Dim rows = Between(ndx, ParseDate(Arg(f, "FromDate")), ParseDate(Arg(f, "ToDate")))
        If rows Is Nothing Then Return New Reply With {.Status = "404 Not Found", .Body = Encoding.ASCII.GetBytes("404 Not Found")}
        Dim sb As New StringBuilder("""Date"",""Open"",""High"",""Low"",""Close"",""Shares Traded""" & vbCrLf)
        For Each b In rows
            sb.Append(b.T.ToString("dd-MMM-yyyy", Inv) & "," & N(b.O) & "," & N(b.H) & "," & N(b.L) & "," & N(b.C) & "," & N(b.V) & vbCrLf)
        Next
        Dim target = Path.Combine(DataDir, "www.nseindia.com", "content", "indices", "histdata", ndx & Arg(f, "FromDate") & "-" & Arg(f, "ToDate") & ".csv")
        Directory.CreateDirectory(Path.GetDirectoryName(target))
        File.WriteAllText(target, sb.ToString())
        Return New Reply With {.Type = "text/html", .Body = Encoding.UTF8.GetBytes("<html><body>" & ndx & ": " & rows.Count & " rows</body></html>")}
    End Function
End Module
