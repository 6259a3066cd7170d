Imports System.IO
Imports System.Net
Imports System.Net.Http

Public Class PageTests
    Implements IClassFixture(Of Site)

    ''' <summary>
    ''' xUnit constructs the class once per test, so each test gets a fresh client and with it its
    ''' own session cookie.
    ''' </summary>
    Private ReadOnly Client As HttpClient = Site.Browser()
    ''' <summary>
    ''' Folder under the site's root where the site saves uploads; the tests read and delete files
    ''' there directly.
    ''' </summary>
    Private Shared ReadOnly Uploads As String = Path.Combine(Site.Root, "src", "App_Data")

    ''' <summary>
    ''' Builds a form whose one field is named after the button and carries that name as its value,
    ''' which is how a postback tells the page which button was pressed.
    ''' </summary>
    Private Shared Function Press(Button As String) As MultipartFormDataContent
        Return New MultipartFormDataContent From {{New StringContent(Button), Button}}
    End Function

    <Fact>
    Public Async Function ErrorEventsShowsTheExceptionAfterTheRedirect() As Task
        Const Message As String = "The user is already logged on to the server."
        Dim Page As String = Await Client.GetStringAsync("ErrorEvents.aspx")
        Assert.DoesNotContain(Message, Page)

        Dim Response As HttpResponseMessage = Await Site.PostBack(Client, "ErrorEvents.aspx", Page, Press("butError"))
        ' HttpClient follows redirects, so a final GET to the same page shows the postback was
        ' redirected before the message appeared.
        Assert.Equal(HttpMethod.Get, Response.RequestMessage.Method)
        Assert.Equal("/ErrorEvents.aspx", Response.RequestMessage.RequestUri.AbsolutePath)
        Assert.Contains(Message, Await Response.Content.ReadAsStringAsync())
    End Function

    Private Async Function Upload(Page As String, Name As String, Text As String) As Task(Of String)
        Dim Fields As MultipartFormDataContent = Press("butUpload")
        Fields.Add(New StringContent(Text), "filUpload", Name)
        ' Returns the page after the upload, so the caller's next post carries that response's
        ' fresh hidden fields.
        Return Await (Await Site.PostBack(Client, "ExceptionBlock.aspx", Page, Fields)).Content.ReadAsStringAsync()
    End Function

    <Fact>
    Public Async Function ExceptionBlockListsAndSavesEachUpload() As Task
        Dim Names() As String = {"first.txt", "second.txt"}
        Dim Page As String = Await Client.GetStringAsync("ExceptionBlock.aspx")
        Try
            For Each Name As String In Names
                ' Page is replaced each time so the second upload sends the hidden fields from the
                ' first upload's response.
                Page = Await Upload(Page, Name, "text of " & Name)
            Next
            For Each Name As String In Names
                Assert.Contains(">" & Name & "</option>", Page)
                Assert.Equal("text of " & Name, File.ReadAllText(Path.Combine(Uploads, Name)))
                ' The saved file must not be reachable over HTTP.
                Assert.Equal(HttpStatusCode.NotFound, (Await Client.GetAsync("App_Data/" & Name)).StatusCode)
            Next
        Finally
            For Each Name As String In Names
                File.Delete(Path.Combine(Uploads, Name))
            Next
        End Try
    End Function

    <Fact>
    Public Async Function ExceptionBlockTurnsEachFailureIntoAMessage() As Task
        Dim Page As String = Await Client.GetStringAsync("ExceptionBlock.aspx")
        Dim Empty As String = Path.Combine(Uploads, "empty.txt")
        Try
            Page = Await Upload(Page, "empty.txt", "")
            ' An empty upload is answered with a message and leaves nothing on disk.
            Assert.Contains("<p>The file does not exist.</p>", Page)
            Assert.False(File.Exists(Empty))
        Finally
            ' File.Delete does not throw on a missing file, so this cleanup is harmless when the
            ' assertions pass.
            File.Delete(Empty)
        End Try

        ' A folder stands where the file would go.
        Directory.CreateDirectory(Path.Combine(Uploads, "folder"))
        Try
            Page = Await Upload(Page, "folder", "text")
            Assert.Contains("<p>The following error occurred:</p>", Page)
            ' The page shows the error and lists no upload.
            Assert.DoesNotContain("</option>", Page)
        Finally
            Directory.Delete(Path.Combine(Uploads, "folder"))
        End Try
    End Function
End Class
