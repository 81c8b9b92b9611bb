' Stand-in for the account service's XML API (…/xmlapi/hscfunction.jsp), which can't be reached here.
' It listens on 127.0.0.1 at the port given as its argument, takes requests in proxy form (http_proxy
' points the library at it) and answers from the accounts in accounts.xml beside it.
Imports System.IO
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' Handles one connection at a time: Main skips the headers, sends the query of a request to the
''' API path to Answer, answers other paths with 404, and writes an HTTP/1.0 reply. Answer returns
''' an ERROR for a missing or empty field, unknown user or wrong password, else the account's
''' attributes.
''' </summary>
Module Program
    Sub Main(ByVal args As String())
        Dim accounts As XElement = XElement.Load(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "accounts.xml"))
        Dim listener As New TcpListener(IPAddress.Loopback, Integer.Parse(args(0)))
        listener.Start()
        Do
            Using client As TcpClient = listener.AcceptTcpClient(), stream As NetworkStream = client.GetStream()
                Dim reader As New StreamReader(stream)
                Dim requestLine As String = reader.ReadLine()
                If requestLine Is Nothing Then Continue Do
                Dim target As String = requestLine.Split(" "c)(1)
                Do While reader.ReadLine() <> ""
                Loop
                Dim url As New Uri(New Uri("http://localhost/"), target)
                Dim status As String = "200 OK"
                Dim body As String = ""
                If url.AbsolutePath.EndsWith("/xmlapi/hscfunction.jsp") Then
                    body = Answer(accounts, url.Query).ToString()
                Else
                    status = "404 Not Found"
                End If
                Dim bytes As Byte() = Text.Encoding.UTF8.GetBytes(body)
                Dim head As Byte() = Text.Encoding.ASCII.GetBytes("HTTP/1.0 " & status & vbCrLf & "Content-Type: text/xml; charset=utf-8" & vbCrLf & "Content-Length: " & bytes.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(bytes, 0, bytes.Length)
            End Using
        Loop
    End Sub

    Function Answer(ByVal accounts As XElement, ByVal query As String) As XElement
        Dim args As New Dictionary(Of String, String)
        For Each pair As String In query.TrimStart("?"c).Split("&"c)
            Dim parts As String() = pair.Split(New Char() {"="c}, 2)
            If parts.Length = 2 Then args(parts(0)) = Uri.UnescapeDataString(parts(1).Replace("+", " "))
        Next
        Dim userName As String = If(args.ContainsKey("username"), args("username"), "")
        Dim password As String = If(args.ContainsKey("password"), args("password"), "")
        If userName = "" Or password = "" Then Return <ERROR><description>User name and password are required.</description></ERROR>
        Dim account As XElement = accounts.Elements("account").FirstOrDefault(Function(a) a.@username = userName)
        If account Is Nothing Then Return <ERROR><description>Unknown user name.</description></ERROR>
        If account.@password <> password Then Return <ERROR><description>Wrong password.</description></ERROR>
        Return <RESPONSE>
                   <STATUS><result>OK</result></STATUS>
                   <PARAMETERS>
                       <passcode><%= account.@passcode %></passcode>
                       <hostid><%= account.@hostid %></hostid>
                       <skype_prefix><%= account.@skype_prefix %></skype_prefix>
                       <%= From n In account.@include.Split(" "c) Select <includenumber><%= n %></includenumber> %>
                       <%= From n In account.@exclude.Split(" "c) Select <excludenumber><%= n %></excludenumber> %>
                   </PARAMETERS>
               </RESPONSE>
    End Function
End Module
