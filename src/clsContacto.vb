' Stores contacts and contact groups in the contacto and contacto_grupo tables and runs the
' WinForms dialogs for browsing, editing, importing and deleting them. clsContactoAdmin builds SQL
' text and sends it through the clsDbm it receives in its constructor. clsContacto and
' clsContactoGrupo each hold one row and save themselves by calling back into the admin that
' created them. Finders first query only ids, then load full rows through a private reader that
' uses an "in" set. The contact grid dialog reopens itself by recursion after each action, passing
' an id to reselect, until the user leaves without choosing an action.
Imports System.Windows.Forms

Public Class clsContactoAdmin
    ''' <summary>
    ''' Shared database helper: every query and command in the class goes through it, and it is also
    ''' handed to the grid dialogs.
    ''' </summary>
    Private myDbm As clsDbm
    Public Sub New(ByRef dbmX As clsDbm)
        myDbm = dbmX
    End Sub

#Region "Contacto"
    ''' <summary>
    ''' A positive Id updates the existing row; zero or negative takes a new id and inserts. The
    ''' same object is returned, so clsContacto.Guardar reads the Id back from it.
    ''' </summary>
    Public Function Contacto_Guardar(ByVal contacto As clsContacto) As clsContacto
        With contacto
            If .Id > 0 Then
                myDbm.ExeNonQuery("update contacto set activo=" + myDbm.Bool(.Activo) + ", email=" + myDbm.VText(.Email, 100) + ", grupo_id=" + .GrupoId.ToString + ", Nombre=" + myDbm.VText(.Nombre, 50) + " where id=" + .Id.ToString)
            Else
                ' The value from MaxPlusOne is written into the object before the insert, so the
                ' inserted row and the returned object carry the same id.
                .Id = myDbm.MaxPlusOne("contacto", "id", "")
                myDbm.ExeNonQuery("insert into contacto (activo, email, grupo_id, id, Nombre) values (" + myDbm.Bool(.Activo) + ", " + myDbm.VText(.Email, 100) + ", " + .GrupoId.ToString + ", " + .Id.ToString + ", " + myDbm.VText(.Nombre, 50) + ")")
            End If
        End With
        Return contacto
    End Function
    ''' <summary>
    ''' Returns whatever ExeNonQuery returns for the delete; the callers in this class ignore it.
    ''' </summary>
    Public Function Contacto_Eliminar(ByVal xxContactoId As Integer) As Integer
        Return myDbm.ExeNonQuery("delete from contacto where id=" + xxContactoId.ToString)
    End Function
    ''' <summary>
    ''' Loads full contact rows for the given ids in one query, ordered by Nombre rather than by the
    ''' order of lstID. An empty list returns an empty list without querying, and any exception is
    ''' reported through fnBoxError and yields Nothing.
    ''' </summary>
    Private Function Contacto_Leer(ByVal lstID As List(Of Integer)) As List(Of clsContacto)
        Try
            Dim fnLRet As New List(Of clsContacto)
            If lstID.Count > 0 Then
                ' The ids are collected into a clsBoxListSet, and its ToSet text is placed after
                ' "in" in the query.
                Dim tUnion As New clsBoxListSet(Of Integer)
                tUnion.AddRange(lstID)
                Dim xdt As DataTable = myDbm.GetTable("select * from contacto where id in " + tUnion.ToSet + " order by Nombre")
                With xdt.Rows
                    Dim tRow As DataRow
                    Dim tContacto As clsContacto
                    Dim i As Integer
                    For i = 0 To .Count - 1
                        tRow = .Item(i)
                        tContacto = New clsContacto(Me)
                        tContacto.Id = CIntVal(tRow.Item("id"))
                        ' GrupoId and Activo take the raw column values through implicit
                        ' conversion, so a null in either column raises and sends the whole call
                        ' to the Catch.
                        tContacto.GrupoId = tRow("grupo_id")
                        ' Nombre and Email go through ToString, so a null text column reads as an
                        ' empty string instead of raising.
                        tContacto.Nombre = "" + tRow.Item("Nombre").ToString
                        tContacto.Email = "" + tRow.Item("email").ToString
                        tContacto.Activo = tRow("activo")
                        fnLRet.Add(tContacto)
                    Next
                End With
                Return fnLRet
            Else
                Return fnLRet
            End If
        Catch ex As Exception
            fnBoxError(ex.Message, "clsContactoAdmin.ContactoLeer")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Two steps: first the ids of the group's contacts, then Contacto_Leer for the full rows,
    ''' whose own sort on Nombre sets the final order. A group with no contacts gives an empty list;
    ''' an error gives Nothing.
    ''' </summary>
    Public Function Contacto_FindAll_Grupo(ByVal xxGrupoId As Integer) As List(Of clsContacto)
        Try
            Dim fnLRet As New List(Of Integer)
            Dim dt As DataTable = myDbm.GetTable("select id from contacto where grupo_id=" + xxGrupoId.ToString + " order by Nombre")
            With dt
                If .Rows.Count > 0 Then
                    Dim tRow As DataRow
                    For Each tRow In dt.Rows
                        fnLRet.Add(tRow("id"))
                    Next
                    Return Contacto_Leer(fnLRet)
                Else
                    Return New List(Of clsContacto)
                End If
            End With
        Catch ex As Exception
            fnBoxError(ex.Message, "clsContactoAdmin.ContactoFindAllGrupo")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Wraps the single id in a list built by fnBoxList from its text and returns the first loaded
    ''' contact. When no contact has that id, First on the empty list raises
    ''' InvalidOperationException to the caller.
    ''' </summary>
    Public Function Contacto_Find_Id(ByVal xxContactoId As Integer) As clsContacto
        Return Contacto_Leer(fnBoxList(Of Integer)(xxContactoId.ToString, ","c)).First
    End Function
    ''' <summary>
    ''' Shows the contacts of one group, filtered by Activo, in a grid with Nuevo, Editar and
    ''' Eliminar buttons and an Importar menu entry. fnSelect returns the caption of the chosen
    ''' action. Each handled branch calls this method again so the grid reopens with fresh data, and
    ''' xxSearchId with xxSearchIdValue ask it to land on that id. Any other key ends the recursion,
    ''' and errors are shown in a message box.
    ''' </summary>
    Public Sub AdminDialog_GrupoActivo(ByVal xxGrupoId As Integer, ByVal xxActivo As Boolean, ByVal xxSearchId As Boolean, ByVal xxSearchIdValue As Integer)
        Try
            Dim grdX As New clsGrdSelect(myDbm, 44, 77)
            With grdX
                .fnAddMenu("&Importar...")
                .fnAddMenu("-")
                .fnAddButtonLeft("&Nuevo", False, False)
                .fnAddButtonLeft("&Editar", False, False)
                .fnAddButtonLeft("Eliminar", False, False)
                .fnAddButtonClose()

                ' The final argument passes the text of DialogResult.Abort, the same escape value
                ' Grupo_Admin passes as idEscape.
                Dim key As String = .fnSelect("select id, Nombre, email from contacto where grupo_id=" + xxGrupoId.ToString + " and activo=" + myDbm.Bool(xxActivo), (New Single() {0, 50, 50}).ToList, "Contactos", "Contactos", "", True, "Nombre", True, xxSearchId, "id", xxSearchIdValue.ToString, DialogResult.Abort.ToString)
                If key = "&Nuevo" Then
                    ' A new clsContacto starts with Id 0 and Activo True, so Guardar inserts it;
                    ' the group id is assigned only after the dialog returns a record.
                    Dim newRecord As clsContacto = myItemEditDialog(New clsContacto(Me), "Nuevo", "ingrese los datos del nuevo contacto")
                    If newRecord IsNot Nothing Then
                        newRecord.GrupoId = xxGrupoId
                        newRecord.Guardar()
                        ' Reopens on the new Id so the grid selects the record just added. Each
                        ' reopen is a nested call, so the stack deepens with every action until
                        ' the user leaves.
                        AdminDialog_GrupoActivo(xxGrupoId, xxActivo, True, newRecord.Id)
                    Else
                        AdminDialog_GrupoActivo(xxGrupoId, xxActivo, False, 0)
                    End If
                ElseIf key = "&Editar" Then
                    If .fnSelected Then
                        ' The selected id is reloaded from the database, so the edit starts from
                        ' stored values rather than grid text.
                        Dim record As clsContacto = Contacto_Find_Id(.fnGet("id"))
                        Dim modRecord As clsContacto = myItemEditDialog(record, "Editar", "actualice los datos del contacto")
                        If modRecord IsNot Nothing Then
                            modRecord.Guardar()
                            AdminDialog_GrupoActivo(xxGrupoId, xxActivo, True, modRecord.Id)
                        Else
                            ' On cancel the same record is reselected; myItemEditDialog changes
                            ' the object only on OK, so nothing is saved here.
                            AdminDialog_GrupoActivo(xxGrupoId, xxActivo, True, record.Id)
                        End If
                    Else
                        MessageBox.Show("no ha seleccionado ningun registro", "editar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        AdminDialog_GrupoActivo(xxGrupoId, xxActivo, False, 0)
                    End If
                ElseIf key = "Eliminar" Then
                    If .fnSelected Then
                        Dim record As clsContacto = Contacto_Find_Id(.fnGet("id"))
                        ' Only a Yes answer deletes; the prompt shows the name of the reloaded
                        ' record.
                        If MessageBox.Show("¿ Desea eliminar el registro: " + record.Nombre + " ?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                            Contacto_Eliminar(record.Id)
                            ' The deleted row no longer exists, so the grid reopens without a
                            ' search id.
                            AdminDialog_GrupoActivo(xxGrupoId, xxActivo, False, 0)
                        Else
                            AdminDialog_GrupoActivo(xxGrupoId, xxActivo, True, record.Id)
                        End If
                    Else
                        MessageBox.Show("no ha seleccionado ningun registro", "eliminar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                        AdminDialog_GrupoActivo(xxGrupoId, xxActivo, False, 0)
                    End If
                ElseIf key = "&Importar..." Then
                    AdminDialog_Importar(xxGrupoId)
                    AdminDialog_GrupoActivo(xxGrupoId, xxActivo, False, 0)
                End If
            End With
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsContactoAdmin.AdminDialog_GrupoActivo")
        End Try
    End Sub
    ''' <summary>
    ''' Shared edit form for new and existing contacts. On OK it writes Nombre and Email into the
    ''' object passed in and returns that same object. On cancel it returns Nothing and leaves the
    ''' object untouched. The keys given to fnAddInputText must match the ones read back with
    ''' fnGetText.
    ''' </summary>
    Private Function myItemEditDialog(ByVal contacto As clsContacto, ByVal strTitle As String, ByVal strSubtitle As String) As clsContacto
        Dim ibx As New clsBoxInput(33, 33)
        With ibx
            .fnHeader(strTitle, strSubtitle)
            .fnAddInputText("&Nombre", "&Nombre", contacto.Nombre)
            .fnAddInputText("&e-mail", "&e-mail", contacto.Email)

            Dim fnBRet As String = .fnShowOkCancel(strTitle)
            If fnBRet = DialogResult.OK.ToString Then
                contacto.Nombre = .fnGetText("&Nombre")
                contacto.Email = .fnGetText("&e-mail")
                Return contacto
            Else
                Return Nothing
            End If
        End With
    End Function
    ''' <summary>
    ''' Imports contacts into one group from a text file of "Nombre|Email" lines. It runs in three
    ''' phases: read every line, parse the lines behind a progress window, then show a preview and
    ''' save the parsed pairs only if the user accepts.
    ''' </summary>
    Private Sub AdminDialog_Importar(ByVal xxGrupoId As Integer)
        Try
            Dim ofd As New OpenFileDialog
            If ofd.ShowDialog = DialogResult.OK Then
                Dim strLines As New List(Of String)
                Dim sre As New IO.StreamReader(ofd.FileName)
                Do Until sre.EndOfStream
                    strLines.Add(sre.ReadLine)
                Loop
                sre.Close()
                '+---------------------------------------------------------------------------------------------------
                Dim lstImportOk As New List(Of stcImport)
                Dim lstImportErr As New List(Of String)
                Dim offX As New frmMailSender("Parseando...")
                Dim line As String
                Dim i As Integer = 0
                For Each line In strLines
                    i += 1
                    offX.fnShow(line, CByte(i / strLines.Count * 100))
                    ' A line needs at least one '|'. Only the first two pieces are kept, so
                    ' "A|B|C" imports A as Nombre and B as Email. Lines with no '|', blank ones
                    ' included, go to the error list.
                    If line.Split("|").Length >= 2 Then
                        lstImportOk.Add(New stcImport(line.Split("|")(0), line.Split("|")(1)))
                    Else
                        lstImportErr.Add(line)
                    End If
                Next
                offX.Dispose()
                '+---------------------------------------------------------------------------------------------------
                If fnAdminImportarDialog(lstImportOk, lstImportErr) = DialogResult.OK Then
                    Dim offX2 As New frmMailSender("Importando...")
                    Dim xItem As clsContactoAdmin.stcImport
                    i = 0
                    For Each xItem In lstImportOk
                        i += 1
                        offX2.fnShow(xItem.Nombre, CByte(i / lstImportOk.Count * 100))
                        ' Each item becomes a new clsContacto with Id 0, so Guardar inserts it
                        ' under a fresh id and Activo keeps its default True. Existing contacts
                        ' are not checked for duplicates.
                        Dim record As New clsContacto(Me)
                        record.GrupoId = xxGrupoId
                        record.Nombre = xItem.Nombre
                        record.Email = xItem.Email
                        record.Guardar()
                    Next
                    offX2.Dispose()
                    ' The reported count is the size of the parsed list, since every parsed item
                    ' was passed to Guardar.
                    MessageBox.Show("registros importados: " + lstImportOk.Count.ToString, "Importar", MessageBoxButtons.OK, MessageBoxIcon.Asterisk)
                End If
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "contactoMail.fnAdminImportar")
        End Try
    End Sub
    ''' <summary>
    ''' One parsed import line: the text before the first '|' and the text between the first and
    ''' second '|'.
    ''' </summary>
    Private Structure stcImport
        Public Nombre As String
        Public Email As String
        Public Sub New(ByVal iNombre As String, ByVal iEmail As String)
            Nombre = iNombre
            Email = iEmail
        End Sub
    End Structure
    ''' <summary>
    ''' Builds a modal preview form at run time. Parsed pairs appear in a grid sorted by Nombre,
    ''' rejected lines in a list below it, and the Aceptar and Cancelar buttons close the form
    ''' through their DialogResult values, which become the return value.
    ''' </summary>
    Private Function fnAdminImportarDialog(lstImportOk As List(Of clsContactoAdmin.stcImport), lstImportErr As List(Of String)) As DialogResult
        Dim dlg As New Form
        With dlg
            .Text = "Importar"
            ' The form uses 90% of the primary screen's working-area height and half its width; a
            ' 1000-pixel-high area gives 900.
            .Height = Screen.PrimaryScreen.WorkingArea.Height * 0.9
            .Width = Screen.PrimaryScreen.WorkingArea.Width * 0.5
            .StartPosition = FormStartPosition.CenterParent

            Dim dgv As New DataGridView
            With dgv
                .Dock = DockStyle.Fill
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill
                ' EditProgrammatically, together with the disabled add and delete options, keeps
                ' the preview read-only for the user.
                .EditMode = DataGridViewEditMode.EditProgrammatically
                .Left = 0
                .Top = 0
                .Columns.Add("Nombre", "Nombre")
                .Columns.Add("e-mail", "e-mail")

                Dim xItem As clsContactoAdmin.stcImport
                Dim i As Integer
                For Each xItem In lstImportOk
                    ' Rows.Add returns the index of the new row, which is then used to fill its
                    ' cells by column name.
                    i = .Rows.Add
                    .Rows(i).Cells("Nombre").Value = xItem.Nombre
                    .Rows(i).Cells("e-mail").Value = xItem.Email
                Next
                .Sort(.Columns("Nombre"), System.ComponentModel.ListSortDirection.Ascending)
            End With
            Dim lbx As New ListBox
            lbx.Items.AddRange(lstImportErr.ToArray)
            lbx.Dock = DockStyle.Fill

            Dim btnAceptar As New Button
            With btnAceptar
                .Text = "&Aceptar"
                .Dock = DockStyle.Fill
                .DialogResult = DialogResult.OK
            End With
            Dim btnCancelar As New Button
            With btnCancelar
                .Text = "&Cancelar"
                .Dock = DockStyle.Fill
                .DialogResult = DialogResult.Cancel
            End With

            Dim tlp As New TableLayoutPanel
            With tlp
                .CellBorderStyle = TableLayoutPanelCellBorderStyle.InsetDouble
                .Dock = DockStyle.Fill
                .ColumnCount = 2
                .RowCount = 3

                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
                .ColumnStyles.Add(New ColumnStyle(SizeType.Percent, 50))
                .RowStyles.Add(New RowStyle(SizeType.Percent, 90))
                .RowStyles.Add(New RowStyle(SizeType.Percent, 10))

                .Controls.Add(dgv, 0, 0)
                .Controls.Add(lbx, 0, 1)
                .Controls.Add(btnAceptar, 0, 2)
                .Controls.Add(btnCancelar, 1, 2)

                ' The grid and the list span both columns, while the two buttons share the last
                ' row side by side.
                .SetColumnSpan(dgv, 2)
                .SetColumnSpan(lbx, 2)
            End With
            .Controls.Add(tlp)
            ' Assigning to the function name sets the return value. The form is disposed
            ' explicitly because a form shown with ShowDialog is not disposed when it closes.
            fnAdminImportarDialog = .ShowDialog
            .Dispose()
        End With
    End Function
#End Region
#Region "Grupo"
    ''' <summary>
    ''' Follows the same Id rule as Contacto_Guardar. An update changes only nombre, through
    ''' TextoSql, while an insert uses VText with 50 and always stores the group as active.
    ''' </summary>
    Public Function Grupo_Guardar(ByVal xxGrupo As clsContactoGrupo) As clsContactoGrupo
        With xxGrupo
            If .Id > 0 Then
                myDbm.ExeNonQuery("update contacto_grupo set nombre=" + myDbm.TextoSql(.Nombre) + " where id=" + .Id.ToString)
            Else
                .Id = myDbm.MaxPlusOne("contacto_grupo", "id", "")
                myDbm.ExeNonQuery("insert into contacto_grupo (id, nombre, activo) values (" + .Id.ToString + ", " + myDbm.VText(.Nombre, 50) + ", " + myDbm.Bool(True) + ")")
            End If
        End With
        Return xxGrupo
    End Function
    ''' <summary>
    ''' Deletes only the group row; Grupo_Admin_Eliminar removes the group's contacts before calling
    ''' this.
    ''' </summary>
    Public Sub Grupo_Eliminar(ByVal grupoId As Integer)
        myDbm.ExeNonQuery("delete from contacto_grupo where id=" + grupoId.ToString)
    End Sub
    ''' <summary>
    ''' Batch reader for groups on the same pattern as Contacto_Leer, also filling PadreId and
    ''' Activo. Empty input gives an empty list, and errors give Nothing.
    ''' </summary>
    Private Function Grupo_Leer(ByVal xxLstId As List(Of Integer)) As List(Of clsContactoGrupo)
        Try
            Dim fnLRet As New List(Of clsContactoGrupo)
            If xxLstId.Count > 0 Then
                Dim tUnion As New clsBoxListSet(Of Integer)
                tUnion.AddRange(xxLstId)
                Dim dt As DataTable = myDbm.GetTable("select * from contacto_grupo where id in " + tUnion.ToSet + " order by Nombre")
                For Each row As DataRow In dt.Rows
                    Dim tGrupo As New clsContactoGrupo(Me)
                    With row
                        tGrupo.Id = .Item("id")
                        tGrupo.PadreId = .Item("padre_id")
                        tGrupo.Nombre = "" + .Item("Nombre").ToString
                        tGrupo.Activo = .Item("Activo")
                    End With
                    fnLRet.Add(tGrupo)
                Next
            End If
            Return fnLRet
        Catch ex As Exception
            fnBoxError(ex.Message, "clsContactoAdmin.GrupoLeer")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Single-row lookup that fills only Id and Nombre, leaving PadreId 0 and Activo True from the
    ''' constructor. Because Grupo_Guardar's update writes only nombre, those defaults are not
    ''' written back. Returns Nothing for an unknown id or on error.
    ''' </summary>
    Public Function Grupo_Find_Id(ByVal xxId As Integer) As clsContactoGrupo
        Try
            Dim dt As DataTable = myDbm.GetTable("select * from contacto_grupo where id=" + xxId.ToString)
            If dt.Rows.Count > 0 Then
                Dim tGrupo As New clsContactoGrupo(Me)
                tGrupo.Id = dt.Rows(0)("id")
                tGrupo.Nombre = "" + dt.Rows(0)("Nombre").ToString
                Return tGrupo
            Else
                Return Nothing
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsContactoGrupo.Grupo_find_id")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Collects the ids of groups with the given Activo flag, then loads their full rows through
    ''' Grupo_Leer.
    ''' </summary>
    Public Function Grupo_FindAll_Activo(ByVal xxActivo As Boolean) As List(Of clsContactoGrupo)
        Try
            Dim xLstId As New List(Of Integer)
            Dim dt As DataTable = myDbm.GetTable("select id from contacto_grupo where Activo=" + myDbm.Bool(xxActivo))
            With dt
                If .Rows.Count > 0 Then
                    For Each row As DataRow In dt.Rows
                        xLstId.Add(row("id"))
                    Next
                    Return Grupo_Leer(xLstId)
                Else
                    Return New List(Of clsContactoGrupo)
                End If
            End With
        Catch ex As Exception
            fnBoxError(ex.Message, "clsContactoAdmin.GrupoFindAllActivo")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Lists every group regardless of Activo. Menu actions are registered as handlers that run
    ''' while the grid stays open. Returns the group chosen with OK, or Nothing on cancel, escape or
    ''' no selection.
    ''' </summary>
    Public Function Grupo_Admin() As clsContactoGrupo
        Dim grdX As New clsGrdSelect(myDbm)
        With grdX
            .fnHeader("Grupos")
            .fnAddMenuHandler("Eliminar", AddressOf Grupo_Admin_Eliminar)
            .fnAddMenu("-")
            .fnAddMenuHandler("&Editar...", AddressOf Grupo_Admin_Editar)
            .fnAddMenuHandler("&Nuevo...", AddressOf Grupo_Admin_Nuevo)
            .fnAddButtonOkCancel()

            ' idEscape passes Abort's text as the escape key. It differs from OK's text, so
            ' escaping returns Nothing.
            Dim key As String = .fnSelect("select id, Nombre from contacto_grupo order by nombre", New List(Of Single)({0, 100}), "Grupos", "Grupos", "", "Nombre", True, idEscape:=DialogResult.Abort.ToString)
            If key = DialogResult.OK.ToString Then
                If grdX.fnSelected Then
                    Return Grupo_Find_Id(grdX.fnGet("id"))
                Else
                    Return Nothing
                End If
            Else
                Return Nothing
            End If
        End With
    End Function
    ''' <summary>
    ''' Handlers receive the open grid so they can refresh it in place. A new group has Id 0, so
    ''' Guardar inserts it, and the grid is refreshed positioned on the returned id.
    ''' </summary>
    Private Sub Grupo_Admin_Nuevo(ByRef grdS As clsGrdSelect)
        Dim dlgEdit As clsContactoGrupo = Grupo_Admin_ItemDialog(New clsContactoGrupo(Me), "Nuevo", "ingrese los datos del nuevo elemento")
        If dlgEdit IsNot Nothing Then
            With dlgEdit
                .Id = .Guardar
                grdS.fnGridRefresh("id", .Id.ToString)
            End With
        Else
            'dlg editar cancelado
        End If
    End Sub
    Private Sub Grupo_Admin_Editar(ByRef grdS As clsGrdSelect)
        If grdS.fnSelected Then
            Dim dlgEdit As clsContactoGrupo = Grupo_Admin_ItemDialog(Grupo_Find_Id(grdS.fnGet("id")), "Editar", "")
            If dlgEdit IsNot Nothing Then
                With dlgEdit
                    .Guardar()
                    grdS.fnGridRefresh("id", .Id.ToString)
                End With
            Else
                'dlg editar cancelado
            End If
        Else
            MessageBox.Show("no se ha seleccionado ningun registro", "Editar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End If
    End Sub
    ''' <summary>
    ''' Same pattern as myItemEditDialog: Nombre is written into the given object only on OK, and
    ''' that object is returned; otherwise Nothing.
    ''' </summary>
    Private Function Grupo_Admin_ItemDialog(xxGrupo As clsContactoGrupo, headerTitle As String, Optional headerSubtitle As String = "") As clsContactoGrupo
        Dim ibx As New clsBoxInput
        With ibx
            .fnHeader(headerTitle, headerSubtitle)
            .fnAddInputText("&Nombre", "&Nombre", xxGrupo.Nombre)
        End With
        Dim fnBRet As String = ibx.fnShowOkCancel(headerTitle)
        If fnBRet = DialogResult.OK.ToString Then
            xxGrupo.Nombre = ibx.fnGetText("&Nombre")
            Return xxGrupo
        Else
            Return Nothing
        End If
    End Function
    ''' <summary>
    ''' Deletes the group's contacts first, then the group row, then refreshes without reselecting
    ''' anything. The two deletes are separate commands, so an error in the second leaves the first
    ''' done and the Catch only shows the message.
    ''' </summary>
    Private Sub Grupo_Admin_Eliminar(ByRef grdS As clsGrdSelect)
        Try
            '=============================================================================================================
            If grdS.fnSelected Then
                Dim xxId As Integer = grdS.fnGet("id")
                ' The name for the prompt is read from the grid row, not reloaded from the
                ' database.
                Dim xxNombre As String = grdS.fnGet("Nombre")
                If MessageBox.Show("¿ Desea eliminar el Grupo:[" + xxNombre + "] y todos los contactos asociados ?", "Eliminar", MessageBoxButtons.YesNo, MessageBoxIcon.Question) = DialogResult.Yes Then
                    myDbm.ExeNonQuery("delete from contacto where grupo_id=" + xxId.ToString)
                    Grupo_Eliminar(xxId)
                    grdS.fnGridRefresh()
                Else

                End If
            Else
                MessageBox.Show("no se ha seleccionado ningun registro", "Eliminar", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "clsConctactoAdmin.AdminEliminar")
        End Try
    End Sub
