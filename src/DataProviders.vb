' Names the quote data services as values of an enum nested in a COM-visible class.
Option Compare Text
Option Explicit On

<Microsoft.VisualBasic.ComClass()> Public Class DataProviders


    ''' <summary>
    ''' Members take the values 0 to 3 in the order declared.
    ''' </summary>
    Public Enum Service

        YahooEOD
        BSEEOD
        YahooIntraday
        GoogleEOD

    End Enum

End Class
