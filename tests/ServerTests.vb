Imports System.Reflection

' The login and clear-log jobs against the SQL Server stand-in that run.sh starts on port 1433, whose
' data folder RENMETIA_DATA names: each test writes the databases it needs there.
Public Class ServerTests
    ReadOnly Data As String = Environment.GetEnvironmentVariable("RENMETIA_DATA")

    ' The system and sample databases and the given ones, each file 8 KB of records and 8 KB free.
    Sub Arrange(ParamArray user As String())
        For Each f In Directory.GetFiles(Data)
            File.Delete(f)
        Next
        Dim records(16383) As Byte
        For i = 0 To 8191
            records(i) = 7
        Next
        For Each db In {"master", "model", "msdb", "tempdb", "Northwind", "pubs"}.Concat(user)
            File.WriteAllBytes(Path.Combine(Data, db & ".mdf"), records)
            File.WriteAllBytes(Path.Combine(Data, db & "_log.ldf"), records)
        Next
        File.WriteAllText(Path.Combine(Data, "logins.txt"), "sa secret" & vbLf)
    End Sub

    ' Logs in with 登陆服务器 (a SQL login when a password is given) and gives back its message.
    Function LogIn(f As MainForm, Optional password As String = Nothing) As String
        If password IsNot Nothing Then
            f.Invoke(Sub()
                         f.sqlys.Checked = True
                         f.sqlpass.Text = password
                     End Sub)
        End If
        f.BeginInvoke(New MethodInvoker(AddressOf f.Button1.PerformClick))
        Dim message = Ui.CloseMessage()
        ' The handler goes on after its message box, and turns Button1 on again when it ends.
        Do Until CBool(f.Invoke(Function() f.Button1.Enabled))
            Thread.Sleep(50)
        Loop
        Return message
    End Function

    ' Clicks 清理日志文件, closes its warning, and gives back ClearRun's message once its thread ends.
    Function ClearLog(f As MainForm) As String
        f.BeginInvoke(New MethodInvoker(AddressOf f.Button2.PerformClick))
        Assert.StartsWith("数据库日志清理所需时间", Ui.CloseMessage())
        Dim message = Ui.CloseMessage()
        CType(GetType(MainForm).GetField("ClearThread", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f), Thread).Join(10000)
        Return message
    End Function

    Function Listed(f As MainForm) As String()
        Return CType(f.Invoke(Function() f.SqlList.Items.Cast(Of String)().ToArray()), String())
    End Function

    <Fact>
    Sub SqlLoginListsUserDatabasesOnly()
        Arrange("Sales", "archive")
        Dim f = Ui.OpenMain()
        Assert.Equal("数据库连接成功!请选择数据库!", LogIn(f, "secret"))
        Assert.Equal({"archive", "Sales"}, Listed(f))
        Assert.True(CBool(f.Invoke(Function() f.SqlList.SelectedIndex = 0 And f.Button2.Enabled)))
        Ui.CloseForm(f)
    End Sub

    <Fact>
    Sub WindowsLoginListsUserDatabases()
        Arrange("Sales")
        Dim f = Ui.OpenMain()
        Assert.Equal("数据库连接成功!请选择数据库!", LogIn(f))
        Assert.Equal({"Sales"}, Listed(f))
        Ui.CloseForm(f)
    End Sub

    <Fact>
    Sub ClearingEmptiesTheChosenLogAndShrinksItsDatabase()
        ' "]" in a name must reach the server quoted as "]]".
        Arrange("Sales", "Stock]1")
        Dim f = Ui.OpenMain()
        LogIn(f)
        f.Invoke(Sub() f.SqlList.SelectedIndex = 1)
        Assert.Equal("成功!日志清除完毕!", ClearLog(f))
        Assert.Equal(0, New FileInfo(Path.Combine(Data, "Stock]1_log.ldf")).Length)
        Assert.Equal(8192, New FileInfo(Path.Combine(Data, "Stock]1.mdf")).Length)
        Assert.Equal(16384, New FileInfo(Path.Combine(Data, "Sales_log.ldf")).Length)
        Assert.False(CBool(f.Invoke(Function() f.Button2.Enabled)))
        Ui.CloseForm(f)
    End Sub

    <Fact>
    Sub LoginFailuresAndNoDatabaseHaveTheirMessages()
        Arrange()
        Dim f = Ui.OpenMain()
        Assert.StartsWith("数据库连接失败!错误信息:Login failed for user 'sa'.", LogIn(f, "wrong"))
        Assert.Empty(Listed(f))
        Assert.Equal("数据库连接成功!暂无可用数据库目录!", LogIn(f, "secret"))
        Assert.False(CBool(f.Invoke(Function() f.Button2.Enabled)))
        Ui.CloseForm(f)
    End Sub

    <Fact>
    Sub ClearingARemovedDatabaseFailsAndTurnsTheButtonOnAgain()
        Arrange("Sales")
        Dim f = Ui.OpenMain()
        LogIn(f)
        ' The button may be changed only on the form's own thread.
        Dim offThread = False
        AddHandler f.Button2.EnabledChanged, Sub() offThread = offThread Or f.InvokeRequired
        File.Delete(Path.Combine(Data, "Sales.mdf"))
        Assert.StartsWith("数据库清理日志失败,错误信息:Database 'Sales' does not exist.", ClearLog(f))
        Assert.True(CBool(f.Invoke(Function() f.Button2.Enabled)))
        Assert.False(offThread)
        Ui.CloseForm(f)
    End Sub
End Class
