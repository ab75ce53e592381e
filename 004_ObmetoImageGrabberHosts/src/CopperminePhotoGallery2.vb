Imports System.Text.RegularExpressions


Public Class CopperminePhotoGallery2
	
	''' <summary>
	''' Returns weather the source is a CopperminePhotoGallery or not
	''' </summary>
	''' <param name="tcSource">The source code</param>
	''' <returns>true or false</returns>
	''' <remarks></remarks>
	Public Shared Function IsCoppermine(ByVal tcSource As String) As Boolean
		
		' Detection depends on this exact stylesheet link, including the attribute order and
		' quoting.
		Dim loSrc As Match = Regex.Match(tcSource, _
		                                 "rel=""stylesheet"" href=""css/coppermine.css""", _
		                                 RegexOptions.IgnoreCase)
		
		Return loSrc.Success
		
	End Function

	''' <summary>
	''' Returns the href links from the source provided
	''' </summary>
	''' <param name="tcSource">The source code from coppermine</param>
	''' <returns>The href links</returns>
	''' <remarks></remarks>
	Public Shared Function GetHREF(ByVal tcSource As String) As MatchCollection
		
		' Only anchors whose closing quote is followed directly by "><img", meaning thumbnail
		' links.
		Return Regex.Matches(tcSource, _
		                     "(?<=href="")[^""]*(?=""><img)", _
		                     RegexOptions.IgnoreCase)
		
	End Function

	''' <summary>
	''' Returns the direct image links from the source provided
	''' </summary>
	''' <param name="tcSource">The source code from coppermine</param>
	''' <returns>The direct images links</returns>
	''' <remarks>You must us a For loop to run until the returned
	''' MatchColletions.Count, and then get the match link from the i-index member.
	''' You can check for a "(?<=resized/)[^/]" or "(?<=displayimage.php?...)[^?]" to know
	''' wich of then requires a protocol and host name appended as is, or requires the link
	''' already provided to be used as a base, respectevily. Or simply use the
	''' CopperminePhotoGallery2.GetDomainCurrent() to provide a base to append protocol and
	''' hostname OR to complement the bese link.
	''' </remarks>
	Public Shared Function GetSRC(ByVal tcSource As String) As MatchCollection
		
		' Only src values that are followed by a class attribute.
		Return Regex.Matches(tcSource, _
		                     "(?<=<img src="")[^""]*(?=""\s*class=)", _
		                     RegexOptions.IgnoreCase)
		
	End Function
	
	Public Shared Function GetDomainCurrent(ByVal tcLink As String) As String
		
		Dim leMatch As Match = Regex.Match(tcLink, "(?<=http:\/\/)[^\/]*(?=\/)",
		                          RegexOptions.IgnoreCase)
		
		If leMatch.Success Then
			
			Return String.Format("http://{0}/gallery/", leMatch.Value)
			
		Else
			
			Return ""
			
		End If
		
	End Function
	
End Class
