Imports System.Reflection

' Drives the program's forms from a test: each form runs its own message loop on an STA thread, as
' Program.Main runs it, and the message boxes it shows are read and closed here.
Friend Module Ui
    ' A child process runs the program for the jobs that end it with Environment.Exit.
    <STAThread()>
    Function Main(args As String()) As Integer
        ' A crash must not pass for the program's own exit code 1.
        AddHandler AppDomain.CurrentDomain.UnhandledException, Sub() Environment.Exit(3)
        If args(0) = "second" Then
            Start(AddressOf Program.Main)
            WaitForm(Of MainForm)()
            OnForm(Of RunExit)(Sub(f) f.Button1.PerformClick())
        Else
            OnForm(Of MainForm)(Sub(f)
                                    If args(0) = "menu" Then
                                        f.MenuItem9.PerformClick()
                                    Else
                                        ' The form's own key handling hands Esc to its CancelButton.
                                        GetType(Form).GetMethod("ProcessDialogKey", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(f, {Keys.Escape})
                                    End If
                                End Sub)
        End If
        Program.Main()
        Return 0
    End Function

    Function RunChild(mode As String) As Integer
        Dim child = Process.Start(New ProcessStartInfo("mono", """" & New Uri(GetType(Ui).Assembly.CodeBase).LocalPath & """ " & mode) With {.UseShellExecute = False})
        Assert.True(child.WaitForExit(60000), "the program did not end")
        Return child.ExitCode
    End Function

    Sub Start(body As ThreadStart)
        Dim t As New Thread(body) With {.IsBackground = True}
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
    End Sub

    Function OpenMain() As MainForm
        Start(Sub() Application.Run(New MainForm))
        Return WaitForm(Of MainForm)()
    End Function

    Sub CloseForm(f As Form)
        f.Invoke(New MethodInvoker(AddressOf f.Close))
    End Sub

    ' Runs act on the form's own thread once a form of type T is open.
    Sub OnForm(Of T As Form)(act As Action(Of T))
        Start(Sub()
                  Dim f = WaitForm(Of T)()
                  f.Invoke(act, f)
              End Sub)
    End Sub

    ' Waits for an open form of type T (that fits match, where given).
    Function WaitForm(Of T As Form)(Optional match As Func(Of Form, Boolean) = Nothing) As T
        For i = 1 To 600
            Try
                For Each f As Form In Application.OpenForms
                    If TypeOf f Is T AndAlso f.IsHandleCreated AndAlso f.Visible AndAlso (match Is Nothing OrElse match(f)) Then Return CType(f, T)
                Next
            Catch e As InvalidOperationException
            End Try
            Thread.Sleep(100)
        Next
        Throw New TimeoutException(GetType(T).Name & " did not open")
    End Function

    ' Waits for the next message box, closes it and gives back its text.
    Function CloseMessage() As String
        Dim boxType = GetType(MessageBox).GetNestedType("MessageBoxForm", BindingFlags.NonPublic)
        Dim box = WaitForm(Of Form)(Function(f) f.GetType() Is boxType)
        Dim text = CStr(boxType.GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
        CloseForm(box)
        Return text
    End Function
End Module
