' Stand-in for the Baidu map web service, for running and testing BeiJingTransitRate here, where the
' real service can't be reached. It answers the place suggestion and the transit direction requests
' from the lines in lines.txt: direct rides and rides with one change, no real routing. The program
' reaches it unchanged through http_proxy. Start: mono BaiduMapStub.exe PORT
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Web

Public Module MapStub

    Private Class Line
        Public Type As Integer
        Public Name As String
        Public Stops As New Dictionary(Of String, Double) '站名, 距起点公里数, 按线路顺序
    End Class

    Private Const Invalid As String = "{""status"":2,""message"":""Parameter Invalid""}"
    Private Const Ok As String = "{""status"":0,""message"":""ok"",""result"":"

    Public Sub Main(ByVal args As String())
        Start(CInt(args(0)))
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Serves on the port on a background thread. The prefix takes any host, since requests come
    ''' through the proxy with the map server's host.
    ''' </summary>
    Public Sub Start(ByVal port As Integer)
        Dim lines = LoadLines()
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://*:" & port & "/")
        listener.Start()
        Dim serve As New Threading.Thread(
            Sub()
                Do
                    Dim context = listener.GetContext()
                    Dim query = HttpUtility.ParseQueryString(context.Request.Url.Query, Encoding.UTF8)
                    Dim json As String = Nothing
                    Select Case context.Request.Url.AbsolutePath
                        Case "/place/v2/suggestion" : json = Suggestion(lines, query("query"))
                        Case "/direction/v1" : json = Direction(lines, query("origin"), query("destination"))
                        Case Else : context.Response.StatusCode = 404
                    End Select
                    If json IsNot Nothing Then
                        Dim body = Encoding.UTF8.GetBytes(json)
                        context.Response.ContentType = "application/json; charset=utf-8"
                        context.Response.OutputStream.Write(body, 0, body.Length)
                    End If
                    context.Response.Close()
                Loop
            End Sub)
        serve.IsBackground = True
        serve.Start()
    End Sub

    Private Function LoadLines() As List(Of Line)
        Dim lines As New List(Of Line)
        For Each row In File.ReadAllLines(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "lines.txt"))
            If row.StartsWith("#") OrElse row.Trim() = "" Then Continue For
            Dim fields = row.Split("|"c)
            Dim line As New Line With {.Type = CInt(fields(0)), .Name = fields(1)}
            For Each field In fields.Skip(2)
                Dim stopAndKm = field.Split(":"c)
                line.Stops.Add(stopAndKm(0), Double.Parse(stopAndKm(1), System.Globalization.CultureInfo.InvariantCulture))
            Next
            lines.Add(line)
        Next
        Return lines
    End Function

    ''' <summary>
    ''' Each stop name that contains the query, once.
    ''' </summary>
    Private Function Suggestion(ByVal lines As List(Of Line), ByVal query As String) As String
        If String.IsNullOrWhiteSpace(query) Then Return Invalid
        Dim names = lines.SelectMany(Function(l) l.Stops.Keys).Where(Function(n) n.Contains(query.Trim())).Distinct()
        Return Ok & "[" & String.Join(",", names.Select(Function(n) "{""name"":" & Quote(n) & "}")) & "]}"
    End Function

    ''' <summary>
    ''' One route a scheme: a direct ride for each type of line, then each ride with one change.
    ''' </summary>
    Private Function Direction(ByVal lines As List(Of Line), ByVal origin As String, ByVal destination As String) As String
        If String.IsNullOrWhiteSpace(origin) OrElse String.IsNullOrWhiteSpace(destination) Then Return Invalid
        Dim schemes As New List(Of String)

        '直达: 每类取第一条线路, 其余同类线路写在(或…)中
        For Each type In lines.Select(Function(l) l.Type).Distinct()
            Dim direct = lines.Where(Function(l) l.Type = type AndAlso l.Stops.ContainsKey(origin) AndAlso l.Stops.ContainsKey(destination)).ToList()
            If direct.Count > 0 Then schemes.Add(Ride(direct(0), origin, destination, "乘坐", If(direct.Count > 1, "(或" & String.Join(",", direct.Skip(1).Select(Function(l) l.Name)) & ")", "")))
        Next

        '换乘一次: 在两条线路共有的站中取总距离最短的一站
        For Each fromLine In lines.Where(Function(l) l.Stops.ContainsKey(origin) AndAlso Not l.Stops.ContainsKey(destination))
            For Each toLine In lines.Where(Function(l) l.Stops.ContainsKey(destination) AndAlso Not l.Stops.ContainsKey(origin))
                Dim change = fromLine.Stops.Keys.Where(Function(s) toLine.Stops.ContainsKey(s)).
                    OrderBy(Function(s) Math.Abs(fromLine.Stops(s) - fromLine.Stops(origin)) + Math.Abs(toLine.Stops(destination) - toLine.Stops(s))).FirstOrDefault()
                If change Is Nothing Then Continue For
                If fromLine.Type = 1 And toLine.Type = 1 Then
                    schemes.Add(Ride(fromLine, origin, change, "乘坐", "") & "," & Ride(toLine, change, destination, "站内换乘", ""))
                Else
                    schemes.Add(Ride(fromLine, origin, change, "乘坐", "") & ",[{""stepInstruction"":" & Quote("步行至" & Font(change) & "换乘") & "}]," & Ride(toLine, change, destination, "乘坐", ""))
                End If
            Next
        Next

        If schemes.Count = 0 Then Return Ok & "{}}"
        Return Ok & "{""routes"":[" & String.Join(",", schemes.Select(Function(s) "{""scheme"":[{""steps"":[" & s & "]}]}")) & "]}}"
    End Function

    ''' <summary>
    ''' A list of one step: the ride on the line between two of its stops.
    ''' </summary>
    Private Function Ride(ByVal line As Line, ByVal from As String, ByVal [to] As String, ByVal verb As String, ByVal others As String) As String
        Dim metres = CInt(Math.Abs(line.Stops([to]) - line.Stops(from)) * 1000)
        Dim instruction = verb & Font(line.Name & others) & "，从" & Font(from) & "到" & Font([to])
        Return "[{""distance"":" & metres & ",""vehicle"":{""name"":" & Quote(line.Name) & ",""type"":" & line.Type & "},""stepInstruction"":" & Quote(instruction) & "}]"
    End Function

    Private Function Font(ByVal text As String) As String
        Return "<font color=""#313233"">" & text & "</font>"
    End Function

    Private Function Quote(ByVal text As String) As String
        Return """" & text.Replace("\", "\\").Replace("""", "\""") & """"
    End Function

End Module
