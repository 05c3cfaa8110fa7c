Imports System.IO
Imports System.Text.RegularExpressions

''' <summary>
''' Wraps the response output stream: each Write decodes the bytes as UTF-8 text, rewrites some tags
''' and sends the re-encoded result to the wrapped stream. Reads, seeks, length changes, flushes and
''' closes are forwarded to that stream.
''' </summary>
Public Class ResponseFilter
    Inherits Stream

#Region " Member Fields"
    Private _sink As Stream
    Private _position As Long
    ''' <summary>
    ''' A Decoder keeps state between calls, so a multi-byte UTF-8 character split across two Write
    ''' buffers is completed on the next call.
    ''' </summary>
    Private _decoder As System.Text.Decoder = System.Text.Encoding.UTF8.GetDecoder()

#End Region

#Region " Ctors "
    Public Sub New(ByVal sink As Stream)
        _sink = sink
    End Sub
#End Region

#Region " Stream Methods and Properties"

    Public Overrides ReadOnly Property CanRead() As Boolean
        Get

            Return True

        End Get
    End Property

    Public Overrides ReadOnly Property CanSeek() As Boolean
        Get

            Return True

        End Get
    End Property

    Public Overrides ReadOnly Property CanWrite() As Boolean
        Get

            Return True

        End Get
    End Property

    Public Overrides ReadOnly Property Length() As Long
        Get

            Return 0

        End Get
    End Property

    ''' <summary>
    ''' Position only keeps a local value and is never passed to the wrapped stream.
    ''' </summary>
    Public Overrides Property Position() As Long
        Get

            Return _position

        End Get
        Set(ByVal Value As Long)

            _position = Value

        End Set
    End Property

    Public Overrides Function Seek(ByVal offset As Long, ByVal direction As System.IO.SeekOrigin) As Long

        Return _sink.Seek(offset, direction)

    End Function

    Public Overrides Sub SetLength(ByVal length As Long)

        _sink.SetLength(length)

    End Sub

    Public Overrides Sub Close()

        _sink.Close()

    End Sub

    Public Overrides Sub Flush()

        _sink.Flush()

    End Sub

    Public Overrides Function Read(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer) As Integer

        Return _sink.Read(buffer, offset, count)

    End Function
#End Region

    Public Overrides Sub Write(ByVal buffer() As Byte, ByVal offset As Integer, ByVal count As Integer)

        ' The array is sized from the decoder's character count, so three ASCII bytes "abc" give
        ' three chars and an upper bound of 2.
        Dim chars(_decoder.GetCharCount(buffer, offset, count) - 1) As Char
        _decoder.GetChars(buffer, offset, count, chars, 0)
        Dim data() As Byte

        Dim html As String = New String(chars)

        Dim reSpan As New Regex("</span>", RegexOptions.IgnoreCase)
        ' The span rewrite runs only when this chunk contains a closing span tag in any case, so a
        ' chunk with only opening tags passes through unchanged.
        If reSpan.IsMatch(html) Then
            ' IgnorePatternWhitespace makes the pattern's spaces ignored, so both "<span class=x>"
            ' and "</span>" match, and each tag becomes one space.
            html = Regex.Replace(html, "<[/]? \s* span [^\>]*>", " ", RegexOptions.IgnorePatternWhitespace Or RegexOptions.Multiline)
        End If
        Dim reJavaScript As New Regex("</script>", RegexOptions.IgnoreCase)
        If reJavaScript.IsMatch(html) Then
            ' Only this exact lowercase form of the attribute is rewritten.
            html = Regex.Replace(html, "<script language=""javascript"">", "<script type=""text/javascript"">")
        End If

        ' The byte count written can differ from count, because each replaced tag shrinks to a
        ' single space.
        data = System.Text.UTF8Encoding.UTF8.GetBytes(html)
        _sink.Write(data, 0, data.Length)


    End Sub
End Class
