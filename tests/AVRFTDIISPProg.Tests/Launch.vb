Imports System.Diagnostics
Imports System.Text
Imports System.Threading

''' <summary>
''' The built program copied to a folder of its own and started as a user starts it, with its own
''' HOME (holding the registry folders that a start as administrator needs), MONO_IOMAP=all, and
''' the stand-in's target kept in TargetFile. Its windows are found and clicked with xdotool.
''' </summary>
Friend Class Launch
    Implements IDisposable

    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "avr-isp-" & Guid.NewGuid().ToString("N"))
    Public ReadOnly HomeDir As String = Folder & "-home"
    Public ReadOnly TargetFile As String = Folder & "-target.bin"
    Public ReadOnly Errors As New StringBuilder
    Public Program As Process

    Public Sub New()
        ' The program's window in this process has the same names; it is hidden meanwhile.
        If Session.Started Then Gui.Run(Sub() Session.Main.Hide())
        Directory.CreateDirectory(Folder)
        Directory.CreateDirectory(HomeDir & "/.mono/registry/CurrentUser/software/microsoft/windows/currentversion/explorer/fileexts")
        Directory.CreateDirectory("/etc/mono/registry/ClassesRoot/applications")
        For Each Name As String In {"AVR FTDI ISP-Prog.exe", "AVR FTDI ISP-Prog.exe.config", "FTD2XX_NET.dll", "1E9307.dev"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, Name), Path.Combine(Folder, Name))
        Next
    End Sub

    ''' <summary>
    ''' Starts the program with Args, the stand-in listing the adapters Devices.
    ''' </summary>
    Public Sub StartWith(ByVal Devices As String, ByVal ParamArray Args As String())
        Dim Info As New ProcessStartInfo("mono", """" & Folder & "/AVR FTDI ISP-Prog.exe"" " &
            String.Join(" ", Args.Select(Function(A) """" & A & """"))) With {.UseShellExecute = False, .RedirectStandardError = True}
        Info.EnvironmentVariables("HOME") = HomeDir
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("FTD2XX_STUB_TARGET") = TargetFile
        Info.EnvironmentVariables("FTD2XX_STUB_DEVICES") = Devices
        Program = Process.Start(Info)
        AddHandler Program.ErrorDataReceived, Sub(S, E) Errors.AppendLine(E.Data)
        Program.BeginErrorReadLine()
    End Sub

    Public Sub Start(ByVal ParamArray Args As String())
        StartWith("FT232R USB UART", Args)
    End Sub

    Private Shared Function Xdotool(ByVal Args As String) As String
        Dim Tool As Process = Process.Start(New ProcessStartInfo("xdotool", Args) With {.UseShellExecute = False, .RedirectStandardOutput = True})
        Dim Output As String = Tool.StandardOutput.ReadToEnd()
        Tool.WaitForExit()
        Return Output.Trim()
    End Function

    ''' <summary>
    ''' The visible window (a form, a message box or a control) whose name is Name; "" after the
    ''' timeout or when the program has ended.
    ''' </summary>
    Public Function Window(ByVal Name As String, Optional ByVal Seconds As Integer = 30) As String
        Dim Limit As Date = Now.AddSeconds(Seconds)
        Do
            Dim Found As String = Xdotool("search --onlyvisible --name ""^" & Name & "$""")
            If Found <> "" Then Return Found.Split(CChar(vbLf)).Last()
            Thread.Sleep(200)
        Loop While Now < Limit And Not Program.HasExited
        Return ""
    End Function

    ''' <summary>
    ''' Clicks the window named Name.
    ''' </summary>
    Public Sub Click(ByVal Name As String)
        Dim W As String = Window(Name)
        Assert.True(W <> "", Name & " fehlt: " & Errors.ToString())
        Xdotool("mousemove --window " & W & " 4 4 click 1")
        Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' Sends a key to the window named Name.
    ''' </summary>
    Public Sub Key(ByVal Name As String, ByVal Keys As String)
        Dim W As String = Window(Name)
        Assert.True(W <> "", Name & " fehlt: " & Errors.ToString())
        ' The pointer leaves the program's windows; the program reads where it rests when it ends.
        Xdotool("mousemove 1000 900")
        Xdotool("windowfocus " & W)
        Xdotool("key " & Keys)
        Thread.Sleep(300)
    End Sub

    ''' <summary>
    ''' The adapter dialog with a template from Data.tpl: the first template is chosen (its
    ''' identification taken) and activated.
    ''' </summary>
    Public Sub ActivateFirstTemplate()
        Click("<Neues FT232 Template>")
        Xdotool("key Down")
        Thread.Sleep(300)
        Click("Aktiviren")
    End Sub

    Public Function Ended(Optional ByVal Seconds As Integer = 60) As Boolean
        Return Program.WaitForExit(Seconds * 1000)
    End Function

    ''' <summary>
    ''' Word Address of the target's flash, as the stand-in keeps it.
    ''' </summary>
    Public Function Flash(ByVal Address As Integer) As Integer
        Dim Data As Byte() = File.ReadAllBytes(TargetFile)
        Return Data(Address * 2) + Data(Address * 2 + 1) * 256
    End Function

    Public Function EEPROM(ByVal Address As Integer) As Byte
        Return File.ReadAllBytes(TargetFile)(8192 + Address)
    End Function

    ''' <summary>
    ''' 0 lock, 1 low, 2 high, 3 extended fuse.
    ''' </summary>
    Public Function Fuse(ByVal Index As Integer) As Byte
        Return File.ReadAllBytes(TargetFile)(8704 + Index)
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Program IsNot Nothing AndAlso Not Program.HasExited Then Program.Kill() : Program.WaitForExit()
        For Each Dir As String In {Folder, HomeDir}
            If Directory.Exists(Dir) Then Directory.Delete(Dir, True)
        Next
        If File.Exists(TargetFile) Then File.Delete(TargetFile)
    End Sub
End Class
