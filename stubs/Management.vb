' Stand-in for System.Management (WMI) off Windows. clsBoxKeyCode asks WMI for Win32_Processor's
' ProcessorId and Win32_BIOS's SerialNumber; WMI is a Windows service that can't be had here, and
' Mono's System.Management throws NotImplementedException. These classes answer the queried class
' from what Linux shows a program of this machine, with an empty value where it doesn't tell.
' Only the members clsBoxKeyCode calls are here.
Namespace Global.System.Management
    Public Class ManagementObjectSearcher
        Private ReadOnly myClassName As String

        ''' <summary>Takes the class from a "Select * from Class" query.</summary>
        Public Sub New(ByVal queryString As String)
            myClassName = queryString.Trim().Split(" "c).Last()
        End Sub

        Public Function [Get]() As ManagementObjectCollection
            Dim properties As New List(Of PropertyData)
            Select Case myClassName.ToLowerInvariant()
                Case "win32_processor"
                    ' The first processor's identity in /proc/cpuinfo: vendor, family, model, stepping.
                    Dim cpu As String() = ReadFile("/proc/cpuinfo").Split({vbLf & vbLf}, StringSplitOptions.None)(0).Split(CChar(vbLf))
                    Dim fields As New List(Of String)
                    For Each key As String In {"vendor_id", "cpu family", "model", "stepping"}
                        Dim line As String = cpu.FirstOrDefault(Function(l) l.Split(":"c)(0).Trim() = key)
                        If line IsNot Nothing Then fields.Add(line.Substring(line.IndexOf(":"c) + 1).Trim())
                    Next
                    properties.Add(New PropertyData("ProcessorId", String.Join("-", fields)))
                Case "win32_bios"
                    properties.Add(New PropertyData("SerialNumber", ReadFile("/sys/class/dmi/id/product_serial").Trim()))
            End Select
            Return New ManagementObjectCollection({New ManagementObject(properties)})
        End Function

        ''' <summary>The file's text, or "" where it is missing or not readable.</summary>
        Private Shared Function ReadFile(ByVal path As String) As String
            Try
                Return IO.File.ReadAllText(path)
            Catch ex As Exception When TypeOf ex Is IO.IOException OrElse TypeOf ex Is UnauthorizedAccessException
                Return ""
            End Try
        End Function
    End Class

    Public Class ManagementObjectCollection
        Inherits Collections.ObjectModel.ReadOnlyCollection(Of ManagementObject)

        Friend Sub New(ByVal items As IList(Of ManagementObject))
            MyBase.New(items)
        End Sub
    End Class

    Public Class ManagementObject
        Public ReadOnly Properties As IEnumerable(Of PropertyData)

        Friend Sub New(ByVal properties As IEnumerable(Of PropertyData))
            Me.Properties = properties
        End Sub
    End Class

    Public Class PropertyData
        Public ReadOnly Name As String
        Public ReadOnly Value As Object

        Friend Sub New(ByVal name As String, ByVal value As Object)
            Me.Name = name
            Me.Value = value
        End Sub
    End Class
End Namespace
