Namespace My
    ''' <summary>
    ''' Applicazione di esempio: la form principale è FrmEsempio.
    ''' </summary>
    Partial Friend Class MyApplication
        Public Sub New()
            MyBase.New(ApplicationServices.AuthenticationMode.Windows)
            ' Each launch runs its own instance, so each reads its own model file from the command
            ' line.
            IsSingleInstance = False
            EnableVisualStyles = True
            SaveMySettingsOnExit = False
            ' The application ends when FrmEsempio closes, even if other forms are still open.
            ShutdownStyle = ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub
        Protected Overrides Sub OnCreateMainForm()
            MainForm = New FrmEsempio()
        End Sub
    End Class
End Namespace
