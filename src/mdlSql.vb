''' <summary>
''' Builds SQL select statements as text from chained calls on a builder object, and a subclass also
''' keeps a column width percentage for each selected field. Callers add fields, tables, conditions
''' and sort items in any order. Each call appends to one of four lists and returns the same object,
''' so calls can be chained. GetSql then walks the lists in a fixed order (select fields, from
''' tables, where conditions joined by and, order by) and returns the whole statement. Names,
''' formats and values go into the text as given, apart from brackets around field aliases.
''' </summary>
Module mdlSql
    ''' <summary>
    ''' realiza el manejo de los sql select que se ejecutan en el programa
    ''' si se aumenta una tabla en el from, esta es un corss-join
    ''' </summary>
    Public Class clsSqlSelect
        'almacena la informacion de modo textual
        Private myLstSqlField As List(Of stcSqlNameAs)

        ''' <summary>
        ''' Tables for the from clause, where only Table and NameAs are filled. Several tables are
        ''' written separated by commas, so they are related only through where conditions.
        ''' </summary>
        Private myLstSqlTable As List(Of stcSqlNameAs)

        ''' <summary>
        ''' Conditions are kept in the order they were added, and GetSqlWhere joins them all with
        ''' and; there is no way to express or.
        ''' </summary>
        Private myLstSqlWhere As List(Of stcSqlWhere)
        ''' <summary>
        ''' Order by items are kept as raw text, so a direction or table prefix must be part of the
        ''' string the caller passes.
        ''' </summary>
        Private myLstSqlOrderBy As List(Of String)

        ''' <summary>
        ''' nombre origen de un campo y destino para informar un select
        ''' </summary>
        Private Structure stcSqlNameAs

            ''' <summary>
            ''' Shared by field entries and table entries. For a table entry, Field and Format stay
            ''' empty and NameAs holds the alias.
            ''' </summary>
            Private myTable As String
            Private myField As String
            Private myAs As String
            ''' <summary>
            ''' Pattern text for a SQL format() call wrapped around the field. Empty means the field
            ''' is selected bare.
            ''' </summary>
            Private myFormat As String

            Public Sub New(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strNameAs As String, _
                           ByVal strFormat As String)
                myTable = strTable
                myField = strField
                myAs = strNameAs
                myFormat = strFormat
            End Sub
            Public ReadOnly Property Table() As String
                Get
                    Return myTable
                End Get
            End Property
            Public ReadOnly Property Field() As String
                Get
                    Return myField
                End Get
            End Property
            Public ReadOnly Property NameAs() As String
                Get
                    Return myAs
                End Get
            End Property
            Public ReadOnly Property Format() As String
                Get
                    Return myFormat
                End Get
            End Property
        End Structure
        ''' <summary>
        ''' tipos de comparaciones entre campos y valores posibles en el sql
        ''' </summary>
        Public Enum enmRelation As Integer
            Equal = 0
            Greater = 1
            GreaterEqual = 2
            Less = 3
            LessEqual = 4
            [Like] = 5
            NotEqual = 6
        End Enum
        ''' <summary>
        ''' una relacion destinada a un where
        ''' </summary>
        Private Structure stcSqlWhereRelation
            ''' <summary>
            ''' Kept as the enum; the Relation property turns it into operator text only when the
            ''' SQL is built.
            ''' </summary>
            Private myRel As enmRelation

            Private myTableL As String
            Private myFieldL As String
            ''' <summary>
            ''' For a comparison against a literal, TableR is empty and FieldR holds the value text.
            ''' That text is written verbatim, so string literals need their quotes from the caller.
            ''' </summary>
            Private myTableR As String
            Private myFieldR As String

            Public Sub New(ByVal strTableL As String, _
                           ByVal strFieldL As String, _
                           ByVal relationX As enmRelation, _
                           ByVal strTableR As String, _
                           ByVal strFieldR As String)
                myTableL = strTableL
                myFieldL = strFieldL
                myRel = relationX
                myTableR = strTableR
                myFieldR = strFieldR
            End Sub
            Public ReadOnly Property TableL() As String
                Get
                    Return myTableL
                End Get
            End Property
            Public ReadOnly Property FieldL() As String
                Get
                    Return myFieldL
                End Get
            End Property
            Public ReadOnly Property Relation() As String
                Get
                    ' Operators carry no surrounding spaces, so Where("p","precio",Greater,"10")
                    ' renders as p.precio>10. Only like gets spaces, because as a word it would
                    ' otherwise merge with its operands.
                    Select Case myRel
                        Case enmRelation.Equal : Return "="
                        Case enmRelation.Greater : Return ">"
                        Case enmRelation.GreaterEqual : Return ">="
                        Case enmRelation.Less : Return "<"
                        Case enmRelation.LessEqual : Return "<="
                        Case enmRelation.Like : Return " like "
                        Case enmRelation.NotEqual : Return "<>"
                    End Select
                    ' Reached only by an enum value outside the seven members, such as a cast
                    ' integer, and this text then lands in the SQL unchanged.
                    Return "xxx - caso no se encuentra"
                End Get
            End Property
            Public ReadOnly Property TableR() As String
                Get
                    Return myTableR
                End Get
            End Property
            Public ReadOnly Property FieldR() As String
                Get
                    Return myFieldR
                End Get
            End Property
        End Structure
        ''' <summary>
        ''' un between destinado a ser parte de un sqlWhere
        ''' </summary>
        Private Structure stcSqlWhereBetween
            Private myTable As String
            Private myField As String
            ''' <summary>
            ''' From and To are written after between and and without quoting, so dates or strings
            ''' must arrive already quoted.
            ''' </summary>
            Private myFrom As String
            Private myTo As String
            Public Sub New(ByVal strTable As String, _
                           ByVal strField As String, _
                           ByVal strFrom As String, _
                           ByVal strTo As String)
                myTable = strTable
                myField = strField
                myFrom = strFrom
                myTo = strTo
            End Sub
            Public ReadOnly Property Table() As String
                Get
                    Return myTable
                End Get
            End Property
            Public ReadOnly Property Field() As String
                Get
                    Return myField
                End Get
            End Property
            Public ReadOnly Property BetweenFrom() As String
                Get
                    Return myFrom
                End Get
            End Property
            Public ReadOnly Property BetweenTo() As String
                Get
                    Return myTo
                End Get
            End Property
        End Structure
        ''' <summary>
        ''' los diferentes tipos de where
        ''' </summary>
        Private Enum enmWhereType As Integer
            Relation = 0
            Between = 1
        End Enum
        ''' <summary>
        ''' clase que puede almacernar cualquier tipo de where
        ''' </summary>
        Private Structure stcSqlWhere
            ''' <summary>
            ''' Friend so that the With initializers in Where and WhereBetween can set it. It
            ''' decides which of the two payload fields GetSqlWhere reads; the other one stays at
            ''' its default.
            ''' </summary>
            Friend myType As enmWhereType
            Public ReadOnly Property Type() As enmWhereType
                Get
                    Return myType
                End Get
            End Property
            Public WhereRelation As stcSqlWhereRelation
            Public WhereBetween As stcSqlWhereBetween
        End Structure
        ''' <summary>
        ''' All lists start empty, so GetSql reports an error until at least one field and one table
        ''' have been added.
        ''' </summary>
        Public Sub New()
            myLstSqlField = New List(Of stcSqlNameAs)
            myLstSqlTable = New List(Of stcSqlNameAs)
            myLstSqlWhere = New List(Of stcSqlWhere)
            myLstSqlOrderBy = New List(Of String)
        End Sub
        ''' <summary>
        ''' Main overload. The shorter ones pass an empty table and format, and SelectField(field)
        ''' also uses the field as its own alias, which GetSqlSelect then leaves out because the two
        ''' match.
        ''' </summary>
        Public Function SelectField(ByVal strTable As String, _
                                    ByVal strField As String, _
                                    ByVal strAs As String, _
                                    ByVal strFormat As String) As clsSqlSelect
            myLstSqlField.Add(New stcSqlNameAs(strTable, strField, strAs, strFormat))
            Return Me
        End Function
        Public Function SelectField(ByVal strField As String, _
                                    ByVal strAs As String, _
                                    ByVal strFormat As String) As clsSqlSelect
            Return SelectField("", strField, strAs, strFormat)
        End Function
        Public Function SelectField(ByVal strField As String, _
                                    ByVal strAs As String) As clsSqlSelect
            Return SelectField("", strField, strAs, "")
        End Function
        Public Function SelectField(ByVal strField As String) As clsSqlSelect
            Return SelectField("", strField, strField, "")
        End Function
        Public Function From(ByVal strTable As String, _
                             ByVal strAs As String) As clsSqlSelect
            myLstSqlTable.Add(New stcSqlNameAs(strTable, "", strAs, ""))
            Return Me
        End Function
        ''' <summary>
        ''' Using the table name as the alias makes FromTableAs print the table alone.
        ''' </summary>
        Public Function From(ByVal strTable As String) As clsSqlSelect
            Return From(strTable, strTable)
        End Function
        ''' <summary>
        ''' WHERE para una relacion completa entre dos campos
        ''' </summary>
        Public Function Where(ByVal strTableL As String, _
                              ByVal strFieldL As String, _
                              ByVal relationX As enmRelation, _
                              ByVal strTableR As String, _
                              ByVal strFieldR As String) As clsSqlSelect
            ' Both sides are written through GetSqlWhereRelation, so a field-to-field join such as
            ' Where("a","id",Equal,"b","idA") gives a.id=b.idA.
            myLstSqlWhere.Add(New stcSqlWhere With {.myType = enmWhereType.Relation, .WhereRelation = New stcSqlWhereRelation(strTableL, strFieldL, relationX, strTableR, strFieldR)})
            Return Me
        End Function

        Public Function Where(ByVal strTable As String, _
                              ByVal strField As String, _
                              ByVal relationX As enmRelation, _
                              ByVal strValue As String) As clsSqlSelect
            ' The value goes into the right-hand field slot with no table, so it is printed bare
            ' after the operator.
            Return Where(strTable, strField, relationX, "", strValue)
        End Function
        Public Function Where(ByVal strField As String, _
                              ByVal relationX As enmRelation, _
                              ByVal strValue As String) As clsSqlSelect
            Return Where("", strField, relationX, "", strValue)
        End Function
        Public Function WhereBetween(ByVal strTable As String, _
                                     ByVal strField As String, _
                                     ByVal strFrom As String, _
                                     ByVal strTo As String) As clsSqlSelect
            myLstSqlWhere.Add(New stcSqlWhere With {.myType = enmWhereType.Between, .WhereBetween = New stcSqlWhereBetween(strTable, strField, strFrom, strTo)})
            Return Me
        End Function
        Public Function WhereBetween(ByVal strField As String, _
                                     ByVal strFrom As String, _
                                     ByVal strTo As String) As clsSqlSelect
            Return WhereBetween("", strField, strFrom, strTo)
        End Function
        Public Function OrderBy(ByVal strField As String) As clsSqlSelect
            myLstSqlOrderBy.Add(strField)
            Return Me
        End Function
        Private Function FromTableAs(ByVal strTable As String, _
                                     ByVal strAs As String) As String
            ' An empty alias, or one equal to the table name ignoring case, yields just the table.
            ' For example, ("Clientes","clientes") gives Clientes, while ("Clientes","c") gives
            ' Clientes as c.
            If strAs.Length > 0 Then
                If StrComp(strTable, strAs, CompareMethod.Text) = 0 Then
                    Return strTable
                Else
                    Return strTable & " as " & strAs
                End If
            Else
                Return strTable
            End If
        End Function
        Public Function GetSql() As String
            ' Enumerators are walked by hand so that the first item is written without a leading
            ' comma and each later item with one.
            Dim lstEn As IEnumerator(Of stcSqlNameAs) = myLstSqlField.GetEnumerator
            Dim lstTb As IEnumerator(Of stcSqlNameAs) = myLstSqlTable.GetEnumerator

            Dim ts As String = "select "
            lstEn.Reset()
            If lstEn.MoveNext Then
                ts &= GetSqlSelect(lstEn.Current)
                Do While lstEn.MoveNext
                    ts &= ", " & GetSqlSelect(lstEn.Current)
                Loop

                ' Tables are read only once at least one field exists, and where and order by are
                ' appended only when a table exists too. A missing part therefore yields no
                ' statement at all.
                lstTb.Reset()
                If lstTb.MoveNext Then
                    ts &= " from " & FromTableAs(lstTb.Current.Table, lstTb.Current.NameAs)
                    Do While lstTb.MoveNext
                        ts &= ", " & FromTableAs(lstTb.Current.Table, lstTb.Current.NameAs)
                    Loop

                    ts &= Me.GetSqlWhere
                    ts &= Me.GetSqlOrderBy
                Else
                    ' With no table, a dialog is shown and an empty string is returned instead of
                    ' a partial statement; the missing-field branch below does the same. Callers
                    ' can test for an empty result before running it.
                    MessageBox.Show("xxx / error  / no se ha ingresado ninguna tabla")
                    Return ""
                End If
            Else
                MsgBox("xxx - error - no se ha ingresado ningun campo")
                Return ""
            End If
            ' For example,
            ' SelectField("nombre").From("Clientes","c").Where("c","activo",Equal,"1").OrderBy("nombre")
            ' returns select nombre from Clientes as c where c.activo=1 order by nombre.
            Return ts
        End Function

        Private Function GetSqlSelect(ByVal sqlField As stcSqlNameAs) As String
            ' Builds one of four shapes, depending on whether a format is set and whether the
            ' alias differs from the field name. The table prefix is added only when a table was
            ' given.
            If sqlField.Format.Length > 0 Then
                ' The alias is compared with the bare field name, ignoring case, so an alias equal
                ' to the field is dropped.
                If sqlField.NameAs.Length = 0 Or _
                    StrComp(sqlField.Field, sqlField.NameAs, CompareMethod.Text) = 0 Then

                    Return "format(" & IIf(sqlField.Table.Length > 0, sqlField.Table & ".", "").ToString & _
                        sqlField.Field & _
                        ", '" & sqlField.Format & "')"
                Else
                    ' For example, table p, field precio, alias Precio Unit and format 0.00 give
                    ' format(p.precio, '0.00') as [Precio Unit]. The brackets let an alias contain
                    ' spaces.
                    Return "format(" & IIf(sqlField.Table.Length > 0, sqlField.Table & ".", "").ToString & _
                        sqlField.Field & _
                        ", '" & sqlField.Format & "') as [" & sqlField.NameAs & "]"
                End If
            Else
                If sqlField.NameAs.Length = 0 Or _
                   StrComp(sqlField.Field, sqlField.NameAs, CompareMethod.Text) = 0 Then

                    Return IIf(sqlField.Table.Length > 0, sqlField.Table & ".", "").ToString & _
                        sqlField.Field
                Else
                    Return IIf(sqlField.Table.Length > 0, sqlField.Table & ".", "").ToString & _
                        sqlField.Field & _
                        " as [" & sqlField.NameAs & "]"
                End If
            End If
        End Function
        ''' <summary>
        ''' Public, so it can also be called on its own. It returns an empty string when there are
        ''' no conditions; otherwise it returns " where " plus the first condition, with " and "
        ''' before each further one.
        ''' </summary>
        Public Function GetSqlWhere() As String
            Dim ts As String = ""
            Dim le As IEnumerator(Of stcSqlWhere) = myLstSqlWhere.GetEnumerator
            If le.MoveNext Then
                Select Case le.Current.Type
                    Case enmWhereType.Relation
                        ts &= " where " & Me.GetSqlWhereRelation(le.Current.WhereRelation)
                    Case enmWhereType.Between
                        ' For example, table v, field total, from 10 and to 20 give v.total
                        ' between 10 and 20.
                        ts &= " where " & IIf(le.Current.WhereBetween.Table.Length > 0, le.Current.WhereBetween.Table & ".", "").ToString & le.Current.WhereBetween.Field & " between " & _
                            le.Current.WhereBetween.BetweenFrom & " and " & _
                            le.Current.WhereBetween.BetweenTo
                    Case Else
                        ' A type other than the two known ones shows a dialog and adds no text for
                        ' that condition.
                        MessageBox.Show("caso no se reconoce", "mdlSql.getSql", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End Select
                Do While le.MoveNext
                    Select Case le.Current.Type
                        Case enmWhereType.Relation
                            ts &= " and " & Me.GetSqlWhereRelation(le.Current.WhereRelation)
                        Case enmWhereType.Between
                            ts &= " and " & IIf(le.Current.WhereBetween.Table.Length > 0, le.Current.WhereBetween.Table & ".", "").ToString & le.Current.WhereBetween.Field & " between " & _
                                le.Current.WhereBetween.BetweenFrom & " and " & _
                                le.Current.WhereBetween.BetweenTo
                        Case Else
                            MessageBox.Show("caso no se reconoce", "mdlSql.getSql", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End Select
                Loop
            End If

            Return ts
        End Function
        Private Function GetSqlWhereRelation(ByVal sqlWR As stcSqlWhereRelation) As String
            ' Each side gets a table prefix only when its table is not empty, so a literal value
            ' stored in FieldR is printed alone.
            Return IIf(sqlWR.TableL.Length > 0, sqlWR.TableL & ".", "").ToString & _
                sqlWR.FieldL & sqlWR.Relation & _
                IIf(sqlWR.TableR.Length > 0, sqlWR.TableR & ".", "").ToString & sqlWR.FieldR
        End Function
        ''' <summary>
        ''' Public like GetSqlWhere, and it returns an empty string when no sort item was added.
        ''' </summary>
        Public Function GetSqlOrderBy() As String
            Dim lstEn As IEnumerator(Of String) = myLstSqlOrderBy.GetEnumerator
            If lstEn.MoveNext Then
                Dim ts As String = " order by " & lstEn.Current.ToString

                Do While lstEn.MoveNext
                    ts &= ", " & lstEn.Current.ToString
                Loop
                Return ts
            End If

            Return ""
        End Function
    End Class
    ''' <summary>
    ''' clase que representa a table y vistas pues controla el ancho de cada campo del select
    ''' </summary>
    Public Class clsSqlSelectWidth
        Inherits clsSqlSelect
        ''' <summary>
        ''' Holds one percentage per field added through this class's overloads, in the same order
        ''' as the base field list. Fields added through base-only overloads, such as three strings,
        ''' get no entry, so the two lists line up index by index only when every field goes through
        ''' these overloads.
        ''' </summary>
        Private myLstWidthPercent As List(Of Single)

        Public Sub New()
            MyBase.New()
            myLstWidthPercent = New List(Of Single)
        End Sub

        Public Overloads Function SelectField(ByVal strField As String, _
                                              ByVal strAs As String, _
                                              ByVal WidthPercent As Single, _
                                              ByVal strFormat As String) As clsSqlSelectWidth
            Return SelectField("", strField, strAs, WidthPercent, strFormat)
        End Function

        Public Overloads Function SelectField(ByVal strField As String, _
                                              ByVal strAs As String, _
                                              ByVal WidthPercent As Single) As clsSqlSelectWidth
            Return SelectField("", strField, strAs, WidthPercent, "")
        End Function

        ''' <summary>
        ''' Hides the base overload that takes the same two strings, so on this class a field with
        ''' an alias gets the default width of 10.
        ''' </summary>
        Public Overloads Function SelectField(ByVal strField As String, _
                                              ByVal strAs As String) As clsSqlSelectWidth
            Return SelectField("", strField, strAs, 10, "")
        End Function

        ''' <summary>
        ''' An Integer second argument selects this overload, and the field also serves as its own
        ''' alias.
        ''' </summary>
        Public Overloads Function SelectField(ByVal strField As String, _
                                              ByVal intWidthPercent As Integer) As clsSqlSelectWidth
            Return SelectField("", strField, strField, intWidthPercent, "")
        End Function

        Public Overloads Function SelectField(ByVal strTable As String, _
                                              ByVal strField As String, _
                                              ByVal strAs As String, _
                                              ByVal WidthPercent As Single, _
                                              ByVal strFormat As String) As clsSqlSelectWidth
            ' All four arguments are strings, so this resolves to the base four-string overload,
            ' which stores the field. The width is added right after, so both lists grow together.
            Me.SelectField(strTable, strField, strAs, strFormat)
            ' Widths over 100 are capped at 100, and CInt then rounds to a whole number, half to
            ' even, before the value is stored as Single. So 150 gives 100, 33.7 gives 34 and 12.5
            ' gives 12; values below zero are kept.
            myLstWidthPercent.Add(CInt(IIf(WidthPercent > 100, 100, WidthPercent)))
            Return Me
        End Function
        ''' <summary>
        ''' Returns the class's own list rather than a copy, so changes the caller makes show up in
        ''' later calls.
        ''' </summary>
        Public Function GetAnchos() As List(Of Single)
            Return myLstWidthPercent
        End Function
    End Class
End Module
