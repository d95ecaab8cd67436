' Looks up origin and destination suggestions and then transit directions in one fixed city
' through the Baidu Map API, lists each returned scheme, and prices the selected scheme under the
' chosen bus and subway fare rules. Each button click copies its inputs into shared ProFunction
' fields and starts a worker thread, which calls the API and sends its control updates back
' through Invoke and updateCtrl. The direction result stays in ProFunction.dir, so ShowResult can
' reprice it whenever the path or either fare combo box changes. Suggestions must be fetched
' first, because directions use the names picked in lstFrom and lstTo.
Imports BaiduMapAPI
Imports System.Text.RegularExpressions


Public Class frmMain
    ''' <summary>
    ''' Holds the API settings and the fare-rule texts shown in txtTips, plus shared fields that
    ''' carry inputs from the UI thread to the workers and carry Request_DIR's result to ShowResult.
    ''' </summary>
    Private Structure ProFunction
        Public Const ak As String = "YOUR_BAIDU_AK"  '百度API接口
        Public Const city As String = "北京"
        Public Const TitleB As String = "公交收费方案"
        Public Const TitleS As String = "地铁收费方案"

        Public Const BusA As String = "起步5公里内每人次1元，以后每增加10公里加价1元;取消一卡通普通卡刷卡优惠，学生卡刷卡5折优惠。"
        Public Const BusB As String = "起步10公里内每人次2元，以后每增加5公里加价1元;一卡通普通卡刷卡实行5折优惠，学生卡刷卡实行2.5折优惠。"
        Public Const SubA As String = "起步3公里内每人次2元，3-6公里每人次3元，6-18公里每6公里加1元，18-42公里每12公里加1元，42公里以上每18公里加1元，不封顶。"
        Public Const SubB As String = "起步6公里内每人次3元，6-12公里每人次4元，12-32公里每10公里加1元，32公里以上每20公里加1元，不封顶。"

        Public Shared dir As Direction.DirectionResults
        ''' <summary>
        ''' Set on the UI thread just before a worker starts; the worker reads these instead of
        ''' touching the controls.
        ''' </summary>
        Public Shared txtFrom As String
        Public Shared txtTo As String
    End Structure

    Const LB_ITEMFROMPOINT = &H1A9 '=425

    Private Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hwnd As IntPtr, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    ''' <summary>
    ''' Holds the most recently started worker; FormClosing aborts it if it is still running.
    ''' </summary>
    Dim td As Threading.Thread
    ''' <summary>
    ''' Disables both search buttons; they are turned back on by TextBox_TextChanged,
    ''' lst_SelectedIndexChanged or updateCtrl case 3.
    ''' </summary>
    Private Sub LockBtn(ByVal mode As Boolean)
        btnDir.Enabled = False
        btnSUG.Enabled = False
    End Sub

    Private Delegate Sub voiddelegate(ByVal text As String, ByVal index As Byte)

    ''' <summary>
    ''' Runs on the UI thread via Invoke from the workers. Index 0 and 1 add a suggestion to lstFrom
    ''' or lstTo, matching the loop counter in Request_SUG; 2 adds a scheme line to lstPaths; 3 and
    ''' 4 convert the text to Boolean, so workers pass "True" to re-enable the suggestion button or
    ''' both group boxes.
    ''' </summary>
    Private Sub updateCtrl(ByVal text As String, ByVal Index As Byte)
        Select Case Index
            Case 0 : Me.lstFrom.Items.Add(text)
            Case 1 : Me.lstTo.Items.Add(text)
            Case 2 : Me.lstPaths.Items.Add(text)
            Case 3 : Me.btnSUG.Enabled = text
            Case 4 : Me.GroupBox1.Enabled = text : Me.GroupBox2.Enabled = text
        End Select
    End Sub

    Private Sub TextBox_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtTo.TextChanged, txtFrom.TextChanged
        ' VB treats a string compared with Nothing as empty, so the suggestion button is on only
        ' when both boxes hold text.
        If Me.txtFrom.Text <> Nothing And Me.txtTo.Text <> Nothing Then
            If Me.btnSUG.Enabled = False Then Me.btnSUG.Enabled = True
        Else
            If Me.btnSUG.Enabled = True Then Me.btnSUG.Enabled = False
        End If
    End Sub

    Private Sub lst_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstFrom.SelectedIndexChanged, lstTo.SelectedIndexChanged
        ' Directions need both a chosen origin and a chosen destination, so btnDir follows both
        ' selections.
        If lstFrom.SelectedIndex <> -1 And lstTo.SelectedIndex <> -1 Then
            If Me.btnDir.Enabled = False Then Me.btnDir.Enabled = True
        Else
            If Me.btnDir.Enabled = True Then Me.btnDir.Enabled = False
        End If
        ' The tooltip shows the full selected name, which may be wider than the list.
        ToolTip1.SetToolTip(DirectCast(sender, Windows.Forms.Control), CStr(sender.selectedItem))
    End Sub

    Private Sub frmMain_FormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A still-running worker is stopped so it does not keep calling Invoke on the closing
        ' form.
        If td IsNot Nothing Then
            If td.IsAlive Then
                td.Abort()
            End If
        End If
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Setting each combo index raises cmb_SelectedIndexChanged, which fills txtTips with the
        ' default fare rules.
        LockBtn(False)
        Me.cmbBus.SelectedIndex = 0
        Me.cmbSub.SelectedIndex = 0
    End Sub

    Private Sub btnSUG_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSUG.Click
        LockBtn(False)
        ' The worker reads these shared fields, not the text boxes, so the values must be copied
        ' before Start.
        ProFunction.txtFrom = Me.txtFrom.Text
        ProFunction.txtTo = Me.txtTo.Text
        Me.lstFrom.Items.Clear()
        Me.lstTo.Items.Clear()
        td = New Threading.Thread(AddressOf Request_SUG)
        td.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. Results are listed only when both lookups return status 0;
    ''' otherwise one message box shows both statuses. Either way, the suggestion button is
    ''' re-enabled at the end through updateCtrl case 3.
    ''' </summary>
    Private Sub Request_SUG()
        Dim suggestion(1) As PlaceSuggestion.SuggestionResults

        Dim sgt As New PlaceSuggestion
        suggestion(0) = sgt.GetSuggestion(ProFunction.ak, ProFunction.txtFrom, ProFunction.city)
        suggestion(1) = sgt.GetSuggestion(ProFunction.ak, ProFunction.txtTo, ProFunction.city)
        If suggestion(0).status = 0 And suggestion(1).status = 0 Then
            ' i is a Byte to fit the delegate's index parameter, so 0 fills lstFrom and 1 fills
            ' lstTo.
            For i As Byte = 0 To 1
                If suggestion(i).result.Count > 0 Then
                    For Each r As PlaceSuggestion.Suggestion In suggestion(i).result
                        Me.Invoke(New voiddelegate(AddressOf updateCtrl), r.name, i)
                    Next
                End If
            Next
        Else
            MsgBox("【错误信息】" + vbNewLine + "连接错误(检索起点)：" & suggestion(0).status & "," & suggestion(0).message + vbNewLine + "连接错误(检索终点)：" & suggestion(1).status & "," & suggestion(1).message, MsgBoxStyle.OkOnly, "检索地点失败")
        End If
        Me.Invoke(New voiddelegate(AddressOf updateCtrl), "True", CByte(3))

    End Sub

    Private Sub btnDir_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDir.Click
        ' The group boxes stay disabled until Request_DIR calls updateCtrl case 4.
        Me.GroupBox1.Enabled = False
        Me.GroupBox2.Enabled = False
        ' A ListBox's Text is its selected item, so the chosen suggestion names, not the typed
        ' text, are sent to the direction request.
        ProFunction.txtFrom = Me.lstFrom.Text
        ProFunction.txtTo = Me.lstTo.Text
        Me.lstPaths.Items.Clear()
        Me.txtResult.Text = Nothing
        td = New Threading.Thread(AddressOf Request_DIR)
        td.Start()
    End Sub

    ''' <summary>
    ''' Runs on the worker thread and stores the result in ProFunction.dir for ShowResult. It adds
    ''' one lstPaths line per scheme, walking routes and then schemes in the same order ShowResult
    ''' uses to find the selection.
    ''' </summary>
    Private Sub Request_DIR()
        Dim dir As New Direction
        ProFunction.dir = dir.GetDirection(ProFunction.ak, ProFunction.txtFrom, ProFunction.txtTo, ProFunction.city)

        If ProFunction.dir.status = 0 Then '无错误

            Try
                Dim routeText As String
                For Each route As Direction._routes In ProFunction.dir.result.routes
                    For Each scheme As Direction._scheme In route.scheme
                        routeText = Nothing
                        ' Only the first alternative, steps(0), of each step group is used.
                        ' Walking legs become 步行 and other legs show the vehicle name, with legs
                        ' separated by |.
                        For Each steps As IList(Of Direction._steps) In scheme.steps
                            If steps(0).vehicle Is Nothing Then
                                routeText = routeText & "步行" & "|"
                            Else
                                ' Takes the alternative line named after 或 just before ")<"; an
                                ' instruction containing "(或2路)<" gives "2路", which is appended as
                                ' "(或2路)". A failed Match has an empty value, so it compares equal
                                ' to Nothing.
                                Dim reg As New System.Text.RegularExpressions.Regex("(?<=或)\S+(?=\)\<)", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
                                Dim matchstr As System.Text.RegularExpressions.Match = reg.Match(steps(0).stepInstruction)
                                If matchstr.ToString() <> Nothing Then
                                    routeText = routeText & steps(0).vehicle.name & "(或" & matchstr.ToString() & ")" & "|"
                                Else
                                    routeText = routeText & steps(0).vehicle.name & "|"
                                End If
                            End If
                        Next
                        Me.Invoke(New voiddelegate(AddressOf updateCtrl), routeText, CByte(2))
                    Next
                Next
            Catch ex As Exception
                MsgBox("【错误信息】" + vbNewLine + "检索错误：无法找到对应的线路。", MsgBoxStyle.OkOnly, "检索路径失败")
            End Try

        Else '有错误
            MsgBox("【错误信息】" + vbNewLine + "连接错误)：" & ProFunction.dir.status & "," & ProFunction.dir.message, MsgBoxStyle.OkOnly, "检索路径失败")
        End If

        ' Runs after both branches, so the group boxes are always re-enabled.
        Me.Invoke(New voiddelegate(AddressOf updateCtrl), "True", CByte(4))
    End Sub

    ''' <summary>
    ''' Does nothing until a result exists and both fare rules and a path are selected. It strips
    ''' markup from each step's instruction, prices each leg with TransRate, and appends the legs
    ''' and totals to txtResult.
    ''' </summary>
    Private Sub ShowResult()
        If ProFunction.dir IsNot Nothing And Me.cmbSub.SelectedIndex > -1 And Me.cmbBus.SelectedIndex > -1 And Me.lstPaths.SelectedIndex > -1 Then
            Dim ListString As String
            ' Metres of subway riding joined by in-station transfers, charged as one trip; as a
            ' local it starts at 0 on each call.
            Dim shiftD As Integer '转乘距离'
            Dim rateS As String '票价信息'
            Dim rate As Integer '票价'
            Me.txtResult.Text = ""
            ' TotalB(0) accumulates the transit-card discount and TotalB(1) the student discount.
            ' Only bus-priced legs add to them, so subway fares get no discount in the totals.
            Dim TotalB(1) As Single
            Dim scheme As Direction._scheme

            ' The list holds one entry per scheme, in routes order, so the selected index counts
            ' schemes across all routes and that one scheme is printed.
            For Each scheme In ProFunction.dir.result.routes.SelectMany(Function(route) route.scheme).Skip(Me.lstPaths.SelectedIndex).Take(1)
                ListString = Nothing
                Dim totalFare As Integer = 0
                Dim stepIndex As Byte = 0

                TotalB(0) = 0   '清零'
                TotalB(1) = 0   '清零'

                For Each steps As IList(Of Direction._steps) In scheme.steps
                    rateS = steps(0).stepInstruction
                    ' Removes font colour tags and bold tags so the instruction reads as plain
                    ' text; the same stripping is applied to the next step below.
                    Dim reg As New Regex("\<font color\=""#\w{6}"">", RegexOptions.IgnoreCase)
                    For Each fontTag In reg.Matches(steps(0).stepInstruction)
                        rateS = rateS.Replace(fontTag.ToString, "")
                    Next
                    reg = New Regex("\</font>", RegexOptions.IgnoreCase)
                    For Each fontTag In reg.Matches(steps(0).stepInstruction)
                        rateS = rateS.Replace(fontTag.ToString, "")
                    Next
                    rateS = rateS.Replace("<b>", "")
                    rateS = rateS.Replace("</b>", "")

                    If steps(0).vehicle Is Nothing Then  '步行'
                        rateS = rateS & vbNewLine
                    Else
                        If steps(0).vehicle.type = 0 Then  '公交'
                            ' Distance is in metres; integer division truncates to whole
                            ' kilometres, so 14800 m is priced as 14.
                            rate = TransRate(steps(0).vehicle.type, Me.cmbBus.SelectedIndex, steps(0).distance \ 1000)
                            ' Bus rule A gives no card discount and half price for students; for a
                            ' 2-yuan fare the card pays 2, the student pays 1, and TotalB(1) gains
                            ' 1.
                            If Me.cmbBus.SelectedIndex = 0 Then  '方案一'
                                TotalB(1) = TotalB(1) + (rate / 2)
                                rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "票价(无折扣)：" & rate & "元；" & vbNewLine & "一卡通：" & rate & "元；" & vbNewLine & "学生卡：" & FormatNumber(rate / 2, 2) & "元；" & vbNewLine
                            Else
                                ' Bus rule B gives half price by card and quarter price for
                                ' students; for a 2-yuan fare the card pays 1 (TotalB(0) gains 1)
                                ' and the student pays 0.5 (TotalB(1) gains 1.5).
                                TotalB(0) = TotalB(0) + (rate / 2)
                                TotalB(1) = TotalB(1) + (rate / 4 * 3)
                                rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "票价(无折扣)：" & rate & "元；" & vbNewLine & "一卡通：" & FormatNumber(rate / 2, 2) & "元；" & vbNewLine & "学生卡：" & FormatNumber(rate / 4, 2) & "元；" & vbNewLine
                            End If
                        ElseIf steps(0).vehicle.type = 1 Then  '地铁'
                            ' stepIndex points at the current step, so the next step can be read.
                            If scheme.steps.Count > stepIndex + 1 Then  '判断是否最后一段'
                                '判断下段是否地铁换乘'
                                Dim tmp As String
                                ' Reads the following step so an in-station transfer can be
                                ' detected before this leg is priced.
                                tmp = scheme.steps(stepIndex + 1)(0).stepInstruction
                                reg = New Regex("\<font color\=""#\w{6}"">", RegexOptions.IgnoreCase)
                                For Each fontTag In reg.Matches(scheme.steps(stepIndex + 1)(0).stepInstruction)
                                    tmp = tmp.Replace(fontTag.ToString, "")
                                Next
                                reg = New Regex("\</font>", RegexOptions.IgnoreCase)
                                For Each fontTag In reg.Matches(scheme.steps(stepIndex + 1)(0).stepInstruction)
                                    tmp = tmp.Replace(fontTag.ToString, "")
                                Next
                                tmp = tmp.Replace("<b>", "")
                                tmp = tmp.Replace("</b>", "")
                                ' When the next step is an in-station transfer, this leg's
                                ' distance is carried in shiftD and its fare is deferred, so rate
                                ' stays 0.
                                If (tmp.IndexOf("站内换乘") >= 0) Then  '地铁站内换乘'
                                    shiftD = shiftD + steps(0).distance
                                    rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "票价：待统计" & vbNewLine
                                Else
                                    ' The fare covers all carried distance at once; under rule A,
                                    ' 4 km, a transfer, then 5 km gives shiftD 9000, which is
                                    ' charged 3 yuan once instead of 3 plus 3.
                                    shiftD = shiftD + steps(0).distance
                                    rate = TransRate(steps(0).vehicle.type, Me.cmbSub.SelectedIndex, shiftD \ 1000)
                                    rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "总距离：" & FormatNumber(shiftD / 1000, 3) & "公里；" & vbNewLine & "票价：" & rate & "元" & vbNewLine
                                    shiftD = 0
                                End If
                            Else
                                ' On the last step, distance carried from earlier transfers is
                                ' added in and charged together.
                                If shiftD <> 0 Then  '最后一段是换乘，判断是否计费'
                                    shiftD = shiftD + steps(0).distance
                                    rate = TransRate(steps(0).vehicle.type, Me.cmbSub.SelectedIndex, shiftD \ 1000)
                                    rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "总距离：" & FormatNumber(shiftD / 1000, 3) & "公里；" & vbNewLine & "票价：" & rate & "元" & vbNewLine
                                    shiftD = 0
                                Else
                                    rate = TransRate(steps(0).vehicle.type, Me.cmbSub.SelectedIndex, steps(0).distance \ 1000)
                                    rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "总距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "票价：" & rate & "元" & vbNewLine
                                End If
                            End If
                        Else

                            ' Any other vehicle type is priced with the bus rule and discounted
                            ' the same way.
                            rate = TransRate(0, Me.cmbBus.SelectedIndex, steps(0).distance \ 1000)
                            If Me.cmbBus.SelectedIndex = 0 Then  '方案一'
                                TotalB(1) = TotalB(1) + (rate / 2)
                                rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "票价(无折扣)：" & rate & "元；" & vbNewLine & "一卡通：" & rate & "元；" & vbNewLine & "学生卡：" & FormatNumber(rate / 2, 2) & "元；" & vbNewLine
                            Else
                                TotalB(0) = TotalB(0) + (rate / 2)
                                TotalB(1) = TotalB(1) + (rate / 4 * 3)
                                rateS = rateS & vbNewLine & "---" & vbNewLine & "距离：" & FormatNumber(steps(0).distance / 1000, 3) & "公里；" & vbNewLine & "票价(无折扣)：" & rate & "元；" & vbNewLine & "一卡通：" & FormatNumber(rate / 2, 2) & "元；" & vbNewLine & "学生卡：" & FormatNumber(rate / 4, 2) & "元；" & vbNewLine
                            End If

                        End If
                    End If

                    ' totalFare sums undiscounted fares. Resetting rate to 0 keeps walking and
                    ' deferred subway legs from adding a fare.
                    totalFare = totalFare + rate
                    ListString = ListString & rateS & vbNewLine & vbNewLine
                    stepIndex = stepIndex + 1
                    rate = 0
                Next
                ' Card and student totals are the undiscounted total minus TotalB(0) and TotalB(1)
                ' respectively.
                Me.txtResult.Text = Me.txtResult.Text & ListString & vbNewLine & "----------------" & vbNewLine & "总票价(无折扣)：" & totalFare & "元；" & vbNewLine & "公交卡：" & FormatNumber(totalFare - TotalB(0), 2) & "元；" & vbNewLine & "学生证：" & FormatNumber(totalFare - TotalB(1), 2) & "元；" & vbNewLine & vbNewLine & "===================="
            Next
        End If

    End Sub

    Private Sub lstPaths_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstPaths.SelectedIndexChanged
        ToolTip1.SetToolTip(DirectCast(sender, Windows.Forms.Control), CStr(sender.selectedItem))
        ' Selecting another scheme reprints its breakdown.
        ShowResult()
    End Sub

    ''' <summary>
    ''' Rebuilds the rule text from both combo boxes, then reprices the shown path so the new rule
    ''' applies immediately.
    ''' </summary>
    Private Sub cmb_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbBus.SelectedIndexChanged, cmbSub.SelectedIndexChanged
        Dim fareRule As String = ProFunction.TitleB & "："
        If Me.cmbBus.SelectedIndex = 0 Then
            fareRule = fareRule & ProFunction.BusA & vbNewLine & vbNewLine
        Else
            fareRule = fareRule & ProFunction.BusB & vbNewLine & vbNewLine
        End If

        fareRule = fareRule & ProFunction.TitleS & "："
        If Me.cmbSub.SelectedIndex = 0 Then
            fareRule = fareRule & ProFunction.SubA
        Else
            fareRule = fareRule & ProFunction.SubB
        End If

        Me.txtTips.Text = fareRule

        ShowResult()
    End Sub

    ''' <summary>
    ''' length is whole kilometres; Type 0 is bus and 1 is subway, and mode picks rule A or B. Any
    ''' other Type or mode returns the Integer default of 0.
    ''' </summary>
    Private Function TransRate(ByVal Type As Byte, ByVal mode As Byte, ByVal length As Integer) As Integer
        Select Case Type
            Case 0 '公交'
                Select Case mode
                    ' Rule A: 14 km gives 1 + 9\10 = 1 and 15 km gives 2. Rule B: 15 km gives 2 +
                    ' 5\5 = 3.
                    Case 0 : If length < 5 Then Return 1 Else Return 1 + (length - 5) \ 10
                    Case 1 : If length < 10 Then Return 2 Else Return 2 + (length - 10) \ 5
                End Select
            Case 1 '地铁'
                Select Case mode
                    Case 0 'A方案'
                        ' Subway rule A: 12 km gives 4, 18 km gives 5, 30 km gives 5 + 12\12 = 6,
                        ' and 60 km gives 7 + 18\18 = 8.
                        Select Case length
                            Case Is < 3 : Return 2
                            Case 3 To 6 : Return 3
                            Case 7 To 18 : Return 3 + ((length - 6) \ 6)
                            Case 19 To 42 : Return 5 + ((length - 18) \ 12)
                            Case Else : Return 7 + ((length - 42) \ 18)
                        End Select
                    Case 1 'B方案'
                        ' Subway rule B: 22 km gives 4 + 10\10 = 5, 32 km gives 6, and 52 km gives
                        ' 6 + 20\20 = 7.
                        Select Case length
                            Case Is < 6 : Return 3
                            Case 6 To 12 : Return 4
                            Case 13 To 32 : Return 4 + ((length - 12) \ 10)
                            Case Else : Return 6 + ((length - 32) \ 20)
                        End Select
                End Select
        End Select
    End Function
End Class
