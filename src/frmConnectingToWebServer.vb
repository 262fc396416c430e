''' <summary>
''' Please-wait window shown while the program talks to the web servers; lblMsg says what it does.
''' </summary>
Public Class frmConnectingToWebServer

End Class
