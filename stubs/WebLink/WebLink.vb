' A plain stand-in for WebLink, the web program that serves the reports; not the real host.
' It listens on localhost on the port in WEBLINK_PORT (80 where that is not set), answers each
' request with the file of that name in its folder (WebLink, beside this executable), 404 for
' any other, and prints each request it gets.
Option Explicit On
Option Strict On

Imports System.IO
Imports System.Net

Module WebLink

    Sub Main()
        Dim port As String = If(Environment.GetEnvironmentVariable("WEBLINK_PORT"), "80")
        Dim folder As String = Path.Combine(Path.GetDirectoryName(Process.GetCurrentProcess().MainModule.FileName), "WebLink")
        Dim listener As New HttpListener
        listener.Prefixes.Add("http://localhost:" & port & "/")
        listener.Start()
        Console.WriteLine("WebLink stand-in on port " & port & ", serving " & folder)
        Do
            Dim context As HttpListenerContext = listener.GetContext()
            Console.WriteLine(context.Request.HttpMethod & " " & context.Request.RawUrl)
            Dim report As String = Path.Combine(folder, Path.GetFileName(context.Request.Url.LocalPath))
            If File.Exists(report) Then
                Dim content() As Byte = File.ReadAllBytes(report)
                context.Response.OutputStream.Write(content, 0, content.Length)
            Else
                context.Response.StatusCode = 404
            End If
            context.Response.Close()
        Loop
    End Sub

End Module
