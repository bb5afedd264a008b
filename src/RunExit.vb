''' <summary>
''' Shown instead of MainForm when another instance holds the mutex; its button ends the process.
''' </summary>
Public Class RunExit

#Region " Windows 窗体设计器生成的代码 "

    Public Sub New()
        MyBase.New()

        '该调用是 Windows 窗体设计器所必需的。
        InitializeComponent()

        '在 InitializeComponent() 调用之后添加任何初始化

    End Sub

#End Region

    Private Sub Button1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Ends the process with exit code 1.
        System.Environment.Exit(1)
    End Sub
End Class
