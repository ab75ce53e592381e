Option Compare Text
Option Explicit On
Imports Obmeto.CommonLib.SharedClass

Public Class ShareNX
	Inherits Base
	Implements IDisposable

	Private disposedValue As Boolean

	Public Sub New()
		MyBase.New()
		loBkw.WorkerReportsProgress = True
	End Sub

	''' <summary>
	''' Grab Link Async
	''' </summary>
	''' <param name="tcLink">Link to grab</param>
	''' <param name="tnTimeout">Timeout in seconds</param>
	''' <remarks></remarks>
	Public Sub GrabLinkAsync(ByVal tcLink As String, ByVal tnTimeout As Integer)
		Dim loArgs(1) As Object

		loArgs(0) = tcLink
		loArgs(1) = tnTimeout
		' Arguments are passed by position, and loBkw_DoWork reads them in the same order.
		loBkw.RunWorkerAsync(loArgs)
	End Sub

	''' <summary>
	''' Async Background worker
	''' </summary>
	''' <param name="sender">Sender</param>
	''' <param name="e">Arguments</param>
	''' <remarks></remarks>
	Private Sub loBkw_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles loBkw.DoWork
		Dim lcLink As String = CType(e.Argument(0), String)
		Dim lnTimeout As Integer = CType(e.Argument(1), Integer)

		e.Result = GrabLink(lcLink, lnTimeout)
	End Sub


	''' <summary>
	''' Grab Link from ShareNX links page
	''' </summary>
	''' <param name="tcLink">ShareNX Links to be grabbed</param>
	''' <param name="tnTimeout">Timeout in seconds</param>
	''' <returns>String with the link</returns>
	''' <remarks></remarks>
	Public Function GrabLink(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
		Dim lcReturn As String = Nothing
		Dim lcImgChar As String
		Dim lcImgString As String

		Try
			Dim lcResp As String = Nothing
			Dim lcImgLink As String = Nothing
			Dim lnStartHere As Integer

			'Grab Page source to parse
			lcResp = GetSource(tcLink, tnTimeout * 1000)

			' After this, tcLink holds the extracted link, which the search below looks for.
			If tcLink.ToLower.EndsWith("linkbucks.com") Or tcLink.ToLower.EndsWith("linkbucks.com/") Then
				tcLink = ExtractFromLinkBucks(lcResp)
				lcResp = GetSource(tcLink, tnTimeout * 1000)
			End If

			lnStartHere = lcResp.ToLower.IndexOf(tcLink.ToLower)

			'Grab the Link
			lcImgChar = Nothing
			lcImgString = Nothing
			' Walks forward from where the link appears in the page until a closing quote. If
			' the link is not in the page, IndexOf gives -1, Substring throws and the outer
			' Catch stores the message in mcError.
			Do While lcImgChar <> """"
				'Grab 1 by 1 up to encounter a quote
				lcImgChar = lcResp.Substring(lnStartHere, 1)
				' A space means the link is not a quoted attribute here, so the last
				' cache.sharenxs.com/images address up to its closing quote is returned
				' instead.
				If lcImgChar = " " Then
					'Grab the Exact Link from the HTML
					lnStartHere = lcResp.ToLower.LastIndexOf("http://cache.sharenxs.com/images")
					Dim lnEndHere As Integer = lcResp.ToLower.IndexOf("""", lnStartHere)
					lcReturn = lcResp.Substring(lnStartHere, lnEndHere - lnStartHere)
					Return lcReturn
				ElseIf lcImgChar <> Chr(34) Then
					lcImgString = lcImgString & lcImgChar
					lnStartHere += 1
				End If
			Loop

			lcImgLink = lcImgLink & lcImgString

			If lcImgLink <> Nothing Then
				'Complement String
				Try
					Dim lcImagePath As String
					Dim lnPosition As Integer
					Dim i As Integer
					' Uses a fixed 5000 ms timeout, not tnTimeout.
					Dim lcContents As String = GetSource(lcImgLink, 5000)

					lnPosition = -1
					' The first extension in this list order that occurs anywhere wins, not
					' the earliest one in the page.
					Dim lcArray() As String = Split(".jpg|.JPG|.bmp|.BMP|.png|.PNG|.tif|.TIF|.tiff|.TIFF", "|")
					For i = 0 To lcArray.GetUpperBound(0)
						lnPosition = lcContents.ToLower.IndexOf(lcArray(i).ToLower)
						If lnPosition >= 0 Then
							Exit For
						End If
					Next
					If lnPosition > 0 Then
						Dim lcChar As String = Nothing
						lcImagePath = Nothing
						Do While lcChar <> Chr(34)
							lcChar = lcContents.Substring(lnPosition, 1)
							If lcChar <> Chr(34) Then
								lcImagePath = lcChar + lcImagePath
								lnPosition -= 1
							End If
						Loop
						lcImagePath = lcImagePath & lcArray(i).Replace(".", Nothing)
						lcReturn = lcImagePath
					End If
				Catch ex As Exception
					mcError = ex.Message
					Return Nothing
				End Try
			End If

			' The "no_img" text is stored only when no exception occurred.
			If lcReturn = Nothing Then
				mcError = GetStringValue("no_img")
			End If
		Catch ex As Exception
			lcReturn = Nothing
			mcError = ex.Message
		End Try
		Return lcReturn
	End Function

	''' <summary>
	''' Get Domain for file
	''' </summary>
	''' <param name="tcLink">Link</param>
	''' <returns>Link's Domain</returns>
	''' <remarks>Needs Text Condition</remarks>
	Private Function GetDomain(ByVal tcLink As String) As String
		Dim lcReturn As String = Nothing
		Dim lcLink As String = Replace(Replace(tcLink, "http://", Nothing), "HTTP://", Nothing)
		Dim lcArray() As String = lcLink.Split("/")

		lcReturn = "http://" & lcArray(0) & "/"

		Return lcReturn
	End Function

	''' <summary>
	''' Get Picture from supplied URL
	''' </summary>
	''' <param name="url">URL to be used</param>
	''' <returns>Image Retrieved</returns>
	''' <remarks></remarks>
	Private Function GetPicture(ByVal url As String) As System.Drawing.Image
		Dim img As System.Drawing.Image
		Try
			url = Trim(url)
			If Not url.ToLower.StartsWith("http://") Then
				url = "http://" & url
			End If

			Dim imgClient As New System.Net.WebClient()
			Dim imgStream As New IO.MemoryStream(imgClient.DownloadData(url))

			img = System.Drawing.Image.FromStream(imgStream)
		Catch ex As Exception
			ObmetoMsgBox(ex)
			img = Nothing
		End Try
		Return img
	End Function

	''' <summary>
	''' Gets Host source for grabbing stuff
	''' </summary>
	''' <param name="tcLink">Link used</param>
	''' <param name="tnTimeout">Timeout in milliseconds</param>
	''' <returns>Page source as string</returns>
	''' <remarks>Needs Text Condition</remarks>
	Private Function GetSource(ByVal tcLink As String, ByVal tnTimeout As Integer) As String
		Dim lcResp As String = Nothing

		'Grab source page content
		Dim lobjRequest As Net.HttpWebRequest = Net.WebRequest.Create(tcLink)
		lobjRequest.Timeout = tnTimeout

		Using lobjResponse As Net.HttpWebResponse = lobjRequest.GetResponse
			Using loResponseStream As IO.Stream = lobjResponse.GetResponseStream
				Using loStreamReader As New IO.StreamReader(loResponseStream)
					lcResp = loStreamReader.ReadToEnd
				End Using
			End Using

			lobjResponse.Close()
		End Using

		' On this notice page the same URL is fetched again with GET and then POST, and only
		' the POST response is kept.
		If lcResp.ToLower.IndexOf("click here to continue to image...") > 0 Then
			Dim lobjHttp As Object = CreateObject("Msxml2.ServerXMLHTTP.3.0")

			lobjHttp.SetTimeOuts(tnTimeout, tnTimeout, tnTimeout, tnTimeout)
			lobjHttp.Open("GET", tcLink, False)
			lobjHttp.Send()

			lcResp = lobjHttp.responseText

			lobjHttp.Open("POST", tcLink, False)
			lobjHttp.Send()

			lcResp = lobjHttp.responseText
			lobjHttp = Nothing
		End If

		Return lcResp

	End Function

#Region "IDisposable Support"
	Protected Overridable Sub Dispose(ByVal disposing As Boolean)
		If Not Me.disposedValue Then
			If disposing Then
				Me.loBkw = Nothing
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
