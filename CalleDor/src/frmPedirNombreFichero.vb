''' <summary>
''' A dialog that asks for the name of a PDF file, lists the files already in the target folder and
''' returns the chosen name through pNombreFichero. The caller builds it with the folder, an id and
''' an optional suggested name, shows it, and then reads pNombreFichero after it closes. Load fills
''' oDSDirectorios before anything reads it, either from a late-bound COM connection or from
''' TorlaRia.clsDocumentos. The OK handler then checks the typed name against that listing and makes
''' sure the name ends in ".pdf".
''' </summary>
Public Class frmPedirNombreFichero
    Private mApplicationDlg As Application
    Private mApplication As ellaLia.Application
    Private m_eTipoConexion As TorlaRia.clsDocumentos.EnumTipoServidor
    ''' <summary>
    ''' Holds the folder listing built in Load; ComprobarNombre and CargaFicherosVentana read its
    ''' first table and its FICHERO column, so it is Nothing until Load has run.
    ''' </summary>
    Private oDSDirectorios As DataSet

    Private m_strRuta As String
    Private m_strFichero As String
    Private m_nIdEvolutivo As Long
    ''' <summary>
    ''' Set only by the OK handler, so it stays Nothing when the dialog is closed with Cancel or
    ''' from the title bar, which lets the caller tell the two outcomes apart.
    ''' </summary>
    Private m_strNombreFichero As String

    Public Property pApplication() As ellaLia.Application
        Get
            Return (mApplication)
        End Get
        Set(ByVal value As ellaLia.Application)
            mApplication = value
        End Set
    End Property

    Public Property pApplicationDlg() As Application
        Get
            Return (mApplicationDlg)
        End Get
        Set(ByVal value As Application)
            mApplicationDlg = value
        End Set
    End Property

    ''' <summary>
    ''' nIdEvolutivo is used only by the newer-server branch of Load to look up the folder, and
    ''' strFichero, when not empty, prefills the text box.
    ''' </summary>
    Public Sub New(ByVal oApp As ellaLia.Application, ByVal oAppDlg As Application, ByVal nIdEvolutivo As Long, ByVal cRuta As String, Optional ByVal strFichero As String = "")

        ' Llamada necesaria para el diseñador.
        InitializeComponent()

        ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
        mApplicationDlg = oAppDlg
        mApplication = oApp
        m_strRuta = cRuta
        m_strFichero = strFichero
        m_nIdEvolutivo = nIdEvolutivo
    End Sub

    Public ReadOnly Property pNombreFichero() As String
        Get
            Return m_strNombreFichero
        End Get
    End Property

    Private Sub bkCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles btoCancelar.Click
        Me.Close()
    End Sub

    Private Sub bkOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles bkOK.Click

        ' Checks the raw typed text before ".pdf" is added, so typing "acta" when "acta.pdf"
        ' exists gives no prompt. Answering No leaves the dialog open so another name can be
        ' typed.
        If ComprobarNombre(txtTexto.Text) Then
            If MsgBox("Ya existe un fichero con el mismo nombre. ¿Desea remplazarlo?", vbYesNo + vbQuestion) = vbNo Then
                Exit Sub
            End If
        End If

        ' The match ignores case, so a name ending in ".PDF" keeps its extension.
        If txtTexto.Text.ToLower.Contains(".pdf") Then

            ' Takes up to four characters from the last dot, so "acta.pdf.bak" yields ".bak" and is
            ' saved as "acta.pdf.bak.pdf".
            Dim cExtension As String = Mid(txtTexto.Text, txtTexto.Text.ToString.LastIndexOf(".") + 1, 4).ToLower

            ' Example: "Informe.PDF" gives cExtension ".pdf" and is kept as typed, while "informe"
            ' fails the Contains test and becomes "informe.pdf".
            If cExtension = ".pdf" Then
                m_strNombreFichero = txtTexto.Text
            Else
                m_strNombreFichero = txtTexto.Text + ".pdf"
            End If

        Else
            m_strNombreFichero = txtTexto.Text + ".pdf"
        End If

        Me.Close()
    End Sub

    Private Function ComprobarNombre(ByVal strNombre As String) As Boolean
        ' Linear scan of every listed row, using VB string equality on the FICHERO column.
        For Each odr As DataRow In oDSDirectorios.Tables(0).Rows
            If odr("FICHERO").ToString = strNombre Then
                Return True
            End If
        Next
        Return False
    End Function

    Private Sub frmPedirNombreFichero_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' When pNET is false, the listing comes from a late-bound COM connection rather than
        ' TorlaRia.
        If Not mApplicationDlg.pNET Then
            Dim oConexion As Object = CreateObject("SvrSysaTroAdv.ClsConnection")
            oConexion.AbrirConexion()
            Dim oDoc As Object = oConexion.newDocumentos
            lblRuta.Text = "El archivo se guardará en la carpeta: " + m_strRuta

            ' A COM recordset is read into a DataTable with the same columns the listing code
            ' uses; TAMAÑO is set to 0 because the recordset's size is not read.
            Dim rs As Object = oDoc.LTDir(m_strRuta)
            oDSDirectorios = New DataSet("Documentos")

            Dim table As DataTable = oDSDirectorios.Tables.Add("DOCUMENTOS")
            table.Columns.Add("FICHERO", Type.GetType("System.String"))
            table.Columns.Add("FECHA_CREACION", Type.GetType("System.DateTime"))
            table.Columns.Add("FECHA_MODIFICACION", Type.GetType("System.DateTime"))
            table.Columns.Add("EXTENSION", Type.GetType("System.String"))
            table.Columns.Add("TAMAÑO", Type.GetType("System.Int64"))

            Try
                ' EOF and BOF both true means an empty recordset, so the table stays without rows.
                If Not (rs.EOF And rs.BOF) Then
                    While Not rs.EOF
                        Dim odr As DataRow = oDSDirectorios.Tables("DOCUMENTOS").NewRow
                        odr("FICHERO") = rs("FICHERO").value
                        odr("FECHA_CREACION") = rs("Fecha_Creacion").value
                        odr("FECHA_MODIFICACION") = rs("Fecha_Modificacion").value
                        odr("TAMAÑO") = 0
                        odr("EXTENSION") = rs("Extension").value
                        oDSDirectorios.Tables("DOCUMENTOS").Rows.Add(odr)
                        rs.MoveNext()
                    End While
                End If
            Catch ex As Exception
                ' The error is wrapped and rethrown, so a listing failure escapes from Load.
                Throw New Exception("Se produjo un error al listar los archivos. " + ex.Message.ToString)
            End Try
        Else
            Dim strRuta As String = ""
            Dim oDSDirectorios2 As DataSet

            Try
                Dim wcfClsLT As New clsWcfSysaTroAdv

                If IsNothing(wcfClsLT.ConfigSysatro) Then
                    Dim objDocsLT As New TorlaRia.clsDocumentos
                    oDSDirectorios2 = objDocsLT.LTDir(m_strRuta)
                    strRuta = m_strRuta
                ElseIf Long.Parse(wcfClsLT.ConfigSysatro.AppVersion.Replace(".", "")) < 5220000 Then
                    Dim objDocsLT As New TorlaRia.clsDocumentos
                    oDSDirectorios2 = objDocsLT.LTDir(m_strRuta)
                    strRuta = m_strRuta
                Else
                    ' On this path the folder comes from the server by id and replaces m_strRuta
                    ' for both the listing and the label.
                    strRuta = wcfClsLT.wcfSysaTroAdv_ServidorNegocios.clsEvolutivo_GetDir(m_nIdEvolutivo)
                    Dim objDocsLT As New TorlaRia.clsDocumentos(wcfClsLT.ConfigSysatro.TipoServidor,
                                                                    wcfClsLT.wcfSysaTroAdv_ServidorNegocios.SvrSysaTroNET_GetConnectionString,
                                                                    wcfClsLT.ConfigSysatro.PathTemp)

                    oDSDirectorios2 = objDocsLT.LTDir(strRuta)

                End If
            Catch ex As Exception
                ' Any failure in the WCF path falls back to the parameterless listing of
                ' m_strRuta. An error here is not caught and escapes from Load.
                Dim objDocsLT As New TorlaRia.clsDocumentos
                oDSDirectorios2 = objDocsLT.LTDir(m_strRuta)
                strRuta = m_strRuta
            End Try

            Activate()
            lblRuta.Text = "El archivo se guardará en la carpeta: " + strRuta
            oDSDirectorios = oDSDirectorios2

        End If

        CargaFicherosVentana(oDSDirectorios)

        ' A suggested name wins over the default. "nuevodocumento.pdf" is set only when the box is
        ' still empty, and it is copied into m_strFichero.
        If m_strFichero <> "" Then
            txtTexto.Text = m_strFichero
        Else
            If txtTexto.Text = "" Then
                txtTexto.Text = "nuevodocumento.pdf"
                m_strFichero = txtTexto.Text
            End If
        End If

    End Sub

    Private Sub CargaFicherosVentana(ods As DataSet)
        Try
            lvAttachment.Items.Clear()
            ' The list stays empty whenever m_strRuta is empty, even when the server returned a
            ' folder and rows. Errors are swallowed, which can leave the list partly filled.
            If m_strRuta <> "" Then
                For Each row As DataRow In ods.Tables(0).Rows
                    Dim item As New System.Windows.Forms.ListViewItem({row("FICHERO").ToString(), row("FECHA_MODIFICACION").ToString()})
                    lvAttachment.Items.Add(item)
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Closing from the title bar behaves like Cancel and leaves pNombreFichero unset.
    ''' </summary>
    Private Sub LtTitleBar1_btnCerrar(sender As Object, e As EventArgs) Handles LtTitleBar1.btnCerrar
        Me.Close()
    End Sub
End Class
