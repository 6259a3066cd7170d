Imports System.IO
Imports System.Net
Imports System.Net.Http
Imports System.Text.RegularExpressions
Imports System.Threading

' Starts the site with ./start.sh before the tests and stops it after them.
Public Class Site
    Implements IDisposable

    Public Shared ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppContext.BaseDirectory, "../../../.."))
    Private ReadOnly Server As Process = Process.Start(Path.Combine(Root, "start.sh"))

    Public Sub New()
        Dim Deadline As Date = Date.Now.AddMinutes(3)
        Do
            Assert.False(Server.HasExited, "start.sh stopped")
            Try
                Browser().GetStringAsync("ErrorEvents.aspx").Wait()
                Return
            Catch Exc As AggregateException When Date.Now < Deadline
                Thread.Sleep(1000)
            End Try
        Loop
    End Sub

    ' A new browser with its own session cookie.
    Public Shared Function Browser() As HttpClient
        Return New HttpClient() With {.BaseAddress = New Uri("http://127.0.0.1:8080/")}
    End Function

    ' Posts the page's form back, as a browser does, with its hidden fields beside the given ones.
    Public Shared Async Function PostBack(Client As HttpClient, Url As String, Page As String, Fields As MultipartFormDataContent) As Task(Of HttpResponseMessage)
        For Each Hidden As Match In Regex.Matches(Page, "<input type=""hidden"" name=""([^""]*)"" id=""[^""]*"" value=""([^""]*)""")
            Fields.Add(New StringContent(WebUtility.HtmlDecode(Hidden.Groups(2).Value)), Hidden.Groups(1).Value)
        Next
        Return Await Client.PostAsync(Url, Fields)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Server.Kill(True)
        Server.WaitForExit()
    End Sub
End Class
