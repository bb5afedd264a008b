' Lists the user databases on a SQL Server host and, for the one picked, runs a log backup
' followed by a database shrink. Button1 builds a connection string from the login controls, reads
' every database name from master..sysdatabases into SqlList, and enables Button2 only when at
' least one name remains. Button2 then starts ClearRun on its own thread, which reads the controls
' again through Invoke, runs both statements in one command, and reports the result. SqlConn and
' ClearThread are shared between the click handlers and that thread.
Option Explicit On 
Imports System.Data.SqlClient

Public Class MainForm

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#Region "全局变量"
    ''' <summary>
    ''' WindowsConnFormat is used for Windows login and SqlConnFormat for SQL login. SqlConn holds
    ''' the string last built.
    ''' </summary>
    Dim WindowsConnFormat As String = "Persist Security Info=False;Integrated Security=SSPI;server={0};"
    ''' <summary>
    ''' The placeholder order is host, user, password, matching the Format call in Button1_Click;
    ''' host db1, user u1 and password p1 give Server=db1;User id=u1;Pwd=p1;.
    ''' </summary>
    Dim SqlConnFormat As String = "Server={0};User id={1};Pwd={2};"
    Dim SqlConn As String = "Server={0};User id={1};Pwd={2};"
    Dim ClearThread As System.Threading.Thread = Nothing
#End Region

    ''' <summary>
    ''' Both buttons are turned off while listing, so no clear can start from a half-filled list.
    ''' Button1 always comes back on at the end, but Button2 only when the list is not empty.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Button1.Enabled = False
        Button2.Enabled = False
        If sqlyw.Checked = True Then
            SqlConn = String.Format(WindowsConnFormat, sqlhost.Text)
        Else
            SqlConn = String.Format(SqlConnFormat, sqlhost.Text, sqluser.Text, sqlpass.Text)
        End If
        SqlList.Items.Clear()
        Try
            Using sqlc As New SqlConnection(SqlConn)
                Dim SqlComm As New SqlCommand("select name from master..sysdatabases order by name asc", sqlc)
                sqlc.Open()
                sqlc.ChangeDatabase("master")
                Dim SqlR As SqlDataReader = SqlComm.ExecuteReader()
                Dim DbName As String
                Do While SqlR.Read()
                    DbName = SqlR("name")
                    If Not DbName Is Nothing Then
                        ' The empty Then branch drops the six named databases. Every other
                        ' non-null name is added, in the ascending order the query returns.
                        If DbName = "master" Or DbName = "msdb" Or DbName = "tempdb" Or DbName = "model" Or DbName = "Northwind" Or DbName = "pubs" Then Else SqlList.Items.Add(DbName)
                    End If
                Loop
                sqlc.Close()
                SqlComm.Dispose()
            End Using
            SqlList.Enabled = True
            ' With no listed database Button2 stays disabled, so ClearRun cannot start.
            If SqlList.Items.Count > 0 Then
                SqlList.SelectedIndex = 0
                MessageBox.Show("数据库连接成功!请选择数据库!")
                Button2.Enabled = True
            Else
                MessageBox.Show("数据库连接成功!暂无可用数据库目录!")
            End If
        Catch ex As Exception
            MessageBox.Show("数据库连接失败!错误信息:" & ex.Message)
        End Try
        Button1.Enabled = True
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ' An empty selection stops here, before any message or thread.
        If SqlList.Text.Equals(String.Empty) Or SqlList.Text.Equals("") Then
            MessageBox.Show("请选择数据库!")
        Else

            Application.DoEvents()
            MessageBox.Show("数据库日志清理所需时间,根据数据大小而定!" _
                            + vbLf + "请勿在清理日志运行时强行关闭程序,以免造成数据库不可预料的错误!")
            Application.DoEvents()
            ' Button2 is turned off before the thread starts, so a second click cannot start
            ' another clear while this one runs.
            Button2.Enabled = False
            Application.DoEvents()
            NowMeg.Text = "开始清理日志.."
            Application.DoEvents()
            ' The command runs off the form's thread so the window keeps drawing during a long
            ' shrink.
            ClearThread = New System.Threading.Thread(AddressOf ClearRun)
            ClearThread.Start()
        End If
    End Sub

    Private Sub ClearRun()
        ' The connection string is rebuilt from the current controls, so host or login edits made
        ' after listing apply here. The controls are read on the form's own thread.
        Dim DbName As String = Nothing
        Me.Invoke(New MethodInvoker(Sub()
                                        If sqlyw.Checked = True Then
                                            SqlConn = String.Format(WindowsConnFormat, sqlhost.Text)
                                        Else
                                            SqlConn = String.Format(SqlConnFormat, sqlhost.Text, sqluser.Text, sqlpass.Text)
                                        End If
                                        DbName = SqlList.Text
                                    End Sub))
        Dim sqlc As New SqlConnection(SqlConn)
        Dim sqlcom As New SqlCommand()
        sqlcom.Connection = sqlc
        sqlcom.CommandType = CommandType.Text
        ' The timeout is in seconds: 99999 s is about 27.8 hours, so a large shrink is not cut
        ' short by the command timeout.
        sqlcom.CommandTimeout = 99999
        ' Each ] in the name is doubled so it stays inside the bracket quoting; a]b becomes
        ' [a]]b]. The log backup runs first, then the shrink with target 0, in one batch.
        sqlcom.CommandText = "BACKUP LOG [" & DbName.Replace("]", "]]") & _
        "] WITH NO_LOG;DBCC SHRINKDATABASE ([" & DbName.Replace("]", "]]") & "],0);"
        Try
            sqlcom.Connection.Open()
            sqlcom.ExecuteNonQuery()
            sqlcom.Connection.Close()
            MessageBox.Show("成功!日志清除完毕!")
        Catch ex As Exception
            MessageBox.Show("数据库清理日志失败,错误信息:" & ex.Message)
            ' Button2 is enabled again only on failure. After success it stays off until a new
            ' login lists databases. It is changed on the form's own thread.
            Me.Invoke(New MethodInvoker(Sub() Button2.Enabled = True))
        End Try
        ' Reached on both the success and the failure path, so the connection and command are
        ' released either way.
        sqlc.Dispose()
        sqlcom.Dispose()
        ClearThread.Abort()
    End Sub

    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click
        ' Environment.Exit ends the whole process with code 1 and does not wait for a clear that
        ' may still be running.
        System.Environment.Exit(1)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        System.Environment.Exit(1)
    End Sub

    ''' <summary>
    ''' sqlys turns the user and password fields on, which the SQL-login format fills.
    ''' </summary>
    Private Sub sqlys_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sqlys.CheckedChanged
        sqlpass.Enabled = True
        sqluser.Enabled = True
    End Sub

    ''' <summary>
    ''' sqlyw turns them off, since the Windows-login format uses only the host.
    ''' </summary>
    Private Sub sqlyw_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles sqlyw.CheckedChanged
        sqlpass.Enabled = False
        sqluser.Enabled = False
    End Sub

    Private Sub MenuItem8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem8.Click
        System.Diagnostics.Process.Start("www.logtool.example")
    End Sub

    Private Sub MenuItem4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem4.Click
        MessageBox.Show("当前为最新版本!")
    End Sub

    Private Sub MenuItem3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem3.Click
        MessageBox.Show("暂无帮助,请有任何问题或者意见提交,请访问官方网站http://www.logtool.example!")
    End Sub
End Class
