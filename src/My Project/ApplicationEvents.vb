Namespace My

    Partial Friend Class MyApplication

        ' An exception that escapes a form's Load, such as frmMain's user32 system-menu calls that
        ' Mono cannot make, is reported and the program goes on, as Windows' default does; without
        ' a handler Mono closes every form instead.
        Private Sub MyApplication_Startup(sender As Object, e As ApplicationServices.StartupEventArgs) Handles Me.Startup
            AddHandler System.Windows.Forms.Application.ThreadException, Sub(s, ex) Console.Error.WriteLine(ex.Exception.Message)
        End Sub
    End Class

End Namespace
