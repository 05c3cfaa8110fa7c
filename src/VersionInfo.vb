''' <summary>
''' Returns the executing assembly's version number and a fixed compile-date string.
''' </summary>
Public Class VersionInfo
    Public Function GetVersion() As String
        Return System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
    End Function
    Public Function GetCompile() As String
        Return "Thursday, June 3rd, 2004"
    End Function
End Class
