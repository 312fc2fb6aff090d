Namespace My

    ''' <summary>
    ''' Makes AVR_FTDI the main form; the compiler supplies the rest of My.Application and Sub Main.
    ''' </summary>
    Partial Friend Class MyApplication

        Private ReadOnly Ender As New Global.System.Windows.Forms.Control

        Public Sub New()
            MyBase.New(Global.Microsoft.VisualBasic.ApplicationServices.AuthenticationMode.Windows)
            Me.IsSingleInstance = False
            Me.EnableVisualStyles = True
            Me.SaveMySettingsOnExit = True
            Me.ShutdownStyle = Global.Microsoft.VisualBasic.ApplicationServices.ShutdownMode.AfterMainFormCloses
        End Sub

        Protected Overrides Sub OnCreateMainForm()
            Me.MainForm = Global.AVR_FTDI_ISP_Prog.AVR_FTDI
            Ender.CreateControl()
            AddHandler Me.MainForm.FormClosed, Sub() EndProgram()
        End Sub

        ''' <summary>
        ''' Mono's message loop does not end when the main form is closed from inside a modal
        ''' dialog (no adapter, Abbrechen without a previous adapter, Komplet Abbrechen): its quit
        ''' message goes to the closed form. Without a main form it reaches the loop, so this is
        ''' posted anew until the program's own loop runs again and ends.
        ''' </summary>
        Private Sub EndProgram()
            Me.ApplicationContext.MainForm = Nothing
            Global.System.Windows.Forms.Application.Exit()
            Ender.BeginInvoke(New Global.System.Windows.Forms.MethodInvoker(AddressOf EndProgram))
        End Sub
    End Class
End Namespace
