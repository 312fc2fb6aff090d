Namespace My

    ''' <summary>
    ''' Makes AVR_FTDI the main form; the compiler supplies the rest of My.Application and Sub Main.
    ''' </summary>
    Partial Friend Class MyApplication

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AVR_FTDI_ISP_Prog.AVR_FTDI
        End Sub
    End Class
End Namespace
