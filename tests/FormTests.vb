<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test drives forms through Ui on their own STA threads, and the assembly setting above stops
''' tests from running at once.
''' </summary>
Public Class FormTests
    <Fact>
    Sub StartOpensMainFormAndASecondStartShowsRunExit()
        Ui.Start(AddressOf Program.Main)
        Dim main = Ui.WaitForm(Of MainForm)()
        ' A second Program.Main while MainForm is open is expected to show RunExit instead of
        ' another MainForm.
        Ui.Start(AddressOf Program.Main)
        Dim notice = Ui.WaitForm(Of RunExit)()
        Assert.Equal("系统中已经有一个相同的副本正在运行", notice.Label1.Text)
        Ui.CloseForm(notice)
        Ui.CloseForm(main)
    End Sub

    <Fact>
    Sub SecondCopyExitButtonEndsWithCodeOne()
        ' Ui.Main turns an unhandled crash into exit code 3, so code 1 can only come from the
        ' program.
        Assert.Equal(1, Ui.RunChild("second"))
    End Sub

    <Theory>
    <InlineData("menu")>
    <InlineData("escape")>
    Sub ExitEndsWithCodeOne(way As String)
        ' "menu" clicks MenuItem9, and "escape" hands Esc to the form's CancelButton.
        Assert.Equal(1, Ui.RunChild(way))
    End Sub

    <Fact>
    Sub LoginTypeTurnsUserAndPasswordOnAndOff()
        Dim f = Ui.OpenMain()
        ' Invoke runs the checks on the form's thread and passes a failed assertion back here.
        f.Invoke(Sub()
                     f.sqlys.Checked = True
                     Assert.True(f.sqluser.Enabled And f.sqlpass.Enabled)
                     f.sqlyw.Checked = True
                     Assert.False(f.sqluser.Enabled Or f.sqlpass.Enabled)
                 End Sub)
        Ui.CloseForm(f)
    End Sub

    <Fact>
    Sub HelpItemsShowTheirMessages()
        Dim f = Ui.OpenMain()
        ' BeginInvoke is used because the click waits in its message box until Ui.CloseMessage, on
        ' this thread, closes it.
        f.BeginInvoke(New MethodInvoker(AddressOf f.MenuItem3.PerformClick))
        Assert.StartsWith("暂无帮助", Ui.CloseMessage())
        f.BeginInvoke(New MethodInvoker(AddressOf f.MenuItem4.PerformClick))
        Assert.Equal("当前为最新版本!", Ui.CloseMessage())
        Ui.CloseForm(f)
    End Sub
End Class
