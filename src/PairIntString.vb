''' <summary>
''' Immutable integer-and-string pair set by the constructor. ToString returns the string, so a
''' combo box lists the text while itemInt stays reachable on the selected item.
''' </summary>
Public Class PairIntString ' en uso para cargar combos
    Private myInt As Int32
    Private myString As String
    Public ReadOnly Property itemInt() As Integer
        Get
            Return myInt
        End Get
    End Property
    Public ReadOnly Property itemString() As String
        Get
            Return myString
        End Get
    End Property
    Public Sub New(ByVal intX As Int32, ByVal strX As String)
        myInt = intX
        myString = strX
    End Sub
    Public Overrides Function ToString() As String
        Return itemString()
    End Function
End Class
