''' <summary>
''' Contactos and Nuevo e-mail on a database made from base2010.sql: frmMain's buttons, or clsSys
''' as frmMain makes it, and the dialogs driven as a user drives them.
''' </summary>
Public Class ContactosTests
    ''' <summary>
    ''' Three groups with ids 1 to 3, which the tests' later row checks build on: a group added
    ''' afterwards gets id 4, and the second column, not set here, reads 0 in Rows.
    ''' </summary>
    Private Const Grupos As String = "insert into contacto_grupo (id, Nombre, Activo) values (1, 'Amigos', true), (2, 'Proveedores', true), (3, 'Vecinos', true)"
    ''' <summary>
    ''' Two contacts in group 1 (Beto, Carla), one in group 2 (Pedro) and one in group 3 (Vera), so
    ''' deleting Proveedores takes only Pedro, and group 1's grid shows only Beto and Carla.
    ''' </summary>
    Private Const Contactos As String = "insert into contacto (id, grupo_id, Nombre, email, activo) values (1, 1, 'Beto', 'beto@correo.example', true), (2, 1, 'Carla', 'carla@correo.example', true), (3, 2, 'Pedro', 'pedro@correo.example', true), (4, 3, 'Vera', 'vera@correo.example', true)"

    ''' <summary>
    ''' Controls(id) looks a control up by its Name, and the box's fields are keyed by their
    ''' captions ("&amp;Nombre", "&amp;e-mail"), the same keys fnGetText takes.
    ''' </summary>
    Private Shared Sub Type(ByVal box As clsBoxInput, ByVal id As String, ByVal text As String)
        box.grpMain.Controls(id).Text = text
    End Sub

    <Fact>
    Public Sub GroupListMakesEditsDeletesAndOpensAGroup()
        ' Rebuilds the database from base2010.sql, then adds the groups and the contacts, in that
        ' order.
        Fresh(Grupos, Contactos)
        Using main As frmMain = StartTests.StartMain()
            ' Drive starts with the click and then takes the steps in the order given, each on the
            ' window open at that moment.
            Drive(Sub() main.btnContactos.PerformClick(),
                  OnGrid("Grupos", Sub(g) Menu(g, "&Nuevo...")),
                  OnForm(Of clsBoxInput)(Sub(b)
                                             Type(b, "&Nombre", "Clientes")
                                             Click(b, "&Aceptar")
                                         End Sub),
                  OnGrid("Grupos", Sub(g)
                                       Pick(g, "Amigos")
                                       Menu(g, "&Editar...")
                                   End Sub),
                  OnForm(Of clsBoxInput)(Sub(b)
                                             ' Editar opens the input box already holding the
                                             ' picked group's name.
                                             Assert.Equal("Amigos", b.fnGetText("&Nombre"))
                                             Type(b, "&Nombre", "Amigos viejos")
                                             Click(b, "&Aceptar")
                                         End Sub),
                  OnGrid("Grupos", Sub(g)
                                       Pick(g, "Proveedores")
                                       ' Eliminar asks first; the Yes answered below lets the
                                       ' group and its contacts go.
                                       Menu(g, "Eliminar")
                                   End Sub),
                  Answer("¿ Desea eliminar el Grupo:[Proveedores] y todos los contactos asociados ?", DialogResult.Yes),
                  OnGrid("Grupos", Sub(g)
                                       ' The grid lists the groups by name, not by id: Clientes
                                       ' (id 4) comes before Vecinos (id 3), and Proveedores is
                                       ' gone.
                                       Assert.Equal({"Amigos viejos", "Clientes", "Vecinos"}, Names(g))
                                       Pick(g, "Vecinos")
                                       ' Aceptar on a group opens that group's contacts grid.
                                       Click(g, "&Aceptar")
                                   End Sub),
                  OnGrid("Contactos", Sub(g)
                                          Assert.Equal({"Vera"}, Names(g))
                                          Click(g, "&Cerrar")
                                      End Sub),
                  OnGrid("Grupos", Sub(g) Click(g, "&Cancelar")))
            ' frmMain is enabled again once every dialog it opened has closed.
            Assert.True(main.Enabled)
        End Using
        ' The edit keeps id 1, the new group takes id 4, and id 2 is gone.
        Assert.Equal({"1|0|Amigos viejos|True", "3|0|Vecinos|True", "4|0|Clientes|True"}, Rows("select * from contacto_grupo order by id"))
        ' Pedro went with his group Proveedores; the other groups' contacts stay.
        Assert.Equal({"Beto", "Carla", "Vera"}, Rows("select Nombre from contacto order by id"))
    End Sub

    <Fact>
    Public Sub ContactsOfAGroupAreMadeEditedDeletedAndImported()
        Fresh(Grupos, Contactos)
        Dim import As String = IO.Path.GetTempFileName()
        ' One name|email per line; "sin separador" has no "|", so it is set apart instead of
        ' imported, leaving two rows.
        IO.File.WriteAllLines(import, {"Ana|ana@correo.example", "sin separador", "Eva|eva@correo.example"})
        ' clsSys as frmMain makes it; AdminDialog_GrupoActivo(1, …) opens the contacts of group 1
        ' without the groups list.
        Dim sys As New clsSys("infoMail", ConnectionString)
        Drive(Sub() sys.ContactoAdmin.AdminDialog_GrupoActivo(1, True, False, 0),
              OnGrid("Contactos", Sub(g) Click(g, "&Nuevo")),
              OnForm(Of clsBoxInput)(Sub(b)
                                         Type(b, "&Nombre", "Dora")
                                         Type(b, "&e-mail", "dora@correo.example")
                                         Click(b, "&Aceptar")
                                     End Sub),
              OnGrid("Contactos", Sub(g)
                                      Pick(g, "Carla")
                                      Click(g, "&Editar")
                                  End Sub),
              OnForm(Of clsBoxInput)(Sub(b)
                                         ' The edit box opens holding the picked contact's
                                         ' address.
                                         Assert.Equal("carla@correo.example", b.fnGetText("&e-mail"))
                                         Type(b, "&e-mail", "carla@otro.example")
                                         Click(b, "&Aceptar")
                                     End Sub),
              OnGrid("Contactos", Sub(g)
                                      Pick(g, "Beto")
                                      ' Eliminar asks for the contact by name before deleting it.
                                      Click(g, "Eliminar")
                                  End Sub),
              Answer("¿ Desea eliminar el registro: Beto ?", DialogResult.Yes),
              OnGrid("Contactos", Sub(g) Menu(g, "&Importar...")),
              ChooseFile(import),
              OnForm(Of Form)(Sub(f)
                                  ' The import window lists the lines it could not read in its
                                  ' list box and the parsed rows in its grid.
                                  Assert.Equal({"sin separador"}, Find(Of ListBox)(f, Function(l) True).Items.Cast(Of String))
                                  Assert.Equal(2, Find(Of DataGridView)(f, Function(g) True).Rows.Count)
                                  Click(f, "&Aceptar")
                              End Sub, "Importar"),
              Answer("registros importados: 2", DialogResult.OK),
              OnGrid("Contactos", Sub(g)
                                      ' Beto is gone, and the new, imported and edited contacts
                                      ' are all listed in name order.
                                      Assert.Equal({"Ana", "Carla", "Dora", "Eva"}, Names(g))
                                      Click(g, "&Cerrar")
                                  End Sub))
        ' The temporary import file is removed before the database is checked.
        IO.File.Delete(import)
        ' Every new or imported contact lands in group 1, active; the contacts of groups 2 and 3
        ' are untouched.
        Assert.Equal({"1|Ana|ana@correo.example|True", "1|Carla|carla@otro.example|True", "1|Dora|dora@correo.example|True", "1|Eva|eva@correo.example|True", "2|Pedro|pedro@correo.example|True", "3|Vera|vera@correo.example|True"},
                     Rows("select grupo_id, Nombre, email, activo from contacto order by grupo_id, Nombre"))
    End Sub

    <Fact>
    Public Sub CopiarPutsTheRowsOnTheClipboard()
        Fresh(Grupos, Contactos)
        Dim sys As New clsSys("infoMail", ConnectionString)
        ' Opens one group's contacts, copies them, acknowledges "Proceso satisfactorio" and closes
        ' the grid.
        Dim copiar = Sub(grupoId As Integer)
                         Drive(Sub() sys.ContactoAdmin.AdminDialog_GrupoActivo(grupoId, True, False, 0),
                               OnGrid("Contactos", Sub(g) Menu(g, "Co&piar al portapapeles")),
                               Answer("Proceso satisfactorio", DialogResult.OK),
                               OnGrid("Contactos", Sub(g) Click(g, "&Cerrar")))
                     End Sub
        copiar(1)
        ' Each row is id, Nombre and email, each followed by a tab, and each row ends in a
        ' carriage return; for group 1 the rows are Beto, then Carla.
        Assert.Equal("1" & vbTab & "Beto" & vbTab & "beto@correo.example" & vbTab & vbCr & "2" & vbTab & "Carla" & vbTab & "carla@correo.example" & vbTab & vbCr, Clipboard.GetText())
        ' A group with no contacts leaves the clipboard empty.
        copiar(9)
        ' Group 9 has no contacts, yet the copy still reports success, and the text the first copy
        ' left is no longer there.
        Assert.False(Clipboard.ContainsText())
    End Sub

    <Fact>
    Public Sub TypingTheFirstLettersOfANameSelectsThatContact()
        Fresh(Grupos, Contactos)
        Dim sys As New clsSys("infoMail", ConnectionString)
        Drive(Sub() sys.ContactoAdmin.AdminDialog_GrupoActivo(1, True, False, 0),
              OnGrid("Contactos", Sub(g)
                                      Pick(g, "Beto")
                                      Find(Of DataGridView)(g, Function(v) True).Focus()
                                      ' xdotool types "c" then "a" into the grid's window, and the
                                      ' test waits up to 10 seconds for xdotool to end; "ca"
                                      ' matches Carla, not Beto.
                                      Process.Start("xdotool", "windowfocus " & g.Handle.ToInt64() & " type ca").WaitForExit(10000)
                                  End Sub),
              Function(top As Form)
                  ' The keys reach the grid through X some time after xdotool ends: wait until the
                  ' selection has left Beto (Drive fails the test if it never does).
                  Dim view As DataGridView = Find(Of DataGridView)(top, Function(v) True)
                  ' Returning Nothing keeps Drive waiting; row 0 is Beto, the first row in name
                  ' order.
                  If view Is Nothing OrElse view.CurrentRow.Index = 0 Then Return Nothing
                  Return Sub()
                             ' The letters move the selection; they do not open the cell for
                             ' editing.
                             Assert.False(view.IsCurrentCellInEditMode)
                             Assert.Equal("Carla", view.CurrentRow.Cells("Nombre").Value)
                             Assert.Equal({"Beto", "Carla"}, Names(top))
                             Click(top, "&Cerrar")
                         End Sub
              End Function)
    End Sub

    ''' <summary>frmMain as the tests start it, sending through the SMTP server on loopback.</summary>
    Private Shared Function StartMainOnLoopback() As frmMain
        ' The settings are loaded, pointed at loopback with no delay and saved before frmMain
        ' starts, so the frmMain started here sends to SmtpSink with Sleep(0) between mails.
        Dim config As New configMail("infoMail")
        config.Load()
        config.smtpServer = "127.0.0.1"
        config.retardo = 0
        config.Save()
        Return StartTests.StartMain()
    End Function

    <Fact>
    Public Sub NuevoEmailSendsToTheContactsOfTheCheckedGroups()
        Fresh(Grupos, Contactos)
        Using server As New SmtpSink(), main As frmMain = StartMainOnLoopback()
            ' The names of the checked groups, in list order.
            Dim checkedGroups = Function(c As Form) Find(Of CheckedListBox)(c, Function(l) True).CheckedItems.Cast(Of clsContactoGrupo).Select(Function(g) g.Nombre)
            Drive(Sub() main.btnEmail.PerformClick(),
                  OnForm(Of clsBoxInputCheckList)(Sub(c)
                                                      ' Every group starts checked.
                                                      Assert.Equal({"Amigos", "Proveedores", "Vecinos"}, checkedGroups(c))
                                                      Menu(c, "&Invertir selección")
                                                  End Sub),
                  OnForm(Of clsBoxInputCheckList)(Sub(c)
                                                      Assert.Empty(checkedGroups(c))
                                                      Menu(c, "&Seleccionar todo")
                                                  End Sub),
                  OnForm(Of clsBoxInputCheckList)(Sub(c)
                                                      Assert.Equal({"Amigos", "Proveedores", "Vecinos"}, checkedGroups(c))
                                                      ' Unchecking item 1, Proveedores, leaves Pedro out
                                                      ' of the sending.
                                                      Find(Of CheckedListBox)(c, Function(l) True).SetItemChecked(1, False)
                                                      Click(c, "&Aceptar")
                                                  End Sub),
                  OnForm(Of clsBoxInput)(Sub(b) Click(b, "&Aceptar"), "Tipo de e-mail"),
                  OnForm(Of frmMail)(Sub(f)
                                         f.txtAsunto.Text = "Novedades"
                                         f.txtMensaje.Text = "Hola"
                                         Click(f, "&Enviar")
                                     End Sub),
                  Answer("e-mails enviados: 3", DialogResult.OK))
            Assert.True(main.Enabled)
            ' One recipient per message, in sending order, since btnEnviar clears the To list for
            ' each contact.
            Assert.Equal({"beto@correo.example", "carla@correo.example", "vera@correo.example"}, server.Received.Select(Function(m) m.To.Mailboxes.Single().Address))
        End Using
    End Sub

    <Fact>
    Public Sub NuevoEmailStopsAtAnInvalidAddressWhenToldNo()
        ' Pedro's address is made invalid before frmMain starts.
        Fresh(Grupos, Contactos, "update contacto set email='pedro@' where id=3")
        Using server As New SmtpSink(), main As frmMain = StartMainOnLoopback()
            Drive(Sub() main.btnEmail.PerformClick(),
                  OnForm(Of clsBoxInputCheckList)(Sub(c) Click(c, "&Aceptar")),
                  Answer("La direccion de e-mail [pedro@] del contacto [Proveedores\Pedro] no es válida", DialogResult.No))
            ' No mail reaches the server, not even to Beto or Carla, so the invalid address stops
            ' everything before any mail goes out.
            Assert.Empty(server.Received)
        End Using
    End Sub
End Class
