' Keeps an ordered list of Portfolio objects, either added ready-made or opened from a folder, and
' returns them by position or by folder path; Option Compare Text makes the path lookup ignore
' case.
Option Compare Text

<ComClass()> Public Class PortfolioGroup

    Private tab As New ArrayList
    ReadOnly Property Portfolio(ByVal index As Integer) As Portfolio
        Get
            Return tab.Item(index)
        End Get
    End Property

    ReadOnly Property Portfolio(ByVal dir As String) As Portfolio
        Get
            For i As Integer = 0 To tab.Count - 1
                ' Portfolio paths always end in a backslash, so look up data\ rather than data;
                ' Nothing is returned when no portfolio matches.
                If tab.Item(i).path = dir Then
                    Return tab.Item(i)
                End If
            Next

            Return Nothing
        End Get
    End Property

    ReadOnly Property Count() As Integer
        Get
            Return tab.Count
        End Get
    End Property

    Sub add(ByRef portf As Portfolio)
        tab.Add(portf)
    End Sub

    Sub add(ByVal Path As String, ByVal IsExisting As Boolean)
        Dim port As New Portfolio(Path, IsExisting)
        tab.Add(port)
    End Sub

    Sub Remove(ByVal index As Integer)
        tab.RemoveAt(index)
    End Sub

End Class
