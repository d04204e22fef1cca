Namespace My

    ''' <summary>
    ''' The project's part of the application class: the compiler writes Sub Main for MyType
    ''' WindowsForms, and this part names the main form.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.PanoConvertor.frmMain
        End Sub

    End Class

End Namespace
