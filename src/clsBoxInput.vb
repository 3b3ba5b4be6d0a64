''' <summary>
''' Builds a modal input dialog at run time: each fnAdd call creates an input control with its
''' caption inside grpMain, and fnHeightRequest stacks the rows top to bottom by handing out the
''' next free vertical position. Values sit in the right half of the group box, and captions are
''' right-aligned in the left half. Callers add inputs and their items first, then call fnShow or
''' fnShowOkCancel, which sizes the form from the accumulated height and blocks until the dialog
''' closes. The fnGet functions then read the controls back by Name. Lines registered by
''' fnAddReference are kept in myReference and drawn on every paint of grpMain.
''' </summary>
Public Class clsBoxInput
    Inherits frmBoxInput
#Region "atributos"
    ''' <summary>
    ''' Gap in pixels between stacked rows, and between the midline of grpMain and each control or
    ''' caption.
    ''' </summary>
    Private myMargin As Byte = 5
    ''' <summary>
    ''' Layout cursor: the Top the next added row receives, advanced only through fnHeightRequest.
    ''' </summary>
    Private myHeightNext As Integer = 20
    ''' <summary>
    ''' One line per fnAddReference call, replayed by grpMain_paint.
    ''' </summary>
    Private myReference As New List(Of stcPairPenLine)
    ''' <summary>
    ''' A pen plus the two end points of a line, in grpMain coordinates.
    ''' </summary>
    Private Structure stcPairPenLine
        Public Pen As Pen
        Public X1 As Integer, X2 As Integer
        Public Y1 As Integer, Y2 As Integer
        Public Sub New(ByVal pen As Pen, ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
            Me.Pen = pen
            Me.X1 = x1
            Me.Y1 = y1
            Me.X2 = x2
            Me.Y2 = y2
        End Sub
    End Structure
#End Region
#Region "metodos"
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal bytWidthPercent As Byte, ByVal bytHeightPercent As Byte)
        MyBase.New(bytWidthPercent, bytHeightPercent)
    End Sub
