Public Class VersionInfo
    Public Function GetVersion() As String
        Dim v As String
        v = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString()
        Return v
    End Function
    Public Function GetCompile() As String
        Dim v As String
        v = "Thursday, June 3rd, 2004"
        Return v
    End Function
End Class
