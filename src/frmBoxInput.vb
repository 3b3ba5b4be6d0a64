' Base modal dialog with title labels, a "&Menu" menu and bottom rows of buttons, which
' clsGrdSelect extends. Menu items and buttons share one handler collection keyed by caption. A
' registered caption runs its handler and keeps the dialog open, while any other click stores the
' item's Tag as the result. The constructor builds the menu that fnAddMenuHandler later inserts
' into.
Imports System.Windows.Forms.Screen

''' <summary>
''' Base dialog. The result is a string held in Tag: clicking a menu item or button that has no
''' handler copies its Tag here and ends the dialog.
''' </summary>
Public Class frmBoxInput

    ''' <summary>
    ''' Captions of the standard buttons and the close item; "&amp;" marks the access key.
    ''' </summary>
    Private Const myCntIdAceptar As String = "&Aceptar"
    Private Const myCntIdCancelar As String = "&Cancelar"
    Private Const myCntIdCerrar As String = "&Cerrar"

    Public Delegate Sub dlgBoxInput(ByRef frmBI As frmBoxInput, ByVal strSenderText As String)

    ''' <summary>
    ''' Builds the menu: a separator plus a close item whose Tag is "Cancel". Tag starts as "Abort"
    ''' for a window closed without any item or button.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        lblTitle.Text = ""
        lblSubtitle.Text = ""
        ' ------- building up the menu
        Dim mainMenu As New MainMenu
        Dim miArchivo As New MenuItem
        Dim miArchivoBarraOpciones As New MenuItem
        Dim miArchivoCerrar As New MenuItem
        miArchivoBarraOpciones.Text = "-"
        miArchivoCerrar.Text = myCntIdCerrar
        AddHandler miArchivoCerrar.Click, AddressOf fnMnuClick
        miArchivo.MenuItems.Add(miArchivoBarraOpciones)
        miArchivo.MenuItems.Add(miArchivoCerrar)
        miArchivo.Text = "&Menu"
        mainMenu.MenuItems.Add(miArchivo)
        Me.Menu = mainMenu
        '------- set default button actions
        miArchivoCerrar.Tag = Windows.Forms.DialogResult.Cancel.ToString()
        Me.Tag = Windows.Forms.DialogResult.Abort.ToString()
    End Sub

#Region "- - - - - SIZE & HEADER"
    ''' <summary>
    ''' Takes a share of the primary screen's working area, so 80 on a 1920-pixel-wide area gives a
    ''' width of 1536.
    ''' </summary>
    Public Sub New(ByVal bytWidthPercent As Byte, ByVal bytHeightPercent As Byte)
        Me.New()
        With Me
            .Width = PrimaryScreen.WorkingArea.Width * (bytWidthPercent / 100 Mod 100)
            .Height = PrimaryScreen.WorkingArea.Height * (bytHeightPercent / 100 Mod 100)
        End With
    End Sub

    Public Sub fnHeader(ByVal strTitle As String, Optional ByVal strSubtitle As String = "")
        With Me
            .lblTitle.Text = strTitle
            .lblSubtitle.Text = strSubtitle
        End With
    End Sub
#End Region

#Region "- - - - - MENU"
    ''' <summary>
    ''' Lookup is by the clicked caption, so items that share a caption share the first handler
    ''' registered. Setting DialogResult ends ShowDialog.
    ''' </summary>
    Private Sub fnMnuClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmBIsenderText = New OnceValue(Of String)(CType(sender, MenuItem).Text)

        If myDlgBoxInput.Contains(frmBIsenderText.Value) Then
            CType(myDlgBoxInput(frmBIsenderText.Value), frmBoxInput.dlgBoxInput).Invoke(Me, frmBIsenderText.Value)
        Else
            Me.Tag = (CType(sender, MenuItem)).Tag
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If

    End Sub
    ''' <summary>
    ''' Handlers for both menu items and buttons; Collection keys ignore case.
    ''' </summary>
    Private myDlgBoxInput As New Collection
    ''' <summary>
    ''' The newest item is listed first. Its Tag is its caption, which becomes the result when no
    ''' handler is registered; a handler is stored only if none exists for that caption.
    ''' </summary>
    Public Sub fnAddMenuHandler(ByVal strIdText As String, ByVal fnHandler As dlgBoxInput)
        Dim miNew As New MenuItem
        With miNew
            .Text = strIdText
            .Tag = .Text
            AddHandler .Click, AddressOf fnMnuClick
            If fnHandler IsNot Nothing AndAlso myDlgBoxInput.Contains(.Text) = False Then myDlgBoxInput.Add(fnHandler, .Text)
            Me.Menu.MenuItems(0).MenuItems.Add(0, miNew)
        End With
    End Sub
    ''' <summary>
    ''' Adds an item without a handler; "-" gives a separator.
    ''' </summary>
    Public Sub fnAddMenu(ByVal strIdText As String)
        fnAddMenuHandler(strIdText, Nothing)
    End Sub
#End Region

