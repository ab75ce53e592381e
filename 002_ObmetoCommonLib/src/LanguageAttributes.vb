' Three attributes pass a tag through SharedClass.GetStringValue and give the result to the base
' CategoryAttribute, DescriptionAttribute or DisplayNameAttribute constructor.
Imports System.ComponentModel
Public Class MCategory
    Inherits CategoryAttribute

    Public Sub New(ByVal tcTag As String)
        MyBase.New(SharedClass.GetStringValue(tcTag))
    End Sub
End Class
Public Class MDescription
    Inherits DescriptionAttribute

    Public Sub New(ByVal tcTag As String)
        MyBase.New(SharedClass.GetStringValue(tcTag))
    End Sub
End Class
Public Class MDisplayName
    Inherits DisplayNameAttribute

    Public Sub New(ByVal tcTag As String)
        MyBase.New(SharedClass.GetStringValue(tcTag))
    End Sub
End Class
