' Catches exceptions that the application framework reports as unhandled and shows their message
' in a box asking the user to report it.
Namespace My
    Partial Friend Class MyApplication

        Private Sub MyApplication_UnhandledException(sender As Object, e As ApplicationServices.UnhandledExceptionEventArgs) Handles Me.UnhandledException
            MessageBox.Show("ProcTemp encountered an unexpected error" & vbCrLf & "Please report the following error message : " & vbCrLf & e.Exception.Message)
        End Sub

    End Class
End Namespace
