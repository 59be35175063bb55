''' <summary>
''' Every value type must describe itself, render its value as text and parse that text back.
''' </summary>
Public MustInherit Class dtType
    Public MustOverride Overloads Function DataTypeDesc() As String
    Public MustOverride ReadOnly Property ToString() As String
    Public MustOverride WriteOnly Property ValueFromString() As String
End Class
