''' <summary>
''' A fresh path in the temporary folder for a test's own file.
''' </summary>
Module TestFiles
    Function NewTempPath(Extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & Extension)
    End Function
End Module
