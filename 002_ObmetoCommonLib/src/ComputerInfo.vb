Imports System.Security.Cryptography

''' <summary>A key for this machine, built from what the machine reports.</summary>
Public Class ComputerInfo
    Public Function GetKey() As String
        Dim lcFacts As String = String.Join("|", Environment.MachineName, Environment.ProcessorCount, Environment.OSVersion.VersionString, Environment.Is64BitOperatingSystem)
        Using loHash As MD5 = MD5.Create
            Return BitConverter.ToString(loHash.ComputeHash(Text.Encoding.UTF8.GetBytes(lcFacts))).Replace("-", "")
        End Using
    End Function
End Class
