' Runs one security's update on its own thread, which the caller must Start. The constructor picks
' a thread that calls Metafile.Update and saves, or, when the security is already up to date and
' the 20-minute option is off, one that just reports zero quotes. UpdateState is -1 until the
' thread runs, 1 while working and 0 when done; Portfolio.UpdateThreaded polls it and then reads
' UpdateCount.
Option Compare Text

Friend Class SUTC

    Private State As Integer = -1 'current state of the thread -1=non started,0=no update, 1=updating, 2=updated
    Public Thread As Threading.Thread
    Private Sec As Metafile
    Private Serv As DataProviders.Service
    Friend UpdateCount As Integer = -1 'number of quotes added
    Private AdjustSplits As Boolean = False
    Private Use20min As Boolean = False
    ReadOnly Property UpdateState() As Integer
        Get
            Return State
        End Get
    End Property

    Sub New(ByRef Security As Metafile, ByVal Service As DataProviders.Service, ByVal AdjustForSplits As Boolean, ByVal Use20Minutes As Boolean)
        Sec = Security
        Serv = Service
        AdjustSplits = AdjustForSplits
        Use20min = Use20Minutes
        If Sec.IsUpToDate And Not Use20min Then
            Thread = New Threading.Thread(AddressOf AllreadyUpToDate)
        Else
            Thread = New Threading.Thread(AddressOf work)
        End If
    End Sub

    Private Sub work()
        Threading.Interlocked.Exchange(State, 1)
        ' UpdateCount is stored before State returns to 0, so a poller that sees 0 reads the final
        ' count.
        Threading.Interlocked.Exchange(UpdateCount, Sec.Update(Serv, AdjustSplits, Use20min))
        Sec.Save(True, "")
        Threading.Interlocked.Exchange(State, 0)
    End Sub

    Private Sub AllreadyUpToDate()
        Threading.Interlocked.Exchange(State, 1)
        Threading.Interlocked.Exchange(UpdateCount, 0)
        Threading.Interlocked.Exchange(State, 0)
    End Sub
End Class
