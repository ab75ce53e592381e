Imports System.Text.RegularExpressions


Public Class Abload
	
	''' <summary>
	''' Returns the direct image link from the source provided
	''' </summary>
	''' <param name="tcSource">The source code from Abload</param>
	''' <returns>The direct image link</returns>
	''' <remarks></remarks>
	Public Shared Function GetLastLink(ByVal tcSource As String) As String
		
		' Keeps only the quoted src value of the img tag whose id attribute is "image" and
		' follows it directly.
		Dim loSrc As Match = Regex.Match(tcSource, _
		                                 "(?<=<img src="")[^""]*(?=""\s*id=""image"")", _
		                                 RegexOptions.IgnoreCase)
		
		If loSrc.Success Then
			
			Return loSrc.Value
			
		End If
		
		' An empty string, not Nothing, means no such image tag was found.
		Return ""
		
	End Function
	
End Class