#End Region

End Class

''' <summary>
''' One contact row; an Id of 0 marks a record that has not been stored yet.
''' </summary>
Public Class clsContacto
    Public Id As Integer
    Public GrupoId As Integer
    Public Nombre As String
    Public Email As String
    Public Activo As Boolean
    Private myAdmin As clsContactoAdmin
    ''' <summary>
    ''' New contacts start with Id 0, so their first Guardar inserts them, and with Activo True.
    ''' </summary>
    Public Sub New(ByRef contactoAdmin As clsContactoAdmin)
        myAdmin = contactoAdmin
        Id = 0
        Activo = True
    End Sub
    ''' <summary>
    ''' Returns Nombre, so wherever the object is shown through ToString it appears as its name.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return Nombre
    End Function

    ''' <summary>
    ''' Delegates to the owning admin and copies back the Id of the returned object, which after an
    ''' insert is the newly assigned id.
    ''' </summary>
    Public Function Guardar() As Integer
        Id = myAdmin.Contacto_Guardar(Me).Id
        Return Id
    End Function
End Class
''' <summary>
''' One group row; PadreId is filled only by Grupo_Leer and never written by Grupo_Guardar.
''' </summary>
Public Class clsContactoGrupo
    Private myAdmin As clsContactoAdmin
    Public Id As Integer
    Public PadreId As Integer
    Public Nombre As String
    Public Activo As Boolean

    Public Sub New(ByRef xxAdmin As clsContactoAdmin)
        myAdmin = xxAdmin
        Id = 0
        Nombre = ""
        PadreId = 0
        Activo = True
    End Sub
    ''' <summary>
    ''' Same round trip as clsContacto.Guardar: the admin inserts or updates, and the returned Id is
    ''' kept.
    ''' </summary>
    Public Function Guardar() As Integer
        Id = myAdmin.Grupo_Guardar(Me).Id
        Return Id
    End Function
    Public Overrides Function ToString() As String
        Return Nombre
    End Function
End Class
