' Fetches a page over HTTP and returns the value of its og:image meta tag as the image address.
' GrabLink does this directly; GrabLinkAsync runs it on loBkw, whose DoWork handler unpacks the
' arguments and puts the address in e.Result. A link ending in linkbucks.com is first resolved
' with ExtractFromLinkBucks, and the target page is fetched in its place. Any failure returns
' Nothing and leaves a message in mcError.
Option Compare Text

Imports System.ComponentModel
Imports System.Net
Imports System.IO
Imports Obmeto.CommonLib

Public Class Imageshack
    Inherits Base
    Implements IDisposable

    Public Sub New()
        Me.loBkw.WorkerReportsProgress = True
    End Sub

    Public Sub GrabLinkAsync(ByVal tcLink As String, ByVal tnTimeout As Integer)
        ' DoWork reads the link from index 0 and the timeout in seconds from index 1, so this
        ' order must match. RunWorkerAsync throws if the worker is still busy.
        Dim loParams As Object() = New Object(1) {}
        loParams(0) = tcLink
        loParams(1) = tnTimeout
        Me.loBkw.RunWorkerAsync(loParams)
    End Sub

    Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        Dim lcLink As String = e.Argument(0)
        Dim lnTimeout As Integer = e.Argument(1)
        ' GrabLink catches its own exceptions, so a failed run reaches RunWorkerCompleted as a
        ' Nothing result plus mcError, not as e.Error.
        e.Result = GrabLink(lcLink, lnTimeout)
    End Sub

    Public Function GrabLink(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        Dim lcRet As String = Nothing
        Dim lcSource As String = Nothing


        Try
            ' The timeout arrives in seconds and is turned into milliseconds here, so 20 becomes
            ' 20000.
            lcSource = GetSource2(tcLink, tnTimeout * 1000)

            ' Only a link ending in that host, with or without a trailing slash, is resolved. The
            ' resolved address replaces tcLink and is fetched again.
            If tcLink.ToLower.EndsWith("linkbucks.com") Or tcLink.ToLower.EndsWith("linkbucks.com/") Then
                tcLink = ExtractFromLinkBucks(lcSource)
                lcSource = GetSource2(tcLink, tnTimeout * 1000)
            End If

            ' For markup written as og:image" content=", the 19 characters skipped are exactly
            ' that text (8 + 1 + 1 + 7 + 1 + 1), so lnStart lands on the first character of the
            ' value.
            Dim lnStart As Integer = lcSource.IndexOf("og:image") + 19
            Dim lnEnd As Integer = lcSource.IndexOf("""", lnStart)
            ' This rejects a page with no og:image (start 18), a missing closing quote (-1) and an
            ' empty value.
            If lnStart >= 19 And lnEnd > lnStart Then
                lcRet = lcSource.Substring(lnStart, lnEnd - lnStart)
            End If

            ' The message text is looked up through GetStringValue with the key no_img.
            If lcRet = Nothing Then mcError = Obmeto.CommonLib.SharedClass.GetStringValue("no_img")

        Catch ex As Exception
            lcRet = Nothing
            mcError = ex.Message
        End Try

        Return lcRet
    End Function

    Private Function GetParent(ByVal tcLink As String) As String
        Dim lcBarra() As String
        Dim lcRet As String = Nothing
        Dim lcTemp As String = Nothing
        lcBarra = Nothing
        lcTemp = tcLink.Replace("http://", Nothing)
        lcTemp = lcTemp.Replace("HTTP://", Nothing)
        lcBarra = Split(lcTemp, "/")
        lcRet = "http://" & lcBarra(0)
        Return lcRet
    End Function

    ''' <summary>
    ''' Retrieves source from web pages using passed timeout for all operations
    ''' </summary>
    Private Function GetSource2(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
        Dim lcRet As String
        ' The timeout is in milliseconds, the unit GrabLink converts to. GetResponse throws a
        ' WebException on a timeout or an error status, and GrabLink catches it.
        Dim loHRW As HttpWebRequest = HttpWebRequest.Create(tcLink)
        loHRW.Timeout = tnTimeout

        Using loHRE As HttpWebResponse = loHRW.GetResponse()

            Using loStream As Stream = loHRE.GetResponseStream()

                Using loReader As New StreamReader(loStream)
                    lcRet = loReader.ReadToEnd()
                End Using
            End Using

            loHRE.Close()

        End Using

        Return lcRet
    End Function

#Region " IDisposable Support "

    ' To detect redundant calls
    Private disposedValue As Boolean

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The flag is set even when disposing is False, so any later call does nothing.
        If Not Me.disposedValue Then
            If disposing Then
                Me.loBkw = Nothing
            End If

        End If
        Me.disposedValue = True
    End Sub

#End Region

#Region " IDisposable Support "

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
