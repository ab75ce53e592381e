Imports System.Text.RegularExpressions


Public Class AlojarFotos
	
	''' <summary>
	''' Returns the direct image link from the source provided
	''' </summary>
	''' <param name="tcSource">The source code from AlojarFotos</param>
	''' <returns>The direct image link</returns>
	''' <remarks></remarks>
	Public Shared Function GetLastLink(ByVal tcSource As String) As String
		
		' The src value is unquoted here, so the match runs up to the first whitespace and
		' must end in an image extension.
		Dim loSrc As Match = Regex.Match(tcSource, _
		                                 "(?<=<img src=)[^\s]*(jpg|jpeg|bmp|png|tif|tiff)(?=\s)", _
		                                 RegexOptions.IgnoreCase)
		
		If loSrc.Success Then
			
			Return loSrc.Value
			
		End If
		
		' An empty string, not Nothing, means no image link was found.
		Return ""
		
	End Function
	
End Class
