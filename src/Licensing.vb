Imports System.IO
Imports System.Data
Imports System.Globalization
Imports System.Web
Imports IXRORA.DataHash


Public Class Licensing

    ''' <summary>
    ''' Runs the signature check before the age check, so "Expired License" appears only for a file
    ''' that passes verification. Response.End stops the current request after either message, and
    ''' exceptions from the helpers propagate to the caller.
    ''' </summary>
    Public Sub IsLicensed()
        If IsSafe() = True Then
            If IsValid() = False Then
                HttpContext.Current.Response.Write("Expired License")
                HttpContext.Current.Response.End()
            End If
        Else
            HttpContext.Current.Response.Write("Invalid License")
            HttpContext.Current.Response.End()
        End If
    End Sub

    Private Function IsSafe() As Boolean
        Dim ds As DataSet
        Dim ObjContext As HttpContext
        Dim CompanyName As String
        Dim MD5Hash As MD5
        Try
            MD5Hash = New MD5
            ds = New DataSet
            ' The license file must hold exactly one row in its first table; any other count is
            ' reported as an invalid file.
            ds.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "config\License.config")
            If CInt(ds.Tables(0).Rows.Count) <> 1 Then
                Throw New Exception("Invalid License File")
            End If
            Dim rw As DataRow = ds.Tables(0).Rows(0)
            ' Columns 1 to 3 are joined with "--" and passed to Verify with column 4. Editing any
            ' of those fields, including the column 3 date that IsValid reads, changes the result.
            CompanyName = rw(1) & "--" & rw(2) & "--" & rw(3)
            rw = Nothing
            If MD5Hash.Verify(CompanyName, ds.Tables(0).Rows(0).Item(4)) = True Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            If Not ds Is Nothing Then
                ds.Dispose()
            End If
            ObjContext = Nothing
            MD5Hash = Nothing
        End Try
    End Function

    Private Function IsValid() As Boolean
        Dim ds As DataSet
        Dim ObjContext As HttpContext
        Try
            ds = New DataSet
            ds.ReadXml(HttpContext.Current.Request.PhysicalApplicationPath & "config\License.config")
            If CInt(ds.Tables(0).Rows.Count) <> 1 Then
                Throw New Exception("Invalid License File")
            End If
            Dim rw As DataRow = ds.Tables(0).Rows(0)
            ' Column 3 must be in MM/dd/yyyy form, or ParseExact throws and the exception is
            ' rethrown wrapped.
            Dim CompanyDate = Date.ParseExact(rw(3), "MM/dd/yyyy", CultureInfo.InvariantCulture)
            rw = Nothing
            Dim Diff As TimeSpan = Date.Today.Subtract(CompanyDate)
            ' Whole days since the stored date are compared to 30. A date 30 days back passes, and
            ' 31 fails. A future date gives a negative count and passes.
            If Diff.Days <= 30 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Throw New Exception(ex.ToString)
        Finally
            If Not ds Is Nothing Then
                ds.Dispose()
            End If
            ObjContext = Nothing
        End Try
    End Function
End Class
