' Hosts an embedded web browser that shows an online page, and falls back to a local HTML file
' under the application's base directory when the browser is offline or the loaded document can't
' be read. On load, the form builds a query string from the owning application's credentials, the
' entry assembly version and a key from clsLic2, then opens it through Navega. DocumentCompleted
' checks each finished page and either redirects to the offline file or points its connect link at
' the online address. The Application passed to the constructor is used by PaginaOnline and by
' logging, so it must be set before Load runs.
Imports System.IO
Imports System.Data.SqlClient
Imports System.Windows

Public Class frmInicio

  Private _PaginaOffline As String = System.AppDomain.CurrentDomain.BaseDirectory & "info\sinconex.html"
  Private _Parent As Application

  Property PaginaOffline As String
    Get
      Return _PaginaOffline
    End Get
    Set(value As String)
      _PaginaOffline = value
    End Set
  End Property

  Private _PaginaOnline As String = ""
  ''' <summary>
  ''' The getter recomputes the address on every read: it picks the first address when a debug.txt
  ''' file exists under the parent's path, and otherwise the second.
  ''' </summary>
  Public Property PaginaOnline
    Get
      If File.Exists(_Parent.pRuta & "debug.txt") Then
        _PaginaOnline = "https://staging.example/pdf/index.aspx"
      Else
        _PaginaOnline = "https://pdf.example/"
      End If
      Return _PaginaOnline
    End Get
    Set(value)
      _PaginaOnline = value
    End Set
  End Property

  Public Sub New(ByVal mApplication As Application)

    ' Llamada necesaria para el diseñador.
    InitializeComponent()

    ' Agregue cualquier inicialización después de la llamada a InitializeComponent().
    _Parent = mApplication
  End Sub

  Public Sub Navega(ByVal url As String)
    Me.PaginaOnline = url
    Navegador.Navigate(url)
  End Sub

  Public Sub Actualiza()
    Navegador.Refresh()
  End Sub

  Private Sub Navegador_DocumentCompleted(sender As Object, e As WebBrowserDocumentCompletedEventArgs) Handles Navegador.DocumentCompleted
    With Navegador
      If Not .IsBusy Then
        If .IsOffline Then
          ' Compares the last 20 characters of the current URL with the offline path, with
          ' backslashes turned into slashes, so that an offline page that is already shown isn't
          ' loaded again.
          If .Url.ToString.Substring(.Url.ToString.Length - 20) <> PaginaOffline.Replace("\", "/").Substring(PaginaOffline.Replace("\", "/").ToString.Length - 20) Then
            .Navigate(PaginaOffline)
          End If
        Else
          With .Document
            Try
              ' Points the anchor with id "conectar" at the online address. If the element is
              ' missing, the call throws and the error is ignored.
              Dim elemento = .GetElementById("conectar").DomElement
              Dim anchor = DirectCast(elemento, mshtml.DispHTMLAnchorElement)
              anchor.setAttribute("href", Me.PaginaOnline, 1)
            Catch ex As Exception
            End Try
            Try
              ' Reading Domain throws when the document can't be accessed. That error is logged,
              ' and the browser is sent to the offline page.
              Dim dominio = .Domain
            Catch ex As Exception
              ellaLia.clsUtils.Logs(ex.Message, _Parent.pRuta)
              If Navegador.Url.ToString.Substring(Navegador.Url.ToString.Length - 20) <> PaginaOffline.Replace("\", "/").Substring(PaginaOffline.Replace("\", "/").ToString.Length - 20) Then
                Navegador.Navigate(PaginaOffline)
              End If
              Exit Sub
            End Try
          End With
        End If
      End If
    End With
  End Sub

  Private Sub frmInicio_Load(sender As Object, e As EventArgs) Handles Me.Load
    Dim Version As String = System.Reflection.Assembly.GetEntryAssembly.GetName.Version.ToString

    Dim objLic As New TorlaRia.clsLic2("PLACEHOLDER_LICENSE_PASSWORD")
    Dim key As String = objLic.GeneraKEY("SolroLia", 1, TorlaRia.clsLic2.EnumDummy.SysaTro_PDF_SOLROLIA)

    ' When the credential language can't be read, it defaults to "es-ES", which is cut to "es"
    ' below.
    Dim idioma As String = ""
    Try
      idioma = _Parent.pCredenciales.pIdioma
    Catch ex As Exception
      idioma = "es-ES"
    End Try

    Dim newURL As String = ""
    Try
      ' LANG keeps only the first two letters, so "es-ES" becomes "es". Spaces are removed from
      ' the key.
      newURL = Me.PaginaOnline & "?ID=" & _Parent.pCredenciales.pIdCliente & "&VERSION=" & Version & "&KEY=" & key.Replace(" ", "") & "&LANG=" & IIf(idioma.Length > 2, idioma.Substring(0, 2), idioma)
    Catch ex As Exception
      newURL = Me.PaginaOnline & "?ID=" & _Parent.pCredenciales.pIdCliente & "&VERSION=" & Version & "&KEY=" & key.Replace(" ", "") & "&LANG=es"
    End Try
    Me.Navega(newURL)
  End Sub

  Public Sub MoveForm(pLeft As Integer, pTop As Integer, pWidth As Integer, pHeight As Integer)
    Me.Location = New System.Drawing.Point(pLeft, pTop)
    Me.Width = pWidth
    Me.Height = pHeight
  End Sub

End Class
