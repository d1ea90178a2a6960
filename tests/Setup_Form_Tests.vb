'The installer's jobs, run through its own Setup_Form against the stand-ins of stubs/run.
'The tests share the machine's folders and registry: they run one after another and clean up what they made.
Public Class Setup_Form_Tests
    Implements IDisposable

    Private Shared ReadOnly PelbeVex_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex")
    Private Shared ReadOnly Desktop_Folder As String = Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory)
    ''' <summary>
    ''' Every form opened through Start is recorded here so that Dispose can release it even when an
    ''' assertion fails partway through a test.
    ''' </summary>
    Private ReadOnly Forms As New List(Of Setup_Form)
    'Every text that the message label showed while the form was waited on
    Private ReadOnly Shown As New List(Of String)

    Public Sub New()
        ' xUnit builds a new instance for each test, so calling Clean_Up here means each test
        ' starts without folders, shortcuts or registry keys left behind by an earlier run that
        ' stopped before its Dispose.
        Clean_Up()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        For Each Form In Forms
            Form.Dispose()
        Next
        ' Lets the window messages queued by disposing the forms be processed before the files and
        ' keys they may have used are removed.
        Application.DoEvents()
        Clean_Up()
    End Sub

    Private Shared Sub Clean_Up()
        For Each Product In {"PelbeVex Console", "PelbeVex Integration"}
            Dim Current As New DirectoryInfo(Path.Combine(PelbeVex_Folder, Product, "Current"))
            ' Current is removed on its own and without recursion before the product folder is
            ' removed. DirectoryInfo.Delete without recursion only succeeds on an empty folder or
            ' a link, so a link is dropped without following it into its target.
            If Current.Exists Then Current.Delete()
            If Directory.Exists(Path.Combine(PelbeVex_Folder, Product)) Then Directory.Delete(Path.Combine(PelbeVex_Folder, Product), True)
            ' File.Delete does not throw when the shortcut is missing, so a product that was never
            ' installed needs no check.
            File.Delete(Path.Combine(Desktop_Folder, Product & ".lnk"))
        Next
        ' False stops DeleteSubKeyTree from throwing when the key does not exist.
        Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\.cwf", False)
        Registry.CurrentUser.DeleteSubKeyTree("Software\Classes\PelbeVex.File", False)
    End Sub

    'Opens the window as the program does and waits for the manifests
    Private Function Start() As Setup_Form
        Dim Form As New Setup_Form()
        Forms.Add(Form)
        Form.Show()
        Wait_For(Form)
        Return Form
    End Function

    'Pumps the window's messages until no worker is busy and the screen timer has ticked since
    Private Sub Wait_For(Form As Setup_Form)
        ' The 60-second deadline caps the wait if a worker never finishes. Wait_For does not fail
        ' on timeout, so the later assertions report the problem.
        Dim Deadline = DateTime.Now.AddSeconds(60)
        Dim Idle_Since = DateTime.Now
        While DateTime.Now - Idle_Since < TimeSpan.FromSeconds(1) AndAlso DateTime.Now < Deadline
            Application.DoEvents()
            ' The label is sampled about every 20 ms, and Shown keeps growing across all waits in
            ' a test. A message that a worker shows briefly and later overwrites can still be
            ' found with Assert.Contains.
            Shown.Add(Form.Message_Label.Text)
            ' Any busy worker resets Idle_Since, so the one quiet second counts from the last pass
            ' on which a worker was busy. For example, a worker that finishes 3.2 s in ends the
            ' wait at about 4.2 s.
            If Form.Get_Manifests_Worker.IsBusy Or Form.Console_Install_Worker.IsBusy Or Form.Integration_Install_Worker.IsBusy Or
                Form.Console_Uninstall_Worker.IsBusy Or Form.Integration_Uninstall_Worker.IsBusy Then Idle_Since = DateTime.Now
            Thread.Sleep(20)
        End While
    End Sub

    'Selects the product's option as a user does
    Private Shared Sub Choose(Form As Setup_Form, Product As String)
        ' Any product name other than the console's selects the integration option.
        Dim Choice = If(Product = "PelbeVex Console", Form.Console_Option, Form.Integration_Option)
        ' An option whose manifest was not fetched stays disabled, so the test fails here rather
        ' than at the click.
        Assert.True(Choice.Enabled)
        Choice.Checked = True
        Assert.True(Form.Cmd_Install.Enabled)
    End Sub

    Private Sub Click(Form As Setup_Form, Button As Button)
        Assert.True(Button.Enabled)
        ' PerformClick raises the button's Click handler as a user click would, and Wait_For then
        ' lets the started worker finish.
        Button.PerformClick()
        Wait_For(Form)
    End Sub

    'Installs the product in a window that is then closed, as before a restart
    Private Sub Install(Product As String)
        Dim Form = Start()
        Choose(Form, Product)
        Click(Form, Form.Cmd_Install)
        Form.Dispose()
    End Sub

    'Installs the product, then uninstalls it in a new window, as after a restart
    Private Sub Install_Then_Uninstall(Product As String)
        Install(Product)
        Dim Form = Start()
        Choose(Form, Product)
        Click(Form, Form.Cmd_Uninstall)
    End Sub

    Private Shared Function Current_Program(Product As String) As String
        Return Path.Combine(PelbeVex_Folder, Product, "Current", Product & ".exe")
    End Function

    <Fact>
    Public Sub Start_Fetches_Both_Manifests()
        Dim Form = Start()
        Assert.True(Form.Console_Option.Enabled)
        Assert.True(Form.Integration_Option.Enabled)
        Assert.Equal("Select PelbeVex Option", Form.Message_Label.Text)
        Assert.Equal(Drawing.Color.Gainsboro, Form.Cmd_Install.BackColor)
    End Sub

    <Fact>
    Public Sub Start_Leaves_An_Option_Disabled_When_Its_Manifest_Is_Not_Served()
        ' The URL is shared module state, so it is saved here and restored in Finally to keep the
        ' bad address from reaching later tests. The manifest is cleared so that one fetched by an
        ' earlier test in the same process cannot enable the option.
        Dim Served_Url = Integration_Manifest_Url
        Integration_Manifest = Nothing
        Integration_Manifest_Url = Served_Url & ".missing"
        Try
            Dim Form = Start()
            Assert.True(Form.Console_Option.Enabled)
            Assert.False(Form.Integration_Option.Enabled)
            Assert.Contains("Error fetching Integration Manifest.", Shown)
        Finally
            Integration_Manifest_Url = Served_Url
        End Try
    End Sub

    <Fact>
    Public Sub Install_Console()
        Dim Form = Start()
        Choose(Form, "PelbeVex Console")
        ' On a clean machine nothing is installed yet, so uninstall must be unavailable.
        Assert.False(Form.Cmd_Uninstall.Enabled)
        Click(Form, Form.Cmd_Install)
        Assert.True(File.Exists(Current_Program("PelbeVex Console")))
        Assert.Contains("TargetPath=C:\ProgramData\PelbeVex\PelbeVex Console\Current\PelbeVex Console.exe", File.ReadAllLines(Path.Combine(Desktop_Folder, "PelbeVex Console.lnk")))
        ' Only the console install registers the .cwf extension; Install_Integration expects the
        ' key to be absent.
        Assert.Equal("PelbeVex.File", Registry.CurrentUser.OpenSubKey("Software\Classes\.cwf").GetValue(""))
        ' The command quotes the program path and passes the opened file as "%1".
        Assert.Equal("""C:\ProgramData\PelbeVex\PelbeVex Console\Current\PelbeVex Console.exe"" ""%1""",
                     Registry.CurrentUser.OpenSubKey("Software\Classes\PelbeVex.File\shell\open\command").GetValue(""))
    End Sub

    <Fact>
    Public Sub Install_Integration()
        Install("PelbeVex Integration")
        Assert.True(File.Exists(Current_Program("PelbeVex Integration")))
        Assert.True(File.Exists(Path.Combine(Desktop_Folder, "PelbeVex Integration.lnk")))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Classes\.cwf"))
    End Sub

    <Fact>
    Public Sub Install_That_Cannot_Download_Installs_Nothing()
        Dim Form = Start()
        ' Start has already filled Console_Manifest, so changing its Package_Url before the click
        ' makes the download fail. Afterwards, no folder for that version may exist.
        Console_Manifest.Package_Url &= ".missing"
        Choose(Form, "PelbeVex Console")
        Click(Form, Form.Cmd_Install)
        Assert.Contains("Installation Error - Please Try again", Shown)
        Assert.False(Directory.Exists(Path.Combine(PelbeVex_Folder, "PelbeVex Console", $"ver-{Console_Manifest.Version}")))
    End Sub

    <Fact>
    Public Sub Uninstall_Console()
        Install_Then_Uninstall("PelbeVex Console")
        Assert.Contains("Uninstalling Pelbevex Console", Shown)
        Assert.False(Directory.Exists(Path.GetDirectoryName(Current_Program("PelbeVex Console"))))
        Assert.False(File.Exists(Path.Combine(PelbeVex_Folder, "PelbeVex Console", $"ver-{Console_Manifest.Version}", "PelbeVex Console.exe")))
        Assert.False(File.Exists(Path.Combine(Desktop_Folder, "PelbeVex Console.lnk")))
        ' The .cwf key may remain after uninstall, but its default value must be empty. The ""
        ' default also covers a value that is missing altogether.
        Assert.Equal("", Registry.CurrentUser.OpenSubKey("Software\Classes\.cwf").GetValue("", ""))
        Assert.Null(Registry.CurrentUser.OpenSubKey("Software\Classes\PelbeVex.File"))
    End Sub

    <Fact>
    Public Sub Uninstall_Integration()
        Install_Then_Uninstall("PelbeVex Integration")
        Assert.False(Directory.Exists(Path.GetDirectoryName(Current_Program("PelbeVex Integration"))))
        Assert.False(File.Exists(Path.Combine(Desktop_Folder, "PelbeVex Integration.lnk")))
    End Sub

    <Fact>
    Public Sub Exit_Ends_The_Program()
        ' The built program is run directly under mono, without the shell.
        Dim Program = Process.Start(New ProcessStartInfo("mono", $"""{Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LanveRo.exe")}""") With {.UseShellExecute = False})
        Try
            'Find the Exit button's window by its text and click it, as a user does
            Dim Search = Process.Start(New ProcessStartInfo("timeout", "30 xdotool search --sync --onlyvisible --name ^Exit$") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim Exit_Button = Search.StandardOutput.ReadLine()
            Assert.NotNull(Exit_Button)
            Process.Start("xdotool", $"mousemove --window {Exit_Button} 10 10 click 1").WaitForExit()
            ' If the program is still running after 20 seconds the test fails, and Finally kills
            ' the program so no process outlives the test.
            Assert.True(Program.WaitForExit(20000))
        Finally
            If Not Program.HasExited Then Program.Kill()
        End Try
    End Sub
End Class
