''' <summary>
''' Record of a name, path and type; ToString returns only Name.
''' </summary>
Public Class AlmebexApp
    Public Name As String
    Public Path As String
    Public Type As HelperClass.AlmebexAppType

    Public Overrides Function ToString() As String
        Return Name
    End Function

End Class
