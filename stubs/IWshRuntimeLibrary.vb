'Stand-in for the Windows Script Host COM library (IWshRuntimeLibrary), which this machine lacks.
'A shortcut is saved as a plain text file at the path it was created for: one "Name=Value" line a property.
Namespace IWshRuntimeLibrary
    Public Interface IWshShortcut
        Property TargetPath As String
        Property WorkingDirectory As String
        Property Description As String
        Sub Save()
    End Interface
    Public Class WshShell
        Public Function CreateShortcut(PathLink As String) As IWshShortcut
            Return New WshShortcut(PathLink)
        End Function
    End Class
    Public Class WshShortcut
        Implements IWshShortcut
        Private ReadOnly Link_Path As String
        Public Sub New(PathLink As String)
            Link_Path = PathLink
        End Sub
        Public Property TargetPath As String Implements IWshShortcut.TargetPath
        Public Property WorkingDirectory As String Implements IWshShortcut.WorkingDirectory
        Public Property Description As String Implements IWshShortcut.Description
        Public Sub Save() Implements IWshShortcut.Save
            'Windows always has a desktop folder; a fresh machine here may not
            IO.Directory.CreateDirectory(IO.Path.GetDirectoryName(Link_Path))
            IO.File.WriteAllLines(Link_Path, {$"TargetPath={TargetPath}", $"WorkingDirectory={WorkingDirectory}", $"Description={Description}"})
        End Sub
    End Class
End Namespace
