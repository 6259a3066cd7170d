Imports System
Imports System.Net
Imports System.IO
Imports System.Web.UI
Imports System.Web.UI.WebControls
Imports System.Web.UI.HtmlControls

Public Class ExceptionBlock
        Inherits System.Web.UI.Page

    Protected WithEvents litError As System.Web.UI.WebControls.Literal
    Protected WithEvents filUpload As System.Web.UI.HtmlControls.HtmlInputFile

#Region " Web Form Designer Generated Code "

        'This call is required by the Web Form Designer.
        <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        End Sub

        Private Sub Page_Init(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Init
            'CODEGEN: This method call is required by the Web Form Designer
            'Do not modify it using the code editor.
            InitializeComponent()
        End Sub

#End Region

        Private Sub Page_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
                'Put user code to initialize the page here
        End Sub

        Protected WithEvents lstFiles As System.Web.UI.WebControls.ListBox
        Protected WithEvents butUpload As System.Web.UI.WebControls.Button

        Private Sub butUpload_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butUpload.Click

            Dim strName As String = filUpload.PostedFile.FileName

            ' Only save the name if the user typed in a path.
            strName = Path.GetFileName(strName)

            Try

                    ' The file has a 0 length, which means this was not uploaded.
                If filUpload.PostedFile.ContentLength = 0 Then
                    Throw New FileNotFoundException()
                End If
                filUpload.PostedFile.SaveAs(Request.MapPath(Request.ApplicationPath) & "\App_Data\" & strName)
                lstFiles.Items.Add(strName)
                lstFiles.SelectedIndex = 0
            Catch FileNotThereExc As FileNotFoundException
                litError.Text = "<p>The file does not exist.</p>"
            Catch IOExc As IOException
                litError.Text = "<p>The file could not be saved to the server.</p>"
            Catch WebExc As WebException
                litError.Text = "<p>An Internet error occurred while uploading the file.</p>"
            Catch Exc As Exception
                litError.Text = "<p>The following error occurred:</p>" & Exc.Message & "<br>"
            End Try

        End Sub
End Class
