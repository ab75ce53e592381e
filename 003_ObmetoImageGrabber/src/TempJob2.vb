''' <summary>
''' Serializable holder for two string auto-properties, size and width.
''' </summary>
<Serializable()> _
Public Class TempJob2
    Public Property size() As String

    Public Property width() As String
End Class
