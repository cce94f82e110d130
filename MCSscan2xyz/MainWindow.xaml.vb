' Lets the user pick an input CSV of scan lines and an output file, then converts the file on a
' background worker so the window stays responsive. The click handlers store the paths and set the
' two ok flags, and the convert button starts one of two workers taken from the window resources.
' Either worker counts the input lines, skips the first line, parses each remaining line with
' ParseMcs and projects every point from the line's origin with EMath.RangeBearing. The first
' worker writes full records under a header, while the second writes only X,Y and depth. BgwErrors
' is set on the worker thread and read later in the completion handler.
Imports System.ComponentModel
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media.Imaging
Imports zensatra

Class MainWindow

    ''' <summary>
    ''' Path chosen in the open dialog; passed to the worker through the argument array, not read by
    ''' it directly.
    ''' </summary>
    Private SelCsv As String
    Private SelXyz As String
    ''' <summary>
    ''' Both flags must be True before a conversion can start; each dialog handler sets its flag and
    ''' clears it on cancel.
    ''' </summary>
    Private IsCsvOk As Boolean
    Private IsXyzOk As Boolean
    ''' <summary>
    ''' Set on the worker thread when the line count fails or a line does not parse; read on the UI
    ''' thread after completion.
    ''' </summary>
    Private BgwErrors As Boolean

    ''' <summary>
    ''' Filled in New from window resources with TryCast, so each stays Nothing if the resource is
    ''' missing or is not a BackgroundWorker.
    ''' </summary>
    Private ReadOnly worker As BackgroundWorker
    Private ReadOnly worker2 As BackgroundWorker

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.worker = TryCast(FindResource("BgwConvert"), BackgroundWorker)
        Me.worker2 = TryCast(FindResource("BgwConvert2"), BackgroundWorker)
    End Sub

    Private Sub MainWindow_Loaded(ByVal sender As Object, ByVal e As RoutedEventArgs) Handles Me.Loaded
        ' The icon is read from a Resources folder beside the executable, and the default icon is
        ' kept if that file is missing.
        Dim IconPath As String = My.Application.Info.DirectoryPath + "\Resources\MoonStar1.ico"
        If File.Exists(IconPath) Then
            Dim iconUri As New Uri(IconPath)
            Icon = New BitmapImage(iconUri)
        End If

        SelCsv = ""
        SelXyz = ""
        IsCsvOk = False
        IsXyzOk = False
    End Sub

    Private Sub BtCsvPath_Click(sender As Object, e As RoutedEventArgs) Handles BtCsvPath.Click
        Dim MyDialog As New Microsoft.Win32.OpenFileDialog()
        MyDialog.DefaultExt = "csv"
        MyDialog.Filter = "Comma Separated Values (*.csv)|*.csv|All Files (*.*)|*.*"
        MyDialog.FilterIndex = 1
        MyDialog.Multiselect = False
        MyDialog.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
        ' ShowDialog returns a nullable Boolean, so comparing it to True treats both False and
        ' Nothing as a cancel.
        Dim result? As Boolean = MyDialog.ShowDialog
        If result = True Then
            Dim MyCsv As String
            MyCsv = MyDialog.FileName
            If File.Exists(MyCsv) Then
                InCsvPath.Text = MyCsv
                SelCsv = MyCsv
                IsCsvOk = True
            Else
                InCsvPath.Text = "Select a file ..."
                SelCsv = ""
                IsCsvOk = False
            End If
        Else
            ' Cancelling clears only the flag; the old path and text box contents stay as they
            ' were.
            IsCsvOk = False
        End If
    End Sub

    Private Sub BtXyzPath_Click(sender As Object, e As RoutedEventArgs) Handles BtXyzPath.Click
        Dim InitialFolder As String
        Dim DefaultFileName As String

        ' When an input is already chosen, the save dialog opens in its folder and suggests its
        ' name.
        If IsCsvOk Then
            Dim FInfo As New FileInfo(SelCsv)
            InitialFolder = FInfo.DirectoryName
            DefaultFileName = FInfo.Name
        Else
            InitialFolder = Environment.GetFolderPath(Environment.SpecialFolder.Desktop)
            DefaultFileName = "output.csv"
        End If

        Dim DefaultExportFile As String
        ' Drops the last three characters and adds "xyz", so "scan.csv" becomes "scan.xyz" and the
        ' fallback "output.csv" becomes "output.xyz".
        DefaultExportFile = DefaultFileName.Substring(0, DefaultFileName.Length - 3) + "xyz"

        Dim dlg As New Microsoft.Win32.SaveFileDialog()
        dlg.DefaultExt = "xyz"
        dlg.Filter = "XYZ Files (*.xyz)|*.xyz|All Files (*.*)|*.*"
        dlg.FilterIndex = 1
        dlg.AddExtension = True
        dlg.FileName = DefaultExportFile
        dlg.InitialDirectory = InitialFolder
        Dim result? As Boolean = dlg.ShowDialog
        If result = True Then
            Dim strFilename As String = dlg.FileName
            OutXyzPath.Text = strFilename
            SelXyz = strFilename
            IsXyzOk = True
        Else
            IsXyzOk = False
        End If
    End Sub

    ' manage the way export structure is arranged
    Private Sub ExportKind_Click(sender As Object, e As RoutedEventArgs) Handles FullExport.Click, XyzExport.Click
        ' Keeps exactly one export mode selected: if a click leaves the clicked button unchecked,
        ' the other button is checked instead.
        Dim rbName As String = CType(sender, RadioButton).Name

        Select Case rbName
            Case "FullExport"
                If FullExport.IsChecked = False Then
                    FullExport.IsChecked = False
                    XyzExport.IsChecked = True
                End If
            Case "XyzExport"
                If XyzExport.IsChecked = False Then
                    FullExport.IsChecked = True
                    XyzExport.IsChecked = False
                End If
        End Select
    End Sub

    ' start conversion
    Private Sub BtConvert_Click(sender As Object, e As RoutedEventArgs) Handles BtConvert.Click
        If IsCsvOk And IsXyzOk Then
            ' Index 0 is the input path and index 1 the output path, which is the order both
            ' DoWork handlers read.
            Dim SelIn(1) As String
            SelIn(0) = SelCsv
            SelIn(1) = SelXyz

            ' The path buttons stay disabled until the completion handler enables them again.
            BtCsvPath.IsEnabled = False
            BtXyzPath.IsEnabled = False

            ' Only one conversion may run across both workers; if either is busy, the click starts
            ' nothing.
            If Not (worker.IsBusy Or worker2.IsBusy) Then
                ' RunWorkerAsync looks for an event handler for DoWork
                ' and calls it in a new thread. It passes the optional
                ' parameter to the DoWork event handler 
                If FullExport.IsChecked = True Then
                    worker.RunWorkerAsync(SelIn)
                    BtConvert.IsEnabled = False
                Else
                    worker2.RunWorkerAsync(SelIn)
                    BtConvert.IsEnabled = False
                End If
            End If
        Else
            ' Without two confirmed paths, nothing runs and all three buttons are enabled.
            BtCsvPath.IsEnabled = True
            BtXyzPath.IsEnabled = True
            BtConvert.IsEnabled = True
        End If
    End Sub

    Public Sub BgwConvert_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ' do some work
        Dim SelIn() As String = CType(e.Argument, String())
        ' These locals shadow the fields of the same name, so the worker uses only the paths it
        ' was handed.
        Dim SelCsv As String = SelIn(0)
        Dim SelXyz As String = SelIn(1)

        ' Reset at the start of each run so a warning from an earlier run does not carry over.
        BgwErrors = False


        Dim InputLines As Integer
        ' A False result, for an empty or unreadable input, ends the run before any output file is
        ' opened.
        If Not Functions.CountFileLines(SelCsv, InputLines) Then
            BgwErrors = True
            Return
        End If

        Dim OutLine As String = ""
        Dim iDate As String = ""
        Dim iTime As String = ""
        Dim KP As Double
        Dim Origin As Point3D
        Dim Heading As Double
        Dim NoPoints As Integer
        ' ParseMcs reallocates this array on each successful parse to fit the line's declared
        ' point count.
        Dim Points(0) As Point3D
        Dim PercentageComplete As Integer
        Dim PrevPercentage As Integer = 0

        Using reader As System.IO.StreamReader = New System.IO.StreamReader(SelCsv)
            Using writer As System.IO.StreamWriter = New StreamWriter(SelXyz)
                ' The first input line is discarded as a header, so the loop reads the remaining
                ' InputLines - 1 lines.
                reader.ReadLine()
                OutLine = "Date,Time,KP,Easting,Northing,Elevation,Heading,DeltaX,DeltaY,NoSection,NoPoint,PointX,PointY,PointZ" + vbNewLine
                writer.Write(OutLine)
                ' main loop
                Dim i As Integer
                For i = 1 To InputLines - 1
                    ' export temporary variables for forced echo analysis
                    Dim EchoHeading As Double
                    Dim EchoAngle As Double
                    Dim RBearing As Point3D
                    If Functions.ParseMcs(reader.ReadLine, iDate, iTime, KP, Origin, Heading, NoPoints, Points) Then
                        For j As Integer = 0 To NoPoints - 1
                            ' The direction used is the heading turned by 90 degrees; it is the
                            ' same for every point of a line.
                            EchoHeading = EMath.DegRad(Heading + 90)
                            EchoAngle = EMath.BearingToAngle(EchoHeading)
                            RBearing = EMath.RangeBearing(Origin.X, Origin.Y, Points(j).X, EchoAngle, True)

                            OutLine = iDate & "," & iTime & "," & KP.ToString("0.000") & ","
                            OutLine += Origin.X.ToString("0.000") & "," & Origin.Y.ToString("0.000") & "," & Origin.Z.ToString("0.000") & ","
                            OutLine += Heading.ToString("0.000") + "," & Points(j).X.ToString("0.000") + "," & Points(j).Y.ToString("0.000") + ","
                            ' j + 1 gives a 1-based point number within the section.
                            OutLine += i & "," & j + 1 & "," & RBearing.X.ToString("0.000") & "," & RBearing.Y.ToString("0.000") & ","
                            ' Depth is origin elevation plus the point's Y with its sign changed, e.g.
                            ' 2.5 and 10 give "-12.500".
                            OutLine += (-(Origin.Z + Points(j).Y)).ToString("0.000") & vbNewLine
                            writer.Write(OutLine)
                        Next
                    Else
                        BgwErrors = True
                    End If
                    PercentageComplete = CInt(Math.Round(i / InputLines * 100, 0))
                    If PercentageComplete > PrevPercentage Then
                        ' A report is sent only when the whole percentage rises, which caps the
                        ' number of cross-thread updates at about one hundred.
                        worker.ReportProgress(PercentageComplete)
                        PrevPercentage = PercentageComplete
                    End If
                Next
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' BackgroundWorker raises this on the UI thread, so the progress bar can be set directly.
    ''' </summary>
    Public Sub BgwConvert_ProgressChanged(ByVal sender As Object, ByVal e As ProgressChangedEventArgs)
        ' update progress bar
        PgbConvert.Value = e.ProgressPercentage
    End Sub

    ''' <summary>
    ''' e.Error carries any exception that left DoWork, such as a failure to open the output file.
    ''' </summary>
    Public Sub BgwConvert_RunWorkerCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        ' enable the controls again after conversion
        BtCsvPath.IsEnabled = True
        BtXyzPath.IsEnabled = True
        BtConvert.IsEnabled = True
        ' A conversion that stopped on an error, or skipped lines it could not read, is reported
        ' rather than passing for a complete output.
        If e.Error IsNot Nothing Then
            ' An exception takes precedence, and the warning about skipped lines is shown only
            ' when the run ended without one.
            MessageBox.Show(Me, "Conversion stopped: " & e.Error.Message, Title, MessageBoxButton.OK, MessageBoxImage.Error)
        ElseIf BgwErrors Then
            MessageBox.Show(Me, "Some input lines could not be read and were skipped.", Title, MessageBoxButton.OK, MessageBoxImage.Warning)
        End If
    End Sub

    ''' <summary>
    ''' Follows the same steps as BgwConvert_DoWork but writes no header and no date, time or origin
    ''' fields, only one projected X,Y and depth row per point.
    ''' </summary>
    Public Sub BgwConvert2_DoWork(ByVal sender As Object, ByVal e As DoWorkEventArgs)
        ' do some work
        Dim SelIn() As String = CType(e.Argument, String())
        Dim SelCsv As String = SelIn(0)
        Dim SelXyz As String = SelIn(1)

        BgwErrors = False


        Dim InputLines As Integer
        If Not Functions.CountFileLines(SelCsv, InputLines) Then
            BgwErrors = True
            Return
        End If

        Dim OutLine As String = ""
        Dim iDate As String = ""
        Dim iTime As String = ""
        Dim KP As Double
        Dim Origin As Point3D
        Dim Heading As Double
        Dim NoPoints As Integer
        Dim Points(0) As Point3D
        Dim PercentageComplete As Integer
        Dim PrevPercentage As Integer = 0

        Using reader As System.IO.StreamReader = New System.IO.StreamReader(SelCsv)
            Using writer As System.IO.StreamWriter = New StreamWriter(SelXyz)
                ' The first input line is still skipped, even though this output has no header
                ' line.
                reader.ReadLine()
                ' main loop
                Dim i As Integer
                For i = 1 To InputLines - 1
                    ' export temporary variables for forced echo analysis
                    Dim EchoHeading As Double
                    Dim EchoAngle As Double
                    Dim RBearing As Point3D
                    If Functions.ParseMcs(reader.ReadLine, iDate, iTime, KP, Origin, Heading, NoPoints, Points) Then
                        For j As Integer = 0 To NoPoints - 1
                            EchoHeading = EMath.DegRad(Heading + 90)
                            EchoAngle = EMath.BearingToAngle(EchoHeading)
                            RBearing = EMath.RangeBearing(Origin.X, Origin.Y, Points(j).X, EchoAngle, True)

                            ' Easting, northing and depth come from the same projection and depth
                            ' formula as in the full export.
                            OutLine = RBearing.X.ToString("0.000") & "," & RBearing.Y.ToString("0.000") & ","
                            OutLine += (-(Origin.Z + Points(j).Y)).ToString("0.000") & vbNewLine
                            writer.Write(OutLine)
                        Next
                    Else
                        BgwErrors = True
                    End If

                    PercentageComplete = CInt(Math.Round(i / InputLines * 100, 0))
                    If PercentageComplete > PrevPercentage Then
                        ' Progress is reported through worker2, the worker that is running this
                        ' handler.
                        worker2.ReportProgress(PercentageComplete)
                        PrevPercentage = PercentageComplete
                    End If
                Next
            End Using
        End Using
    End Sub

End Class
