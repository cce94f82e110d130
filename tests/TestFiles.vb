''' <summary>
''' A fresh path in the temporary folder for a test's own file.
''' </summary>
Module TestFiles
    Function NewTempPath(Extension As String) As String
        Return Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & Extension)
    End Function

    ''' <summary>
    ''' Runs Act under the named culture, then puts the thread's culture back.
    ''' </summary>
    Sub WithCulture(Name As String, Act As Action)
        Dim Culture As Globalization.CultureInfo = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo(Name)
        Try
            Act()
        Finally
            Threading.Thread.CurrentThread.CurrentCulture = Culture
        End Try
    End Sub
End Module
