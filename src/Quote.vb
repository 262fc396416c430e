' Holds one price record, a date plus optional time and open, high, low, close, interest and
' volume as Single, and supplies QuoteComparer for ordering records.
Option Compare Text

<ComClass()> Public Class Quote
    Public QDate As Date
    Public QTime As Single
    Public QOpen As Single
    Public QHigh As Single
    Public QLow As Single
    Public QClose As Single
    Public QInterest As Single
    Public QVolume As Single

    ''' <summary>
    ''' This form leaves QTime at 0; the ByRef arguments are only read.
    ''' </summary>
    Sub New(ByRef qdate As Date, ByRef qopen As Single, ByRef qhigh As Single, ByRef qlow As Single, ByRef qclose As Single, _
            ByRef qinterest As Single, ByRef qvolume As Single)
        Me.QDate = qdate
        Me.QOpen = qopen
        Me.QHigh = qhigh
        Me.QLow = qlow
        Me.QClose = qclose
        Me.QInterest = qinterest
        Me.QVolume = qvolume
    End Sub

    Sub New(ByRef qdate As Date, ByRef qtime As Single, ByRef qopen As Single, ByRef qhigh As Single, ByRef qlow As Single, ByRef qclose As Single, _
            ByRef qinterest As Single, ByRef qvolume As Single)
        Me.QDate = qdate
        Me.QTime = qtime
        Me.QOpen = qopen
        Me.QHigh = qhigh
        Me.QLow = qlow
        Me.QClose = qclose
        Me.QInterest = qinterest
        Me.QVolume = qvolume
    End Sub

    ReadOnly Property GetQDate() As Date
        Get
            Return Me.QDate
        End Get
    End Property
    ReadOnly Property GetQTime() As Single
        Get
            Return Me.QTime
        End Get
    End Property
    ''' <summary>
    ''' The Get properties from here on return String, so each Single is converted to text with the
    ''' current culture's number format.
    ''' </summary>
    ReadOnly Property GetQOpen() As String
        Get
            Return Me.QOpen
        End Get
    End Property
    ReadOnly Property GetQHigh() As String
        Get
            Return Me.QHigh
        End Get
    End Property
    ReadOnly Property GetQLow() As String
        Get
            Return Me.QLow
        End Get
    End Property
    ReadOnly Property GetQClose() As String
        Get
            Return Me.QClose
        End Get
    End Property
    ReadOnly Property GetQInterest() As String
        Get
            Return Me.QInterest
        End Get
    End Property
    ReadOnly Property GetQVolume() As String
        Get
            Return Me.QVolume
        End Get
    End Property

End Class


''' <summary>
''' Orders Quote objects for ArrayList.Sort or Array.Sort; the timeframe is fixed at construction.
''' </summary>
Public Class QuoteComparer : Implements IComparer
    Private QCtimeframe As String
    Sub New(ByVal timeframe As String)
        QCtimeframe = timeframe
    End Sub

    ''' <summary>
    ''' Both arguments must be Quote objects; DirectCast throws InvalidCastException otherwise.
    ''' </summary>
    Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements IComparer.Compare
        Dim QuoteX As Quote = DirectCast(x, Quote)
        Dim QuoteY As Quote = DirectCast(y, Quote)
        ' Option Compare Text lets i match as well; only this timeframe breaks date ties by time.
        If QCtimeframe = "I" Then
            If Date.Compare(QuoteX.QDate, QuoteY.QDate) = 0 Then
                ' Decimal.Compare returns -1, 0 or 1: on the same date, times 1.5 and 2 give -1.
                Return Decimal.Compare(QuoteX.QTime, QuoteY.QTime)
            Else
                Return Date.Compare(QuoteX.QDate, QuoteY.QDate)
            End If
        Else
            Return Date.Compare(QuoteX.QDate, QuoteY.QDate)
        End If
    End Function
End Class
