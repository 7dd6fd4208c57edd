''' <summary>
''' Test helpers shared by the test classes: a new empty folder, and a control of a form by name.
''' </summary>
Friend Module TestHelp
    Function TempDir() As String
        Return Directory.CreateDirectory(Path.Combine(Path.GetTempPath(), "fl3d-" & Guid.NewGuid().ToString("N"))).FullName
    End Function

    Function Ctl(ByVal f As Form, ByVal name As String) As Control
        Return f.Controls.Find(name, True)(0)
    End Function
End Module
