Public Class ErrorEvents
        Inherits System.Web.UI.Page
        Protected WithEvents butError As System.Web.UI.WebControls.Button
        Protected WithEvents litError As System.Web.UI.WebControls.Literal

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
            ' See if an error exists.
            litError.Text = CType(Session.Item("Error"), String)
            Session.Remove("Error")
        End Sub

        Private Sub butError_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles butError.Click
            Throw New FileStorage.UserLoggedOnException()
        End Sub

        Private Sub Page_Error(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Error
            ' Obtain the error message from the error page.
            Dim Exc As Exception = Server.GetLastError
            Session.Item("Error") = Exc.Message

            ' Clear the error.
            Server.ClearError()
            Response.Redirect("ErrorEvents.aspx")
        End Sub

End Class
