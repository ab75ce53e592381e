' Scans a forum's topic index for topic links and titles, reporting progress through a
' caller-supplied BackgroundWorker. DoExloratorySearch reads the page line by line through the
' inherited GetSource4 and parses each line containing topictitle. It builds absolute links from
' the site root that ParseParentLink extracts.
Imports Obmeto.CommonLib

Public Class Foruns
    Inherits Base
    Implements IDisposable

    Public Sub New()
        ' BackgroundWorker.ReportProgress throws unless this flag is set.
        MyBase.loBkw.WorkerReportsProgress = True
    End Sub

    Public Shared Function DoExloratorySearch(tcParentLink As String, ByRef toBkw As System.ComponentModel.BackgroundWorker) As List(Of LinkAndDescription)
        Dim lcBaseLink As String, lnStart As Integer, lnEnd As Integer, loLinks As List(Of LinkAndDescription), laSource() As String, lnLines As Integer, loStopwatch As New Stopwatch
        Dim lcMainLink As String, lcTemp As String, lcDescription As String, loObj As LinkAndDescription, loStatus As New MIG_Satus()

        loStatus = SetStatus(MIG_Satus.MIG_StatusType.LinkLoaded, SharedClass.GetStringValue("doing_explore_search"), 0, 0)
        ' The first report, at zero, is made before the page is downloaded.
        toBkw.ReportProgress(loStatus.Percent, loStatus)

        loLinks = New List(Of LinkAndDescription)

        lnStart = 0
        lnEnd = 0
        laSource = GetSource4(tcParentLink)
        lnLines = laSource.Length
        lcBaseLink = ParseParentLink(tcParentLink)
        loStopwatch.Start()

        Dim lnLine As Integer = 0
        For Each lcTemp In laSource
            lnLine += 1

            ' Only topictitle lines are parsed, and the progress timer is checked only on them.
            If lcTemp.ToLower().Contains("topictitle") Then

                lnStart = 0
                lnStart = lcTemp.ToLower.IndexOf("a href=""./viewtopic.php", lnStart)

                If lnStart >= 0 Then
                    ' 9 skips a href=" (eight characters) and the leading dot, so the captured
                    ' link starts at /viewtopic.php.
                    lnStart += 9
                    lnEnd = lcTemp.IndexOf("""", lnStart)

                    If lnEnd > lnStart Then
                        lcMainLink = ReplaceSpecialChars(lcTemp.Substring(lnStart, lnEnd - lnStart))
                        ' The title is the text between the > that closes the anchor and the next
                        ' <; a line lacking either adds no entry.
                        lnStart = lcTemp.IndexOf(">", lnEnd + 1)

                        If lnStart >= 0 Then
                            lnStart += 1
                            lnEnd = lcTemp.IndexOf("<", lnStart)

                            If lnEnd > lnStart Then
                                lcDescription = ReplaceSpecialChars(lcTemp.Substring(lnStart, lnEnd - lnStart))
                                loObj = New LinkAndDescription(lcBaseLink & "forum/" & lcMainLink, lcDescription)
                                loLinks.Add(loObj)
                            End If
                        End If
                    End If
                End If

                ' Limits reports to one per 300 ms, with lnLine of lnLines giving the position in
                ' the page.
                If loStopwatch.ElapsedMilliseconds > 300 Then
                    loStopwatch.Stop()
                    loStatus = SetStatus(MIG_Satus.MIG_StatusType.LinkLoaded, SharedClass.GetStringValue("doing_explore_search"), lnLine, lnLines)
                    toBkw.ReportProgress(loStatus.Percent, loStatus)
                    loStopwatch.Reset()
                    loStopwatch.Start()
                End If

            End If

        Next

        Return loLinks

    End Function

    Private Shared Function ParseParentLink(tcParentLink As String) As String
        Dim lcProtocol As String, lcAux As String

        lcProtocol = Left(tcParentLink.Trim(), tcParentLink.Trim().IndexOf("//") + 2)
        lcAux = tcParentLink.Trim().Remove(0, lcProtocol.Length)

        Return lcProtocol & Left(lcAux, lcAux.IndexOf("/") + 1)
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                loBkw = Nothing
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
