' Stand-in for the Radio Browser web API, which is not to be had here: a small HTTP server on the
' loopback port given as its argument. It answers GET /xml/stations/search, also in the form a
' proxy is sent, with the stations of stations.xml that the query's name, codec, hidebroken,
' order, reverse and limit select.
Imports System.Net
Imports System.Net.Sockets
Imports System.Web

Module Program

    Sub Main(ByVal args As String())
        Dim stations = XDocument.Load(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "stations.xml")).Root.Elements("station")
        Dim listener As New TcpListener(IPAddress.Loopback, CInt(args(0)))
        listener.Start()
        Do
            Using client = listener.AcceptTcpClient(), stream = client.GetStream()
                Dim reader As New IO.StreamReader(stream)
                Dim requestLine As String = reader.ReadLine()
                Do While reader.ReadLine() <> ""
                Loop
                If requestLine IsNot Nothing Then Respond(stream, stations, New Uri(New Uri("http://localhost/"), requestLine.Split(" "c)(1)))
            End Using
        Loop
    End Sub

    Sub Respond(ByVal stream As IO.Stream, ByVal stations As IEnumerable(Of XElement), ByVal request As Uri)
        Dim status = "404 Not Found", body = ""
        If request.AbsolutePath = "/xml/stations/search" Then
            status = "200 OK"
            body = Search(stations, HttpUtility.ParseQueryString(request.Query)).ToString()
        End If
        Dim bytes = Text.Encoding.UTF8.GetBytes(body)
        Dim head = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf &
                                                "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
        stream.Write(head, 0, head.Length)
        stream.Write(bytes, 0, bytes.Length)
    End Sub

    Function Search(ByVal stations As IEnumerable(Of XElement), ByVal query As Specialized.NameValueCollection) As XElement
        Dim found = stations.Where(Function(s) s.@name.IndexOf(If(query("name"), ""), StringComparison.OrdinalIgnoreCase) >= 0 AndAlso
                                       (query("codec") Is Nothing OrElse String.Equals(s.@codec, query("codec"), StringComparison.OrdinalIgnoreCase)) AndAlso
                                       (query("hidebroken") <> "true" OrElse s.@lastcheckok = "1"))
        If query("order") = "clickcount" Then
            found = If(query("reverse") = "true", found.OrderByDescending(Function(s) CInt(s.@clickcount)), found.OrderBy(Function(s) CInt(s.@clickcount)))
        End If
        If query("limit") IsNot Nothing Then found = found.Take(CInt(query("limit")))
        Return New XElement("result", found)
    End Function

End Module
