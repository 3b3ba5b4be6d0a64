Imports System.Data.OleDb
Imports System.Data.SqlClient
Public MustInherit Class clsDbm
    Friend myConnectionString As String
    Friend myLogError As sysDlgLogError
    Public MustOverride Function GetTable(ByVal strSql As String) As DataTable
    Public MustOverride Function ExeScalar(ByVal strSql As String) As Object
    Public MustOverride Function TrActive() As Boolean
    Public MustOverride Sub TrBegin()
    Public MustOverride Function TrExeNonQuery(ByVal strSql As String) As Integer
    Public MustOverride Sub TrCommit()
    Public MustOverride Sub TrRollback()
    Public MustOverride Function ExeNonQuery(ByVal strSql As String) As Integer

    ''' <summary>
    ''' Devuelve la fecha en formato yyyy/MM/dd.
    ''' </summary>
    ''' 'obsoleto, usar Vxxxx()
    Public Function FechaJ(fechaX As Date) As String
        Return fechaX.ToString("yyyy/MM/dd")
    End Function
    ''' <summary>
    ''' Devuelve el valor de la fechaX en formato string fecha "YMD" encerrada entre apostrofes,
    ''' apropiada para ser insertada en la cadena de un sql.
    ''' </summary>
    Public Function VDate(ByVal fechaX As Date) As String
        Return TextoSql(fechaX.ToString("yyyyMMdd"))
    End Function
    ''' <summary>
    ''' Devuelve el valor de la fechaX en formato string fecha "YMD" encerrada entre apostrofes,
    ''' apropiada para ser insertada en la cadena de un sql.
    ''' </summary>
    Public Function VDateTime(ByVal fechaHoraX As Date) As String
        Return TextoSql(fechaHoraX.ToString("yyyyMMdd HH:mm:ss"))
    End Function

    ''' <summary>
    ''' Devuelve el valor del texto ajustado a la izquierda y rellenado con blancos a derecha
    ''' para alcanzar la longitud que se especifica, encerrado entre apostrofes y apropiado para ser
    ''' insertado en la cadena del sql.
    ''' </summary>
    Public Function VText(xxTexto As String, xxLength As Integer) As String
        Return TextoSql(fnBoxLeft(xxTexto, xxLength))
    End Function
    ''' <summary>
    ''' Devuelve el maximo de un campo Numérico de una tabla. También puede ser calucalado sobre un subset.
    ''' </summary>
    Public Function Max(strTable As String, strFieldNumeric As String, xxWhereCondition As String) As Integer
        Return Me.ExeScalar("select max(" & strFieldNumeric & ") from " & strTable & IIf(xxWhereCondition.Length > 0, " where " & xxWhereCondition, "").ToString)
    End Function
    ''' <summary>
    ''' Devuelve el maximo +1 de un campo Numérico de una tabla. También puede ser calucalado sobre un subset.
    ''' </summary>
    Public Function MaxPlusOne(strTable As String, strFieldNumeric As String, xxWhereCondition As String) As Integer
        Return Me.Max(strTable, strFieldNumeric, xxWhereCondition) + 1
    End Function

    Public Sub New(strConnectionString As String, fnLogError As sysDlgLogError)
        myConnectionString = strConnectionString
        myLogError = fnLogError
    End Sub

    Public MustOverride Function Fecha(dtFechaX As Date) As String   '               ----- obsoleto
    Public MustOverride Function TextoSql(textoX As String) As String '              ----- obsoleto
    Public MustOverride Function Bool(value As Boolean) As String '             ----- obsoleto, usar Vbool()
End Class


Public Class clsDbmOleDb
    Inherits clsDbm

    Public Sub New(strConnectionString As String, ByRef fnLogError As sysDlgLogError)
        MyBase.New(strConnectionString, fnLogError)

    End Sub
    Public Function Reader(ByRef cnnX As OleDb.OleDbConnection, ByVal strSql As String) As OleDbDataReader
        Dim cmdX As New OleDbCommand(strSql, cnnX)
        Return cmdX.ExecuteReader
    End Function
    Public Overrides Function GetTable(ByVal strSql As String) As DataTable
        Using cnnX As New OleDbConnection(myConnectionString)
            Dim dataAdapterX As OleDbDataAdapter
            Dim dataSetX As New DataSet

            Application.UseWaitCursor = True
            Try
                cnnX.Open()
                dataAdapterX = New OleDbDataAdapter(strSql, cnnX)
                dataAdapterX.Fill(dataSetX)
                cnnX.Close()

                GetTable = dataSetX.Tables(0)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "error en: fnDbmGetTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GetTable = Nothing
            End Try
            Application.UseWaitCursor = False
        End Using
    End Function

    Public Overrides Function ExeScalar(strSql As String) As Object
        Dim cnnX As New OleDbConnection(Me.myConnectionString)
        Using cnnX
            Dim cmdX As New OleDbCommand(strSql, cnnX)
            cnnX.Open()
            ExeScalar = cmdX.ExecuteScalar
            If IsDBNull(ExeScalar) Then
                ExeScalar = Nothing
            End If
        End Using
    End Function
    Public Overrides Function TrActive() As Boolean
        MessageBox.Show("TrActive - pendiente")
    End Function
    Public Overrides Sub TrBegin()
        MessageBox.Show("TrBegin - pendiente")
    End Sub
    Public Overrides Sub TrCommit()
        MessageBox.Show("TrCommit - pendiente")
    End Sub
    Public Overrides Sub TrRollback()
        MessageBox.Show("TrRollback - pendiente")
    End Sub
    Public Overrides Function TrExeNonQuery(strSql As String) As Integer
        MessageBox.Show("TrExeNonQuery - pendiente")
    End Function
    Public Overrides Function ExeNonQuery(strSql As String) As Integer
        Using cnnX As New OleDbConnection(Me.myConnectionString)
            Dim cmdx As New OleDbCommand(strSql, cnnX)
            cnnX.Open()
            ExeNonQuery = cmdx.ExecuteNonQuery
        End Using
    End Function

    Overrides Function Bool(value As Boolean) As String
        Return IIf(value, "true", "false").ToString
    End Function
    Overrides Function Fecha(dtFechaX As Date) As String
        'devuelve el valor de la fecha encerrada entre numerales(#), apropiado para ser
        'insertado directamente en la cadena sql; Access lee el literal como mes/dia/año
        Return "#" & dtFechaX.ToString("MM/dd/yyyy", Globalization.CultureInfo.InvariantCulture) & "#"
    End Function

    Overrides Function TextoSql(textoX As String) As String
        'devuelve el texto encerrado entre comillas, apropiado para ser insertado
        'en la cadena del sql, en la bd access los apostrofes se reemplazan por acentos.
        Return "'" & Replace(textoX, "'", "´") & "'"
    End Function

End Class

Public Class clsDbmSqlClient
    Inherits clsDbm
    Private myTrActive As Boolean = False
    Private myTrCnn As SqlConnection
    Private myTrCmd As SqlCommand

    Public Sub New(strConnectionString As String, ByRef fnLogError As sysDlgLogError)
        MyBase.New(strConnectionString, fnLogError)
    End Sub

    Public Overrides Function GetTable(ByVal strSql As String) As DataTable
        Using cnnX As SqlConnection = New SqlConnection(Me.myConnectionString)
            Dim dataAdapterX As SqlClient.SqlDataAdapter
            Dim dataSetX As New DataSet

            Application.UseWaitCursor = True
            Try
                cnnX.Open()
                dataAdapterX = New SqlClient.SqlDataAdapter(strSql, cnnX)
                dataAdapterX.Fill(dataSetX)
                cnnX.Close()

                GetTable = dataSetX.Tables(0)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "error en: fnDbmGetTable", MessageBoxButtons.OK, MessageBoxIcon.Error)
                GetTable = Nothing
            End Try
            Application.UseWaitCursor = False
        End Using
    End Function

    Public Overrides Function ExeScalar(strSql As String) As Object
        Dim cnn As New SqlConnection(Me.myConnectionString)
        Using cnn
            Dim cmd As New SqlCommand(strSql, cnn)
            cnn.Open()
            ExeScalar = cmd.ExecuteScalar
            If IsDBNull(ExeScalar) Then
                ExeScalar = Nothing
            End If
        End Using
    End Function
    Public Overrides Function TrActive() As Boolean
        TrActive = myTrActive
    End Function
    Public Overrides Sub TrBegin()
        Try
            myTrCnn = New SqlConnection(Me.myConnectionString)
            myTrCnn.Open()
            myTrCmd = myTrCnn.CreateCommand()
            myTrCmd.Connection = myTrCnn
            myTrCmd.Transaction = myTrCnn.BeginTransaction
            myTrActive = True
        Catch ex As Exception
            myLogError(ex.Message, "clsDbmSqlCliente.TrBegin")
            myTrActive = False
        End Try

    End Sub

    Public Overrides Function TrExeNonQuery(strSql As String) As Integer
        Try
            If myTrActive Then
                myTrCmd.CommandText = strSql
                TrExeNonQuery = myTrCmd.ExecuteNonQuery()
            Else
                TrExeNonQuery = ExeNonQuery(strSql)
                myLogError("no hay ninguna transacción activa:" & strSql, "clsDbmSqlClient.TrExeNonQuery")
            End If
        Catch ex As Exception
            myLogError(ex.Message & ":" & strSql, "clsDbmSqlClient.TrExeNonQuery")
            Throw
        End Try

    End Function

    Public Overrides Sub TrCommit()
        Try
            myTrCmd.Transaction.Commit()
            myTrCnn.Close()
            myTrCnn = Nothing
        Catch ex As Exception
            myLogError(ex.ToString, "clsDbmSqlCliente.TrCommit")
            Try
                myTrCmd.Transaction.Rollback()
            Catch ex2 As Exception
                myLogError(ex2.ToString, "clsDbmSqlClient.TrCommit/Rollback")
            End Try
            myTrCnn.Close()
        End Try
        myTrActive = False
    End Sub

    Public Overrides Sub TrRollback()
        myTrCmd.Transaction.Rollback()
        myTrCnn.Close()
        myTrCnn = Nothing
        myTrActive = False
    End Sub

    Public Overrides Function ExeNonQuery(strSql As String) As Integer
        Try
            Using cnnX As New SqlConnection(Me.myConnectionString)
                Dim cmdx As New SqlCommand(strSql, cnnX)
                cnnX.Open()
                ExeNonQuery = cmdx.ExecuteNonQuery
            End Using
        Catch ex As Exception
            myLogError(ex.Message & ":" & strSql, "clsDbmSqlClient.ExeNonQuery")
            Throw
        End Try
    End Function

    Overrides Function Bool(value As Boolean) As String
        If value Then
            Return "'true'"
        Else
            Return "'false'"
        End If
    End Function
    Overrides Function Fecha(dtFechaX As Date) As String
        MessageBox.Show("xxxxx pendiente - clsDbmSqlCliente.Fecha")

        Return ""
    End Function

    Overrides Function TextoSql(textoX As String) As String
        'devuelve el texto encerrado entre comillas, apropiado para ser insertado
        'en la cadena del sql, en la bd access los apostrofes se reemplazan por acentos.
        Return "'" & Replace(textoX, "'", "´") & "'"
    End Function

End Class
