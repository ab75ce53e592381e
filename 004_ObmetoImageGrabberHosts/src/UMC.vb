' Helpers for usemycomputer.com pages: a link rewriter that runs directly or on the inherited
' background worker, two ways to find the next page of a gallery or forum listing, and extraction
' of one post from a thread. GrabLinkAsync packs the link and timeout into an array, loBkw_DoWork
' unpacks it and calls GrabLink, and GrabLink's return value becomes the worker's result. Errors
' in GrabLink go to mcError. Option Compare Text makes the = comparison in GetNextPageFromForum
' case-insensitive.
Option Compare Text
Public Class UMC : Inherits Base : Implements IDisposable

    Public Sub New()
        Me.loBkw.WorkerReportsProgress = True
    End Sub

    Public Sub GrabLinkAsync(ByVal tcLink As String, ByVal tnTimeout As Integer)
        Dim larParams() As Object = {tcLink, tnTimeout}
        Me.loBkw.RunWorkerAsync(larParams)
    End Sub

    Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
        Dim lcLink As String = e.Argument(0)
        Dim lnTimeout As Integer = e.Argument(1)
        e.Result = GrabLink(lcLink, lnTimeout)
    End Sub

    Public Function GrabLink(ByVal tcLink As String, ByVal tnTimeout As Integer) As String

        Dim lcFinal As String = "http://usemycomputer.com"

        Try
            Dim lnIndex As Integer = tcLink.ToLower.IndexOf("/indeximages")
            lcFinal &= tcLink.Substring(lnIndex, tcLink.Length - lnIndex)
        Catch ex As Exception
            lcFinal = Nothing
            mcError = ex.Message
        End Try

        Return lcFinal

    End Function

    Shared Function GetNextPage(ByVal tcSource As String, ByVal tcCurrentLink As String) As String
        Dim lcReturn As String = Nothing
        Dim lcTempLink As String = tcCurrentLink
        Dim lcArchive As String = Nothing
        Dim lcPage As String = Nothing
        Dim lnCurrentPage As Integer = 1
        Dim lnSourceIndex As Integer = 0
        Dim lnTempIndex As Integer = 0
        Dim lcTempPage As String = Nothing

        ' For ".../gallery/index-3.html" the base becomes ".../gallery/" and the current page 3;
        ' any other link is used whole as the base, with page 1.
        If tcCurrentLink.ToLower.EndsWith(".html") Then
            lcTempLink = Left(tcCurrentLink, tcCurrentLink.LastIndexOf("/") + 1)
            lcArchive = tcCurrentLink.Split("/")(tcCurrentLink.Split("/").GetUpperBound(0))
            lcPage = lcArchive.ToLower.Replace("index-", "").Replace(".html", "")
            If IsNumeric(lcPage) Then lnCurrentPage = lcPage
        End If

        ' Scans each "index-" in the source and reads up to the next dot. It returns the base plus
        ' "index-N.html" for the first numeric N above the current page, or Nothing if there is
        ' none.
        While lnSourceIndex >= 0
            lnSourceIndex = tcSource.ToLower.IndexOf("index-", lnSourceIndex)
            If lnSourceIndex >= 0 Then
                lnSourceIndex += 6
                lnTempIndex = tcSource.IndexOf(".", lnSourceIndex)
                If lnTempIndex > lnSourceIndex Then
                    lcTempPage = "index-" & tcSource.Substring(lnSourceIndex, lnTempIndex - lnSourceIndex) & ".html"
                    lcPage = lcTempPage.ToLower.Replace("index-", "").Replace(".html", "")
                    If IsNumeric(lcPage) Then
                        If CInt(lcPage) > lnCurrentPage Then
                            lcReturn = lcTempLink & lcTempPage
                            Exit While
                        End If
                    End If
                End If
            End If
        End While

        Return lcReturn
    End Function

    Public Shared Function GetNextPageFromForum(ByVal tcSource As String, ByVal tnCurrentPage As Integer) As String

        Dim lcNext As String = Nothing
        ' For page 3 the target is "">4</a>". The loop walks back from just before the quote that
        ' closes the href to the quote that opens it. The text between them is kept only when it
        ' is on the forum host.
        Dim lcTarget As String = """>" & tnCurrentPage + 1 & "</a>"
        Dim lnIndex As Integer = 0
        Dim lnTarget As Integer = tcSource.ToLower.IndexOf(lcTarget)
        Dim lcTempPage As String
        Dim llAchouAspas As Boolean = False

        If lnTarget >= 0 Then
            lnIndex = lnTarget - 1
            Do While Not llAchouAspas
                If tcSource.Substring(lnIndex, 1) = """" Then
                    lnIndex += 1
                    llAchouAspas = True
                Else
                    lnIndex -= 1
                End If
            Loop
            lcTempPage = tcSource.Substring(lnIndex, lnTarget - lnIndex)
            If lcTempPage.ToLower.StartsWith("http://forum.usemycomputer.com/") Then
                lcNext = lcTempPage
            End If
        End If

        Return lcNext
    End Function

    Public Shared Function GetSinglePost(ByVal tcMainPage As String, ByVal tcSource As String) As String
        Dim lcPost As String = tcSource
        ' A main page ending in "#msg123" selects the text between "subject_123" and
        ' "modified_123", greedily and across lines. Otherwise, or when no such span exists, the
        ' whole source is returned.
        Dim loMatch As System.Text.RegularExpressions.Match = Text.RegularExpressions.Regex.Match(tcMainPage, "#msg\d*$", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Dim lcMsg As String
        Dim loMatch2 As System.Text.RegularExpressions.Match

        If loMatch.Success Then
            lcMsg = String.Format("(?<=""subject_{0}"").*(?=""modified_{0}"")", loMatch.Value.ToLower.Replace("#msg", ""))
            loMatch2 = Text.RegularExpressions.Regex.Match(tcSource, lcMsg, Text.RegularExpressions.RegexOptions.Singleline)
            If loMatch2.Success Then
                lcPost = loMatch2.Value
            End If
        End If

        Return lcPost
    End Function

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call releases the worker reference, and only when disposing is True.
        If Not Me.disposedValue Then
            If disposing Then
                Me.loBkw = Nothing
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