#Region "show"
    ''' <summary>
    ''' Focuses the first TextBox, ComboBox or RadioButton among grpMain's direct children, sizes
    ''' the form and shows it modally; the returned string is whatever the form's Tag holds once the
    ''' dialog closes.
    ''' </summary>
    Public Function fnShow(ByVal strFormTitle As String) As String
        With Me
            For Each obj As Control In .grpMain.Controls
                If TypeOf obj Is TextBox Or TypeOf obj Is ComboBox Or TypeOf obj Is RadioButton Then
                    obj.Select()
                    Exit For
                End If
            Next
            .Text = strFormTitle
            ' fnHeightRequest(0) returns the bottom of the last row plus its margin and advances
            ' the cursor by one more margin; the group's Top and three title heights are added on
            ' top of that.
            .Height = fnHeightRequest(0) + .grpMain.Top + (lblTitle.Height * 3)
            .StartPosition = FormStartPosition.CenterScreen
            .ShowDialog()
            Return .Tag.ToString
        End With
    End Function

    ''' <summary>
    ''' Adds the OK and Cancel buttons before showing, so the caller gets the same Tag-based result
    ''' as fnShow.
    ''' </summary>
    Public Function fnShowOkCancel(ByVal strFormTitle As String) As String
        Me.fnAddButtonOkCancel(False)
        Return Me.fnShow(strFormTitle)
    End Function
    Public Sub fnAddInputCombo(ByVal strId As String, ByVal strName As String)
        Dim objCombo As New ComboBox
        Dim objLabel As New Label
        AddHandler objCombo.KeyPress, AddressOf fnKeyEnter
        ' The combo must be added before the With block, because its position and width are
        ' computed from .Parent.Width; with a 300-pixel group box it gets Left 155 and Width 140.
        grpMain.Controls.Add(objCombo)
        With objCombo
            .Name = strId
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            ' DropDownList allows only listed items to be chosen, and Sorted orders items by their
            ' text rather than by insertion order.
            .DropDownStyle = ComboBoxStyle.DropDownList
            .AutoCompleteSource = AutoCompleteSource.ListItems
            .AutoCompleteMode = AutoCompleteMode.Suggest
            .Sorted = True
            .Visible = True
        End With
        grpMain.Controls.Add(objLabel)
        With objLabel
            .Text = strName
            .AutoSize = True
            ' Centres the caption vertically on the combo's row.
            .Top = CInt(objCombo.Top + (objCombo.Height / 2) - (.Height / 2))
            ' Right-aligns the caption so that it ends one margin to the left of the midline.
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
    End Sub
    ''' <summary>
    ''' Finds the combo by Name; because the list is sorted, the index is looked up after Add, so
    ''' the selection lands on the item's sorted position.
    ''' </summary>
    Public Sub fnAddInputComboItem(ByVal strId As String, ByVal objItem As Object, ByVal xxSelected As Boolean)
        Dim objCombo As ComboBox = grpMain.Controls(strId)
        objCombo.Items.Add(objItem)
        If xxSelected Then objCombo.SelectedIndex = objCombo.Items.IndexOf(objItem)
        objCombo = Nothing
    End Sub
    ''' <summary>
    ''' Selects an item already present in the named combo, which must exist under that Name.
    ''' </summary>
    Public Sub fnAddInputComboItemSelect(ByVal xxComboId As String, ByVal xxItemSelect As Object)
        Dim objCombo As ComboBox = grpMain.Controls(xxComboId)
        objCombo.SelectedItem = xxItemSelect
        objCombo = Nothing
    End Sub
    ''' <summary>
    ''' A Panel holds the radio group, so its buttons are mutually exclusive among themselves and
    ''' independent of other groups.
    ''' </summary>
    Public Sub fnAddInputRadio(ByVal strId As String, ByVal strName As String)
        Dim objContainer As New Panel
        Dim objLabel As New Label
        objContainer.Controls.Add(objLabel)
        grpMain.Controls.Add(objContainer)
        With objContainer
            .Name = strId
            .Text = strName
            ' With height zero, the panel takes only one margin from the cursor; each
            ' fnAddInputRadioItem then reserves its own row and grows the panel.
            .Height = 0
            .Top = fnHeightRequest(.Height)
            .Left = myMargin
            .Width = grpMain.Width - (2 * .Left)
            .Anchor = AnchorStyles.Top Or AnchorStyles.Left Or AnchorStyles.Right
            .Visible = True
        End With
        With objLabel
            .AutoSize = True
            .Text = strName
            .Top = .Height / 2
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
    End Sub
    Public Sub fnAddInputRadioItem(ByVal strId As String, ByVal strIdItem As String, ByVal strName As String, ByVal blnDefaultValue As Boolean)
        Dim objItem As New RadioButton
        AddHandler objItem.KeyPress, AddressOf fnKeyEnter
        grpMain.Controls(strId).Controls.Add(objItem)
        With objItem
            .Name = strIdItem
            .Text = strName
            .Checked = blnDefaultValue
            ' The cursor is in grpMain coordinates, so the panel's Top is subtracted to place the
            ' button inside the panel.
            .Top = fnHeightRequest(.Height) - .Parent.Top
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            .Visible = True
            ' Stretches the panel to enclose the newest button plus a margin.
            grpMain.Controls(strId).Height = .Top + .Height + myMargin
        End With
    End Sub
    ''' <summary>
    ''' Adds a caption and records a horizontal line across the right half at the caption's vertical
    ''' centre, for grpMain_paint to draw; returns the instance so calls can be chained.
    ''' </summary>
    Public Function fnAddReference(ByVal strId As String, ByVal strName As String, ByVal penReference As Pen) As clsBoxInput
        Dim objLabel As New Label
        grpMain.Controls.Add(objLabel)
        With objLabel
            .Name = strId
            .Text = strName
            .AutoSize = True
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
            Me.myReference.Add(New stcPairPenLine(penReference, CInt(.Parent.Width * 0.5) + myMargin, .Top + CInt(.Height * 0.5), .Parent.Width - myMargin, .Top + CInt(.Height * 0.5)))
        End With
        Return Me
    End Function
    Public Sub fnAddInputCheckbox(ByVal strId As String, ByVal strName As String, ByVal blnDefaultValue As Boolean)
        Dim objLabel As New Label
        Dim objCheck As New CheckBox
        AddHandler objCheck.KeyPress, AddressOf fnKeyEnter
        grpMain.Controls.Add(objCheck)
        With objCheck
            .Name = strId
            ' A blank text keeps the box clickable, while the caption sits in a separate label on
            ' the left.
            .Text = " "
            .Checked = blnDefaultValue
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            .Visible = True
        End With
        grpMain.Controls.Add(objLabel)
        With objLabel
            .Text = strName
            .AutoSize = True
            .Top = CInt(objCheck.Top + (objCheck.Height / 2) - (.Height / 2))
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
    End Sub
    ''' <summary>
    ''' Shared by the password, numeric, date and time variants, which adjust the TextBox it
    ''' returns.
    ''' </summary>
    Public Function fnAddInputText(ByVal strId As String, Optional ByVal strName As String = "", Optional ByVal strDefaultValue As String = "") As TextBox
        Dim objLabel As New Label
        Dim objTextbox As New TextBox
        AddHandler objTextbox.KeyPress, AddressOf fnKeyEnter
        grpMain.Controls.Add(objTextbox)
        With objTextbox
            .Name = strId
            .Text = strDefaultValue
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            .Visible = True
        End With
        grpMain.Controls.Add(objLabel)
        With objLabel
            .Text = strName
            .AutoSize = True
            .Top = CInt(objTextbox.Top + (objTextbox.Height / 2) - (.Height / 2))
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
        Return objTextbox
    End Function
    Public Sub fnAddInputTextPassword(ByVal strId As String, ByVal strName As String, ByVal strDefaultValue As String, ByVal passwordChar As Char)
        With fnAddInputText(strId, strName, strDefaultValue)
            .PasswordChar = passwordChar
        End With
    End Sub
    Public Function fnAddInputTextMultiline(ByVal strId As String, ByVal strName As String, ByVal strDefaultValue As String, ByVal textLinesCount As Integer, ByVal textMaxLength As Integer) As TextBox
        Dim objLabel As New Label
        Dim objTextBox As New TextBox
        AddHandler objTextBox.KeyPress, AddressOf fnKeyEnter
        grpMain.Controls.Add(objTextBox)
        With objTextBox
            .Name = strId
            .Text = strDefaultValue
            .Multiline = True
            ' The height covers one line more than textLinesCount; a font height of 13 with 3
            ' lines gives 52 pixels. Height is set before fnHeightRequest so that the cursor moves
            ' past the whole box.
            .Height = .Font.GetHeight * (textLinesCount + 1)
            .ScrollBars = ScrollBars.Vertical
            .MaxLength = textMaxLength
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            .Visible = True
        End With
        grpMain.Controls.Add(objLabel)
        With objLabel
            .Text = strName
            .AutoSize = True
            .Top = objTextBox.Top + (objTextBox.Height / 2) - (.Height / 2)
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
        Return objTextBox
    End Function
    ''' <summary>
    ''' Stores the format string in Tag, where fnFormatNumeric reads it when the box is validated on
    ''' leaving.
    ''' </summary>
    Public Function fnAddInputTextNumeric(ByVal strId As String, ByVal strName As String, ByVal strDefaultValue As String, ByVal strFormat As String) As clsBoxInput
        With fnAddInputText(strId, strName, strDefaultValue)
            .Tag = strFormat
            AddHandler .Validating, AddressOf fnFormatNumeric
            .Select()
        End With
        Return Me
    End Function
    ''' <summary>
    ''' Tag holds the date format that fnFormatDate applies on validation.
    ''' </summary>
    Public Function fnAddInputTextDate(ByVal strId As String, ByVal strName As String, ByVal strDefaultValue As String, ByVal strFormat As String) As clsBoxInput
        With fnAddInputText(strId, strName, strDefaultValue)
            .Tag = strFormat
            AddHandler .Validating, AddressOf fnFormatDate
            .Select()
        End With
        Return Me
    End Function
    ''' <summary>
    ''' Uses a fixed HH:mm:ss format, so nothing is stored in Tag.
    ''' </summary>
    Public Function fnAddInputTextHHMMSS(ByVal strId As String, ByVal strName As String, ByVal strDefaultValue As String) As clsBoxInput
        With fnAddInputText(strId, strName, strDefaultValue)
            AddHandler .Validating, AddressOf Me.fnFormatHHMMSS
            .Select()
        End With
        Return Me
    End Function
    Public Sub fnAddInputCheckList(ByVal xxId As String, ByVal xxName As String, ByVal xxItemsVisible As Integer)
        Dim objLabel As New Label
        Dim objCheckList As New CheckedListBox
        AddHandler objCheckList.KeyPress, AddressOf fnKeyEnter
        grpMain.Controls.Add(objCheckList)
        With objCheckList
            .Name = xxId
            .Text = xxName
            ' Shows xxItemsVisible rows plus one, the same sizing rule as the multiline text box.
            .Height = .Font.GetHeight * (xxItemsVisible + 1)
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            .Sorted = True
            .Visible = True
        End With
        grpMain.Controls.Add(objLabel)
        With objLabel
            .Text = xxName
            .AutoSize = True
            .Top = CInt(objCheckList.Top + (objCheckList.Height / 2) - (.Height / 2))
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
    End Sub
    ''' <summary>
    ''' Adds the object to the named checked list with its initial check state; sorting places it by
    ''' its text.
    ''' </summary>
    Public Sub fnAddInputCheckListItem(ByVal xxId As String, ByVal xxObj As Object, ByVal xxChecked As Boolean)
        Dim objCheckList As CheckedListBox = grpMain.Controls(xxId)
        objCheckList.Items.Add(xxObj, xxChecked)
        objCheckList = Nothing
    End Sub
    Private Sub fnFormatNumeric(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                ' Val reads the leading number and ignores the rest, so "12abc" with Tag "0.00"
                ' becomes "12.00", and text with no leading number becomes 0 in that format.
                .Text = Val(.Text).ToString(.Tag.ToString)
            End With
        Else
            MessageBox.Show("no se reconoce el tipo de objeto", "error en: fnFormatNumeric", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Private Sub fnFormatDate(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                ' DateValue keeps only the date part; text that is not a date is replaced by the
                ' current date and time in the Tag format.
                If IsDate(.Text) Then
                    .Text = DateValue(.Text).ToString(.Tag.ToString)
                Else
                    .Text = Now.ToString(.Tag.ToString)
                End If

            End With
        Else
            MessageBox.Show("no se reconoce el tipo de objeto", "error en: fnFormatDate", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    Private Sub fnFormatHHMMSS(ByVal sender As Object, ByVal e As EventArgs)
        If TypeOf sender Is TextBox Then
            With CType(sender, TextBox)
                ' Text that parses as a date or time is reduced to its time of day; anything else
                ' becomes midnight.
                If IsDate(.Text) Then
                    .Text = TimeValue(.Text).ToString("HH:mm:ss")
                Else
                    .Text = "00:00:00"
                End If

            End With
        Else
            MessageBox.Show("no se reconoce el tipo de objeto", "error en: fnFormatHHMMSS", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
    End Sub
    ''' <summary>
    ''' Shows a read-only value in a sunken label on the right, with a caption to its left; returns
    ''' the instance for chaining.
    ''' </summary>
    Public Function fnAddLabel(Optional ByVal strId As String = "", Optional ByVal strName As String = "", Optional ByVal strDefaultValue As String = "") As clsBoxInput
        Dim lblData As New Label
        Dim lblName As New Label
        grpMain.Controls.Add(lblData)
        With lblData
            .Name = strId
            .AutoSize = False
            .Text = strDefaultValue
            .TextAlign = ContentAlignment.MiddleLeft
            .BorderStyle = BorderStyle.Fixed3D
            .Top = fnHeightRequest(.Height)
            .Left = CInt(.Parent.Width * 0.5) + myMargin
            .Width = .Parent.Width - .Left - myMargin
            .Visible = True
        End With
        grpMain.Controls.Add(lblName)
        With lblName
            .Text = strName
            .AutoSize = True
            .Top = CInt(lblData.Top + (lblData.Height / 2) - (.Height / 2))
            .Left = CInt(.Parent.Width * 0.5) - .Width - myMargin
            .Visible = True
        End With
        Return Me
    End Function
    ''' <summary>
    ''' Getters look controls up by Name; the collection returns Nothing for an unknown key, and
    ''' CType throws if the control is of another type.
    ''' </summary>
    Public Function fnGetChecked(ByVal strId As String) As Boolean
        Return CType(grpMain.Controls(strId), CheckBox).Checked
    End Function
    Public Function fnGetText(ByVal strId As String) As String
        Return grpMain.Controls(strId).Text
    End Function
    Public Function fnGetItem(ByVal strId As String) As Object
        Return CType(grpMain.Controls(strId), ComboBox).SelectedItem
    End Function
    ''' <summary>
    ''' Radio buttons live inside their group's panel, so the lookup goes through the panel first.
    ''' </summary>
    Public Function fnGetRadioItem(ByVal strId As String, ByVal strIdItem As String) As Boolean
        Return CType(grpMain.Controls(strId).Controls(strIdItem), RadioButton).Checked
    End Function
    Public Function fnGetCheckedItems(ByVal xxId As String) As CheckedListBox.CheckedItemCollection
        Return CType(grpMain.Controls(xxId), CheckedListBox).CheckedItems
    End Function
#End Region
#Region "Metodos privados"
    ''' <summary>
    ''' Returns the current cursor and advances it by the reserved height plus a margin; starting at
    ''' 20 with a 21-pixel control, it returns 20 and leaves 46 for the next row.
    ''' </summary>
    Private Function fnHeightRequest(ByVal intHeightUsed As Integer) As Integer
        Dim tempHeight As Integer = myHeightNext
        myHeightNext += (intHeightUsed + myMargin)
        Return tempHeight
    End Function

    ''' <summary>
    ''' Drawing on a control is not kept between repaints, so every recorded line is drawn again on
    ''' each paint.
    ''' </summary>
    Private Sub grpMain_paint(ByVal sender As Object, ByVal e As PaintEventArgs) Handles grpMain.Paint
        If Me.myReference.Count > 0 Then
            With e.Graphics
                For Each xxPenLine As stcPairPenLine In Me.myReference
                    .DrawLine(xxPenLine.Pen, xxPenLine.X1, xxPenLine.Y1, xxPenLine.X2, xxPenLine.Y2)
                Next
            End With
        End If
    End Sub
    Private Sub fnKeyEnter(ByVal sender As Object, ByVal e As KeyPressEventArgs)
        ' Enter moves focus to the next control in tab order; marking the key handled stops it
        ' reaching the control, so even the multiline box moves on instead of starting a new line.
        If e.KeyChar = vbCr Then
            MyBase.ProcessTabKey(True)
            e.Handled = True
        End If
    End Sub
#End Region
#End Region
End Class
