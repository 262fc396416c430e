Option Compare Text
Imports System.Math
Imports ADODB
Imports System.Threading
Imports System.IO
Public Class frmUpdateSecurities

    Private TPEODD As New Threading.Thread(AddressOf ThreadProcStep1Download)
    Private ThreadCompletedfrmUS As Boolean = False  'Used after the main thread is aborted

    Private Sub frmUpdateSecurities_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Application.DoEvents()
        ' Abort raises ThreadAbortException inside the worker, and this loop spins until the
        ' worker has actually ended, so the form does not finish closing while the steps still
        ' run.
        If TPEODD.IsAlive Then TPEODD.Abort(TPEODD.IsAlive)
        Do Until TPEODD.IsAlive = False
        Loop
        Application.DoEvents()
        ThreadCompletedfrmUS = True
    End Sub

    Private Sub frmUpdateSecurities_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        pctRoll.Update()
        pctRoll.Refresh()
        pctMove.Update()
        pctMove.Refresh()
        Application.DoEvents()
    End Sub

    Private Sub frmUpdateSecurities_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = " Downloading " & MetaDataVersion & " Data"

        Application.DoEvents()
    End Sub

    Private Sub Graphics2()
        pnlNSE.Visible = False
        pnlComputer.Visible = False
        pctMove.Visible = False
        pctRoll.Visible = True
        Me.Text = " Updating " & MetaDataVersion & " Data"
    End Sub

    Private Sub frmUpdateSecurities_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown

        MetaDataDatabaseDownloadComplete = False
        ThreadCompletedfrmUS = False
        Application.DoEvents()

        pctRoll.Visible = False
        pctMove.Visible = True
        Application.DoEvents()

        TPEODD = New System.Threading.Thread(AddressOf ThreadProcStep1Download)
        If TPEODD.IsAlive Then TPEODD.Abort(TPEODD.IsAlive)
        TPEODD.Start()
        Application.DoEvents()

        ' Closes at once if the worker has already finished.
        If TPEODD.IsAlive = False Then Me.Close()
        Application.DoEvents()

    End Sub

    Private Sub ThreadProcStep1Download()

        ' The worker never touches controls; it sets shared flags and strings that Timer1 and
        ' Timer2 apply on the UI thread.
        FullUpdationCompleted = False

        CalledFromFrmMain = True

        HideControlBox = False
        Step1()
        Application.DoEvents()

        Step2()
        Application.DoEvents()

        Step3()
        Application.DoEvents()

        ShowGraphics2 = True

        ' Timer2 only ever removes the control box, so setting this back to False later does not
        ' restore it.
        HideControlBox = True
        Step4()
        Application.DoEvents()

        Step5()
        Application.DoEvents()

        Step6()
        Application.DoEvents()

        HideControlBox = False

        CalledFromFrmMain = False

        MetaDataDatabaseDownloadComplete = True

        ' Set last, so Timer1 closes the form only after every step and flag above is done.
        ThreadCompletedfrmUS = True

    End Sub


    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick

        If ThreadCompletedfrmUS = True Then Me.Close()

        If ShowGraphics2 = True Then
            Graphics2()
            ShowGraphics2 = False
        End If

        If LSTUpdationDT <> "" Then
            frmMain.txtUpdatedUpto.Text = LSTUpdationDT
        End If

    End Sub

    ' Needed to delegate call to UI thread
    Delegate Sub SetMainTextCallback(ByVal [text] As String)
    Delegate Sub SetCenterTextCallback(ByVal [text] As String)
    Delegate Sub SetSubTextCallback(ByVal [text] As String)

    Sub SetMainText(ByVal [text] As String)
        ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the creating thread.
        ' If they are different, then you have to marshal the call.
        If lblMain.InvokeRequired Then
            Dim d As New SetMainTextCallback(AddressOf SetMainText)
            Me.Invoke(d, New Object() {[text]})
        Else
            lblMain.Text = [text]
        End If
    End Sub

    Sub SetCenterText(ByVal [text] As String)
        ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the creating thread.
        ' If they are different, then you have to marshal the call.
        If lblCenter.InvokeRequired Then
            Dim d As New SetCenterTextCallback(AddressOf SetCenterText)
            Me.Invoke(d, New Object() {[text]})
        Else
            lblCenter.Text = [text]
        End If
    End Sub

    Sub SetSubText(ByVal [text] As String)
        ' InvokeRequired compares the thread ID of the calling thread to the thread ID of the creating thread.
        ' If they are different, then you have to marshal the call.
        If lblSub.InvokeRequired Then
            Dim d As New SetSubTextCallback(AddressOf SetSubText)
            Me.Invoke(d, New Object() {[text]})
        Else
            lblSub.Text = Trim([text])
        End If
    End Sub

    Private Sub Timer2_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer2.Tick

        ' An empty string hides the label instead of showing blank text.
        If TextMain <> "" Then
            SetMainText(TextMain)
            lblMain.Visible = True
        Else
            lblMain.Visible = False
        End If

        If TextCenter <> "" Then
            SetCenterText(TextCenter)
            lblCenter.Visible = True
        Else
            lblCenter.Visible = False
        End If

        If TextSub <> "" Then
            SetSubText(TextSub)
            lblSub.Visible = True
        Else
            lblSub.Visible = False
        End If

        If HideControlBox = True Then
            If Me.ControlBox = True Then Me.ControlBox = False
        End If

    End Sub

    Private Sub Timer3_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer3.Tick

        ' This flag is reset on every tick and is True only just after a request has been handled.
        inetGetINDICESCompleted = False

        If inetSNM <> "" Then
            ' The request is copied and cleared before the call, so it is taken only once even if
            ' the timer ticks again while GetIndicesData runs.
            Dim tmpSNM As String = inetSNM
            inetSNM = ""

            GetIndicesData(tmpSNM, inetFromDate, inetToDate)

            inetGetINDICESCompleted = True
        End If

    End Sub
 
    Private Sub Inet1_StateChanged(ByVal sender As Object, ByVal e As AxInetCtlsObjects.DInetEvents_StateChangedEvent) Handles Inet1.StateChanged


        Dim page As String
        Dim errHeader As String
        Dim Chunk As Object
        Dim Done As Boolean
        Dim Data1 As System.IO.StreamWriter

        Select Case e.state
            Case 12         'Response Completed
                'There are only certain headers allowed in this object.  
                'See winInet's HTTPQueryInfo section in the MSDN documentation for more info
                errHeader = Split(Inet1.GetHeader, vbCrLf)(0)
                ' Or evaluates both tests and matches 401 or 407 in the status line, the first
                ' header line; after the message the page is still read and appended.
                If InStr(1, errHeader, "407", CompareMethod.Text) _
                  Or InStr(1, errHeader, "401", CompareMethod.Text) Then _
                  MsgBox("Access is denied. Try adding a Username and Password")
                page = ""
                Done = False
                'Use a flag (Done) to ensure complete download
                Chunk = Inet1.GetChunk(1024)
                ' Reads 1024-character chunks until an empty chunk comes back; a 2500-character
                ' page arrives as 1024, 1024 and 452, and then an empty chunk ends the loop.
                Do Until Done
                    page = page & Chunk
                    Chunk = Inet1.GetChunk(1024)
                    If Len(Chunk) = 0 Then Done = True
                Loop
                ' Opens in append mode, so each completed response adds its whole page plus a line
                ' break to the end of NameForCSVFile.
                Data1 = My.Computer.FileSystem.OpenTextFileWriter(NameForCSVFile, True)
                Data1.WriteLine(page)
                Application.DoEvents()
                Data1.Close()
            Case Else
        End Select

    End Sub

End Class
