Imports System.Reflection

''' <summary>
''' Drives the windows a job opens, as a user would: a timer on the job's own thread shows the
''' newest visible window to each step in turn; a step that fits it hands back what to do there.
''' </summary>
Public Module Ui
    Public Delegate Function Stepper(ByVal top As Form) As Action

    Public Sub Drive(ByVal job As Action, ByVal ParamArray steps As Stepper())
        Dim queue As New Queue(Of Stepper)(steps)
        Dim failure As Exception = Nothing
        Dim started As DateTime = Now
        Dim pending As Boolean = False
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                Dim top As Form = TopForm()
                If top Is Nothing OrElse pending Then Return
                If failure Is Nothing AndAlso queue.Count > 0 AndAlso (Now - started).TotalSeconds < 60 Then
                    Dim act As Action = queue.Peek()(top)
                    If act Is Nothing Then Return
                    queue.Dequeue()
                    ' Done from the message loop, not inside the tick (Mono fires no tick while one
                    ' runs), so that the steps after it can drive a dialog it opens.
                    pending = True
                    top.BeginInvoke(New Action(
                        Sub()
                            pending = False
                            Try
                                act()
                            Catch ex As Exception
                                If failure Is Nothing Then failure = ex
                            End Try
                        End Sub))
                ElseIf top.Modal Then
                    ' Something went wrong: end the job rather than hang.
                    If failure Is Nothing Then failure = New Exception("window left open: " & top.Text & " " & MessageText(top))
                    top.DialogResult = DialogResult.Cancel
                ElseIf failure IsNot Nothing Then
                    ' A window the failed step left open, such as a progress window, hides the
                    ' dialog beneath it.
                    top.Hide()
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
                   If text Is Nothing Then Return Nothing
                   Return Sub()
                              Assert.Contains(expected, text)
                              If seen IsNot Nothing Then seen.Add(text)
                              top.DialogResult = result
                          End Sub
               End Function
    End Function

    ''' <summary>A step on the newest window of type T (with this title, where one is given).</summary>
    Public Function OnForm(Of T As Form)(ByVal act As Action(Of T), Optional ByVal title As String = Nothing) As Stepper
        Return Function(top As Form)
                   If Not TypeOf top Is T OrElse (title IsNot Nothing AndAlso top.Text <> title) Then Return Nothing
                   Return Sub() act(CType(top, T))
               End Function
    End Function

    ''' <summary>A step that picks this file in the open-file dialog (Mono draws it as a form of its own).</summary>
    Public Function ChooseFile(ByVal path As String) As Stepper
        Return Function(top As Form)
                   If top.GetType().Name <> "DialogForm" Then Return Nothing
                   Return Sub()
                              Find(Of ComboBox)(top, Function(c) c.GetType() Is GetType(ComboBox) AndAlso c.DropDownStyle = ComboBoxStyle.DropDown).Text = path
                              Find(Of Button)(top, Function(b) b.Text.Replace("&", "") = "Open").PerformClick()
                          End Sub
               End Function
    End Function

    Public Sub Click(ByVal owner As Control, ByVal text As String)
        Dim target As Button = Find(Of Button)(owner, Function(b) b.Text = text)
        Assert.NotNull(target)
        target.PerformClick()
    End Sub

    ''' <summary>Clicks the dialog's menu item with this text.</summary>
    Public Sub Menu(ByVal owner As Form, ByVal text As String)
        owner.Menu.MenuItems(0).MenuItems.Cast(Of MenuItem).First(Function(m) m.Text = text).PerformClick()
    End Sub

    Public Function Find(Of T As Control)(ByVal parent As Control, ByVal match As Func(Of T, Boolean)) As T
        For Each child As Control In parent.Controls
            If TypeOf child Is T AndAlso match(CType(child, T)) Then Return CType(child, T)
            Dim inner As T = Find(Of T)(child, match)
            If inner IsNot Nothing Then Return inner
        Next
        Return Nothing
    End Function
End Module
