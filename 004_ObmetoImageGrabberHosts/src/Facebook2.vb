' Downloads a page with WebClient and returns it decoded as UTF-8 text. It is a single shared
' function that keeps no state.
Imports System.Net
Imports System.Text
Imports System.IO

Public Class Facebook2
    Public Shared Function GetSource(tcLink As String) As String
        Using wc As New System.Net.WebClient
         
            wc.Headers.Add("User-Agent", "Mozilla/5.0 (Windows NT 6.1) AppleWebKit/535.7 (KHTML, like Gecko) Chrome/16.0.912.63 Safari/535.7")

            Dim loSb As New System.Text.StringBuilder()

            ' A cached copy is used when one exists.
            wc.CachePolicy = New Cache.RequestCachePolicy(Cache.RequestCacheLevel.CacheIfAvailable)
            
            Using loStrm = wc.OpenRead(tcLink)

                Dim loBuf(8) As Byte
                Dim lnRead As Integer = 1
                Dim loMs As MemoryStream = New MemoryStream
                Dim loEcd As New UTF8Encoding

                ' Bytes are read in chunks of at most 8 into a memory stream until Read returns 0.
                While lnRead > 0
                    lnRead = loStrm.Read(loBuf, 0, 8)
                    If lnRead > 0 Then
                        loMs.Write(loBuf, 0, lnRead)
                    End If
                End While
                ' All bytes are decoded at once, so a multibyte character split across chunks
                ' still decodes correctly.
                loSb.Append(loEcd.GetString(loMs.ToArray()))
            End Using

            Return loSb.ToString()
        End Using
    End Function
End Class
