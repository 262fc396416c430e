Option Compare Text

''' <summary>
''' Form1 lists the securities of a folder chosen at startup through the METALIBLib reader, shows
''' and renames their records through the writer, and downloads index history files and sample data
''' from the web.
''' </summary>
Public Class Form1

    ''' <summary>
    ''' Set once in Form1_Load from the folder dialog. Every reader and writer handler below opens
    ''' this same directory, so they all depend on Load having run first.
    ''' </summary>
    Private SecurityPath As String = ""

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim oMLReg As METALIBLib.MLRegistration
        ' set registration information
        oMLReg = New METALIBLib.MLRegistrationClass
        ' Registration is set before any reader or writer object is created on this form.
        oMLReg.SetRegistrationInfo("John Sample", "YOUR_REGISTRATION_KEY")


        '*************************** Path Listing Begin*****************************''
        ' set up open directory dialog & display it
        With FolderBrowserDialog1
            ' Browsing starts at MetaDataPath with a trailing backslash.
            .SelectedPath = MetaDataPath & "\"
            ' The dialog result is not checked. If the user cancels, SelectedPath keeps its
            ' starting value, and the directory check below decides what happens next.
            .ShowDialog()
            SecurityPath = .SelectedPath
        End With
        '*************************** Path Listing End*****************************''

        'Check For Valid Directories and Display List Of Indices 
        Dim oMLReader As METALIBLib.MLReader
        oMLReader = New METALIBLib.MLReaderClass

        ' If the chosen folder is not one the reader accepts, End terminates the whole application
        ' at once.
        If oMLReader.IsMetastockDirectory(SecurityPath) Then
        Else
            End
        End If

        ' Open directory & put information in a listbox
        oMLReader.OpenDirectory(SecurityPath)
        ' The loop relies on iMaRecordsLeft dropping as each ReadMaster call advances. Each call
        ' loads the next master record's fields, so sMaSecSymbol is read after it. With three
        ' records, three symbols are added.
        Do While oMLReader.iMaRecordsLeft > 0
            oMLReader.ReadMaster()
            ListBox1.Items.Add(oMLReader.sMaSecSymbol)
        Loop
        ' Each handler opens and closes its own reader, so no directory stays open between events.
        oMLReader.CloseDirectory()

        'Add Items to combobox 
        With ComboBox1
            .Items.Add("S&P CNX NIFTY")
            .Items.Add("CNX NIFTY JUNIOR")
            .Items.Add("S&P CNX DEFTY")
            .Items.Add("S&P CNX 500")
            .Items.Add("CNX MIDCAP")
            .Items.Add("CNX IT")
            .Items.Add("BANK NIFTY")
            .Items.Add("CNX 100")
            .Items.Add("NIFTY MIDCAP 50")
            ' Selecting the first entry means ComboBox1.Text is never empty when Button1 reads it.
            .SelectedIndex = 0
        End With

    End Sub

    'Button1.Click
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' ServerDate must be valid before todte is built from it on the next lines.
        If CheckForInternetConnection() = False Then Exit Sub ' opens the web connection, which sets ServerDate
        Dim stfrday As String = "1"
        Dim stfrmon As String = "1"
        Dim stfryer As String = "2008"
        Dim sttoday As String = "31"
        Dim sttomon As String = "12"
        Dim sttoyer As String = "2008"
        Dim frmdte As String = "01-01-2007"
        ' The range runs from a fixed start to the server's date. For example, 5 March 2009
        ' becomes "05-03-2009".
        Dim todte As String = Format(ServerDate.Date, "dd-MM-yyyy")
        Dim stindex As String = ComboBox1.Text
        Dim stpath As String = "/marketinfo/indices/histdata/historicalindices.jsp"
        Dim stdownloadpath As String = "http://www.nseindia.com/content/indices/histdata/"
        Dim stsavepath As String = "D:\Meta-Chart"

        ' The Data object is filled with index, range and path before Execute. DoEvents then lets
        ' the form process pending messages.
        Dim objData As New Data
        With objData
            .Index = stindex
            .FromDate = frmdte
            .ToDate = todte
            .Path = stpath
            .Execute("147852")
            System.Windows.Forms.Application.DoEvents()
        End With
        objData = Nothing


        'STep 1 Delete existing File And Download
        Dim stdowname As String
        Dim stfilename As String
        stfilename = ComboBox1.Text
        stfilename = Replace(stfilename, Chr(20), "%20")
        ' The remote name is the index with spaces encoded, then both dates. For example, "CNX IT"
        ' gives "CNX%20IT01-01-2007-05-03-2009", and the local copy turns "%20" back into a space.
        stdowname = Replace(Trim(stindex), " ", "%20") & Trim(frmdte) & "-" & Trim(todte)
        Dim URL As String = stdownloadpath & stdowname & ".csv"
        ' DownloadFile without an overwrite flag throws if the destination exists, so any earlier
        ' copy is deleted first.
        If My.Computer.FileSystem.FileExists(stsavepath & "\" & Replace(stdowname, "%20", " ") & ".csv") Then
            My.Computer.FileSystem.DeleteFile(stsavepath & "\" & Replace(stdowname, "%20", " ") & ".csv")
        End If
        'Download File
        My.Computer.Network.DownloadFile(URL, stsavepath & "\" & Replace(stdowname, "%20", " ") & ".csv")

    End Sub
    'ListBox1.SelectedIndexChanged
    Private Sub ListBox1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ListBox1.SelectedIndexChanged
        ' A fresh reader opens the directory, looks up the selected symbol, fills the text boxes,
        ' then closes again.
        Dim oMLReader As New METALIBLib.MLReaderClass

        ' open directory
        oMLReader.OpenDirectory(SecurityPath)

        ' open security
        With oMLReader
            ' After OpenSecurityBySymbol, the record's fields are read from the reader's sMa
            ' properties.
            .OpenSecurityBySymbol(ListBox1.Text.ToUpper)

            ' Symbol & Name
            txtSymbol.Text = .sMaSecSymbol
            txtName.Text = .sMaSecName
            TextBox1.Text = .sMaSecFileName

        End With

        ' close security & directory
        oMLReader.CloseSecurity()
        oMLReader.CloseDirectory()
    End Sub
    
    'Button2.Click
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        Dim i As Integer
        Dim oMLReader As New METALIBLib.MLReaderClass

        ' open directory
        oMLReader.OpenDirectory(SecurityPath)

        ' Clearing first keeps ListBox2 parallel to ListBox1 by index, so repeated clicks do not
        ' append duplicates.
        ListBox2.Items.Clear()
        ' process each item in the listbox
        ' always pad the symbol to 14 length
        For i = 0 To ListBox1.Items.Count - 1
            ' Symbols are uppercased and right-padded to 14 characters. For example, "acc" becomes
            ' "ACC" followed by 11 spaces.
            oMLReader.OpenSecurityBySymbol(ListBox1.Items(i).ToUpper.PadRight(14))
            ListBox2.Items.Add(oMLReader.sMaSecName)
        Next

        ' close security & directory
        oMLReader.CloseSecurity()
        oMLReader.CloseDirectory()

    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        ' The handler stops only when both new fields are empty. If just one is filled, the other
        ' is written as all spaces, since "" padded to 45 gives 45 blanks.
        If txtNName.Text = "" And txtNSymbol.Text = "" Then
            Exit Sub
        End If

        ' The writer changes the record of the symbol selected in ListBox1, so a selection is
        ' expected.
        Dim oMLWriter As New METALIBLib.MLWriterClass

        ' open directory
        oMLWriter.OpenDirectory(SecurityPath)

        ' Change Symbol & Name
        oMLWriter.ChangeSecurityRecord(ListBox1.Text, txtNName.Text.PadRight(45), txtNSymbol.Text.PadRight(14))
        System.Windows.Forms.Application.DoEvents()
        ' Save the changes & close directory
        oMLWriter.CloseDirectory()
        System.Windows.Forms.Application.DoEvents()

        'Updating the Available Indices List  
        ListBox1.Items.Clear()
        ' The list is rebuilt from disk after the write so that ListBox1 shows the changed symbol.
        Dim oMLReader As New METALIBLib.MLReaderClass
        ' open directory & put information in a listbox
        oMLReader.OpenDirectory(SecurityPath)

        Do While oMLReader.iMaRecordsLeft > 0
            oMLReader.ReadMaster()
            ListBox1.Items.Add(oMLReader.sMaSecSymbol)
        Loop

        ' close directory
        oMLReader.CloseDirectory()


        ' All fields are cleared, because the ListBox1 selection they described was lost when the
        ' list was rebuilt.
        txtName.Text = ""
        txtSymbol.Text = ""
        txtNName.Text = ""
        txtNSymbol.Text = ""
    End Sub

    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        ' Copies the displayed values into the edit fields as a starting point for Button3's
        ' change.
        txtNName.Text = txtName.Text
        txtNSymbol.Text = txtSymbol.Text
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Dim Symbol, s, Name, fn As String


        Symbol = ListBox1.Text
        s = ""
        fn = SecurityPath
        Name = ""
       
        Dim oMLReader As New METALIBLib.MLReaderClass
        ' open directory
        oMLReader.OpenDirectory(fn)

        ' open security
        With oMLReader
            ' The symbol is padded to 14 characters as in Button2.
            .OpenSecurityBySymbol(Symbol.ToUpper.PadRight(14))
            s = .sMaSecName
        End With

        ' close security
        oMLReader.CloseSecurity()
        ' close directory
        oMLReader.CloseDirectory()

        ' The first character of the security name picks a folder of three letters. For example,
        ' "Infosys" gives "I", which maps to GHI. An empty name or a character outside the listed
        ' ones matches no case, and Name stays "".
        Dim firstLetter As String = Mid(s, 1, 1)
        firstLetter = firstLetter.ToUpper
        Select Case firstLetter
            Case "A", "B", "C"
                Name = MetaDataPath & "\NSE\A-Z\ABC"
            Case "D", "E", "F"
                Name = MetaDataPath & "\NSE\A-Z\DEF"
            Case "G", "H", "I"
                Name = MetaDataPath & "\NSE\A-Z\GHI"
            Case "J", "K", "L"
                Name = MetaDataPath & "\NSE\A-Z\JKL"
            Case "M", "N", "O"
                Name = MetaDataPath & "\NSE\A-Z\MNO"
            Case "P", "Q", "R"
                Name = MetaDataPath & "\NSE\A-Z\PQR"
            Case "S", "T", "U"
                Name = MetaDataPath & "\NSE\A-Z\STU"
            Case "V", "W", "X"
                Name = MetaDataPath & "\NSE\A-Z\VWX"
            Case "Y", "Z"
                Name = MetaDataPath & "\NSE\A-Z\YZ"
            Case "0", "1", "2", "3", "4", "5", "6", "7", "8", "9"
                Name = MetaDataPath & "\NSE\A-Z\0-9"
        End Select
    End Sub

    

    Private Sub btnDownloadSampleData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDownloadSampleData.Click

        ' The installer runs only when the download reports True. Shell with Wait set to True
        ' blocks the form until that program exits.
        If DownloadFileFromWeb("https://www.downloads.example/download/Meta-Chart_Sample_Data.exe", "D:\Meta-Chart\Meta-Chart_Sample_Data.exe", False) = True Then
            Call Shell("D:\Meta-Chart\Meta-Chart_Sample_Data.exe", AppWinStyle.NormalFocus, True)
        End If

    End Sub

End Class
