''' <summary>
''' Declares the WebDavForm class and gives it no members or behavior of its own.
''' </summary>
Public Class WebDavForm

End Class
