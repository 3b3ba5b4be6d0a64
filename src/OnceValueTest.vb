''' <summary>
''' Read-only pairing of a wrapped OnceValue(Of T), whose value Value reads through, and a Boolean
''' flag.
''' </summary>
Public Structure OnceValueTest(Of T)
    Private myOnceValue As OnceValue(Of T)
    Private myTest As Boolean
    Public ReadOnly Property Value() As T
        Get
            Return myOnceValue.Value
        End Get
    End Property
    Public ReadOnly Property [Test]() As Boolean
        Get
            Return myTest
        End Get
    End Property
End Structure
