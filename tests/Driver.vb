Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' The tests' child process: opens Form1 as its Sub Main does, then on a timer answers each
''' MessageBox with OK and clicks the controls named in the arguments in turn, printing what it
''' sees. A first argument "mark=VALUE" sets the registry mark before the window opens.
''' </summary>
Public Module Driver
    <STAThread()>
    Public Sub Main(args As String())
        Dim steps As New Queue(Of String)(args)
        If steps.Count > 0 AndAlso steps.Peek().StartsWith("mark=") Then
            Registry.SetValue("HKEY_CURRENT_USER\dranobex.in", "setup", steps.Dequeue().Substring(5))
        End If
        Dim form As New Form1()
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub() Act(form, steps)
        timer.Start()
        Application.Run(form)
        Console.WriteLine("mark: " & CStr(Registry.GetValue("HKEY_CURRENT_USER\dranobex.in", "setup", "")))
    End Sub

    Private Sub Act(form As Form1, steps As Queue(Of String))
        Dim box = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot form)
        If box IsNot Nothing Then
            Console.WriteLine("message: " & CStr(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)))
            box.Controls.OfType(Of Button)().First(Function(b) b.Text = "OK").PerformClick()
            Return
        End If
        Console.WriteLine("enabled: " & String.Join(" ", From b In form.Controls.OfType(Of Button)() Where b.Enabled Select b.Text.Replace("&", "")))
        If steps.Count = 0 Then
            form.Close()
            Return
        End If
        Dim name = steps.Dequeue()
        Dim target = form.Controls.Cast(Of Control)().First(Function(c) c.Text.Replace("&", "") = name)
        ' Clicked from the message loop rather than inside the tick, so that the timer goes on
        ' ticking while a MessageBox is open.
        form.BeginInvoke(New Action(Sub() Click(target)))
    End Sub

    ''' <summary>
    ''' An exception ends the process, as it ends the program; BeginInvoke alone would hide it.
    ''' </summary>
    Private Sub Click(target As Control)
        Dim link = TryCast(target, LinkLabel)
        Try
            If link Is Nothing Then
                DirectCast(target, Button).PerformClick()
            Else
                GetType(LinkLabel).GetMethod("OnLinkClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(link, {New LinkLabelLinkClickedEventArgs(link.Links(0))})
            End If
        Catch ex As Exception
            Console.WriteLine("error: " & If(ex.InnerException, ex).Message)
            Environment.Exit(1)
        End Try
    End Sub
End Module
