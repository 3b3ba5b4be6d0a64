Imports System.Reflection

''' <summary>
''' Drives the windows a job opens, as a user would: a timer on the job's own thread hands the
''' newest visible window to each step in turn, until the step says it has acted on it.
''' </summary>
Public Module Ui
    Public Delegate Function Stepper(ByVal top As Form) As Boolean

    Public Sub Drive(ByVal job As Action, ByVal ParamArray steps As Stepper())
        Dim queue As New Queue(Of Stepper)(steps)
        Dim failure As Exception = Nothing
        Dim started As DateTime = Now
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim top As Form = TopForm()
                If top Is Nothing Then Return
                If failure Is Nothing AndAlso queue.Count > 0 AndAlso (Now - started).TotalSeconds < 60 Then
                    Try
                        If queue.Peek()(top) Then queue.Dequeue()
                    Catch ex As Exception
                        failure = ex
                    End Try
                ElseIf top.Modal Then
                    ' Something went wrong: end the job rather than hang.
                    If failure Is Nothing Then failure = New Exception("window left open: " & top.Text & " " & MessageText(top))
                    top.DialogResult = DialogResult.Cancel
                End If
            End Sub
        timer.Start()
        Try
            job()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Assert.True(queue.Count = 0, queue.Count & " steps not taken")
    End Sub

    Public Function TopForm() As Form
        For i As Integer = Application.OpenForms.Count - 1 To 0 Step -1
            If Application.OpenForms(i).Visible Then Return Application.OpenForms(i)
        Next
        Return Nothing
    End Function

    ''' <summary>The text of a message box (Mono's MessageBoxForm keeps it in a private field).</summary>
    Public Function MessageText(ByVal box As Form) As String
        Dim field As FieldInfo = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
        If field Is Nothing Then Return Nothing
        Return CStr(field.GetValue(box))
    End Function

    ''' <summary>A step that answers the message box whose text holds expected.</summary>
    Public Function Answer(ByVal expected As String, ByVal result As DialogResult, Optional ByVal seen As List(Of String) = Nothing) As Stepper
        Return Function(top As Form)
                   Dim text As String = MessageText(top)
                   If text Is Nothing Then Return False
                   Assert.Contains(expected, text)
                   If seen IsNot Nothing Then seen.Add(text)
                   top.DialogResult = result
                   Return True
               End Function
    End Function

    ''' <summary>A step that acts on the first window of type T.</summary>
    Public Function OnForm(Of T As Form)(ByVal act As Action(Of T)) As Stepper
        Return Function(top As Form)
                   If Not TypeOf top Is T Then Return False
                   act(CType(top, T))
                   Return True
               End Function
    End Function

    ''' <summary>Clicks the button with this text once the step has returned, as a user's click comes.</summary>
    Public Sub Click(ByVal owner As Control, ByVal text As String)
        Dim target As Button = Find(Of Button)(owner, Function(b) b.Text = text)
        Assert.NotNull(target)
        owner.BeginInvoke(New Action(AddressOf target.PerformClick))
    End Sub

    ''' <summary>Clicks the dialog's menu item with this text.</summary>
    Public Sub Menu(ByVal owner As Form, ByVal text As String)
        Dim target As MenuItem = owner.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = text)
        owner.BeginInvoke(New Action(AddressOf target.PerformClick))
    End Sub

    ''' <summary>A step that picks this file in the open-file dialog (Mono draws it as a form of its own).</summary>
    Public Function ChooseFile(ByVal path As String) As Stepper
        Return Function(top As Form)
                   If top.GetType().Name <> "DialogForm" Then Return False
                   Find(Of ComboBox)(top, Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                   Click(top, Find(Of Button)(top, Function(b) b.Text.Replace("&", "") = "Open").Text)
                   Return True
               End Function
    End Function

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso match(CType(child, T)) Then Return CType(child, T)
            Dim inner As T = Find(Of T)(child, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Module
