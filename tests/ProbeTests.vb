Public Class ProbeTests
    <Fact>
    Public Sub Probe()
        Console.WriteLine("PV=" & Application.ProductVersion & " EP=" & Application.ExecutablePath & " T=" & Threading.Thread.CurrentThread.ManagedThreadId & " apt=" & Threading.Thread.CurrentThread.GetApartmentState().ToString())
        Dim f As New Fix_Window.Form1
        f.Show()
        Application.DoEvents()
        Console.WriteLine(f.Controls.Find("Label1", True)(0).Text)
        Throw New Exception("PV=" & Application.ProductVersion & " EP=" & Application.ExecutablePath)
    End Sub
End Class
