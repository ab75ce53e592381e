' Compresses a file into a gzip destination and expands one back, each through a FileStream
' wrapped in a GZipStream. CompressFile loads the whole source into memory, writes it compressed,
' and replaces the result with a plain copy when it is bigger than the source. WasCompressed
' records which outcome the last successful CompressFile produced; DecompressFile neither reads
' nor changes it, so callers check it before decompressing.
Imports System.IO
Imports System.IO.Compression

Public Class Packing
    Dim mbWasCompressed As Boolean = False

    Public ReadOnly Property WasCompressed() As Boolean
        Get
            Return mbWasCompressed
        End Get
    End Property

    Public Function CompressFile(ByVal sourceFile As String, ByVal destinationFile As String) As Boolean
        Dim lbResult As Boolean = False
        If Not File.Exists(sourceFile) Then
            Throw New FileNotFoundException()
        End If
        Dim sourceBytes As Byte() = Nothing
        Dim FileStreamIn As FileStream = Nothing
        Dim FileStreamOut As FileStream = Nothing
        Dim gzOut As GZipStream = Nothing
        Try
            FileStreamIn = New FileStream(sourceFile, FileMode.Open, FileAccess.Read, FileShare.Read)
            ' The VB upper bound makes the array one byte longer than the file, e.g. 10 bytes give
            ' 11 elements; Read returns 10, so bytesRead limits the write.
            sourceBytes = New Byte(CInt(FileStreamIn.Length)) {}
            Dim bytesRead As Integer = FileStreamIn.Read(sourceBytes, 0, sourceBytes.Length)
            FileStreamOut = New FileStream(destinationFile, FileMode.Create, FileAccess.Write)
            ' Passing True leaves FileStreamOut open when gzOut closes, so the Finally block
            ' closes it separately.
            gzOut = New GZipStream(FileStreamOut, CompressionMode.Compress, True)
            gzOut.Write(sourceBytes, 0, bytesRead)
            lbResult = True
        Catch ex As System.ApplicationException
            lbResult = False
            ObmetoMsgBox(ex, "An Error occured during compression")
        Finally
            If FileStreamIn IsNot Nothing Then
                FileStreamIn.Close()
            End If
            ' gzOut must close before FileStreamOut so its remaining compressed data and gzip
            ' trailer reach the still-open file.
            If gzOut IsNot Nothing Then
                gzOut.Close()
            End If
            If FileStreamOut IsNot Nothing Then
                FileStreamOut.Close()
            End If
            If lbResult Then
                ' Runs after all streams are closed, so both lengths are final: a 100-byte source
                ' yielding 120 bytes is replaced by a copy and WasCompressed becomes False.
                If My.Computer.FileSystem.GetFileInfo(destinationFile).Length > My.Computer.FileSystem.GetFileInfo(sourceFile).Length Then
                    'If the “compressed” file is actually larger than the original file, then there is no reason to keep it compressed.
                    My.Computer.FileSystem.DeleteFile(destinationFile)
                    My.Computer.FileSystem.CopyFile(sourceFile, destinationFile)
                    mbWasCompressed = False
                Else
                    mbWasCompressed = True
                End If
            End If
        End Try

        Return lbResult
    End Function
    Public Function DecompressFile(ByVal sourceFile As String, ByVal destinationFile As String) As Boolean
        Dim lbResult As Boolean = False
        If Not File.Exists(sourceFile) Then
            Throw New FileNotFoundException()
        End If
        Dim FileStreamIn As FileStream = Nothing
        Dim FileStreamOut As FileStream = Nothing
        Dim gzIn As GZipStream = Nothing
        Dim gzBytes As Byte() = Nothing
        Try
            FileStreamIn = New FileStream(sourceFile, FileMode.Open, FileAccess.Read)
            gzIn = New GZipStream(FileStreamIn, CompressionMode.Decompress, True)
            FileStreamOut = New FileStream(destinationFile, FileMode.Create)
            gzBytes = New Byte(4095) {}
            Dim bytesRead As Integer = 0
            While True
                ' Read returns 0 only at the end of the decompressed data; each pass writes just
                ' the bytesRead it filled.
                bytesRead = gzIn.Read(gzBytes, 0, gzBytes.Length)
                If bytesRead = 0 Then
                    Exit While
                End If
                FileStreamOut.Write(gzBytes, 0, bytesRead)
            End While
            FileStreamOut.Flush()
            lbResult = True
        Catch ex As System.ApplicationException
            lbResult = False
            ObmetoMsgBox(ex, "An Error occured during decompression")
        Finally
            If FileStreamIn IsNot Nothing Then
                FileStreamIn.Close()
            End If
            If gzIn IsNot Nothing Then
                gzIn.Close()
            End If
            If FileStreamOut IsNot Nothing Then
                FileStreamOut.Close()
            End If
        End Try
        Return lbResult
    End Function
End Class
