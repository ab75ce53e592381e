Imports System.Text.RegularExpressions
Imports Obmeto.CommonLib
Imports System.Runtime.CompilerServices
Imports System.Web

Public Class Picasa

    Inherits Base
    Implements IDisposable

    Private disposedValue As Boolean

#Region " Async Grab "

    Public Sub New()
        loBkw.WorkerReportsProgress = True

    End Sub

    ''' <summary>
    ''' Async Image Grabber
    ''' </summary>
    ''' <param name="tcLink">Link to be analyzed</param>
    ''' <param name="tnTimeout">Determine the maximum number of time to retrieve the source code</param>
    ''' <remarks></remarks>
    Public Sub GrabLinkAsync(ByVal tcLink As String, ByVal tcName As String, ByVal tnTimeout As Integer)
        ' This throws if a grab is still running. The array order must match the indexes read in
        ' loBkw_DoWork.
        loBkw.RunWorkerAsync(New Object() {tcLink, tcName, tnTimeout})
    End Sub

    Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        Dim lcLink As String = e.Argument(0)
        Dim lcName As String = e.Argument(1)
        Dim lnTimeout As Integer = e.Argument(2)
        ' Cleared because GrabLink reports no_img only when mcError is still empty, so an error
        ' left from an earlier run would hide it.
        Me.mcError = Nothing
        e.Result = Me.GrabLink(lcLink, lcName, lnTimeout)
    End Sub

#End Region

#Region " Sync Grab "

    ''' <summary>
    ''' Get a link to the image based on the link used to enter a public folder and the name of the image, both are sent by the user
    ''' </summary>
    ''' <param name="tcLink">Link to the folder (user entry)</param>
    ''' <param name="tcName">Name of the image</param>
    ''' <param name="tnTimeOut">Determine the maximum number of time to retrieve the source code</param>
    ''' <returns>Link to the Image</returns>
    ''' <remarks></remarks>
    Public Function GrabLink(ByVal tcLink As String, ByVal tcName As String, ByVal tnTimeOut As String) As Object
        Dim lcUrl As String = Nothing
        ' tnTimeOut is seconds as text, converted with the current culture, e.g. "2.5" becomes
        ' 2500 ms. The download sits outside the Try, so its failures reach the caller, on the
        ' async path as e.Error.
        Dim lcSource As String = Obmeto.CommonLib.HTTP.GetSource(tcLink, CInt(CDbl(tnTimeOut) * 1000))
        Try
            If lcSource <> Nothing Then
                Dim loMatch As Match = Regex.Match(lcSource, String.Format("(?<=href=)[^>]*{0}[^>]*(?=/>)", Regex.Escape(tcName)), RegexOptions.IgnoreCase)
                If loMatch.Success Then
                    lcUrl = loMatch.Value.Replace("""", Nothing)
                    ' The second-to-last path segment is replaced by s2048, e.g. .../a/s800/p.jpg
                    ' becomes .../a/s2048/p.jpg.
                    Dim loSplit() As String = lcUrl.Split("/"c)
                    Dim lnCount As Integer = 0
                    Dim lnTotalItems As Integer = loSplit.Length - 2

                    lcUrl = Nothing
                    For Each loItem As String In loSplit
                        ' lcUrl <> Nothing is False for both Nothing and "", so no slash precedes
                        ' the first segment; the empty segment after http: restores the double
                        ' slash.
                        If lcUrl <> Nothing Then
                            lcUrl += "/"
                        End If
                        If lnCount <> lnTotalItems Then
                            lcUrl += loItem
                        Else
                            lcUrl += "s2048"
                        End If
                        lnCount += 1
                    Next
                End If
            End If
        Catch ex As Exception
            lcUrl = Nothing
            Me.mcError = ex.Message
        End Try

        ' no_img is set only when no exception text was recorded.
        If lcUrl = Nothing And Me.mcError = Nothing Then
            Me.mcError = SharedClass.GetStringValue("no_img")
        End If

        Return lcUrl
    End Function

    ''' <summary>
    ''' Get the Name based on the user entry if the link was found on the source
    ''' </summary>
    ''' <param name="tcLink">Link to public folder (user entry)</param>
    ''' <param name="tcSource">Source downloaded from the public folder</param>
    ''' <returns>Name of the Image or null if not found</returns>
    ''' <remarks></remarks>
    Public Shared Function GetName(ByVal tcLink As String, ByVal tcSource As String) As String
        Dim lcReturn As String = Nothing
        ' The inserted line break stops the greedy .*, which does not cross line ends, at the end
        ' of each link.
        Dim lcNewSource As String = tcSource.Replace("</a></p></div>", String.Format("</a>{0}</div>", vbLf))
        Dim loMC As MatchCollection = Regex.Matches(lcNewSource, String.Format("(?<=<a href=""{0}"">).*(?=</a>)", Regex.Escape(tcLink)), RegexOptions.IgnoreCase)
        If loMC.Count > 0 Then
            ' The last match is used; its text is URL-decoded before the special characters are
            ' replaced.
            lcReturn = Base.ReplaceSpecialChars(HttpUtility.UrlDecode(loMC(loMC.Count - 1).Value))
        End If

        Return lcReturn
    End Function

#End Region

#Region " IDisposable "

    ''' <summary>
    ''' This only drops the worker reference; a grab already running is not cancelled.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                loBkw = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
