''' <summary>
''' Stores objects in files and reads them back, copies and appends file bytes, and converts objects
''' to and from XML strings. To save, an object is serialized into a memory stream, either with the
''' shared binary formatter or with an XmlSerializer for its runtime type. The stream is rewound and
''' handed to the Crypt instance, which writes the file. To load, the Crypt instance fills the ByRef
''' object from the file. The remaining methods open their own streams and close them before
''' returning; the exceptions are the StreamToMemory overload for an open stream and the MergeFiles
''' overload that is given an open destination stream, which leave those streams open.
''' </summary>
Public Class Filing

    ''' <summary>
    ''' One binary formatter is shared by the binary SaveFile paths and CloneObject, so whatever
    ''' they write must be binary-serializable.
    ''' </summary>
    Private formatter As New System.Runtime.Serialization.Formatters.Binary.BinaryFormatter
    Private loEncrypter As New Crypt

    Public Function LoadFile(tcFilePath As String, ByRef toObject As Object) As Boolean
        Try
            ' An empty password is passed to the Crypt call, so this overload only reads files
            ' written with an empty password, such as those from the two-argument SaveFile. On
            ' failure the function result is never set and keeps its default of False.
            loEncrypter.DecryptFileToObject(toObject, tcFilePath, "")
            LoadFile = True
        Catch ex As Exception
            ' The error text is put on the clipboard as well as passed to ObmetoMsgBox, and the
            ' exception is not rethrown.
            My.Computer.Clipboard.SetText(ex.Message)
            ObmetoMsgBox(ex.Message)
        End Try
    End Function

    Public Function LoadFile(tcFilePath As String, ByRef toObject As Object, tcPassword As String) As Boolean

        Dim llRet As Boolean = False
        Try
            loEncrypter.DecryptFileToObject(toObject, tcFilePath, tcPassword)
            llRet = True
        Catch ex As Exception
            My.Computer.Clipboard.SetText(ex.Message)
            ObmetoMsgBox(ex.Message)
        End Try

        Return llRet

    End Function

    Public Sub SaveFile(tcFilePath As String, toObject As Object)
        Using loMemStream = New System.IO.MemoryStream
            formatter.Serialize(loMemStream, toObject)
            ' The stream is rewound so that the Crypt call reads the serialized bytes from the
            ' start rather than from the end.
            loMemStream.Position = 0
            loEncrypter.EncryptObjectToFile(loMemStream, tcFilePath, "")
        End Using
    End Sub

    Public Sub SaveFile(tcFilePath As String, toObject As Object, tcPassword As String)
        Using loMemStream = New System.IO.MemoryStream
            formatter.Serialize(loMemStream, toObject)
            loMemStream.Position = 0
            loEncrypter.EncryptObjectToFile(loMemStream, tcFilePath, tcPassword)
        End Using
    End Sub

    Public Sub SaveFile(tcFilePath As String, toObject As Object, tcPassword As String, tlXml As Boolean)
        Dim loMemStream = New System.IO.MemoryStream
        Try
            If tlXml Then
                ' The serializer is built from the runtime type, so the XML carries that type's
                ' public members. A file saved this way is XML rather than binary formatter
                ' output.
                Dim loSerializer As New System.Xml.Serialization.XmlSerializer(toObject.GetType)
                loSerializer.Serialize(loMemStream, toObject)
            Else
                formatter.Serialize(loMemStream, toObject)
            End If
            loMemStream.Position = 0
            loEncrypter.EncryptObjectToFile(loMemStream, tcFilePath, tcPassword)
        Finally
            If loMemStream IsNot Nothing Then loMemStream.Dispose()
        End Try
    End Sub

    Public Sub HideDirectory(tcPath As String)
        'hide folder/directory
        Dim loDirectory As New System.IO.DirectoryInfo(tcPath)
        ' OR-ing in the Hidden flag keeps the directory's existing attributes, such as ReadOnly,
        ' unchanged.
        loDirectory.Attributes = loDirectory.Attributes Or System.IO.FileAttributes.Hidden
    End Sub

    ''' <summary>Returns a stream for reading the specified file.</summary>
    ''' <remarks>Due to a known issue in the native methods, we have to retry it five times. See http://stackoverflow.com/questions/550037/is-there-a-known-issue-with-system-io-file-readalltext for an explanation.</remarks>
    ''' <param name="path">The path of the file to open. Assumes that the file system path exists and is fully qualified e.g. C:\folder\file.ext</param>
    ''' <exception cref="System.Exception">When the fifth attempt to access the file fails.</exception>
    Public Function StreamToMemory(path As String) As System.IO.MemoryStream

        Dim retryCount As Integer = 0
        Dim ms As System.IO.MemoryStream = Nothing
        While retryCount < 5
            Try
                ' Forcing a collection before each attempt gives unreferenced streams that still
                ' hold the file a chance to be finalized and release it.
                System.GC.Collect()
                Using fs As New System.IO.FileStream(path, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read)
                    ms = StreamToMemory(fs)
                    fs.Close()
                End Using
                'this will escape the loop  
                retryCount = 6
            Catch ex As Exception
                System.GC.Collect()
                retryCount += 1
                If retryCount = 5 Then
                    ' The fifth failed attempt is thrown with an "Error 0007" prefix. Earlier
                    ' failures are swallowed, and the file is tried again.
                    Throw New Exception("Error 0007" & vbCrLf & vbCrLf & ex.Message)
                End If
            End Try

        End While
        Return ms

    End Function


    Public Function StreamToMemory(ByVal input As System.IO.Stream) As System.IO.MemoryStream
        Dim buffer As Byte() = New Byte(1023) {}
        Dim chunk As Int32 = 1024
        Dim ms As System.IO.MemoryStream
        If input.CanSeek Then
            ' A seekable source lets the buffer be sized to the full length up front, so it is not
            ' regrown while copying.
            ms = New System.IO.MemoryStream(CInt(input.Length))
        Else
            ms = New System.IO.MemoryStream()
        End If
        Do
            chunk = input.Read(buffer, 0, chunk)
            ' Read returns 0 only at the end of the stream, which ends the copy.
            If chunk = 0 Then
                Exit Do
            End If
            ms.Write(buffer, 0, chunk)
        Loop
        ' The copy is rewound so that callers can read it from the first byte.
        ms.Position = 0
        Return ms
    End Function

    Public Function MergeFiles(tcOriginal As String, tcDestination As String) As Integer
        Dim lnFileLen As Integer = -1
        ' The source is opened outside the Try, so a missing or unreadable source throws to the
        ' caller instead of returning -1.
        Dim loOriginal As New System.IO.FileStream(tcOriginal, IO.FileMode.Open, IO.FileAccess.Read)
        Dim loDestination As System.IO.FileStream = Nothing
        Try
            loDestination = New System.IO.FileStream(tcDestination, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            lnFileLen = loOriginal.Length
            Dim bytes(lnFileLen - 1) As Byte
            loOriginal.Read(bytes, 0, lnFileLen)
            ' Writing starts at the current end, so the source is appended. For example, a
            ' 100-byte destination and a 40-byte source give a 140-byte file, and the function
            ' returns 40.
            loDestination.Position = loDestination.Length
            loDestination.Write(bytes, 0, lnFileLen)
        Catch ex As Exception
            lnFileLen = -1
            ObmetoMsgBox(ex)
        Finally
            loOriginal.Close()
            If loDestination IsNot Nothing Then loDestination.Close()
        End Try

        Return lnFileLen

    End Function

    Public Function MergeFiles(tcOriginal As String, tcDestination As String, ByRef tnStart As Long, ByRef tnLenght As Long) As Boolean
        Dim llRet As Boolean = False
        Dim loOriginal As New System.IO.FileStream(tcOriginal, IO.FileMode.Open, IO.FileAccess.Read)
        Dim loDestination As System.IO.FileStream = Nothing
        Try
            loDestination = New System.IO.FileStream(tcDestination, IO.FileMode.OpenOrCreate, IO.FileAccess.ReadWrite)
            Dim lnLenght As Long = loOriginal.Length
            Dim bytes(lnLenght - 1) As Byte
            loOriginal.Read(bytes, 0, lnLenght)
            Dim lnLen As Long = loDestination.Length
            loDestination.Position = lnLen
            loDestination.Write(bytes, 0, lnLenght)
            ' The ByRef outputs locate the appended block: with a 100-byte destination and a
            ' 40-byte source, tnStart becomes 100 and tnLenght becomes 40. Together they give the
            ' offset and size needed to read the block back.
            tnStart = lnLen
            tnLenght = lnLenght
            llRet = True
        Catch ex As Exception
            llRet = False
            ObmetoMsgBox(ex)
        Finally
            loOriginal.Close()
            If loDestination IsNot Nothing Then loDestination.Close()
        End Try

        Return llRet

    End Function

    ''' <summary>
    ''' The destination stream belongs to the caller and is neither opened nor closed here, so
    ''' several files can be appended to one open stream in turn.
    ''' </summary>
    Public Function MergeFiles(tcOriginal As String, ByRef tfsDestination As System.IO.FileStream, ByRef tnStart As Long, ByRef tnLenght As Long) As Boolean
        Dim llRet As Boolean = False
        Dim loOriginal As New System.IO.FileStream(tcOriginal, IO.FileMode.Open, IO.FileAccess.Read)
        Try
            Dim lnLenght As Long = loOriginal.Length
            Dim bytes(lnLenght - 1) As Byte
            loOriginal.Read(bytes, 0, lnLenght)
            Dim lnLen As Long = tfsDestination.Length
            tfsDestination.Position = lnLen
            tfsDestination.Write(bytes, 0, lnLenght)
            tnStart = lnLen
            tnLenght = lnLenght
            llRet = True
        Catch ex As Exception
            llRet = False
            ObmetoMsgBox(ex)
        Finally
            loOriginal.Close()
        End Try

        Return llRet

    End Function

    Public Function CloneObject(toObject As Object) As Object
        Dim ms As New System.IO.MemoryStream
        ' Serializing and then deserializing through memory returns a deep copy that shares no
        ' references with the input. The object graph must be binary-serializable, or the
        ' exception reaches the caller.
        formatter.Serialize(ms, toObject)
        ms.Position = 0
        Return formatter.Deserialize(ms)
    End Function

    ''' <summary>http://support.microsoft.com/kb/316609</summary>
    ''' <param name="tcPath">C:\Myfile.bak</param>
    Public Function IsLocked(tcPath As String) As Boolean
        Dim stream As System.IO.FileStream = Nothing
        Dim llRet As Boolean = False
        Try
            ' Opening for read-write with FileShare.None succeeds only if no other handle is open
            ' on the file.
            stream = New System.IO.FileStream(tcPath, System.IO.FileMode.Open, System.IO.FileAccess.ReadWrite, System.IO.FileShare.None)
        Catch ex As Exception
            'the file is unavailable because it is: still being written to or being processed by another thread
            'for support the file should be fully accessible by the process because it will be locked
            llRet = True
        Finally
            If stream IsNot Nothing Then
                stream.Close()
            End If
        End Try

        Return llRet
    End Function

    Public Function SaveXML(ByVal toObject As Object) As String

        Dim lcRet As String

        Try

            Dim loMemStream As New System.IO.MemoryStream()
            Dim loSerializer As New System.Xml.Serialization.XmlSerializer(toObject.GetType)

            ' The UTF-8 text writer emits a byte order mark at the start of the stream, which is
            ' why the next step removes one character.
            Dim loWriter As New System.Xml.XmlTextWriter(loMemStream, System.Text.Encoding.UTF8)

            loSerializer.Serialize(loWriter, toObject)
            ' The first character is the UTF-8 byte order mark.
            lcRet = System.Text.Encoding.UTF8.GetString(loMemStream.ToArray()).Remove(0, 1)

        Catch ex As Exception
            ' Any serialization failure yields Nothing instead of an exception, so callers must
            ' check for Nothing.
            lcRet = Nothing
        End Try

        Return lcRet

    End Function

    Public Function LoadXML(tcXML As String, toObject As Object, tlUseString As Boolean) As Object

        Dim lxRet As Object
        Dim loReader As New System.IO.StringReader(tcXML)
        ' The passed object supplies only its runtime type for the serializer; its contents are
        ' not read or changed. A Nothing argument throws here, before the Try.
        Dim loSerializer As New System.Xml.Serialization.XmlSerializer(toObject.GetType)

        Dim reader As System.Xml.XmlReader = New System.Xml.XmlTextReader(loReader)
        Try
            lxRet = loSerializer.Deserialize(reader)
        Catch ex As Exception
            ' Malformed XML, or XML that does not match the type, returns Nothing rather than
            ' throwing.
            lxRet = Nothing
        Finally
            reader.Close()
            loReader.Close()
            loReader.Dispose()
        End Try

        Return lxRet

    End Function


End Class
