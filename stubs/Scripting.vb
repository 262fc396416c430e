' Stand-in for the COM library Scripting (Microsoft Scripting Runtime): the Dictionary that Data.vb
' fills with form fields. Keys and items come back in the order they were added.
Namespace Global.Scripting

    Public Interface Dictionary
        Sub Add(ByVal Key As Object, ByVal Item As Object)
        ReadOnly Property Count() As Integer
        Function Keys() As Object()
        Function Items() As Object()
    End Interface

    Public Class DictionaryClass
        Implements Dictionary

        Private ReadOnly KeyList As New ArrayList
        Private ReadOnly ItemList As New ArrayList

        Public Sub Add(ByVal Key As Object, ByVal Item As Object) Implements Dictionary.Add
            If KeyList.Contains(Key) Then Throw New ArgumentException("This key is already associated with an element of this collection")
            KeyList.Add(Key)
            ItemList.Add(Item)
        End Sub

        Public ReadOnly Property Count() As Integer Implements Dictionary.Count
            Get
                Return KeyList.Count
            End Get
        End Property

        Public Function Keys() As Object() Implements Dictionary.Keys
            Return KeyList.ToArray()
        End Function

        Public Function Items() As Object() Implements Dictionary.Items
            Return ItemList.ToArray()
        End Function
    End Class

End Namespace
