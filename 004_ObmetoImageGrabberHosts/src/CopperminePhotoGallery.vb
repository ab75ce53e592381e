' Follows a Coppermine page to its image in two hops: the MM_openBrWindow link is made absolute
' and fetched, then that popup's first img src is made absolute; Nothing if either match fails.
Imports System.Text.RegularExpressions


Public Class CopperminePhotoGallery
	Inherits Base
	
	Public Shared Function GetLink(ByVal tcLink As String, ByVal tcSource As String) As String
		
		Dim lcJavascriptLink As String = Nothing
		
		Dim leFinal As Match = Regex.Match(tcSource, "(?<=MM_openBrWindow\(')[^']*(?=')", _
		                                   RegexOptions.IgnoreCase)
		
		If leFinal.Success Then
			
			lcJavascriptLink = Base.ReplaceSpecialChars(GetDomainCurrent(tcLink) & leFinal.Value)
			
			Dim lcSource2 As String = Base.GetSource3(lcJavascriptLink)
			Dim leFinal2 As Match = Regex.Match(lcSource2, "(?<=<img src="")[^""]*(?="")", _
			                                    RegexOptions.IgnoreCase)
			
			If leFinal2.Success Then
				
				Return Base.ReplaceSpecialChars(GetDomainCurrent(lcJavascriptLink) & leFinal2.Value)
				
			End If
			
		End If
		
		Return Nothing
		
	End Function
	
	Private Shared Function GetDomainCurrent(ByVal tcLink As String) As String
		
		Return tcLink.Substring(0, tcLink.LastIndexOf("/") + 1)
		
	End Function
	
End Class
