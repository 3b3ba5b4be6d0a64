''' <summary>
''' A List(Of T) rendered as text. ToSecuence joins item ToString values with the separator placed
''' only between items. ToSet uses ", " inside parentheses, so 1, 2, 3 gives "(1, 2, 3)" and an
''' empty list gives "()".
''' </summary>
Public Class clsBoxListSet(Of T)
    Inherits List(Of T)

    Private mySeparador As String = ", "
    Private myLimitadorL As String = "("
    Private myLimitadorR As String = ")"

    Public Function ToSet() As String
        Return myLimitadorL & ToSecuence(mySeparador) & myLimitadorR
    End Function

    Public Function ToSecuence(ByVal strSeparator As String) As String
        Dim sbuX As New System.Text.StringBuilder
        For itemX As Int32 = 0 To Me.Count - 1
            If itemX > 0 Then sbuX.Append(strSeparator)
            sbuX.Append(Me.Item(itemX).ToString)
        Next
        Return sbuX.ToString
    End Function
End Class
