''' <summary>
''' One signature of a PDF, as listed by clsSigner.oListSignatures.
''' </summary>
Public Class clsInfoCertificado
    Public Property pSubject As String
    Public Property pDateSign As String
    Public Property pReason As String
    Public Property pLocation As String
    Public Property pVerify As Boolean

    Public Sub New(ByVal cSubject As String, ByVal dSign As Date, ByVal cReason As String, ByVal cLocation As String, ByVal bVerify As Boolean)
        pSubject = cSubject
        ' ToString() uses the current thread culture's general format, so the same signing time
        ' gives different text under different cultures.
        pDateSign = dSign.ToString()
        pReason = cReason
        pLocation = cLocation
        pVerify = bVerify
    End Sub
End Class
