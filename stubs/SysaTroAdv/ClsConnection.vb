' Stand-in for the host program SysaTroAdv's COM server "SvrSysaTroAdv.ClsConnection": lists a record's folder as an ADO-style recordset.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("SvrSysaTroAdv.ClsConnection")>
Public Class ClsConnection
    Public Sub AbrirConexion()
    End Sub
    Public Function newDocumentos() As Documentos
        Return New Documentos()
    End Function
End Class

Public Class Documentos
    ''' <summary>The files of strRuta, one record each (FICHERO, Fecha_Creacion, Fecha_Modificacion, Extension).</summary>
    Public Function LTDir(strRuta As String) As Recordset
        Return New Recordset(New DirectoryInfo(strRuta).GetFiles())
    End Function
End Class

Public Class Recordset
    Private ReadOnly mFicheros As FileInfo()
    Private mPos As Integer
    Public Sub New(aFicheros As FileInfo())
        mFicheros = aFicheros
    End Sub
    Public ReadOnly Property EOF As Boolean
        Get
            Return mPos >= mFicheros.Length
        End Get
    End Property
    Public ReadOnly Property BOF As Boolean
        Get
            Return mFicheros.Length = 0
        End Get
    End Property
    Public Sub MoveNext()
        mPos += 1
    End Sub
    ''' <summary>
    ''' Fields are looked up only by name, in any letter case, and an unknown name throws
    ''' IndexOutOfRangeException; ADO's Recordset also accepts a field's ordinal position.
    ''' </summary>
    Default Public ReadOnly Property Item(cCampo As String) As Field
        Get
            Dim f = mFicheros(mPos)
            Select Case cCampo.ToUpperInvariant()
                Case "FICHERO" : Return New Field(f.Name)
                Case "FECHA_CREACION" : Return New Field(f.CreationTime)
                Case "FECHA_MODIFICACION" : Return New Field(f.LastWriteTime)
                Case "EXTENSION" : Return New Field(f.Extension.TrimStart("."c))
                Case Else : Throw New IndexOutOfRangeException(cCampo)
            End Select
        End Get
    End Property
End Class

Public Class Field
    Public ReadOnly Property Value As Object
    Public Sub New(oValor As Object)
        Value = oValor
    End Sub
End Class
