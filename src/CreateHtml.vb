''' <summary>
''' Builds a forgotten-password mail body by reading a template file and replacing its {FullName},
''' {Email}, {Password} and {RegDate} placeholders.
''' </summary>
Public Class CreateHtml
    Public Function CreateForgotenPassword(Path As String, FullName As String, Email As String, Password As String, RegDate As String) As String
        Return IO.File.ReadAllText(Path).Replace("{FullName}", FullName).Replace("{Email}", Email).Replace("{Password}", Password).Replace("{RegDate}", RegDate)
    End Function
End Class
