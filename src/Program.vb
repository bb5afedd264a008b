Friend Module Program
    <STAThread()>
    Public Sub Main()
        Dim createdNew As Boolean = False
        ' createdNew comes back False when this named mutex already exists, meaning another copy
        ' runs.
        Dim md As New System.Threading.Mutex(True, "VelbeFen", createdNew)
        If Not createdNew Then
            Application.Run(New RunExit)
        Else
            Application.Run(New MainForm)
        End If
        ' Keeps md alive while a form runs, so the collector does not release the mutex early.
        GC.KeepAlive(md)
    End Sub
End Module
