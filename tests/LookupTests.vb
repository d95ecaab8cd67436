Imports System.Net
Imports System.Reflection

''' <summary>
''' Drives frmMain against the map service's stand-in, started in this process on a free port.
''' </summary>
Public Class LookupTests

    ''' <summary>
    ''' This runs once, before the first test in this class. Binding port 0 lets the system pick a
    ''' free port, which is then released and handed to the stub; making the stub the default proxy
    ''' sends the form's web requests to it, whatever host they name.
    ''' </summary>
    Shared Sub New()
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Dim port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        BaiduMapStub.MapStub.Start(port)
        WebRequest.DefaultWebProxy = New WebProxy("http://127.0.0.1:" & port)
    End Sub

    ''' <summary>
    ''' Pumps the form's messages while its worker thread runs, for ten seconds at most.
    ''' </summary>
    Private Shared Sub WaitFor(ByVal condition As Func(Of Boolean))
        Dim limit = Now.AddSeconds(10)
        Do Until condition() OrElse Now > limit
            Application.DoEvents()
            Threading.Thread.Sleep(10)
        Loop
        ' The condition is checked again after the loop, so running out of time fails the test
        ' rather than returning as if the condition held.
        Assert.True(condition())
    End Sub

    Private Shared Function LookUpPlaces(ByVal from As String, ByVal [to] As String) As frmMain
        Dim form As New frmMain
        form.Show()
        form.txtFrom.Text = from
        form.txtTo.Text = [to]
        form.btnSUG.PerformClick()
        ' btnSUG turning enabled again is taken as the end of the place lookup.
        WaitFor(Function() form.btnSUG.Enabled)
        Return form
    End Function

    Private Shared Function LookUpRoutes(ByVal from As String, ByVal [to] As String) As frmMain
        Dim form = LookUpPlaces(from, [to])
        form.lstFrom.SelectedIndex = 0
        form.lstTo.SelectedIndex = 0
        form.btnDir.PerformClick()
        ' GroupBox1 turning enabled again marks the end of the route lookup.
        WaitFor(Function() form.GroupBox1.Enabled)
        Return form
    End Function

    <Fact>
    Public Sub PlaceLookupListsSuggestedNames()
        Using form = LookUpPlaces("天安门", "前门")
            ' The stub lists each stop name that contains the query once, in the order of its
            ' lines file.
            Assert.Equal(New Object() {"天安门西", "天安门东"}, form.lstFrom.Items.Cast(Of Object)())
            Assert.Equal(New Object() {"前门"}, form.lstTo.Items.Cast(Of Object)())
            form.lstFrom.SelectedIndex = 1
            Assert.Equal("天安门东", form.ToolTip1.GetToolTip(form.lstFrom))
            ' btnDir stays disabled until both lists have a selection.
            Assert.False(form.btnDir.Enabled)
            form.lstTo.SelectedIndex = 0
            Assert.True(form.btnDir.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub RouteLookupListsLegsOfEachScheme()
        Using form = LookUpRoutes("西单", "王府井")
            ' Each entry joins the vehicles of one scheme's legs with |. The stub's direct rides
            ' come first, one per line type, with the other lines of that type in (或…). Its
            ' one-change rides follow, and a change that is not between two type 1 lines adds a
            ' walking leg, shown as 步行.
            Assert.Equal(New Object() {"地铁1号线|", "1路(或52路)|", "地铁4号线|步行|103路|"}, form.lstPaths.Items.Cast(Of Object)())
        End Using
    End Sub

    <Fact>
    Public Sub SubwayChangeIsPricedOnceOnSummedDistance()
        Using form = LookUpRoutes("西单", "前门")
            form.lstPaths.SelectedItem = "地铁4号线|地铁2号线|"
            Assert.DoesNotContain("<", form.txtResult.Text)
            ' Both legs are subway, so they are priced together: 0.8 + 1.9 = 2.7 km falls within
            ' the first 3 km and costs 2 yuan in all, not 2 for each leg.
            Assert.Contains("站内换乘地铁2号线，从宣武门到前门" & vbNewLine & "---" & vbNewLine & "距离：1.900公里；" & vbNewLine & "总距离：2.700公里；" & vbNewLine & "票价：2元", form.txtResult.Text)
            Assert.Contains("总票价(无折扣)：2元；" & vbNewLine & "公交卡：2.00元；" & vbNewLine & "学生证：2.00元；", form.txtResult.Text)
            ' With every scheme in one route, each entry still shows its own scheme alone.
            Dim shown = form.txtResult.Text
            Dim found = CType(GetType(frmMain).GetNestedType("ProFunction", BindingFlags.NonPublic).GetField("dir").GetValue(Nothing), BaiduMapAPI.Direction.DirectionResults)
            ' Moves every scheme of the stored result into one route, through the private shared
            ' field that holds the last route lookup.
            found.result.routes = {New BaiduMapAPI.Direction._routes With {.scheme = found.result.routes.SelectMany(Function(route) route.scheme).ToList()}}
            ' Selecting another entry first makes the next selection raise its change event and
            ' redraw the text.
            form.lstPaths.SelectedIndex = 0
            form.lstPaths.SelectedItem = "地铁4号线|地铁2号线|"
            Assert.Equal(shown, form.txtResult.Text)
        End Using
    End Sub

    <Fact>
    Public Sub BusPlanTwoRepricesChosenRoute()
        Using form = LookUpRoutes("公主坟", "四惠")
            form.lstPaths.SelectedItem = "1路|"
            Assert.Contains("总票价(无折扣)：2元；" & vbNewLine & "公交卡：2.00元；" & vbNewLine & "学生证：1.00元；", form.txtResult.Text)
            form.cmbBus.SelectedIndex = 1
            Assert.Contains("总票价(无折扣)：3元；" & vbNewLine & "公交卡：1.50元；" & vbNewLine & "学生证：0.75元；", form.txtResult.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ClosingDuringLookupEndsItsThread()
        Dim form As New frmMain
        form.Show()
        form.txtFrom.Text = "西单"
        form.txtTo.Text = "前门"
        form.btnSUG.PerformClick()
        ' The lookup thread is read from its private field straight after the click, while it is
        ' still running.
        Dim lookup = CType(GetType(frmMain).GetField("td", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form), Threading.Thread)
        form.Close()
        Assert.True(lookup.Join(5000))
        ' A lookup left to finish by itself ends as plain Stopped; an aborted one keeps an abort flag.
        Assert.NotEqual(Threading.ThreadState.Stopped, lookup.ThreadState)
    End Sub
End Class
