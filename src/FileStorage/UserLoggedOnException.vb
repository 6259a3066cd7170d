Namespace FileStorage

Public Class UserLoggedOnException
        Inherits ApplicationException

        ''' <summary>
        ''' With no arguments, the default logged-on message is used and no inner exception is
        ''' attached.
        ''' </summary>
        Public Sub New(Optional ByVal Message As String = _
               "The user is already logged on to the server.", _
                Optional ByVal Inner As Exception = Nothing)
                ' Both values pass unchanged to the base constructor.
                MyBase.New(Message, Inner)
        End Sub
End Class

End Namespace
