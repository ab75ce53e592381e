Imports System.Drawing.Imaging

Public Class Drawing
    ''' <summary>A new image property (PropertyItem has no public constructor).</summary>
    Public Function NewImagePropertyItem(ByVal tnId As Integer, ByVal tnType As Short, ByVal tnLen As Integer, ByVal taValue As Byte()) As PropertyItem
        ' GetUninitializedObject skips every constructor, so the item's fields keep their defaults
        ' until set below; Len is stored as given, not taken from taValue.Length.
        Dim loItem As PropertyItem = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(PropertyItem))
        loItem.Id = tnId
        loItem.Type = tnType
        loItem.Len = tnLen
        loItem.Value = taValue
        Return loItem
    End Function
End Class
