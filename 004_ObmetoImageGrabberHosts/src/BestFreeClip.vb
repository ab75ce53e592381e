Imports System.Text.RegularExpressions


Public Class BestFreeClip
	
	''' <summary>
	''' Returns the direct image link from the source provided
	''' </summary>
	''' <param name="tcSource">The source code from BestFreeClip</param>
	''' <returns>The direct image link</returns>
	''' <remarks></remarks>
	Public Shared Function GetLastLink(ByVal tcSource As String) As String
		
		' Takes the quoted href of a link to an image file, but only when a title attribute
		' follows the closing quote.
		Dim loSrc As Match = Regex.Match(tcSource, _
		                                 "(?<=<a href="")[^""]*(jpg|jpeg|bmp|png|tif|tiff)(?=""\s*title=)", _
		                                 RegexOptions.IgnoreCase)
		
		If loSrc.Success Then
			
			Return loSrc.Value
			
		End If
		
		Return ""
		
	End Function
	
End Class
