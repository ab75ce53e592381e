' Shared groundwork for the host-specific grabbers: it fetches a page as one string or as lines,
' decodes HTML entities, turns links into file names, checks image extensions, parses a
' LinkBucks-style target URL and builds MIG_Satus progress snapshots. Work run on loBkw ends in
' RaiseLinkGrabed, which raises LinkGrabed as a success only for a non-empty result, and reports a
' cancellation message instead once Cancel has been called.
Imports System.Net
Imports System.ComponentModel
Imports Obmeto.CommonLib


Public MustInherit Class Base
	
	Public Delegate Sub LinkGrabedEventHandler(tcLink As String, tbSuccess As Boolean)
	''' <summary>
	''' Carries the grabbed link and whether it succeeded; on failure the link is Nothing or the
	''' cancellation message.
	''' </summary>
	Public Event LinkGrabed As LinkGrabedEventHandler
	Friend WithEvents loBkw As New BackgroundWorker()
	Private llCanceled As Boolean
	Friend mcError As String
	
	Public ReadOnly Property [Error]() As String
		Get
			Return mcError
		End Get
	End Property
	
	Public Sub Cancel()
		
		llCanceled = True
		
	End Sub
	
	Friend Function ExtractFromLinkBucks(ByVal tcSource As String) As String
		
		Dim lcResult As String = Nothing
		Dim lnIndex As Integer = tcSource.ToLower.IndexOf("lbjs.targeturl")
		
		If lnIndex >= 0 Then
			
			lnIndex += 14
			
			Dim lnEndIndex As Integer = tcSource.IndexOf(";", lnIndex)
			
			' A missing ";", or one right at lnIndex, leaves the result Nothing.
			If lnEndIndex > lnIndex Then
				
				lcResult = tcSource.Substring( _
				                              lnIndex, _
				                              lnEndIndex - lnIndex).Trim
				
				If lcResult.StartsWith("=") Then
					
					lcResult = lcResult.Substring(1, lcResult.Length - 1).Trim
					
				End If
				
				If lcResult.StartsWith("'") Then
					
					lcResult = lcResult.Substring(1, lcResult.Length - 1).Trim
					
				End If
				
				If lcResult.EndsWith("'") Then
					
					lcResult = Left(lcResult, lcResult.Length - 1).Trim
					
				End If
				
			End If
			
		End If
		
		Return lcResult
		
	End Function
	
	Friend Function CheckExtension(ByVal tcLink As String) As Boolean
		
		Dim llResult As Boolean = False
		Dim lcExtensions As String = "jpg|jpeg|bmp|png|tiff|tif"
		
		' In VB an empty string equals Nothing, so "" also returns False.
		If tcLink <> Nothing Then
			
			Dim lcExt As String
			' Only the text after the last "." counts; a link with no "." compares the whole
			' string, so "a/b" fails and "a/b.JPG" passes as "jpg".
			Dim gaStrings() As String = Split(tcLink, ".")
			
			lcExt = gaStrings(gaStrings.GetUpperBound(0))
			lcExt = lcExt.ToLower
			
			' The tail must equal one of the listed extensions.
			llResult = lcExtensions.Split("|"c).Contains(lcExt)
			
		End If
		
		Return llResult
		
	End Function
	
	Friend Shared Function SetStatus(ByVal tnType As MIG_Satus.MIG_StatusType, ByVal tcDescription As String, ByVal tnValue As Integer, ByVal tnMax As Integer) As MIG_Satus
		
		Dim loStatus As New MIG_Satus
		
		loStatus.Type = tnType
		loStatus.Description = tcDescription
		
		' For Integers, <> Nothing means non-zero, so a zero value or maximum leaves Percent at 0
		' and skips the division. Otherwise the Double ratio is rounded into the Integer: 3 of 8
		' gives 37.5, stored as 38, then clamped to 0..100.
		If (tnValue <> Nothing) And (tnMax <> Nothing) Then
			
			loStatus.Percent = (tnValue / tnMax) * 100
			
			If loStatus.Percent > 100 Then
				loStatus.Percent = 100
			End If
			
			If loStatus.Percent < 0 Then
				loStatus.Percent = 0
			End If
			
			' A description "Loading" becomes "Loading (38%)..."; an empty description gets no
			' suffix.
			If tcDescription <> Nothing Then
				
				loStatus.Description = loStatus.Description & " (" & loStatus.Percent & "%)..."
				
			End If
			
		Else
			
			loStatus.Percent = 0
			
		End If
		
		loStatus.Current = tnValue
		loStatus.Total = tnMax
		
		Return loStatus
		
	End Function
	
	Friend Shared Function ReplaceSpecialChars(ByVal tcString As String) As String
		
		Dim lcResult As String = tcString
		
		If lcResult <> Nothing Then
			
			lcResult = lcResult.Replace("&gt;", ">")
			lcResult = lcResult.Replace("&lt;", "<")
			lcResult = lcResult.Replace("&quot;", """")
			lcResult = lcResult.Replace("&apos;", "'")
			' "&amp;" goes last, so "&amp;lt;" turns into "&lt;" and not into "<".
			lcResult = lcResult.Replace("&amp;", "&")
			
		End If
		
		Return lcResult
		
	End Function
	
	''' <summary>
	''' Downloads the whole response body as text; the 10-second timeout applies to getting the
	''' response, and a timeout or HTTP error surfaces as a WebException from GetResponse.
	''' </summary>
	Friend Shared Function GetSource3(ByVal tcUrl As String) As String
		
		Dim loRequest As HttpWebRequest = WebRequest.Create(tcUrl)
		Dim lcResult As String
		
		loRequest.Timeout = 10000
		
		Using loResponse As HttpWebResponse = loRequest.GetResponse
			
			Using loStream As IO.Stream = loResponse.GetResponseStream
				
				Using loReader As New IO.StreamReader(loStream)
					
					lcResult = loReader.ReadToEnd
					
				End Using
				
			End Using
			
			loResponse.Close()
			
		End Using
		
		Return lcResult
		
	End Function
	
	''' <summary>
	''' Same request as GetSource3, but the body is split by ReadLine, so line terminators are
	''' dropped; an empty body gives an empty array.
	''' </summary>
	Friend Shared Function GetSource4(ByVal tcUrl As String) As String()
		
		Dim lcLines As New Generic.List(Of String)
		Dim loRequest As HttpWebRequest = WebRequest.Create(tcUrl)
		Dim laResult() As String
		
		loRequest.Timeout = 10000
		
		Using loResponse As HttpWebResponse = loRequest.GetResponse
			
			Using loStream As IO.Stream = loResponse.GetResponseStream
				
				Using loReader As New IO.StreamReader(loStream)
					
					While Not loReader.EndOfStream
						
						lcLines.Add(loReader.ReadLine)
						
					End While
					
					laResult = lcLines.ToArray
					
				End Using
				
			End Using
			
			loResponse.Close()
			
		End Using
		
		Return laResult
		
	End Function
	
	Public Function GrabName(ByVal tcLink As String)
		
		Dim lcResult As String
		
		If tcLink.EndsWith("/") Then
			lcResult = Left(tcLink, tcLink.Length - 1)
		Else
			lcResult = tcLink
		End If
		
		Dim laString() As String = lcResult.Split(New Char() {"/"c})
		
		lcResult = laString(laString.GetUpperBound(0))
		laString = lcResult.Split(New Char() {"="c})
		
		lcResult = laString(laString.GetUpperBound(0))
		
		If Not CheckExtension(lcResult) Then
			lcResult &= ".jpg"
		End If
		
		Return lcResult
		
	End Function
	
	''' <summary>
	''' Cancellation takes precedence over any result; an empty string counts as failure because it
	''' equals Nothing in VB.
	''' </summary>
	Friend Sub RaiseLinkGrabed( ByVal tcResult As String)
		
		' if the user clicked in the cancel button
		If llCanceled Then
			RaiseEvent LinkGrabed(SharedClass.GetStringValue("canceled_usr"), False)
		Else
			' if there is a valid result then fire the LinkGrabed event as a success,
			' else fire it as a failure
			If tcResult = Nothing Then
				RaiseEvent LinkGrabed(Nothing, False)
			Else
				RaiseEvent LinkGrabed(tcResult, True)
			End If
		End If
	End Sub
	
	Private Sub loBkw_RunWorkerCompleted(ByVal sender As System.Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles loBkw.RunWorkerCompleted
		' e.Result holds what the worker's DoWork handler stored; if that handler threw, reading
		' it rethrows the exception here.
		Me.RaiseLinkGrabed(e.Result)
	End Sub
	
	''' <summary>
	''' Progress snapshot built by SetStatus; Percent lies in 0..100 when Current and Total are both
	''' non-zero, otherwise it is 0.
	''' </summary>
	Public Structure MIG_Satus
		
		Enum MIG_StatusType
			
			TitleChanged
			LinkLoaded
			TimeOut
			ThumbLoaded
			WorkingMinor
			
		End Enum
		
		Private mnType As MIG_StatusType
		Private mcDescription As String
		Private mnPercent As Integer
		Private mnTotal As Integer
		Private mnCurrent As Integer
		
		Public Property Type() As MIG_StatusType
			Get
				Return mnType
			End Get
			Set(ByVal value As MIG_StatusType)
				mnType = value
			End Set
		End Property
		
		Public Property Description() As String
			Get
				Return mcDescription
			End Get
			Set(ByVal value As String)
				mcDescription = value
			End Set
		End Property
		
		Public Property Percent() As Integer
			Get
				Return mnPercent
			End Get
			Set(ByVal value As Integer)
				mnPercent = value
			End Set
		End Property
		
		Public Property Total() As Integer
			Get
				Return mnTotal
			End Get
			Set(ByVal value As Integer)
				mnTotal = value
			End Set
		End Property
		
		Public Property Current() As Integer
			Get
				Return mnCurrent
			End Get
			Set(ByVal value As Integer)
				mnCurrent = value
			End Set
		End Property
		
	End Structure
	
End Class
