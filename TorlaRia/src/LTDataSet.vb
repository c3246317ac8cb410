' Runs an upper-cased OleDb SQL query in three ways: as a page of rows numbered by ROW_NUMBER or
' DENSE_RANK, as the whole result, or as a row count. Each method rewrites mSQL by finding
' keywords such as ORDER BY, UNION and SELECT DISTINCT in the text, so the query has to match the
' shapes those searches expect. When a connection string is set, each call gets a new connection.
' Otherwise the caller's connection and optional transaction are used. On one specific
' OleDbException code, a caller connection with no transaction is closed, reopened and the fill
' retried once.
Option Strict Off
Option Explicit On
Imports System.Data.OleDb

Public Class LTDataSet

    ''' <summary>
    ''' mTabla names the DataTable that results are loaded into.
    ''' </summary>
    Private mSQL As String = "", mTabla As String = "TABLA"
    Private mTransaction As OleDbTransaction = Nothing
    ''' <exclude/>
    Public Property SQL() As String
        Get
            Return mSQL
        End Get
        Set(ByVal value As String)
            ' The whole text, quoted literals included, is upper-cased so the keyword searches
            ' below match however the query was typed.
            mSQL = value.ToUpper
        End Set
    End Property

    Public Property Transaction() As OleDbTransaction
        Get
            Return mTransaction
        End Get
        Set(ByVal value As OleDbTransaction)
            mTransaction = value
        End Set
    End Property

    Public Sub New()
    End Sub
    ''' <summary>
    ''' Uses the caller's connection and optional transaction. The class closes and reopens that
    ''' connection only in the retry path and never disposes it. A Nothing connection is rejected
    ''' with ExcepcionConexionNothing.
    ''' </summary>
    Public Sub New(ByVal Cnn As OleDb.OleDbConnection, ByVal Sql As String, Optional ByVal Tabla As String = "TABLA", Optional ByVal Transaction As OleDbTransaction = Nothing)
        If Cnn Is Nothing Then
            Throw New ExcepcionConexionNothing
        End If
        mCnn = Cnn
        mSQL = Sql.ToUpper
        mTabla = Tabla
        mTransaction = Transaction
    End Sub
    ''' <summary>
    ''' In this mode each query builds its own connection from the string. An empty string leaves
    ''' the class with no connection at all.
    ''' </summary>
    Public Sub New(ByVal mConnectionString As String, ByVal sql As String, Optional ByVal Tabla As String = "TABLA")
        mCnn = Nothing
        _ConnectionString = mConnectionString
        mSQL = sql.ToUpper
        mTabla = Tabla
        mTransaction = Nothing
    End Sub
    Private _ConnectionString As String = ""
    Private mCnn As OleDb.OleDbConnection

    '- SelectPagina : Devuelve un dataset enmarcado en un rango por enima startRowIndex
    '                 hasta startRowIndex+maximumRows-1
    Public Function SelectPaginaIndexCero(ByVal startRowIndex As Integer, ByVal maximumRows As Integer) As DataSet
        ' Converts a zero-based start to SelectPagina's one-based numbering, so (0, 10) returns
        ' rows 1 to 10.
        Return SelectPagina(startRowIndex + 1, maximumRows)
    End Function
    ''' <summary>
    ''' Requires a final ORDER BY, which becomes the OVER clause of the numbering. With
    ''' startRowIndex 21 and maximumRows 10 the filter is ROWNUMBER BETWEEN 21 AND 30. A start of 0
    ''' is treated as 1. The returned table includes the extra RowNumber column.
    ''' </summary>
    Public Function SelectPagina(ByVal startRowIndex As Integer, ByVal maximumRows As Integer) As DataSet
        If startRowIndex = 0 Then startRowIndex = 1
        Dim lngPos As Long
        Dim nomtabla As String = "", strnew As String = ""
        Dim sqlnuevo As String = ""
        Dim posicion As Long
        Dim strOrderBy As String = ""
        Try
            nomtabla = mSQL.Trim(" ")
            nomtabla = nomtabla.Trim(";")
            ' A UNION query must be wrapped as SELECT * FROM (...) so the numbering covers the
            ' whole union. The check ignores spaces and applies only when ContarPalabras finds at
            ' least two SELECT words.
            If nomtabla.IndexOf("UNION") > 0 And nomtabla.Replace(" ", "").IndexOf("SELECT*FROM(") = -1 AndAlso ContarPalabras(nomtabla, "SELECT", True) >= 2 Then
                Throw New Exception("En una consulta tipo 'UNION', es necesario que cominence por 'SELECT * FROM ('")
            End If

            'Obtenemos a partir de donde empieza la cadena ORDER BY
            If nomtabla.LastIndexOf("ORDER BY") = -1 Then
                Throw New Exception("Es necesario especificar una clausula ORDER BY")
            End If
            ' The last ORDER BY is used, so ORDER BY clauses inside subqueries stay in the body.
            posicion = nomtabla.LastIndexOf("ORDER BY")
            lngPos = nomtabla.IndexOf("FROM")

            'Componemos las consultas
            strOrderBy = nomtabla.Substring(posicion)
            ' For example, "SELECT A, B FROM T ORDER BY A" splits into the body "SELECT A, B FROM
            ' T " and "ORDER BY A".
            nomtabla = nomtabla.Substring(0, posicion)
            'Si no empieza com select distinct
            If nomtabla.Substring(0, 15) = "SELECT DISTINCT" Then
                ' DENSE_RANK gives duplicate rows the same number, so after the outer DISTINCT
                ' each number is one distinct row and pages count distinct rows. Substring(15)
                ' strips the leading SELECT DISTINCT. A body shorter than 15 characters makes the
                ' Substring test above throw.
                strnew = "SELECT DENSE_RANK() OVER (" & strOrderBy & ") AS RowNumber, "
                strnew = strnew & nomtabla.Substring(15)

                sqlnuevo = "SELECT DISTINCT * FROM ("
                sqlnuevo = sqlnuevo & strnew & ") AS TABLA"
                sqlnuevo = sqlnuevo & " WHERE ROWNUMBER BETWEEN " & startRowIndex & " AND " & startRowIndex + maximumRows - 1
            Else
                strnew = "SELECT ROW_NUMBER() OVER (" & strOrderBy & ") AS RowNumber, "
                ' Substring(6) drops the leading SELECT, so the body must start with it. The
                ' example above becomes SELECT ROW_NUMBER() OVER (ORDER BY A) AS RowNumber,  A, B
                ' FROM T.
                strnew = strnew & nomtabla.Substring(6)

                sqlnuevo = "SELECT * FROM ("
                sqlnuevo = sqlnuevo & strnew & ") AS TABLA"
                sqlnuevo = sqlnuevo & " WHERE ROWNUMBER BETWEEN " & startRowIndex & " AND " & startRowIndex + maximumRows - 1
            End If
            'Ordenamos los resultados por los indices iniciales
            sqlnuevo = sqlnuevo & " ORDER BY ROWNUMBER "
            Dim Cmd As New OleDbCommand
            ' A connection built here is opened and closed by the adapter's Fill. The caller's
            ' connection gets the pending transaction attached, which OleDb requires for commands
            ' on that connection.
            If _ConnectionString <> "" Then
                Cmd.Connection = New OleDbConnection(_ConnectionString)
            Else
                Cmd.Connection = mCnn
                Cmd.Transaction = mTransaction
            End If
            Cmd.CommandType = CommandType.Text
            Cmd.CommandText = sqlnuevo
            Dim da As New OleDbDataAdapter(Cmd)
            Dim ds As New DataSet
            Try
                da.Fill(ds, mTabla)
            Catch ex As OleDbException
                ' Only for this error code, and only with a caller connection and no transaction,
                ' the connection is closed, reopened and the fill retried once. Any other error, or
                ' a second failure, propagates.
                Select Case ex.ErrorCode
                    Case -2147467259
                        If Not mCnn Is Nothing AndAlso mTransaction Is Nothing Then
                            mCnn.Close()
                            mCnn.Open()
                            'Intentamos cargar el dataset
                            da.Fill(ds, mTabla)
                        Else
                            Throw
                        End If

                    Case Else
                        Throw
                End Select

            End Try
            SelectPagina = ds
        Catch ex As Exception
            Throw
        End Try

    End Function
    ''' <summary>
    ''' Returns the full result and needs no ORDER BY. Count also falls back to this method.
    ''' </summary>
    Public Function SelectAll() As DataSet
        Dim nomtabla As String = ""
        nomtabla = mSQL.Trim(" ")
        nomtabla = nomtabla.Trim(";")
        ' When a UNION query starts with the SELECT * FROM ( wrapper, the wrapper and its closing
        ' parenthesis are cut and the final ORDER BY is kept, so the union runs unwrapped.
        If nomtabla.IndexOf("UNION") > 0 AndAlso nomtabla.IndexOf("SELECT * FROM (") = 0 Then
            ' 15 is the length of "SELECT * FROM (", which must begin the text exactly, spaces
            ' included, unlike the space-free check in SelectPagina. If no ORDER BY follows the
            ' wrapper, LastIndexOf returns -1 and Substring throws outside the Try.
            nomtabla = nomtabla.Substring(15)
            nomtabla = nomtabla.Substring(0, nomtabla.LastIndexOf(")")) & nomtabla.Substring(nomtabla.LastIndexOf("ORDER BY"))
        End If

        Try
            Dim Cmd As New OleDbCommand
            If _ConnectionString <> "" Then
                Cmd.Connection = New OleDbConnection(_ConnectionString)
            Else
                Cmd.Connection = mCnn
                Cmd.Transaction = mTransaction
            End If
            Cmd.CommandType = CommandType.Text
            Cmd.CommandText = nomtabla
            Dim da As New OleDbDataAdapter(Cmd)
            Dim ds As New DataSet
            Try
                da.Fill(ds, mTabla)
            Catch ex As OleDbException
                Select Case ex.ErrorCode
                    Case -2147467259
                        If Not mCnn Is Nothing AndAlso mTransaction Is Nothing Then
                            mCnn.Close()
                            mCnn.Open()
                            'Intentamos cargar el dataset
                            da.Fill(ds, mTabla)
                        Else
                            Throw
                        End If

                    Case Else
                        Throw
                End Select

            End Try
            Return ds
        Catch ex As Exception
            Throw
        End Try
    End Function
    ''' <summary>
    ''' Thrown by the connection constructor when no connection is given. The parameterless form
    ''' reads its message from the LTGeneralMensajes resources.
    ''' </summary>
    Public Class ExcepcionConexionNothing
        Inherits Exception

        Public Sub New()
            MyBase.New(My.Resources.LTGeneralMensajes.resLTDataset_ErrorConexion)
        End Sub
        Public Sub New(ByVal mensaje As String)
            MyBase.new(mensaje)
        End Sub
        Public Sub New(ByVal mensaje As String, ByVal inner As Exception)
            MyBase.new(mensaje, inner)
        End Sub
        'Basado en el patrón típico de implementación de SerializableExcepción
        Public Sub New(ByVal info As System.Runtime.Serialization.SerializationInfo, ByVal context As System.Runtime.Serialization.StreamingContext)
            MyBase.New(info, context)
        End Sub
    End Class
    ''' <summary>
    ''' Strips the last ORDER BY and counts the rest as a derived table, for example SELECT COUNT(*)
    ''' AS Registros FROM (SELECT A FROM T ) AS Tabla_Registros.
    ''' </summary>
    Public Function Count() As Integer
        Dim nomtabla As String = ""
        Try
            nomtabla = mSQL
            If nomtabla.LastIndexOf("ORDER BY") = -1 Then
                Throw New Exception("Es necesario especificar una clausula ORDER BY")
            End If
            Dim pos As Long = nomtabla.LastIndexOf("ORDER BY")
            nomtabla = nomtabla.Substring(0, pos)
            nomtabla = "SELECT COUNT(*) AS Registros FROM (" & nomtabla & ") AS Tabla_Registros"
            Dim Cmd As New OleDbCommand
            If _ConnectionString <> "" Then
                Cmd.Connection = New OleDbConnection(_ConnectionString)
            Else
                Cmd.Connection = mCnn
                Cmd.Transaction = mTransaction
            End If
            Cmd.CommandType = CommandType.Text
            Cmd.CommandText = nomtabla
            Dim da As New OleDbDataAdapter(Cmd)
            Dim ds As New DataSet
            Try
                da.Fill(ds, mTabla & "_Registros")
            Catch ex As OleDbException
                Select Case ex.ErrorCode
                    Case -2147467259
                        If Not mCnn Is Nothing AndAlso mTransaction Is Nothing Then
                            mCnn.Close()
                            mCnn.Open()
                            'Intentamos cargar el dataset
                            da.Fill(ds, mTabla & "_Registros")
                        Else
                            Throw
                        End If

                    Case Else
                        Throw
                End Select

            End Try
            ' The column is read as "REGISTROS". DataTable column lookup by name falls back to a
            ' case-insensitive match, so it finds the alias Registros.
            Count = Convert.ToInt32(ds.Tables(0).Rows(0)("REGISTROS"))
        Catch ex As Exception
            'Si es una unión el count da error, lo calculamos por el metodo clasico
            Try
                ' Any failure above, including a missing ORDER BY, lands here, so Count loads the
                ' full result and counts its rows. Only a failure of SelectAll reaches the caller.
                Count = SelectAll.Tables(0).Rows.Count
            Catch
                Throw
            End Try
        End Try

    End Function
End Class