#Region "- - - - - AppButtons"
    ''' <summary>
    ''' Same dispatch as fnMnuClick, but the result is the button's Tag, its id, which can differ
    ''' from its caption.
    ''' </summary>
    Friend Sub fnBtnClick(ByVal sender As Object, ByVal e As EventArgs)
        Dim frmBIsenderText = New OnceValue(Of String)(CType(sender, Button).Text)

        If myDlgBoxInput.Contains(frmBIsenderText.Value) Then
            CType(myDlgBoxInput(frmBIsenderText.Value), frmBoxInput.dlgBoxInput).Invoke(Me, frmBIsenderText.Value)
        Else
            Me.Tag = CType(sender, Button).Tag
            ' Ends the modal dialog through DialogResult: under Mono, Hide left the owner disabled.
            ' Callers read Tag, not the DialogResult.
            Me.DialogResult = Windows.Forms.DialogResult.OK
        End If
    End Sub
    ''' <summary>
    ''' Buttons already placed on each side, used to offset the next one.
    ''' </summary>
    Private myRButton, myLButton As New Collection
    ''' <summary>
    ''' The button keeps its id in Tag, and Top sits 1.5 heights above the client bottom, so a
    ''' client height of 400 gives 355. A right-side button takes lblTitle's right edge and pushes
    ''' earlier buttons left by its width.
    ''' </summary>
    Private Sub fnAddButton(ByRef colButton As Collection, ByVal strId As String, ByVal strText As String, ByVal blnAcceptButton As Boolean, ByVal blnCancelButton As Boolean, ByVal blnLeftToRight As Boolean, ByVal fnHandler As dlgBoxInput)
        Dim otBtnAdd, otBtnOld As Button
        otBtnAdd = New Button
        Me.Controls.Add(otBtnAdd)
        With otBtnAdd
            .Tag = strId
            .Text = strText
            .AutoSize = True
            .AutoSizeMode = Windows.Forms.AutoSizeMode.GrowOnly
            .FlatStyle = Windows.Forms.FlatStyle.Standard
            ' IIf keeps the current Accept/Cancel button when the flag is false, so the last
            ' button added with a true flag wins.
            Me.AcceptButton = CType(IIf(blnAcceptButton, otBtnAdd, Me.AcceptButton), Button)
            Me.CancelButton = CType(IIf(blnCancelButton, otBtnAdd, Me.CancelButton), Button)
            ' Height is set before Top because Top uses it.
            .Height = 30
            .Visible = True
            .Top = Me.ClientSize.Height - CInt(1.5 * otBtnAdd.Height)
            If blnLeftToRight Then
                .Left = lblTitle.Left
                For Each otBtnOld In colButton
                    ' With lblTitle.Left at 12 and earlier buttons 75 and 90 wide, the new button
                    ' starts at 177.
                    .Left += otBtnOld.Width
                Next
            Else
                .Left = lblTitle.Left + lblTitle.Width - otBtnAdd.Width
                For Each otBtnOld In colButton
                    otBtnOld.Left -= otBtnAdd.Width
                Next
            End If
            .Anchor = AnchorStyles.Bottom Or CType(IIf(blnLeftToRight, AnchorStyles.Left, AnchorStyles.Right), AnchorStyles)
            AddHandler .Click, AddressOf fnBtnClick
            ' Handlers are keyed by caption, not by the id in Tag.
            If fnHandler IsNot Nothing AndAlso myDlgBoxInput.Contains(otBtnAdd.Text) = False Then myDlgBoxInput.Add(fnHandler, otBtnAdd.Text)
        End With
        colButton.Add(otBtnAdd)
    End Sub
    Public Sub fnAddButtonRight(ByVal strIdText As String, ByVal blnAcceptButton As Boolean, ByVal blnCancelButton As Boolean)
        fnAddButton(myRButton, strIdText, strIdText, blnAcceptButton, blnCancelButton, False, Nothing)
    End Sub
    Public Sub fnAddButtonLeft(ByVal strIdText As String, ByVal blnAcceptButton As Boolean, ByVal blnCancelButton As Boolean)
        fnAddButton(myLButton, strIdText, strIdText, blnAcceptButton, blnCancelButton, True, Nothing)
    End Sub
    Public Sub fnAddButtonLeftHandler(ByVal strIdText As String, ByVal blnAcceptButton As Boolean, ByVal blnCancelButton As Boolean, ByVal fnHandler As dlgBoxInput)
        fnAddButton(myLButton, strIdText, strIdText, blnAcceptButton, blnCancelButton, True, fnHandler)
    End Sub
    ''' <summary>
    ''' One button with id "Cancel" serves as both accept and cancel button, so both Enter and
    ''' Escape click it.
    ''' </summary>
    Public Sub fnAddButtonClose()
        fnAddButton(myRButton, Windows.Forms.DialogResult.Cancel.ToString(), myCntIdCerrar, True, True, False, Nothing)
    End Sub
    ''' <summary>
    ''' Cancelar, added last, takes the edge, so the row reads Aceptar, Cancelar.
    ''' </summary>
    Public Sub fnAddButtonOkCancel(ByVal blnOkAcceptButton As Boolean)
        fnAddButton(myRButton, Windows.Forms.DialogResult.OK.ToString(), myCntIdAceptar, blnOkAcceptButton, False, False, Nothing)
        fnAddButton(myRButton, Windows.Forms.DialogResult.Cancel.ToString(), myCntIdCancelar, False, True, False, Nothing)
    End Sub
    Public Sub fnAddButtonOkCancel()
        fnAddButtonOkCancel(True)
    End Sub
    ''' <summary>
    ''' Previous and Next use their ids as captions and read Previous, Next, with Next as the accept
    ''' button. Cancel goes on the left.
    ''' </summary>
    Public Sub fnAddButtonNextPreviousCancel(ByVal idNext As String, ByVal idPrevious As String)
        fnAddButton(myRButton, idPrevious, idPrevious, False, False, False, Nothing)
        fnAddButton(myRButton, idNext, idNext, True, False, False, Nothing)
        fnAddButton(myLButton, Windows.Forms.DialogResult.Cancel.ToString(), myCntIdCancelar, False, True, True, Nothing)
    End Sub
#End Region

End Class
