Imports System.Text.RegularExpressions


Public Class CocoImage
	
	''' <summary>
	''' Returns the direct image link from the source provided
	''' </summary>
	''' <param name="tcSource">The source code from cocoimage</param>
	''' <returns>The direct image link</returns>
	''' <remarks></remarks>
	Public Shared Function GetLastLink(ByVal tcSource As String, _
	                                  ByVal tcLink As String) As String
		
		Dim lcResult As String = ""
		
		' separate the number from the link
		Dim loMatch As Match = Regex.Match(tcLink, _
		                                   "(?<==)\d+", _
		                                   RegexOptions.IgnoreCase)
		
		
		If loMatch.Success Then
			
			Dim leMatch As Match
			
			' Finds the first quoted src containing that number. For example, "...?id=42"
			' matches src="img/42.jpg".
			leMatch = Regex.Match( _
			                      tcSource, _
			                      String.Format( _
			                                    "(?<=src="")[^""]*({0})]*[^""]*(?="")", _
			                                    loMatch.Value.Trim), _
			                      RegexOptions.IgnoreCase)
			
			If leMatch.Success Then
				
				lcResult = leMatch.Value.Trim
				
			End If
			
			
		End If
		
		Return lcResult
		
	End Function
	
End Class
