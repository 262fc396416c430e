' Stand-ins for the Windows DLL calls of Module1 (kernel32 Sleep and GetSystemDirectory, and the
' GetSystemPowerStatus behind SystemInformation.PowerStatus, which Mono does not implement).
' GetSystemDirectory answers the program's system folder (where winmd.dat, winmdo.dat, mdsi.dat,
' mdu2.dat, mdsg and mcg live): the folder named by the environment variable META_DATA_SYSDIR,
' else the program's own folder.
Partial Module Module1

    Public Sub Sleep(ByVal dwMilliseconds As Long)
        System.Threading.Thread.Sleep(CInt(dwMilliseconds))
    End Sub

    Private Function SystemFolder() As String
        Dim SysDir As String = Environment.GetEnvironmentVariable("META_DATA_SYSDIR")
        If SysDir = "" Then SysDir = AppDomain.CurrentDomain.BaseDirectory
        Return SysDir.TrimEnd("\"c, "/"c)
    End Function

    Private Function GetSystemDirectory(ByRef lpBuffer As String, ByVal nSize As Long) As Long
        Dim SysDir As String = SystemFolder()
        If SysDir.Length >= nSize Then Return SysDir.Length + 1
        lpBuffer = SysDir & Mid(lpBuffer, SysDir.Length + 1)
        Return SysDir.Length
    End Function

    Public Function GetSystemDirectory(ByVal Buffer As System.Text.StringBuilder, ByVal Size As Integer) As Long
        Dim SysDir As String = SystemFolder()
        If SysDir.Length >= Size Then Return SysDir.Length + 1
        Buffer.Length = 0
        Buffer.Append(SysDir)
        Return SysDir.Length
    End Function

    ' CheckForBattery's SystemInformation.PowerStatus: the first battery of Linux's
    ' /sys/class/power_supply (its capacity, and off line while it discharges); on line without one.
    Private Class PowerStatus
        Public PowerLineStatus As PowerLineStatus = PowerLineStatus.Online
        Public BatteryLifePercent As Single = 1
    End Class

    Private Class SystemInformation
        Public Shared ReadOnly Property PowerStatus As Module1.PowerStatus
            Get
                Dim Status As New Module1.PowerStatus
                Dim Supplies As String() = If(IO.Directory.Exists("/sys/class/power_supply"), IO.Directory.GetDirectories("/sys/class/power_supply"), New String() {})
                For Each Supply As String In Supplies.Where(Function(S) IO.File.Exists(S & "/capacity")).Take(1)
                    Status.BatteryLifePercent = CSng(IO.File.ReadAllText(Supply & "/capacity").Trim()) / 100
                    If IO.File.ReadAllText(Supply & "/status").Trim() = "Discharging" Then Status.PowerLineStatus = PowerLineStatus.Offline
                Next
                Return Status
            End Get
        End Property
    End Class

End Module
