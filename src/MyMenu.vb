''' <summary>
''' Public class whose declaration here adds no members or behavior.
''' </summary>
Public Class MyMenu

End Class
