' Stand-in for LibreOffice's UNO automation bridge (COM ProgId "com.sun.star.ServiceManager"): stores a document as PDF through "libreoffice --headless --convert-to" when LibreOffice is installed.
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("com.sun.star.ServiceManager")>
Public Class ServiceManager
    Public Function createInstance(cService As String) As Object
        If cService = "com.sun.star.frame.Desktop" Then Return New Desktop()
        Throw New COMException("Unknown UNO service " & cService)
    End Function

    ''' <summary>
    ''' cName is ignored and every struct is a PropertyValue, while the real bridge builds whichever
    ''' struct type is named.
    ''' </summary>
    Public Function Bridge_GetStruct(cName As String) As Object
        Return New PropertyValue()
    End Function
End Class

Friend Module Urls
    ''' <summary>The code writes "file:///" followed by the path with forward slashes (so "file:////tmp/x" here), unescaped.</summary>
    Friend Function RutaDeUrl(cUrl As String) As String
        Return Path.GetFullPath(cUrl.Substring("file:///".Length))
    End Function
End Module

Public Class PropertyValue
    Public Property Name As String
    Public Property Value As Object
End Class

Public Class Desktop
    Public Function loadComponentFromURL(cUrl As String, cFrame As String, nFlags As Integer, aArgs As Object()) As Object
        ' Only checks that the file exists. Frame, flags and load arguments are ignored and
        ' nothing is opened until storeToURL runs.
        Dim cPath = RutaDeUrl(cUrl)
        If Not File.Exists(cPath) Then Throw New COMException("Cannot load " & cUrl)
        Return New Component(cPath)
    End Function

    Public Sub terminate()
    End Sub
End Class

Public Class Component
    Private ReadOnly mPath As String

    Friend Sub New(cPath As String)
        mPath = cPath
    End Sub

    ''' <summary>Converts with the FilterName and FilterData given (e.g. writer_pdf_Export, SelectPdfVersion 1 = PDF/A-1).</summary>
    Public Sub storeToURL(cUrl As String, aArgs As Object())
        Dim cConvert = "pdf"
        For Each oArg As PropertyValue In aArgs
            If oArg.Name = "FilterName" Then cConvert &= ":" & oArg.Value
            If oArg.Name = "FilterData" Then cConvert &= ":{" & String.Join(",", CType(oArg.Value, Object()).Cast(Of PropertyValue).Select(Function(f) """" & f.Name & """:{""type"":""long"",""value"":""" & f.Value & """}")) & "}"
        Next
        Dim cOutDir = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
        Directory.CreateDirectory(cOutDir)
        Try
            Dim oInfo As New ProcessStartInfo("libreoffice", "--headless --convert-to '" & cConvert & "' --outdir """ & cOutDir & """ """ & mPath & """") With {.UseShellExecute = False}
            Using oProcess = Process.Start(oInfo)
                oProcess.WaitForExit()
            End Using
            File.Copy(Directory.GetFiles(cOutDir, "*.pdf").Single(), RutaDeUrl(cUrl), True)
        Finally
            Directory.Delete(cOutDir, True)
        End Try
    End Sub

    Public Sub Close(bDeliverOwnership As Boolean)
    End Sub
End Class
