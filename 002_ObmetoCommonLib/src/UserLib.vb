Imports System
Imports System.Runtime.InteropServices '-- for using DllImport

Public Class UserLib
  Implements IDisposable

  Private impersonatedUser As System.Security.Principal.WindowsImpersonationContext
  Private tokenHandle As IntPtr
  Private lbImpersonated As Boolean

    ' Handler for logging in with the indicated user.
    <DllImport("advapi32.dll", SetLastError:=True, CharSet:=CharSet.Auto)> _
    Private Shared Function LogonUser(<MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszUsername As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszDomain As String, <MarshalAs(UnmanagedType.VBByRefStr)> ByRef lpszPassword As String, ByVal dwLogonType As Integer, ByVal dwLogonProvider As Integer, ByRef phToken As IntPtr) As Boolean
    End Function

    ' Messages following an error
    <DllImport("kernel32.dll")> _
    Public Shared Function FormatMessage(dwFlags As Integer, ByRef lpSource As IntPtr, dwMessageId As Integer, dwLanguageId As Integer, ByRef lpBuffer As String, nSize As Integer, ByRef Arguments As IntPtr) As Integer
    End Function

    ' Free the acquired handler.
    <DllImport("kernel32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function CloseHandle(handle As IntPtr) As Boolean
    End Function

    ' Duplicate an existing handle.
    <DllImport("advapi32.dll", CharSet:=CharSet.Auto, SetLastError:=True)> _
    Public Shared Function DuplicateToken(ExistingTokenHandle As IntPtr, SECURITY_IMPERSONATION_LEVEL As Integer, ByRef DuplicateTokenHandle As IntPtr) As Boolean
    End Function

    ' Begins the impersonation of a network user.
    Public Sub Impersonate(ByVal tcDomain As String, ByVal tcUser As String, ByVal tcPassword As String)
      Dim loResult As Boolean

        ' Cleared first so that a value left from an earlier call is never mistaken for this
        ' logon's token.
        tokenHandle = IntPtr.Zero
        '-- Call logon User passing username, domain and password
        loResult = LogonUser(tcUser, tcDomain, tcPassword, 2, 0, tokenHandle)

        If Not loResult Then
        ' Read straight after LogonUser, which is declared with SetLastError, so the code belongs
        ' to the failed logon. The flag stays False, so Undo does nothing.
        Dim errCode As Integer = System.Runtime.InteropServices.Marshal.GetLastWin32Error()
            Throw New System.ComponentModel.Win32Exception(errCode)
        End If

        Dim newId = New System.Security.Principal.WindowsIdentity(tokenHandle)
        impersonatedUser = newId.Impersonate()
        ' Set only after impersonation has started, so Undo never reverts or closes a token that
        ' was not obtained.
        lbImpersonated = True

    End Sub

    ' Finalizes the impersonated user
    Public Sub Undo()
        ' A second call does nothing, because the flag is cleared below.
        If lbImpersonated Then
            ' Undo the impersonated user logon
            impersonatedUser.Undo()
            ' The original identity is restored on the line above before the token is released
            ' here.
            If Not tokenHandle = IntPtr.Zero Then CloseHandle(tokenHandle)
            lbImpersonated = False
        End If
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Repeated Dispose calls run Undo at most once.
        If Not Me.disposedValue Then
            If disposing Then
                Undo()
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
