' Issue 11's jobs of the index editor Form1 on a small INDICES folder and the stand-in servers.
Public Class IndexEditorTests

    ' Opens Form1 as the main window does (Load runs); a timer answers its folder dialog with Folder.
    Private Shared Function OpenEditor(ByVal Folder As String) As Form1
        Dim Editor As New Form1
        Dim Answer As New Windows.Forms.Timer With {.Interval = 100}
        AddHandler Answer.Tick, Sub()
                                    For Each Dialog As Windows.Forms.Form In Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form).Where(Function(F) F.Text = "Browse For Folder").ToArray()
                                        Editor.FolderBrowserDialog1.SelectedPath = Folder
                                        Dialog.AcceptButton.PerformClick()
                                    Next
                                End Sub
        Answer.Start()
        Editor.Show()
        Answer.Dispose()
        Return Editor
    End Function

    Private Shared Function NewIndices(Optional ByVal Folder As String = "INDICES") As String
        Dim Indices As String = NewDataTree(#1/9/2026#) & "\NSE\" & Folder
        AddSecurity(Indices, "NIFTY", "S&P CNX NIFTY", #1/5/2026#, 3)
        AddSecurity(Indices, "CNXIT", "CNX IT", #1/5/2026#, 3)
        Return Indices
    End Function

    ' Runs Action in a fresh current folder holding D:\Meta-Chart, the Meta-Chart folder Form1 saves to: under
    ' Mono that path is a relative one. Returns that folder.
    Private Shared Function InMetaChartFolder(ByVal Action As Action) As String
        Dim Before As String = Environment.CurrentDirectory
        Environment.CurrentDirectory = NewFolder()
        Dim MetaChart As String = Directory.CreateDirectory("D:/Meta-Chart").FullName
        Try
            Action()
        Finally
            Environment.CurrentDirectory = Before
        End Try
        Return MetaChart
    End Function

    Private Shared Function Texts(ByVal List As Windows.Forms.ListBox) As String()
        Return List.Items.Cast(Of String).Select(Function(S) S.Trim()).ToArray()
    End Function

    ' The indices of the folder the user picks, here NSE\NIFTY rather than NSE\INDICES.
    <Fact>
    Public Sub LoadListsTheIndicesWhichAreShownCopiedUpdatedAndNamed()
        Dim Editor As Form1 = OpenEditor(NewIndices("NIFTY"))
        Assert.Equal({"CNXIT", "NIFTY"}, Texts(Editor.ListBox1))
        Assert.Equal(9, Editor.ComboBox1.Items.Count)
        Assert.Equal("S&P CNX NIFTY", Editor.ComboBox1.Text)
        Editor.ListBox1.SelectedIndex = 0
        Assert.Equal({"CNXIT", "CNX IT"}, {Editor.txtSymbol.Text.Trim(), Editor.txtName.Text.Trim()})
        Assert.EndsWith("F2.DAT", Editor.TextBox1.Text)
        Editor.Button3.PerformClick()
        Assert.Equal("CNX IT", Editor.txtName.Text.Trim())
        Editor.Button4.PerformClick()
        Assert.Equal({"CNXIT", "CNX IT"}, {Editor.txtNSymbol.Text.Trim(), Editor.txtNName.Text.Trim()})
        Editor.txtNSymbol.Text = "NIFTYIT"
        Editor.txtNName.Text = "CNX IT INDEX"
        Editor.Button3.PerformClick()
        Assert.Equal({"NIFTY", "NIFTYIT"}, Texts(Editor.ListBox1))
        Editor.Button2.PerformClick()
        Assert.Equal({"S&P CNX NIFTY", "CNX IT INDEX"}, Texts(Editor.ListBox2))
        Editor.Close()
    End Sub

    ' In a session that has opened no web connection yet, Button1 opens one and fetches up to the server's date.
    <Fact>
    Public Sub Button1PostsTheIndexToNseAndDownloadsItsCsv()
        NewWebDatabase()
        Serve("quotes", "CNX 100.csv", "2006-12-29,1,1,1,1,1" & vbLf & "2007-01-02,10,11,9,10.5,100" & vbLf & "2026-01-05,20,21,19,20.5,200" & vbLf & Format(Now.Date.AddDays(1), "yyyy-MM-dd") & ",3,3,3,3,3" & vbLf)
        Dim Editor As Form1 = OpenEditor(NewIndices())
        Editor.ComboBox1.Text = "CNX 100"
        ServerDate = Nothing
        Dim MetaChart As String = InMetaChartFolder(AddressOf Editor.Button1.PerformClick)
        Editor.Close()
        Assert.Equal({"""Date"",""Open"",""High"",""Low"",""Close"",""Shares Traded""", "02-Jan-2007,10,11,9,10.5,100", "05-Jan-2026,20,21,19,20.5,200"},
                     File.ReadAllLines(MetaChart & "/CNX 10001-01-2007-" & Format(Now.Date, "dd-MM-yyyy") & ".csv"))
    End Sub

    ' The sample program is fetched to D:\Meta-Chart; Mono finds no file by that relative "\" name
    ' afterwards, so the handler runs nothing here.
    <Fact>
    Public Sub DownloadSampleDataFetchesTheSampleProgram()
        Serve("www.downloads.example", "download/Meta-Chart_Sample_Data.exe", "stand-in for the vendor's sample data installer")
        Dim Editor As Form1 = OpenEditor(NewIndices())
        Dim MetaChart As String = InMetaChartFolder(AddressOf Editor.btnDownloadSampleData.PerformClick)
        Editor.Close()
        Assert.True(File.Exists(MetaChart & "/Meta-Chart_Sample_Data.exe"))
    End Sub

End Class
