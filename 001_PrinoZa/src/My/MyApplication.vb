' Attaches an empty handler to the application's Shutdown event, so shutting down runs no extra
' code.
Option Strict On
Option Explicit On


Namespace My

    Partial Friend Class MyApplication

        Private Sub MyApplication_Shutdown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shutdown

        End Sub

    End Class


End Namespace
