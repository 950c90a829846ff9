''' <summary>
''' Declares the form class, which adds no members or behavior here.
''' </summary>
Public Class frmUsers

End Class
