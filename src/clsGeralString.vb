Imports System.Text
Module clsGeralString
    Public Function RemoveAccents(ByVal cString As String) As String
        Dim bytEncode As Byte()
        Dim chars As Char()
        Dim result As String = ""

        ' Accents are split off their letters (FormD) and dropped first, so "é" gives "e". The ASCII
        ' encoding turns every other non-ASCII character into "?", so DEL (127) is the only
        ' character dropped.
        bytEncode = System.Text.Encoding.ASCII.GetBytes(cString.Normalize(NormalizationForm.FormD).Where(Function(c) Globalization.CharUnicodeInfo.GetUnicodeCategory(c) <> Globalization.UnicodeCategory.NonSpacingMark).ToArray())

        chars = System.Text.Encoding.ASCII.GetChars(bytEncode)

        For Each d As Char In chars
            If AscW(d) < 127 Then
                result += d
            Else
                If AscW(d) > 128 Then
                    result += "_"
                End If
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Counts non-overlapping matches: "a,b,c" with "," gives (5 - 3) / 1 = 2. An empty search
    ''' throws.
    ''' </summary>
    Public Function getCount(ByVal source As String, ByVal search As String) As Integer
        Return (source.Length - source.Replace(search, String.Empty).Length) / search.Length
    End Function
End Module
