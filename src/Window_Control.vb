''' <summary>
''' The type of BookViewer's Window_Control fields; no code calls a member of it.
''' </summary>
Public Class Window_Control
End Class
