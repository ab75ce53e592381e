''' <summary>
''' Downloads a remote resource over HTTP(S) into a local file, looks up its length, or returns a
''' page's text, with retries, progress events and cancellation. DownloadFile does the transfer,
''' either blocking or on the private BackgroundWorker started by DownloadFileAsync. lbIsAsync
''' decides whether progress is raised directly through DownloadStatusUpdated or sent with
''' ReportProgress, which loBkw_ProgressChanged turns back into the same event. Status, byte
''' counters, speed, the cancel flag and the last error are fields shared by the caller and the
''' worker thread. The Shared GetSource overloads are separate one-shot requests that use none of
''' this state.
''' </summary>
Public Class HTTP
    Implements IDisposable

    Public Event DownloadStatusUpdated(ByVal tnPercentage As Integer, ByVal tcDescription As String)
    Public Event DownloadCompleted(ByVal tbSuccess As Boolean, ByVal tcPath As String)
    Public Event LengthRetrived(ByVal tcRemoteFile As String, ByVal tnLength As Long)

    ''' <summary>
    ''' Set from the response's ContentLength once the copy starts, so it includes any StartByte
    ''' bytes that are skipped; it is -1 when the server sends no length.
    ''' </summary>
    Private mnTotalBytes As Long
    ''' <summary>
    ''' Counts bytes read after the StartByte skip, including a final read that a cancel prevents
    ''' from being written.
    ''' </summary>
    Private mnCurrentByte As Long
    Private mnMode As HTTP_Mode
    ''' <summary>
    ''' Filled only on paths that report errors instead of showing them (tbAsync True, or an
    ''' exception from the worker); blocking calls never clear it, only ClearError and
    ''' DownloadFileAsync do.
    ''' </summary>
    Private moError As Exception
    Private mnCancelAction As HTTP_CancelAction
    Private mnStatus As HTTP_Status
    ''' <summary>
    ''' Kilobytes per second, updated only by background downloads about once a second; reset to 0
    ''' at the start of each DownloadFile.
    ''' </summary>
    Private mnSpeed As Double
    Private mnTimeout As Integer

    Public Enum HTTP_Mode
        Normal = 0
        Silent = 1
    End Enum

    Public Enum HTTP_CancelAction
        KeepData = 0
        DeleteData = 1
    End Enum

    Public Enum HTTP_Status
        Ready = 0
        Working = 1
    End Enum


    Public ReadOnly Property TotalBytes() As Long
        Get
            TotalBytes = mnTotalBytes
        End Get
    End Property

    Public ReadOnly Property CurrentByte() As Long
        Get
            CurrentByte = mnCurrentByte
        End Get
    End Property

    Public Property Mode() As HTTP_Mode
        Get
            Mode = mnMode
        End Get
        Set(ByVal Value As HTTP_Mode)
            mnMode = Value
        End Set
    End Property

    Public ReadOnly Property ErrorOcurred() As Exception
        Get
            ErrorOcurred = moError
        End Get
    End Property

    Public Property CancelAction() As HTTP_CancelAction
        Get
            CancelAction = mnCancelAction
        End Get
        Set(ByVal Value As HTTP_CancelAction)
            mnCancelAction = Value
        End Set
    End Property

    Public ReadOnly Property Status() As HTTP_Status
        Get
            Status = mnStatus
        End Get
    End Property

    ''' <summary>
    ''' The Double field is converted to Integer on read, so fractional KB/s values are rounded.
    ''' </summary>
    Public ReadOnly Property Speed() As Integer
        Get
            Speed = mnSpeed
        End Get
    End Property

    ''' <summary>Tempo limite de espera da resposta do servidor em milissegundos</summary>
    ''' <remarks>Ao tentar obter informações de uma página os valores abaixo de mil são multiplicados por mil</remarks>
    Public Property Timeout() As Integer
        Get
            Timeout = mnTimeout
        End Get
        Set(ByVal value As Integer)
            mnTimeout = value
        End Set
    End Property

    ''' <summary>
    ''' Total attempts, counting the first one; a value of 0 or less means the request loop never
    ''' runs, and GetRemoteFileLength then reports -1.
    ''' </summary>
    Public Property Tries As Integer
    Public Property Domain As String
    Public Property UserName As String
    Public Property Password As String
    ''' <summary>
    ''' Largest number of bytes asked for per read in the copy loop.
    ''' </summary>
    Public Property Buffer As Long
    ''' <summary>
    ''' Bytes read from the response and thrown away, one at a time, before anything is written.
    ''' </summary>
    Public Property StartByte As Long
    ''' <summary>
    ''' -1 copies to the end of the stream; otherwise it is an end offset counted from the start of
    ''' the response, so StartByte 0 and EndByte 10000 write exactly bytes 0 to 9999 when every read
    ''' returns what it asked for.
    ''' </summary>
    Public Property EndByte As Long
    ''' <summary>
    ''' Only DownloadFileAsync sets these two; DownloadFile works from its own arguments.
    ''' </summary>
    Public Property LocalPath As String
    Public Property RemotePath As String

    ''' <summary>
    ''' Stays True after Cancel until DownloadFileAsync clears it, so it also applies to any later
    ''' blocking DownloadFile on this instance.
    ''' </summary>
    Private lbCancel As Boolean
    Private WithEvents loBkw As System.ComponentModel.BackgroundWorker
    ''' <summary>
    ''' True from DownloadFileAsync until RunWorkerCompleted; it tells the shared methods that they
    ''' are running on the worker thread.
    ''' </summary>
    Private lbIsAsync As Boolean

#Region "Construtor"

    ''' <summary>
    ''' Defaults: 5 attempts, 4095-byte reads, the whole body, partial files deleted on cancel, and
    ''' a 10-second timeout.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        Me.Tries = 5
        Me.Domain = ""
        Me.UserName = ""
        Me.Password = ""
        Me.Buffer = 4095
        Me.StartByte = 0
        Me.EndByte = -1

        loBkw = New System.ComponentModel.BackgroundWorker()
        lbIsAsync = False

        mnMode = HTTP_Mode.Normal
        mnCancelAction = HTTP_CancelAction.DeleteData
        mnStatus = HTTP_Status.Ready
        lbCancel = False

        ' ReportProgress throws unless this is set; cancellation support is left off because
        ' cancelling goes through lbCancel instead.
        loBkw.WorkerReportsProgress = True

        mnTimeout = 10000

    End Sub

    ''' <summary>
    ''' Credentials are used only when UserName is not empty; Domain is stored but not passed to
    ''' NetworkCredential.
    ''' </summary>
    Public Sub New(ByVal tcDomain As String, ByVal tcUser As String, ByVal tcPassword As String)

        MyBase.New()

        Me.Tries = 5
        Me.Domain = ""
        Me.UserName = ""
        Me.Password = ""
        Me.Buffer = 4095
        Me.StartByte = 0
        Me.EndByte = -1

        loBkw = New System.ComponentModel.BackgroundWorker()

        lbIsAsync = False

        mnMode = HTTP_Mode.Normal
        mnCancelAction = HTTP_CancelAction.DeleteData
        mnStatus = HTTP_Status.Ready
        lbCancel = False

        loBkw.WorkerReportsProgress = True

        Domain = tcDomain
        UserName = tcUser
        Password = tcPassword

        mnTimeout = 10000

    End Sub

    Public Sub New(ByVal tnMode As HTTP_Mode, ByVal tnTries As Integer)

        MyBase.New()

        Me.Tries = 5
        Me.Domain = ""
        Me.UserName = ""
        Me.Password = ""
        Me.Buffer = 4095
        Me.StartByte = 0
        Me.EndByte = -1

        loBkw = New System.ComponentModel.BackgroundWorker()
        lbIsAsync = False

        mnMode = tnMode
        mnCancelAction = HTTP_CancelAction.DeleteData
        mnStatus = HTTP_Status.Ready
        lbCancel = False

        loBkw.WorkerReportsProgress = True

        mnTimeout = 10000

        Me.Tries = tnTries

    End Sub

#End Region


    ''' <summary>
    ''' Limpar a String de erro
    ''' </summary>
    ''' <remarks>Usar antes de qualquer downloads em bloco</remarks>
    Public Sub ClearError()
        moError = Nothing
    End Sub

    ''' <summary>
    ''' Rounds the ratio to a whole percentage: 1 byte of 3 gives 33.33, stored as 33. When the
    ''' total is unknown (-1) or nothing has been read yet, it returns 0.
    ''' </summary>
    Public Function GetPercentStatus() As Integer

        If ((mnTotalBytes > 0) And (mnCurrentByte > 0)) Then
            GetPercentStatus = (mnCurrentByte / mnTotalBytes) * 100
        Else
            GetPercentStatus = 0
        End If

    End Function


    ''' <summary>
    ''' Issues a request for the address, reads ContentLength and closes the response, retrying up
    ''' to Tries times. With tbAsync True, the result comes only through LengthRetrived and the
    ''' return value is left at its default of 0. Otherwise it is returned, and a final failure
    ''' shows a message box and returns -1.
    ''' </summary>
    Public Function GetRemoteFileLength(ByVal tcRemoteAddress As String, ByVal tbAsync As Boolean) As Long

        ' Progress text for each attempt; from the second attempt on, the attempt number is
        ' appended, for example " (3)...".
        Dim tcDescription As String = SharedClass.GetStringValue("conn_u")

        Dim lnLength As Long = -1
        Dim lnTriesLeft, lnAttempt As Integer
        Dim response As System.Net.HttpWebResponse = Nothing
        Dim request As System.Net.HttpWebRequest = Nothing

        ' In background mode DownloadFileAsync has already set Working, and RunWorkerCompleted
        ' sets Ready; a blocking call sets Ready itself when it ends.
        If Not (lbIsAsync) Then mnStatus = HTTP_Status.Working

        ' Zeroing the counters keeps GetPercentStatus at 0 while the lookup runs.
        mnTotalBytes = 0
        mnCurrentByte = 0

        lnTriesLeft = Tries
        lnAttempt = 0

        While lnTriesLeft > 0
            Try

                ' Truque para conseguir fazer download de links com URLs longas
                Dim getSyntaxMethod As System.Reflection.MethodInfo = GetType(System.UriParser).GetMethod("GetSyntax", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.NonPublic)
                Dim flagsFieldInfo As System.Reflection.FieldInfo = GetType(System.UriParser).GetField("m_Flags", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
                ' Both members are non-public framework internals; if either is not found, the
                ' change is skipped and the request goes ahead unchanged. The change is made to
                ' the parser objects that GetSyntax returns for each scheme, not to this request,
                ' and it is repeated on every attempt.
                If ((getSyntaxMethod IsNot Nothing) AndAlso (flagsFieldInfo IsNot Nothing)) Then
                    For Each schemeName As String In New String() {"http", "https"}
                        Dim uriParser As System.UriParser = getSyntaxMethod.Invoke(Nothing, New Object() {schemeName})
                        If (uriParser IsNot Nothing) Then
                            Dim flags As Integer = flagsFieldInfo.GetValue(uriParser)
                            If ((flags And &H1000000) <> 0) Then   ' &H1000000 is 2^24
                                ' Only that one bit is cleared; the other flag bits are written
                                ' back unchanged.
                                flagsFieldInfo.SetValue(uriParser, flags And (Not &H1000000))
                            End If
                        End If
                    Next
                End If
                ' Fim do truque

                lnAttempt += 1

                ' A blocking call raises the event directly; on the worker thread, progress must
                ' go through ReportProgress so that handlers run by way of loBkw_ProgressChanged.
                If Not ((lbIsAsync)) Then

                    RaiseEvent DownloadStatusUpdated(0, tcDescription & IIf(lnAttempt > 1, " (" & CStr(lnAttempt) & ")...", "..."))

                Else

                    loBkw.ReportProgress(0, tcDescription & IIf(lnAttempt > 1, " (" & CStr(lnAttempt) & ")...", "..."))

                End If

                Dim tmOut As Integer
                ' Values under 1000 are read as seconds and larger ones as milliseconds: 30
                ' becomes 30000 ms, and 1500 stays 1500 ms.
                If Me.mnTimeout < 1000 Then
                    tmOut = Me.mnTimeout * 1000
                Else
                    tmOut = Me.mnTimeout
                End If

                ' Fazer download

                request = System.Net.WebRequest.Create(tcRemoteAddress)

                ' *** Conta de rede de acesso
                request.Timeout = tmOut
                If Me.UserName <> "" Then request.Credentials = New System.Net.NetworkCredential(Me.UserName, Me.Password)

                ' ** Aqui a thread fica pendurada por cerca do tempo limite
                response = request.GetResponse()

                ' This is -1 when the server sends no Content-Length, and it is passed on
                ' unchanged.
                lnLength = response.ContentLength
                ' Only the header is needed, so the response is closed at once to free the
                ' connection.
                response.Close()

                Exit While

            Catch ex As Exception


                ' No delay between attempts: with Tries 5, the first four failures retry at once
                ' and the fifth ends the call.
                If (lnTriesLeft > 1) Then

                    lnTriesLeft -= 1

                Else
                    ' Status is reset here because the early exits skip the Ready assignment after
                    ' the loop.
                    If Not (lbIsAsync) Then mnStatus = HTTP_Status.Ready
                    If Not (tbAsync) Then

                        SharedClass.ObmetoMsgBox(ex)

                        GetRemoteFileLength = -1

                        Exit Function

                    Else

                        moError = ex

                        RaiseEvent LengthRetrived(tcRemoteAddress, -1)

                        Exit Function

                    End If

                End If

            End Try

        End While

        If Not (lbIsAsync) Then mnStatus = HTTP_Status.Ready

        If tbAsync Then

            RaiseEvent LengthRetrived(tcRemoteAddress, lnLength)

        Else

            GetRemoteFileLength = lnLength

        End If

    End Function

    ''' <summary>
    ''' Works in two phases: a retried connect loop, then a single copy pass that is not retried. It
    ''' returns True only if the copy finished without an exception and without a cancel. A blocking
    ''' call raises DownloadCompleted itself; in background mode RunWorkerCompleted raises it.
    ''' </summary>
    Public Function DownloadFile(ByVal tcRemoteAddress As String, ByVal tcLocalPath As String, ByVal tbAsync As Boolean) As Boolean

        DownloadFile = False

        Dim tcDescription As String = SharedClass.GetStringValue("conn_u")
        Dim llSuccess As Boolean
        Dim lnTriesLeft, lnAttempt As Integer
        Dim response As System.Net.HttpWebResponse = Nothing
        Dim request As System.Net.HttpWebRequest = Nothing
        Dim lcRealPath As String

        If Not (lbIsAsync) Then mnStatus = HTTP_Status.Working

        mnTotalBytes = 0
        mnCurrentByte = 0
        mnSpeed = 0

        lcRealPath = tcLocalPath

        lnTriesLeft = Tries
        lnAttempt = 0

        While lnTriesLeft > 0

            Try
                ' A cancel before connecting jumps past the loop; because lbCancel is True there,
                ' no file is created, and with no response there is nothing to close.
                If lbCancel Then GoTo Saida

                ' Truque para conseguir fazer download de links com URLs longas
                Dim getSyntaxMethod As System.Reflection.MethodInfo = GetType(System.UriParser).GetMethod("GetSyntax", System.Reflection.BindingFlags.Static Or System.Reflection.BindingFlags.NonPublic)
                Dim flagsFieldInfo As System.Reflection.FieldInfo = GetType(System.UriParser).GetField("m_Flags", System.Reflection.BindingFlags.Instance Or System.Reflection.BindingFlags.NonPublic)
                If ((getSyntaxMethod IsNot Nothing) AndAlso (flagsFieldInfo IsNot Nothing)) Then
                    For Each schemeName As String In New String() {"http", "https"}
                        Dim uriParser As System.UriParser = getSyntaxMethod.Invoke(Nothing, New Object() {schemeName})
                        If (uriParser IsNot Nothing) Then
                            Dim flags As Integer = flagsFieldInfo.GetValue(uriParser)
                            If ((flags And &H1000000) <> 0) Then   ' &H1000000 is 2^24
                                flagsFieldInfo.SetValue(uriParser, flags And (Not &H1000000))
                            End If
                        End If
                    Next
                End If
                ' Fim do truque

                lnAttempt += 1

                If Not (lbCancel) Then

                    If Not ((lbIsAsync)) Then

                        RaiseEvent DownloadStatusUpdated(0, tcDescription & IIf(lnAttempt > 1, " (" & CStr(lnAttempt) & ")...", "..."))

                    Else

                        loBkw.ReportProgress(0, tcDescription & IIf(lnAttempt > 1, " (" & CStr(lnAttempt) & ")...", "..."))

                    End If

                End If

                Dim tmOut As Integer
                If Me.mnTimeout < 1000 Then
                    tmOut = Me.mnTimeout * 1000
                Else
                    tmOut = Me.mnTimeout
                End If

                ' Fazer download

                request = System.Net.WebRequest.Create(tcRemoteAddress)

                ' *** Conta de rede de acesso
                request.CookieContainer = SharedClass.GetCookies()
                ' The ServicePoint settings apply to the shared connection point for the host, so
                ' the 12-connection limit and idle times also affect other requests to that host.
                request.KeepAlive = False

                request.Timeout = tmOut
                request.ServicePoint.ConnectionLeaseTimeout = tmOut
                request.ServicePoint.MaxIdleTime = tmOut
                request.ServicePoint.ConnectionLimit = 12

                If Me.UserName <> "" Then request.Credentials = New System.Net.NetworkCredential(Me.UserName, Me.Password)

                ' ** Aqui a thread fica pendurada por cerca do tempo limite
                response = request.GetResponse()

                ' The response is left open here; its body is read after the Saida label.
                Exit While

            Catch ex As Exception
                If (lnTriesLeft > 1) Then

                    lnTriesLeft -= 1

                Else

                    If Not (tbAsync) Then

                        SharedClass.ObmetoMsgBox(ex)

                    Else

                        moError = ex

                    End If

                    ' Nothing converts to False; the jump to Fim skips the file block, so no local
                    ' file is created or truncated when every attempt fails.
                    DownloadFile = Nothing

                    GoTo Fim

                End If

            End Try

        End While

Saida:
        If Not (lbCancel) Then
            Dim fst As System.IO.FileStream = Nothing
            Dim lnBytesSinceReport As Long = 0

            Try

                ' FileMode.Create truncates any existing file at this path before a single byte
                ' arrives.
                fst = New System.IO.FileStream(lcRealPath, IO.FileMode.Create)

                If Not (lbIsAsync) Then

                    ' Resets the percentage to 0 with no description before the copy begins.
                    RaiseEvent DownloadStatusUpdated(0, Nothing)

                Else

                    loBkw.ReportProgress(0)

                End If

                ' The length includes the skipped StartByte bytes while mnCurrentByte does not:
                ' with StartByte 1000 and ContentLength 5000, a complete copy ends at 4000 of
                ' 5000, or 80%.
                mnTotalBytes = response.ContentLength

                Dim sw As New Stopwatch()
                Dim isLastStep As Boolean = False

                sw.Start()


                If Me.StartByte > 0 Then
                    For lnSkipped As Long = 0 To Me.StartByte - 1
                        response.GetResponseStream.ReadByte()
                    Next
                End If

                Do

                    Dim lnBuffer As Integer = Me.Buffer

                    If Me.EndByte >= 0 Then
                        ' Shrinks the last read so the copy stops at EndByte. With StartByte 0,
                        ' EndByte 10000 and Buffer 4095, after two reads 0+4095+8190 = 12285
                        ' exceeds 10000, so the third read asks for 10000-8190 = 1810 bytes.
                        If (Me.StartByte + lnBuffer + mnCurrentByte) > Me.EndByte Then
                            lnBuffer = Me.EndByte - Me.StartByte - mnCurrentByte
                            isLastStep = True
                        End If
                    End If


                    ' VB array bounds are inclusive, so the array holds lnBuffer+1 bytes. When
                    ' lnBuffer is 0, Read returns 0 and the loop ends.
                    Dim laBuffer(lnBuffer) As Byte
                    ' Read may return fewer bytes than asked for, so only lnRead is counted and
                    ' written.
                    Dim lnRead As Integer = response.GetResponseStream.Read(laBuffer, 0, lnBuffer)


                    mnCurrentByte += lnRead
                    lnBytesSinceReport += lnRead


                    ' Zero bytes means the stream has ended; a cancel is noticed only here,
                    ' between reads.
                    If ((lnRead = 0) Or lbCancel) Then Exit Do

                    fst.Write(laBuffer, 0, lnRead)

                    If isLastStep Then Exit Do

                    sw.Stop()
                    ' Progress goes out about once a second. Speed example: 3145728 bytes over
                    ' 1500 ms gives 3072 KB / 1.5 s = 2048 KB/s.
                    If sw.ElapsedMilliseconds > 1000 Then

                        If lbIsAsync Then
                            Dim lnKBPerSecond As Integer = (lnBytesSinceReport / 1024) / (sw.ElapsedMilliseconds / 1000)
                            mnSpeed = lnKBPerSecond
                            loBkw.ReportProgress(GetPercentStatus, String.Format("{0} KB/s", lnKBPerSecond))
                            lnBytesSinceReport = 0
                        Else
                            ' In blocking mode only the percentage is reported; speed and the byte
                            ' count since the last report are not updated.
                            RaiseEvent DownloadStatusUpdated(GetPercentStatus, Nothing)
                        End If
                        sw.Reset()
                    End If

                    sw.Start()

                Loop

                ' Also reached when the loop ends because of a cancel; the return value at the end
                ' takes lbCancel into account separately.
                llSuccess = True

            Catch ex As Exception

                If Not (tbAsync) Then
                    SharedClass.ObmetoMsgBox(ex)
                Else
                    moError = ex
                End If


            Finally

                ' Fechar o stream
                Try

                    ' Cleanup errors are swallowed so they cannot replace the copy result, and the
                    ' file is closed before the cancel-delete below runs.
                    If fst IsNot Nothing Then fst.Close()
                    response.GetResponseStream.Close()

                Catch ex As Exception

                End Try


            End Try

            ' DeleteData is the default from every constructor, so a cancelled download loses its
            ' partial file unless KeepData is chosen. A file this download never opened is kept.
            If lbCancel And mnCancelAction = HTTP_CancelAction.DeleteData Then

                If My.Computer.FileSystem.FileExists(lcRealPath) Then My.Computer.FileSystem.DeleteFile(lcRealPath)

            End If

        ElseIf response IsNot Nothing Then

            ' A cancel after a successful connect still has an open response, and it is closed
            ' here without being read.
            response.Close()

        End If

Fim:

        ' DownloadCompleted here reports llSuccess, which can be True for a cancelled copy even
        ' though the return value is False.
        If Not (lbIsAsync) Then

            mnStatus = HTTP_Status.Ready

            RaiseEvent DownloadCompleted(llSuccess, lcRealPath)

        End If

        DownloadFile = (llSuccess And Not lbCancel)

    End Function

    ''' <summary>
    ''' Keeps the current CancelAction, which is DeleteData unless it has been changed.
    ''' </summary>
    Public Sub Cancel()
        lbCancel = True
    End Sub

    Public Sub Cancel(ByVal tnCancelAction As HTTP_CancelAction)
        mnCancelAction = tnCancelAction
        lbCancel = True
    End Sub

    ''' <summary>
    ''' Clears the error and the cancel flag and marks the instance Working before the worker
    ''' starts, so a caller polling Status sees Working at once. RunWorkerAsync throws if the worker
    ''' is still busy with an earlier download.
    ''' </summary>
    Public Sub DownloadFileAsync(ByVal tcRemoteAddress As String, ByVal tcLocalPath As String)

        ' New String(1) has two elements: index 0 is the remote address and index 1 is the local
        ' path, which is how loBkw_DoWork reads them.
        Dim loArgs As String() = New String(1) {}

        RemotePath = tcRemoteAddress
        LocalPath = tcLocalPath
        moError = Nothing
        lbIsAsync = True
        lbCancel = False
        loArgs(0) = tcRemoteAddress
        loArgs(1) = tcLocalPath
        mnStatus = HTTP_Status.Working

        loBkw.RunWorkerAsync(loArgs)

    End Sub

    ''' <summary>
    ''' One GET with cookies, no retries; the body is decoded by StreamReader (UTF-8 unless a
    ''' byte-order mark says otherwise). tnTimeout is used as milliseconds as given, without the
    ''' seconds rule of the Timeout property, and request errors reach the caller.
    ''' </summary>
    Public Overloads Shared Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer) As String

        Dim webRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(tcLink)
        Dim webResponse As System.Net.HttpWebResponse
        Dim webStream As System.IO.Stream
        Dim webReader As System.IO.StreamReader

        With webRequest
            .Timeout = tnTimeout
            .CookieContainer = SharedClass.GetCookies()
            webResponse = .GetResponse()
        End With

        Try
            webStream = webResponse.GetResponseStream

            Try
                webReader = New System.IO.StreamReader(webStream)

                Try
                    GetSource = webReader.ReadToEnd
                Finally
                    ' Released from the inside out: reader, then stream, then response, each in
                    ' its own Finally, so an error while reading still frees all three.
                    If Not (webReader Is Nothing) Then webReader.Dispose()
                End Try
            Finally
                If Not (webStream Is Nothing) Then webStream.Dispose()
            End Try

            webResponse.Close()
        Finally
            If Not (webResponse Is Nothing) Then webResponse.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same as the two-argument form, except that cookies are optional and a fixed browser
    ''' User-Agent header can be sent.
    ''' </summary>
    Public Overloads Shared Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer, ByVal tlWithCookies As Boolean, ByVal tlUseAgent As Boolean) As String


        Dim webRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(tcLink)
        Dim webResponse As System.Net.HttpWebResponse
        Dim webStream As System.IO.Stream
        Dim webReader As System.IO.StreamReader


        With webRequest
            .Timeout = tnTimeout

            If tlUseAgent Then
                .UserAgent = "Mozilla/5.0 (Windows NT 6.1) AppleWebKit/535.7 (KHTML, like Gecko) Chrome/16.0.912.63 Safari/535.7"
            End If

            If tlWithCookies Then .CookieContainer = SharedClass.GetCookies()
            webResponse = .GetResponse()
        End With


        Try
            webStream = webResponse.GetResponseStream

            Try
                webReader = New System.IO.StreamReader(webStream)

                Try
                    GetSource = webReader.ReadToEnd
                Finally
                    If Not (webReader Is Nothing) Then webReader.Dispose()
                End Try
            Finally
                If Not (webStream Is Nothing) Then webStream.Dispose()
            End Try

            webResponse.Close()
        Finally
            If Not (webResponse Is Nothing) Then webResponse.Dispose()
        End Try

    End Function

    ''' <summary>
    ''' Same as the two-argument form, except that cookies are attached only on request.
    ''' </summary>
    Public Overloads Shared Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer, ByVal tlWithCookies As Boolean) As String


        Dim webRequest As System.Net.HttpWebRequest = System.Net.WebRequest.Create(tcLink)
        Dim webResponse As System.Net.HttpWebResponse
        Dim webStream As System.IO.Stream
        Dim webReader As System.IO.StreamReader


        With webRequest
            .Timeout = tnTimeout
            If tlWithCookies Then .CookieContainer = SharedClass.GetCookies()
            webResponse = .GetResponse()
        End With


        Try
            webStream = webResponse.GetResponseStream

            Try
                webReader = New System.IO.StreamReader(webStream)

                Try
                    GetSource = webReader.ReadToEnd
                Finally
                    If Not (webReader Is Nothing) Then webReader.Dispose()
                End Try
            Finally
                If Not (webStream Is Nothing) Then webStream.Dispose()
            End Try

            webResponse.Close()
        Finally
            If Not (webResponse Is Nothing) Then webResponse.Dispose()
        End Try

    End Function


    ''' <summary>
    ''' Runs on the worker thread with tbAsync True, so errors are stored in ErrorOcurred instead of
    ''' being shown; the local path is returned as the result only on success.
    ''' </summary>
    Private Sub loBkw_DoWork(ByVal sender As System.Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        If Me.DownloadFile(e.Argument(0), e.Argument(1), True) Then

            e.Result = e.Argument(1)

        Else

            e.Result = Nothing

        End If

    End Sub


    ''' <summary>
    ''' BackgroundWorker raises this on the context that started the worker, so handlers of
    ''' DownloadStatusUpdated can update a UI started from that thread.
    ''' </summary>
    Private Sub loBkw_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles loBkw.ProgressChanged

        RaiseEvent DownloadStatusUpdated(e.ProgressPercentage, e.UserState)

    End Sub


    Private Sub loBkw_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted

        ' Cleared first so that later calls on this instance raise events directly again instead
        ' of going through ReportProgress.
        lbIsAsync = False

        mnStatus = HTTP_Status.Ready

        ' Success is judged by whether DoWork returned a path; an error it threw is kept in
        ' ErrorOcurred.
        If e.Error IsNot Nothing Then moError = e.Error
        RaiseEvent DownloadCompleted(e.Error Is Nothing AndAlso e.Result <> Nothing, If(e.Error Is Nothing, e.Result, Nothing))


    End Sub


#Region "IDisposable Support"
    Private disposedValue As Boolean ' Para detectar chamadas redundantes

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' The worker is released only by an explicit Dispose; there is no finalizer, so nothing is
        ' freed if Dispose is never called.
        If Not Me.disposedValue Then
            If disposing Then

                loBkw.Dispose()
                loBkw = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

    ' Este código foi adicionado por Visual Basic para implementar corretamente o padrão descartável.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Não altere este código. Coloque o código de limpeza em Dispose(disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
