' Stand-in for the services the program calls over the network, answering from data.txt in the
' shapes the program reads: the SMS gateway (api.klikniavolej.cz/smsgateway.pl), PPL's IEGate
' GetPackageInfo, Česká pošta's ParcelHistory (https) and Zásilkovna's REST API (https). Each SMS is
' recorded in the file given by --sms-log. The set-up points those host names at 127.0.0.1.
' Usage: CarrierServices --http 80 --https 443 --cert cert.pem --key key.pem --sms-log sms.log
Imports System.IO
Imports System.Net
Imports System.Net.Security
Imports System.Net.Sockets
Imports System.Security.Cryptography.X509Certificates
Imports System.Text
Imports System.Threading
Imports System.Web
Imports System.Xml.Linq

Module Program
    Private ReadOnly Settings As New Dictionary(Of String, String) From {
        {"http", "80"}, {"https", "443"}, {"data", Path.Combine(AppContext.BaseDirectory, "data.txt")}, {"sms-log", "sms.log"}}
    Private Records As List(Of String())
    Private Certificate As X509Certificate2
    Private ReadOnly LogLock As New Object
    Private MessageNumber As Integer

    Sub Main(args As String())
        For i = 0 To args.Length - 2 Step 2
            Settings(args(i).TrimStart("-"c).ToLowerInvariant()) = args(i + 1)
        Next
        Records = File.ReadAllLines(Settings("data")).Where(Function(l) l.Trim() <> "" AndAlso Not l.StartsWith("#")).
            Select(Function(l) l.Split("|"c)).ToList()
        Certificate = X509Certificate2.CreateFromPemFile(Settings("cert"), Settings("key"))
        Dim plain As New Thread(Sub() Listen(Integer.Parse(Settings("http")), False)) With {.IsBackground = True}
        plain.Start()
        Console.WriteLine("Carrier services stand-in on 127.0.0.1:" & Settings("http") & " and :" & Settings("https"))
        Listen(Integer.Parse(Settings("https")), True)
    End Sub

    Private Sub Listen(port As Integer, secure As Boolean)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Do
            Dim client = listener.AcceptTcpClient()
            Dim t As New Thread(Sub() Serve(client, secure)) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>One HTTP/1.1 request a connection: request line, headers, body by Content-Length.</summary>
    Private Sub Serve(client As TcpClient, secure As Boolean)
        Try
            Using client
                Dim stream As Stream = client.GetStream()
                If secure Then
                    Dim ssl As New SslStream(stream)
                    ssl.AuthenticateAsServer(Certificate)
                    stream = ssl
                End If
                Dim requestLine = ReadLine(stream)
                If requestLine Is Nothing Then Return
                Dim headers As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
                Do
                    Dim line = ReadLine(stream)
                    If String.IsNullOrEmpty(line) Then Exit Do
                    Dim colon = line.IndexOf(":"c)
                    If colon > 0 Then headers(line.Substring(0, colon).Trim()) = line.Substring(colon + 1).Trim()
                Loop
                Dim body = ""
                If headers.ContainsKey("Content-Length") Then
                    Dim buffer(Integer.Parse(headers("Content-Length")) - 1) As Byte
                    Dim done = 0
                    While done < buffer.Length
                        Dim n = stream.Read(buffer, done, buffer.Length - done)
                        If n = 0 Then Exit While
                        done += n
                    End While
                    body = Encoding.UTF8.GetString(buffer, 0, done)
                End If
                Dim target = requestLine.Split(" "c)(1)
                Dim host = If(headers.ContainsKey("Host"), headers("Host").Split(":"c)(0).ToLowerInvariant(), "")
                Dim status = "200 OK"
                Dim contentType = "text/xml; charset=utf-8"
                Dim answer As String
                Dim pathPart = target.Split("?"c)(0)
                Dim query = HttpUtility.ParseQueryString(If(target.Contains("?"), target.Substring(target.IndexOf("?"c) + 1), ""))
                If host = "api.klikniavolej.cz" AndAlso pathPart = "/smsgateway.pl" Then
                    contentType = "text/plain; charset=utf-8"
                    answer = SendSms(query)
                ElseIf host = "www.ppl.cz" AndAlso pathPart = "/IEGate/IEGate.asmx/GetPackageInfo" Then
                    answer = PplPackage(query("PackageID"))
                ElseIf host = "b2c.cpost.cz" AndAlso pathPart = "/services/ParcelHistory/getDataAsXml" Then
                    answer = PostParcel(query("idParcel"))
                ElseIf host = "www.zasilkovna.cz" AndAlso pathPart = "/api/rest" Then
                    answer = PacketStatus(body)
                Else
                    status = "404 Not Found"
                    contentType = "text/plain"
                    answer = "Not found"
                End If
                Dim content = Encoding.UTF8.GetBytes(answer)
                Dim head = Encoding.ASCII.GetBytes("HTTP/1.1 " & status & vbCrLf & "Content-Type: " & contentType & vbCrLf &
                                                   "Content-Length: " & content.Length & vbCrLf & "Connection: close" & vbCrLf & vbCrLf)
                stream.Write(head, 0, head.Length)
                stream.Write(content, 0, content.Length)
                stream.Flush()
            End Using
        Catch ex As IOException
        Catch ex As Exception
            Console.WriteLine("Request failed: " & ex.Message)
        End Try
    End Sub

    Private Function ReadLine(stream As Stream) As String
        Dim bytes As New List(Of Byte)
        Do
            Dim b = stream.ReadByte()
            If b < 0 Then Return If(bytes.Count = 0, Nothing, Encoding.UTF8.GetString(bytes.ToArray()))
            If b = 10 Then Return Encoding.UTF8.GetString(bytes.ToArray()).TrimEnd(ChrW(13))
            bytes.Add(CByte(b))
        Loop
    End Function

    ''' <summary>
    ''' The gateway checks the account, a Czech mobile number (420 and nine digits from 6 or 7), the
    ''' sender and the text, answers "OK id" or "ERROR reason", and records each message sent.
    ''' </summary>
    Private Function SendSms(query As Specialized.NameValueCollection) As String
        Dim account = Records.FirstOrDefault(Function(r) r(0) = "sms")
        If account Is Nothing OrElse query("user") <> account(1) OrElse query("password") <> account(2) Then Return "ERROR 401 bad user or password"
        Dim number = If(query("number"), "")
        If Not Text.RegularExpressions.Regex.IsMatch(number, "^420[67]\d{8}$") Then Return "ERROR 402 bad number " & number
        If Not Text.RegularExpressions.Regex.IsMatch(If(query("sender"), ""), "^\d{9,15}$") Then Return "ERROR 403 bad sender"
        If String.IsNullOrEmpty(query("text")) Then Return "ERROR 404 empty text"
        SyncLock LogLock
            MessageNumber += 1
            File.AppendAllText(Settings("sms-log"), If(query("test") = "1", "TEST", "SENT") & vbTab & number & vbTab & query("sender") & vbTab & query("text") & vbLf)
            Return "OK " & MessageNumber
        End SyncLock
    End Function

    Private Function PplPackage(id As String) As String
        Dim r = Records.FirstOrDefault(Function(x) x(0) = "ppl" AndAlso x(1) = id)
        Dim package As New XElement("Package", New XElement("PackageID", id))
        If r IsNot Nothing Then
            package.Add(New XElement("DateDeliv", r(2)), New XElement("DelivPerson", r(3)), New XElement("DateNotDeliv", r(4)))
        Else
            package.Add(New XElement("DateDeliv", ""), New XElement("DelivPerson", ""), New XElement("DateNotDeliv", ""))
        End If
        Return New XElement("ResultData", New XElement("Packages", package)).ToString()
    End Function

    Private Function PostParcel(id As String) As String
        Dim states = Records.Where(Function(x) x(0) = "cpost" AndAlso x(1) = id).ToList()
        If states.Count = 0 Then states.Add({"cpost", id, "-3", "Zásilka tohoto podacího čísla není v evidenci"})
        Return New XElement("parcels", New XElement("parcel", New XAttribute("idParcel", id),
            New XElement("states", states.Select(Function(s) New XElement("state", New XAttribute("id", s(2)), New XAttribute("text", s(3))))))).ToString()
    End Function

    Private Function PacketStatus(body As String) As String
        Dim id = XElement.Parse(body).Element("packetId")?.Value
        Dim r = Records.FirstOrDefault(Function(x) x(0) = "zasilkovna" AndAlso x(1) = id)
        If r Is Nothing Then
            Return New XElement("response", New XElement("status", "fault"), New XElement("fault", "PacketIdFault")).ToString()
        End If
        Return New XElement("response", New XElement("status", "ok"), New XElement("result",
            New XElement("statusCode", r(2)), New XElement("statusText", r(3)))).ToString()
    End Function
End Module
