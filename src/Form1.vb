''' <summary>
''' Intentionally empty; layout and disposal live in the designer partial.
''' </summary>
Public Class Form1

End Class
