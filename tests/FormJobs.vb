Imports WindowsApplication1

' Each test drives Form1 as the program makes it, against the stand-in controller on 127.0.0.1:502.
Public Class FormJobs
    Implements IDisposable

    Private form As Form1
    Private unit As Controller

    ' RemoteHost is pointed at this machine before the form reads it.
    Private Sub Open()
        Dim settings = GetType(Form1).Assembly.GetType("WindowsApplication1.My.MySettings").GetProperty("Default").GetValue(Nothing)
        settings("RemoteHost") = "127.0.0.1"
        form = New Form1()
        form.Show()
    End Sub

    Private Sub StartController()
        unit = New Controller("127.0.0.1", 502)
        Dim t As New Thread(AddressOf unit.Listen)
        t.IsBackground = True
        t.Start()
    End Sub

    Private Function Ctl(ByVal name As String) As Control
        Return form.Controls.Find(name, True)(0)
    End Function

    ' Pumps the form's messages and timers until the condition holds or 5 s have passed.
    Private Function WaitFor(ByVal condition As Func(Of Boolean)) As Boolean
        Dim until As DateTime = DateTime.Now.AddSeconds(5)
        While Not condition() And DateTime.Now < until
            Application.DoEvents()
            Thread.Sleep(10)
        End While
        Return condition()
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If form Is Nothing Then Return
        form.Close()
        form.Dispose()
        If unit IsNot Nothing Then unit.Stop()
    End Sub

    <Fact>
    Public Sub StartShowsNotConnectedAndRetries()
        Open()
        Assert.Equal("Communication is not ready. PC is trying to connect to controller now ... ", Ctl("TextBox2").Text)
        Assert.Equal(Color.LightPink, Ctl("TextBox2").BackColor)
        Assert.True(WaitFor(Function() Ctl("TextBox1").Text = "Communication break or Socket error !"))
    End Sub
End Class
