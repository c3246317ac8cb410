' Logs on to a Windows account with a user name and password and makes the current thread run as
' that account until undoImpersonation is called. impersonateValidUser first reverts any existing
' impersonation, gets a logon token from advapi32, duplicates it and wraps the duplicate in a
' WindowsIdentity. It keeps the result of Impersonate in impersonationContext, which
' undoImpersonation later uses, so a successful call must come first.
Imports System.Runtime.InteropServices
Imports System.Security.principal

Public Class clsImpersonate

    Private LOGON32_LOGON_INTERACTIVE As Integer = 2
    Private LOGON32_PROVIDER_DEFAULT As Integer = 0
    Dim impersonationContext As WindowsImpersonationContext

    Declare Function LogonUserA Lib "advapi32.dll" (ByVal lpszUsername As String,
                ByVal lpszDomain As String, ByVal lpszPassword As String,
                    ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer,
                        ByRef phToken As IntPtr) As Integer
    Declare Auto Function DuplicateToken Lib "advapi32.dll" (ByVal ExistingTokenHandle As IntPtr,
            ByVal ImpersonationLevel As Integer,
                ByRef DuplicateTokenHandle As IntPtr) As Integer
    Declare Auto Function RevertToSelf Lib "advapi32.dll" () As Long
    Declare Auto Function CloseHandle Lib "kernel32.dll" (ByVal handle As IntPtr) As Long

    Public Overloads Function impersonateValidUser(ByVal userName As String,
        ByVal password As String, Optional ByVal domain As String = "") As Boolean
        Dim token As IntPtr = IntPtr.Zero
        Dim tokenDuplicate As IntPtr = IntPtr.Zero

        Dim valido = False

        ' An empty domain is replaced with the local machine name, so the account is looked up
        ' among local accounts.
        If domain = "" Then
            domain = System.Environment.MachineName
        End If

        ' Each step runs only if the previous native call reported success with a nonzero result;
        ' any failure leaves valido False.
        If RevertToSelf() Then
            If LogonUserA(userName, domain, password, LOGON32_LOGON_INTERACTIVE, LOGON32_PROVIDER_DEFAULT, token) <> 0 Then
                If DuplicateToken(token, 2, tokenDuplicate) <> 0 Then
                    Dim tempWindowsIdentity = New WindowsIdentity(tokenDuplicate)
                    impersonationContext = tempWindowsIdentity.Impersonate()
                    If Not impersonationContext Is Nothing Then
                        valido = True
                    End If
                End If
            End If
        End If
        ' Both handles start as IntPtr.Zero, so only the ones a native call filled in are closed.
        ' This happens on every path, including after a successful impersonation.
        If Not tokenDuplicate.Equals(IntPtr.Zero) Then
            CloseHandle(tokenDuplicate)
        End If
        If Not token.Equals(IntPtr.Zero) Then
            CloseHandle(token)
        End If

        Return valido
    End Function

    Public Sub undoImpersonation()
        ' impersonationContext stays Nothing until impersonateValidUser succeeds, so calling this
        ' first throws NullReferenceException.
        impersonationContext.Undo()
    End Sub
End Class
