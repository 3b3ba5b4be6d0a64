''' <summary>
''' Holds a value of T set only by its constructor, exposed read-only.
''' </summary>
Public Structure OnceValue(Of T)
    Sub New(ByVal Value As T)
        myValue = Value
    End Sub
    Private myValue As T
    Public ReadOnly Property Value() As T
        Get
            Return myValue
        End Get
    End Property
End Structure
