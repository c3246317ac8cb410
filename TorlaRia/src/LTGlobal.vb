Imports System.Runtime.InteropServices
Imports System.Text

Public Class LTGlobal
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function GetVolumeInformation(lpRootPathName As String, lpVolumeNameBuffer As StringBuilder, nVolumeNameSize As Integer, ByRef lpVolumeSerialNumber As UInteger, ByRef lpMaximumComponentLength As UInteger, ByRef lpFileSystemFlags As UInteger, lpFileSystemNameBuffer As StringBuilder, nFileSystemNameSize As Integer) As Boolean
    End Function

    ''' <summary>
    ''' Volume serial number of a drive ("C:") as 8 hex digits, "" if it cannot be read.
    ''' </summary>
    Public Shared Function GetSerialHD(strUnidad As String) As String
        Dim nSerial As UInteger
        If Not GetVolumeInformation(strUnidad & "\", Nothing, 0, nSerial, 0, 0, Nothing, 0) Then Return ""
        Return nSerial.ToString("X8")
    End Function
End Class
