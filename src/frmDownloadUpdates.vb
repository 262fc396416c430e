Option Compare Text
Imports System.Data.SqlClient
Imports System.Threading
Imports ADODB
Imports Microsoft.Win32
Imports scripting
Imports Ionic.Zip
''' <summary>
''' Form that fetches one file on a background thread. Module1.DownloadingDatabaseFromServer chooses
''' between the database and the setup download, and a timer shows progress and closes the form when
''' the thread finishes.
''' </summary>
Public Class frmDownloadUpdates

    Private WithEvents DNLD As New cDownload("", "C:\", "", 80, "", "", True)
    ''' <summary>
    ''' Written by DNLDProgress when the downloader raises progress events, and read by Timer1_Tick
    ''' to build the label text.
    ''' </summary>
    Private DNLDPercent As Integer = 0
    Private TPDBD As New Thread(AddressOf ThreadProcDatabaseDownload)
    ''' <summary>
    ''' Shared flag set when the download call returns and by FormClosing; Timer1_Tick closes the
    ''' form once it becomes True.
    ''' </summary>
    Private ThreadCompleted As Boolean = False

    Private Sub frmDownloadDatabase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing

        If Module1.DownloadingDatabaseFromServer Then
            Label1.Text = "Stopping Downloading Meta-Data® Database..."
            Me.Text = " Meta-Data® Database Downloader"
        Else
            Label1.Text = "Stopping Downloading Meta-Data® Updates..."
            Me.Text = " Meta-Data® Updates Downloader"
        End If

        My.Application.DoEvents()

        ' A worker that is still running is aborted, and the loop below waits for it to end before
        ' DNLD is released, so the downloader is not dropped while the thread is using it.
        If TPDBD.IsAlive Then
            TPDBD.Abort(TPDBD.IsAlive)
        End If

        Do Until TPDBD.IsAlive = False
            'Do Nothing
        Loop
        My.Application.DoEvents()

        ThreadCompleted = True

        DNLD = Nothing

    End Sub

    Private Sub frmDownloadDatabase_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        ' Reset before the worker starts so a value left by an earlier run cannot signal success;
        ' only a successful DownloadFile sets it to True.
        Module1.MetaDataUpdatesDownloadComplete = False

        My.Application.DoEvents()

        My.Application.DoEvents()
        TPDBD.Start()

        My.Application.DoEvents()

        ' If the thread has already ended right after Start, the form closes at once instead of
        ' waiting for the timer.
        If TPDBD.IsAlive = False Then
            Close()
        End If
        My.Application.DoEvents()
    End Sub

    Private Sub DNLDProgress(ByVal lngMin As Long, ByVal lngMax As Long, ByVal lngValue As Long, ByVal lngBytesLeft As Long, ByVal dblBytesPerSecond As Double, ByVal dblSecondsLeft As Double) Handles DNLD.DownloadProgress
        ' Percent of bytes received: with lngMax 200000 and lngBytesLeft 50000, (150000 * 100) /
        ' 200000 gives 75. When lngMax is zero, the last percent is kept.
        If lngMax > 0 Then DNLDPercent = ((lngMax - lngBytesLeft) * 100) / lngMax
    End Sub

    Private Sub ThreadProcDatabaseDownload()
        Dim x As Integer
        Dim sBuf1 As String
        Dim sBuf2 As String

        ' The database branch saves to Module1.MetaDataDatabase, and the other branch saves to
        ' Module1.MetaDataUpdates.
        If Module1.DownloadingDatabaseFromServer Then
            DNLD.OverwriteIfFilesExist = True
            Module1.MetaDataUpdatesDownloadComplete = False

            My.Application.DoEvents()

            If DNLD.DownloadFile(Module1.MetaDataDatabase, "https:\\www.updates-server.example\download\Meta-Data_DB_EOD.exe", True, 100000, x, sBuf1, sBuf2) Then
                My.Application.DoEvents()

                Module1.MetaDataUpdatesDownloadComplete = True

            End If

            ' Set whether or not the download succeeded, so the form closes in both cases;
            ' MetaDataUpdatesDownloadComplete tells the two apart.
            ThreadCompleted = True
        Else
            DNLD.OverwriteIfFilesExist = True
            Module1.MetaDataUpdatesDownloadComplete = False

            My.Application.DoEvents()

            Module1.MetaDataDatabase = My.Computer.FileSystem.SpecialDirectories.Desktop & "\Meta-Data_Setup.exe"

            If DNLD.DownloadFile(Module1.MetaDataUpdates, "https:\\www.updates-server.example\download\Meta-Data_Setup.exe", True, 100000, x, sBuf2, sBuf1) Then
                My.Application.DoEvents()

                Module1.MetaDataUpdatesDownloadComplete = True

            End If

            ThreadCompleted = True

        End If
    End Sub

    Private Sub frmDownloadDatabase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        My.Application.DoEvents()

        If Module1.DownloadingDatabaseFromServer Then
            Label1.Text = "Downloading Meta-Data® Database..."
            Me.Text = " Meta-Data® Database Downloader"
        Else
            Label1.Text = "Downloading Meta-Data® Updates..."
            Me.Text = " Meta-Data® Updates Downloader"
        End If

    End Sub

    ''' <summary>
    ''' The label is refreshed from the shared percent on each tick instead of being updated
    ''' directly from the worker thread.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If Module1.DownloadingDatabaseFromServer Then
            Label1.Text = "Downloading Meta-Data® Database... ( " & DNLDPercent & "% Completed )"
        Else
            Label1.Text = "Downloading Meta-Data® Updates... ( " & DNLDPercent & "% Completed )"
        End If

        If ThreadCompleted Then
            Me.Close()
        End If
    End Sub

    Private Sub frmDownloadDatabase_GotFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.GotFocus
        pctMove.Refresh()
        My.Application.DoEvents()
    End Sub
End Class
