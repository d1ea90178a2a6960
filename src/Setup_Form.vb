Imports System.ComponentModel
Imports System.Diagnostics
Imports System.IO
Imports System.IO.Compression
Imports System.Net.Http
Imports System.Threading
Imports Microsoft.Win32

''' <summary>
''' Runs an installer window that fetches two package manifests, then lets the user install or
''' uninstall either the Console or the Integration package under the common application data
''' folder. Loading the form starts the manifest worker, and each button click starts one
''' BackgroundWorker. A screen timer polls every worker's IsBusy to lock the controls and to show
''' the shared Message string that the workers write. Installs download a zip through Async_Download
''' and wait by polling the shared Async_Busy, Async_Error and Async_Progress fields; they then
''' extract it to a per-version folder, point a Current junction at that folder and write a desktop
''' shortcut. The Console install and uninstall also add and remove a per-user .cwf file
''' association.
''' </summary>
Public Class Setup_Form
    ''' <summary>
    ''' Status text written by whichever worker is running. Screen_Timer copies it to Message_Label
    ''' only while some worker is busy, so a worker's last message stays visible only for its
    ''' closing Thread.Sleep.
    ''' </summary>
    Private Message As String = ""
    ''' <summary>
    ''' Async_Busy, Async_Error and Async_Progress are the only link between Async_Download and the
    ''' install loops that poll them, so only one download can be tracked at a time.
    ''' </summary>
    Private Async_Busy As Boolean = False
    Private Async_Error As Boolean = False
    Private Async_Progress As Integer = 0
    ''' <summary>
    ''' Streams Url to Destination_File in 8 KB chunks and keeps Async_Progress as a whole
    ''' percentage. Any failure, including a non-success status from EnsureSuccessStatusCode, is
    ''' turned into Async_Error rather than thrown, so callers must read the flags instead of
    ''' awaiting the task.
    ''' </summary>
    Private Async Function Async_Download(Url As String, Destination_File As String) As Task
        ' Set before the first Await, so the flag is already True when the caller's un-awaited
        ' call returns and its polling loop starts.
        Async_Busy = True
        Async_Error = False
        Try
            Using client As New HttpClient()
                ' ResponseHeadersRead returns once the headers arrive, so the body is read as a
                ' stream rather than buffered whole, which lets progress advance during the
                ' transfer.
                Using response = Await client.GetAsync(Url, HttpCompletionOption.ResponseHeadersRead)
                    response.EnsureSuccessStatusCode()
                    ' Becomes -1 when the server sends no Content-Length. Progress then never
                    ' updates and stays at the value last set, which is 0 after an option is
                    ' checked.
                    Dim Total_Bytes As Long = response.Content.Headers.ContentLength.GetValueOrDefault(-1L)
                    Using Download_Stream = Await response.Content.ReadAsStreamAsync()
                        Using File_Stream = File.Create(Destination_File)
                            Dim Buffer(8191) As Byte
                            Dim Bytes_Read As Integer
                            Dim Total_Read As Long = 0L
                            Do
                                Bytes_Read = Await Download_Stream.ReadAsync(Buffer, 0, Buffer.Length)
                                ' A zero-byte read marks the end of the stream.
                                If Bytes_Read = 0 Then Exit Do
                                Await File_Stream.WriteAsync(Buffer, 0, Bytes_Read)
                                Total_Read += Bytes_Read
                                ' Example: 500,000 of 2,000,000 bytes read gives 0.25 * 100 = 25.
                                ' The Total_Bytes check avoids dividing by an unknown length.
                                If Total_Bytes > 0 Then Async_Progress = Int(Total_Read / Total_Bytes * 100)
                            Loop
                        End Using
                    End Using
                End Using
            End Using
        Catch ex As Exception
            ' The partial file is left in place; the install methods check this flag and stop
            ' before extracting.
            Async_Error = True
        End Try
        ' Cleared after the error flag is set, so a caller leaving its wait loop always sees the
        ' final Async_Error value.
        Async_Busy = False
    End Function
    ''' <summary>
    ''' Win32 shell notification, called after the .cwf registry keys are written or removed.
    ''' </summary>
    Private Declare Auto Sub SHChangeNotify Lib "shell32.dll" (ByVal wEventId As UInteger, ByVal uFlags As UInteger, ByVal dwItem1 As IntPtr, ByVal dwItem2 As IntPtr)
    Private Sub Setup_Form_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'Get manifests and software version data
        'Get manifests and update installer form
        Message = "Initialising"
        ' Manifests load off the UI thread. Screen_Timer keeps each option disabled until its
        ' manifest object is non-null.
        Get_Manifests_Worker.RunWorkerAsync()
    End Sub
    ''' <summary>
    ''' End stops the process at once, without form closing events, even if a worker is part way
    ''' through an install.
    ''' </summary>
    Private Sub Cmd_Exit_Click(sender As Object, e As EventArgs) Handles Cmd_Exit.Click
        End
    End Sub
    Private Sub Restart()
        'Start the installer afresh so the user can try again
        Application.Restart()
    End Sub
    ''' <summary>
    ''' Only the selected option's worker is started, and only when it is idle, because
    ''' RunWorkerAsync on a busy BackgroundWorker throws.
    ''' </summary>
    Private Sub Cmd_Uninstall_Click(sender As Object, e As EventArgs) Handles Cmd_Uninstall.Click
        If Integration_Option.Checked Then
            If Not Integration_Uninstall_Worker.IsBusy() Then
                Integration_Uninstall_Worker.RunWorkerAsync()
            End If
        ElseIf Console_Option.Checked Then
            If Not Console_Uninstall_Worker.IsBusy Then Console_Uninstall_Worker.RunWorkerAsync()
        End If
    End Sub
    Private Sub Screen_Timer_Tick(sender As Object, e As EventArgs) Handles Screen_Timer.Tick
        'Provide feedback to the user
        If Console_Manifest IsNot Nothing Then
            ' An option is usable only once its manifest has deserialised, which also keeps the
            ' install workers from reading a null manifest.
            Console_Option.Enabled = True
        Else
            Console_Option.Enabled = False
        End If
        If Integration_Manifest IsNot Nothing Then
            Integration_Option.Enabled = True
        Else
            Integration_Option.Enabled = False
        End If
        ' While any worker runs, both buttons are disabled and both options are unchecked. The
        ' CheckedChanged handlers only act when Checked is True, so the buttons stay disabled
        ' after the work ends until the user checks an option again.
        If Integration_Install_Worker.IsBusy Or Console_Install_Worker.IsBusy Or Integration_Uninstall_Worker.IsBusy Or Console_Uninstall_Worker.IsBusy Or Get_Manifests_Worker.IsBusy Then
            Message_Label.Text = Message
            Cmd_Install.Enabled = False
            Cmd_Uninstall.Enabled = False
            Console_Option.Checked = False
            Integration_Option.Checked = False
        Else
            Message_Label.Text = "Select PelbeVex Option"
        End If
    End Sub
    ''' <summary>
    ''' Downloads the zip to the temp folder, extracts it to ver-&lt;Version&gt;, points the Current
    ''' junction at that folder, then adds a desktop shortcut to the exe through Current. Example:
    ''' Version 1.2 gives a ver-1.2 folder, with Current linked to it.
    ''' </summary>
    Private Sub Integration_Install_Worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles Integration_Install_Worker.DoWork
        'Install Pelbevex Integration
        Dim App_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex\PelbeVex Integration")
        Dim App_Current_Folder As String = Path.Combine(App_Folder, "Current")
        ' Computed outside the Try, so it relies on Integration_Manifest being set, which the
        ' enabled option ensures.
        Dim Version_Folder As String = Path.Combine(App_Folder, $"ver-{Integration_Manifest.Version}")
        Try
            Directory.CreateDirectory(App_Folder)
            'Download the integration software
            Dim Software_File As String = Path.Combine(Path.GetTempPath(), $"ver-{Integration_Manifest.Version}.zip")
            ' Not awaited: the call returns at its first Await, and the download continues while
            ' the loop below polls the shared flags.
            Async_Download(Integration_Manifest.Package_Url, Software_File)
            ' Polls until Async_Download clears Async_Busy, refreshing Message with the latest
            ' percentage on each pass.
            While Async_Busy = True
                Message = $"Installing PelbeVex Integration - {Async_Progress}%"
                Application.DoEvents()
            End While
            If Async_Error = True Then
                Message = "Installation Error - Please Try again"
                ' The pause keeps the worker busy, so Screen_Timer shows the error text for about
                ' two seconds before the label reverts.
                Thread.Sleep(2000)
                ' Leaves without extracting, so the existing Current junction and shortcut are
                ' left as they were.
                Exit Try
            End If
            'Ensure there is no pre-existing folder (including files) for the same code version
            If Directory.Exists(Version_Folder) Then Directory.Delete(Version_Folder, True)
            'Extract the zip file to the version folder
            ZipFile.ExtractToDirectory(Software_File, Version_Folder)
            ' The temp zip is removed only after extraction succeeds.
            File.Delete(Software_File)
            'Delete any current symlink to any other code version
            If Directory.Exists(App_Current_Folder) Then Directory.Delete(App_Current_Folder)
            'Create the new symlink - using cmd because symlinks created via power-shell or IO.File.CreateSymbolicLink are not recognised as shortcuts
            Dim Link_Creator As New ProcessStartInfo() With {
                .FileName = "cmd.exe",
                .Arguments = $"/c mklink /J ""{App_Current_Folder}"" ""{Version_Folder}""",
                .CreateNoWindow = True,
                .UseShellExecute = False
            }
            ' /J makes a directory junction. WaitForExit ensures the mklink step has finished
            ' before the shortcut that points through Current is saved. The exit code is not
            ' checked.
            Process.Start(Link_Creator).WaitForExit()
            'Create the desktop shortcut
            Dim Desktop_Path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "PelbeVex Integration.lnk")
            ' The shortcut targets a fixed path through Current, so a later version reuses the
            ' same shortcut once the junction is repointed.
            Dim Shortcut As IWshRuntimeLibrary.IWshShortcut = New IWshRuntimeLibrary.WshShell().CreateShortcut(Desktop_Path)
            Shortcut.TargetPath = "C:\ProgramData\PelbeVex\PelbeVex Integration\Current\PelbeVex Integration.exe"
            Shortcut.WorkingDirectory = "C:\ProgramData\PelbeVex\PelbeVex Integration"
            Shortcut.Description = "PelbeVex Integration"
            Shortcut.Save()
        Catch ex As Exception
            ' Any exception from extraction, linking or the shortcut lands here, and the installer
            ' then starts afresh through Restart.
            Cursor.Current = Cursors.Default
            MsgBox("Software Install Error - " & ex.Message, MsgBoxStyle.Exclamation)
            Restart()
        End Try
    End Sub
    Private Sub Integration_Option_CheckedChanged(sender As Object, e As EventArgs) Handles Integration_Option.CheckedChanged
        'Provide install and uninstall options
        If Integration_Option.Checked Then
            ' Reset so a new download does not start by showing the previous download's
            ' percentage.
            Async_Progress = 0
            Cmd_Install.Enabled = True
            ' Uninstall is offered only when the exe is reachable through the Current junction,
            ' that is, when a version is installed and linked.
            If File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex\PelbeVex Integration\Current\PelbeVex Integration.exe")) Then
                Cmd_Uninstall.Enabled = True
            Else
                Cmd_Uninstall.Enabled = False
            End If
        End If
    End Sub
    Private Sub Cmd_Install_Click(sender As Object, e As EventArgs) Handles Cmd_Install.Click
        'Install the selected option
        If Integration_Option.Checked Then
            If Not Integration_Install_Worker.IsBusy Then
                Integration_Install_Worker.RunWorkerAsync()
            End If
        ElseIf Console_Option.Checked Then
            If Not Console_Install_Worker.IsBusy Then
                Console_Install_Worker.RunWorkerAsync()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Each manifest is fetched in its own Try, so one failure leaves the other usable; a failed
    ''' manifest stays Nothing and its option stays disabled. The .Result calls block this worker
    ''' thread rather than the UI thread.
    ''' </summary>
    Private Sub Get_Manifests_Worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles Get_Manifests_Worker.DoWork
        Message = "Fetching Manifests - Standby"
        'Get the console manifest
        Try
            Using client As New HttpClient()
                Console_Manifest = System.Text.Json.JsonSerializer.Deserialize(Of Software_Manifest_Manager.Manifest)(client.GetStringAsync(Software_Manifest_Manager.Console_Manifest_Url).Result)
            End Using
        Catch ex As Exception
            ' Exceptions from .Result arrive wrapped in an AggregateException and are caught here
            ' as well.
            Message = "Error fetching Console Manifest."
            Thread.Sleep(2000)
        End Try
        'Get the integration manifest
        Try
            Using client As New HttpClient()
                Integration_Manifest = System.Text.Json.JsonSerializer.Deserialize(Of Software_Manifest_Manager.Manifest)(client.GetStringAsync(Software_Manifest_Manager.Integration_Manifest_Url).Result)
            End Using
        Catch
            Message = "Error fetching Integration Manifest."
            Thread.Sleep(2000)
        End Try
    End Sub
    Private Sub Console_Option_CheckedChanged(sender As Object, e As EventArgs) Handles Console_Option.CheckedChanged
        'Provide install and uninstall options
        If Console_Option.Checked Then
            Async_Progress = 0
            Cmd_Install.Enabled = True
            If File.Exists(Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex\PelbeVex Console\Current\PelbeVex Console.exe")) Then
                Cmd_Uninstall.Enabled = True
            Else
                Cmd_Uninstall.Enabled = False
            End If
        End If
    End Sub
    ''' <summary>
    ''' Follows the same steps as the Integration install, then adds a per-user .cwf file
    ''' association under HKCU Software\Classes.
    ''' </summary>
    Private Sub Console_Install_Worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles Console_Install_Worker.DoWork
        'Install Pelbevex Console
        Dim App_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex\PelbeVex Console")
        Dim App_Current_Folder As String = Path.Combine(App_Folder, "Current")
        Dim Version_Folder As String = Path.Combine(App_Folder, $"ver-{Console_Manifest.Version}")
        Try
            Directory.CreateDirectory(App_Folder)
            'Download the console software
            Dim Software_File As String = Path.Combine(Path.GetTempPath(), $"ver-{Console_Manifest.Version}.zip")
            Async_Download(Console_Manifest.Package_Url, Software_File)
            While Async_Busy = True
                Message = $"Installing PelbeVex Console - {Async_Progress}%"
                Application.DoEvents()
            End While
            If Async_Error = True Then
                Message = "Installation Error - Please Try again"
                Thread.Sleep(2000)
                Exit Try
            End If
            'Ensure there is no pre-existing folder (including files) for the same code version
            If Directory.Exists(Version_Folder) Then Directory.Delete(Version_Folder, True)
            'Extract the zip file to the version folder
            ZipFile.ExtractToDirectory(Software_File, Version_Folder)
            File.Delete(Software_File)
            'Delete any current symlink to any other code version
            If Directory.Exists(App_Current_Folder) Then Directory.Delete(App_Current_Folder)
            'Create the new symlink - using cmd because symlinks created via power-shell or IO.File.CreateSymbolicLink are not recognised as shortcuts
            Dim Link_Creator As New ProcessStartInfo() With {
                .FileName = "cmd.exe",
                .Arguments = $"/c mklink /J ""{App_Current_Folder}"" ""{Version_Folder}""",
                .CreateNoWindow = True,
                .UseShellExecute = False
            }
            Process.Start(Link_Creator).WaitForExit()
            'Create the desktop shortcut
            Dim Desktop_Path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "PelbeVex Console.lnk")
            Dim Shortcut As IWshRuntimeLibrary.IWshShortcut = New IWshRuntimeLibrary.WshShell().CreateShortcut(Desktop_Path)
            Shortcut.TargetPath = "C:\ProgramData\PelbeVex\PelbeVex Console\Current\PelbeVex Console.exe"
            Shortcut.WorkingDirectory = "C:\ProgramData\PelbeVex\PelbeVex Console"
            Shortcut.Description = "PelbeVex Console"
            Shortcut.Save()
            '***************************************************************************************************************
            'Associate the .cwf file extension to the program so it can be executed using an appropriate data (file) argument.
            Dim cwf_extension As String = ".cwf"   ' Extension that will be associated with our program
            Dim cwf_idname As String = "PelbeVex.File"   ' Being written to the HKEY_CLASSES_ROOT
            Dim cwf_program As String = "C:\ProgramData\PelbeVex\PelbeVex Console\Current\PelbeVex Console.exe"
            'Associate the .cwf file extension to the program
            Using cwf_extension_key = Registry.CurrentUser.CreateSubKey($"Software\Classes\{cwf_extension}")
                ' The extension key's default value names the ProgID, so Windows looks up the icon
                ' and the open command under cwf_idname.
                cwf_extension_key.SetValue("", cwf_idname)
            End Using
            'Register our file type
            Using cwf_id_key = Registry.CurrentUser.CreateSubKey($"Software\Classes\{cwf_idname}")
                cwf_id_key.SetValue("", "PelbeVex Connection File")
            End Using
            'Define a default icon
            Using cwf_icon_key = Registry.CurrentUser.CreateSubKey($"Software\Classes\{cwf_idname}\DefaultIcon")
                ' The ",0" suffix selects the first icon resource in the exe.
                cwf_icon_key.SetValue("", $"""{cwf_program}"",0")
            End Using
            'Define the open command with the file to open as argument.
            Using cwf_shell_key = Registry.CurrentUser.CreateSubKey($"Software\Classes\{cwf_idname}\shell\open\command")
                ' Quoting "%1" passes the opened file's path as one argument even when it contains
                ' spaces.
                cwf_shell_key.SetValue("", $"""{cwf_program}"" ""%1""")
            End Using
            'Update Windows. Not required, but ensures that Windows sees a change and updates the file associations
            SHChangeNotify(&H8000000, &H1000, IntPtr.Zero, IntPtr.Zero)
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Software Install Error - " & ex.Message, MsgBoxStyle.Exclamation)
            Restart()
        End Try
    End Sub
    ''' <summary>
    ''' Removes the whole Console folder, including every ver- folder and the Current junction, then
    ''' the desktop shortcut, then the file association.
    ''' </summary>
    Private Sub Console_Uninstall_Worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles Console_Uninstall_Worker.DoWork
        'Uninstall Pelbevex Console
        Dim App_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex\PelbeVex Console")
        Message = "Uninstalling Pelbevex Console"
        Thread.Sleep(2000)
        Try
            If Directory.Exists(App_Folder) Then Directory.Delete(App_Folder, True)
            Dim Desktop_Path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "PelbeVex Console.lnk")
            If File.Exists(Desktop_Path) Then File.Delete(Desktop_Path)
            '****************************************************************************************
            'Clean up the file type association
            'Note, if the file association is changed, you need to update the extension and ProgID values.
            Dim cwf_extension As String = ".cwf"  ' Extension that is being unregistered with our program
            Dim cwf_idname As String = "PelbeVex.File"   ' Being written to the HKEY_CLASSES_ROOT
            Using explicit_extension_key = Registry.CurrentUser.OpenSubKey($"Software\Classes\{cwf_extension}", True)
                'The LanveRo may have changed the extension's unnamed value from our ProgID.
                If explicit_extension_key IsNot Nothing Then
                    ' The extension's default value is cleared only if it still names this ProgID
                    ' (compared case-insensitively), so a different program's claim on .cwf is
                    ' kept. Passing False means no error if the value is already gone.
                    If String.Equals(explicit_extension_key.GetValue("", ""), cwf_idname, StringComparison.OrdinalIgnoreCase) Then
                        explicit_extension_key.DeleteValue("", False)
                    End If
                End If
            End Using
            'Remove the ProgID subkey
            Try
                ' Passing False suppresses the missing-key error, and the empty Catch swallows any
                ' other failure so the shell notification still runs.
                Registry.CurrentUser.DeleteSubKeyTree($"Software\Classes\{cwf_idname}", False)
            Catch
            End Try
            'Update Windows. Not required, but ensures that Windows sees the change and updates the file associations
            SHChangeNotify(&H8000000, &H1000, IntPtr.Zero, IntPtr.Zero)
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Software Uninstall Error - " & ex.Message, MsgBoxStyle.Exclamation)
            Restart()
        End Try
    End Sub
    ''' <summary>
    ''' Unlike the Console uninstall, no registry work is done here; only the folder and the desktop
    ''' shortcut are removed.
    ''' </summary>
    Private Sub Integration_Uninstall_Worker_DoWork(sender As Object, e As DoWorkEventArgs) Handles Integration_Uninstall_Worker.DoWork
        'Uninstall Pelbevex Integration
        Dim App_Folder As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData), "PelbeVex\PelbeVex Integration")
        Message = "Uninstalling Pelbevex Integration"
        ' The pause gives Screen_Timer time to show the uninstall message before the files are
        ' removed.
        Thread.Sleep(2000)
        Try
            If Directory.Exists(App_Folder) Then Directory.Delete(App_Folder, True)
            Dim Desktop_Path = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory), "PelbeVex Integration.lnk")
            If File.Exists(Desktop_Path) Then File.Delete(Desktop_Path)
        Catch ex As Exception
            Cursor.Current = Cursors.Default
            MsgBox("Software Uninstall Error - " & ex.Message, MsgBoxStyle.Exclamation)
            Restart()
        End Try
    End Sub
    ''' <summary>
    ''' On each tick, gives every button a white background when it is enabled and a Gainsboro
    ''' background when it is not.
    ''' </summary>
    Private Sub Button_Highlighter_Tick(sender As Object, e As EventArgs) Handles Button_Highlighter.Tick
        If Cmd_Uninstall.Enabled Then
            Cmd_Uninstall.BackColor = Color.White
        Else
            Cmd_Uninstall.BackColor = Color.Gainsboro
        End If
        If Cmd_Install.Enabled Then
            Cmd_Install.BackColor = Color.White
        Else
            Cmd_Install.BackColor = Color.Gainsboro
        End If
    End Sub
End Class
