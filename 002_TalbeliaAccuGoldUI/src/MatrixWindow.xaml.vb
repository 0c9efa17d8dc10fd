''' <summary>
''' Code-behind for the matrix window, which adds no members of its own.
''' </summary>
Public Class MatrixWindow

End Class
