Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test makes its own frmMain and disposes of it. The assembly attribute above stops xUnit
''' from running test classes in parallel, so forms and the global proxy set in LookupTests are
''' never in use by two tests at once.
''' </summary>
Public Class FormTests

    ''' <summary>
    ''' Show raises the form's Load handling and DoEvents lets queued window messages run, so the
    ''' start-up state is in place before any assert reads it.
    ''' </summary>
    Private Shared Function ShownForm() As frmMain
        Dim form As New frmMain
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    <Fact>
    Public Sub StartShowsTitlePlanOneTipsAndLockedButtons()
        Using form = ShownForm()
            Assert.Equal("北京公交花费预算", form.Text)
            Assert.Equal("方案一", form.cmbBus.Text)
            Assert.Equal("方案一", form.cmbSub.Text)
            Assert.StartsWith("公交收费方案：起步5公里内每人次1元", form.txtTips.Text)
            Assert.EndsWith("地铁收费方案：起步3公里内每人次2元，3-6公里每人次3元，6-18公里每6公里加1元，18-42公里每12公里加1元，42公里以上每18公里加1元，不封顶。", form.txtTips.Text)
            Assert.False(form.btnSUG.Enabled)
            Assert.False(form.btnDir.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub PlanTwoPutsItsRulesIntoTips()
        Using form = ShownForm()
            ' Setting SelectedIndex raises the change event at once, so the tips are rewritten
            ' before the next line reads them; the subway part keeps plan one until cmbSub changes
            ' too.
            form.cmbBus.SelectedIndex = 1
            Assert.StartsWith("公交收费方案：起步10公里内每人次2元", form.txtTips.Text)
            Assert.Contains("地铁收费方案：起步3公里内", form.txtTips.Text)
            form.cmbSub.SelectedIndex = 1
            Assert.EndsWith("地铁收费方案：起步6公里内每人次3元，6-12公里每人次4元，12-32公里每10公里加1元，32公里以上每20公里加1元，不封顶。", form.txtTips.Text)
        End Using
    End Sub

    <Fact>
    Public Sub PlaceLookupNeedsBothPlaces()
        Using form = ShownForm()
            form.txtFrom.Text = "西单"
            Assert.False(form.btnSUG.Enabled)
            form.txtTo.Text = "前门"
            Assert.True(form.btnSUG.Enabled)
            form.txtFrom.Text = ""
            Assert.False(form.btnSUG.Enabled)
        End Using
    End Sub

    ''' <summary>
    ''' The arguments are line type, plan index, kilometres and expected yuan; rows sit on both
    ''' sides of a step, e.g. subway plan one gives 5 for 29 km and 6 for 30 km, as 18-42 km adds 1
    ''' per 12 km.
    ''' </summary>
    <Theory>
    <InlineData(0, 0, 4, 1), InlineData(0, 0, 14, 1), InlineData(0, 0, 15, 2)>
    <InlineData(0, 1, 9, 2), InlineData(0, 1, 14, 2), InlineData(0, 1, 15, 3)>
    <InlineData(1, 0, 2, 2), InlineData(1, 0, 6, 3), InlineData(1, 0, 12, 4), InlineData(1, 0, 18, 5)>
    <InlineData(1, 0, 29, 5), InlineData(1, 0, 30, 6), InlineData(1, 0, 59, 7), InlineData(1, 0, 60, 8)>
    <InlineData(1, 1, 5, 3), InlineData(1, 1, 6, 4), InlineData(1, 1, 12, 4), InlineData(1, 1, 22, 5)>
    <InlineData(1, 1, 32, 6), InlineData(1, 1, 51, 6), InlineData(1, 1, 52, 7), InlineData(2, 0, 5, 0)>
    Public Sub TransRateFollowsThePlans(type As Byte, mode As Byte, km As Integer, yuan As Integer)
        Dim transRate = GetType(frmMain).GetMethod("TransRate", BindingFlags.NonPublic Or BindingFlags.Instance)
        Using form As New frmMain
            Assert.Equal(yuan, transRate.Invoke(form, New Object() {type, mode, km}))
        End Using
    End Sub
End Class
