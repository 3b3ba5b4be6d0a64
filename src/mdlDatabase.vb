''' <summary>
''' Gathers the table and column names for contacts and contact groups as constants, so SQL text
''' built elsewhere spells each one the same way.
''' </summary>
Module mdlDatabase
#Region "Table and field constants"
    Public Const mySqlTable_Contacto As String = "contacto"
    Public Const mySqlField_Contacto_Id As String = "id"
    Public Const mySqlField_Contacto_GrupoId As String = "grupo_id"
    ''' <summary>
    ''' Both tables use id and Nombre, so a query joining them must qualify these columns with the
    ''' table name.
    ''' </summary>
    Public Const mySqlField_Contacto_Nombre As String = "Nombre"
    Public Const mySqlField_Contacto_Email As String = "email"
    Public Const mySqlField_Contacto_Activo As String = "activo"
    Public Const mySqlTable_ContactoGrupo As String = "contacto_grupo"
    Public Const mySqlField_ContactoGrupo_Id As String = "id"
    Public Const mySqlField_ContactoGrupo_PadreId As String = "padre_id"
    Public Const mySqlField_ContactoGrupo_Nombre As String = "Nombre"
    Public Const mySqlField_ContactoGrupo_Activo As String = "Activo"
#End Region
End Module
