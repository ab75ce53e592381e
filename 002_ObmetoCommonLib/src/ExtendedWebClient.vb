Imports System.Net

''' <summary>A WebClient whose requests use the given timeout and the process's cookies.</summary>
Public Class ExtendedWebClient
    Inherits WebClient

    Private mnTimeout As Integer

    Public Sub New(ByVal tnTimeout As Integer)
        mnTimeout = tnTimeout
    End Sub

    Protected Overrides Function GetWebRequest(ByVal toAddress As Uri) As WebRequest
        Dim loRequest As WebRequest = MyBase.GetWebRequest(toAddress)
        ' WebRequest.Timeout is in milliseconds.
        loRequest.Timeout = mnTimeout
        ' Only HTTP requests get the shared container, so cookies added by CookieJar.Add are sent
        ' and cookies from responses are kept for later requests.
        If TypeOf loRequest Is HttpWebRequest Then CType(loRequest, HttpWebRequest).CookieContainer = SharedClass.GetCookies
        Return loRequest
    End Function
End Class
