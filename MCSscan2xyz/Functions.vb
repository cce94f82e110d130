Imports System.IO
Imports zensatra

Module Functions

    ''' <summary>
    ''' Counts every line, the header included, so callers can size the progress. Returns False with
    ''' a count of zero for an empty file or when reading fails for any reason.
    ''' </summary>
    Public Function CountFileLines(InputFile As String, ByRef LineCount As Integer) As Boolean
        Dim rLinesCount As Integer = 0
        Try
            Using objReader As New IO.StreamReader(InputFile)
                Do While Not objReader.EndOfStream
                    objReader.ReadLine()
                    rLinesCount += 1
                Loop
            End Using
        Catch ex As Exception
            rLinesCount = 0
        End Try
        If rLinesCount > 0 Then
            LineCount = rLinesCount
            Return True
        Else
            LineCount = 0
            Return False
        End If
    End Function

    ''' <summary>
    ''' Field layout: 0 date, 1 time, 2 KP, 3 easting, 4 northing, 5 elevation, 6 heading, 7 point
    ''' count, then X,Y pairs from field 8. Returns False unless all three origin values parse and
    ''' the count is above zero; NoPoints then comes back as the number of pairs read.
    ''' </summary>
    Public Function ParseMcs(InputLine As String, ByRef iDate As String, ByRef iTime As String, ByRef KP As Double,
                                ByRef Origin As Point3D, ByRef Heading As Double, ByRef NoPoints As Integer,
                                ByRef Points() As Point3D) As Boolean

        Dim MlineSplit() As String = InputLine.Split(","c)
        Dim iX As Boolean
        Dim iY As Boolean
        Dim iZ As Boolean
        Dim pX As Double
        Dim pY As Double

        ' Parse first part of line with general information; a blank line or one without a time
        ' field is not a measurement.
        If MlineSplit.Count < 2 Then Return False
        iDate = MlineSplit(0) ' date
        iTime = MlineSplit(1) ' time mcs 
        Try
            ' KP and heading fall back to 0 without failing the line; only the origin coordinates
            ' decide success.
            KP = Double.Parse(MlineSplit(2))    ' kp
        Catch ex As Exception
            KP = 0
        End Try
        Try
            Origin.X = Double.Parse(MlineSplit(3))  ' easting
            iX = True
        Catch ex As Exception
            Origin.X = 0
            iX = False
        End Try
        Try
            Origin.Y = Double.Parse(MlineSplit(4))  ' northing
            iY = True
        Catch ex As Exception
            Origin.Y = 0
            iY = False
        End Try
        Try
            Origin.Z = Double.Parse(MlineSplit(5))  ' elevation
            iZ = True
        Catch ex As Exception
            Origin.Z = 0
            iZ = False
        End Try
        Try
            Heading = Double.Parse(MlineSplit(6))   ' heading
        Catch ex As Exception
            Heading = 0
        End Try
        Try
            NoPoints = Integer.Parse(MlineSplit(7)) ' number of points in  measurement
        Catch ex As Exception
            NoPoints = 0
        End Try

        ' Parse second part of line with points information
        If iX And iY And iZ Then

            If NoPoints > 0 Then
                ' Points is reallocated on every call with a slot for each declared point; only the
                ' first k, the pairs that parse, are filled.
                ReDim Points(NoPoints - 1)
                Dim k As Integer = 0
                ' Stopping at Count - 2 keeps i + 1 inside the array. A pair that fails to parse
                ' is skipped without advancing k, so the next good pair takes its slot.
                For i As Integer = 8 To MlineSplit.Count - 2 Step 2
                    Try
                        pX = Double.Parse(MlineSplit(i))
                        pY = Double.Parse(MlineSplit(i + 1))
                        Points(k).X = pX
                        Points(k).Y = pY
                        k += 1
                        If k >= NoPoints Then Exit For
                    Catch ex As Exception
                        If k >= NoPoints Then Exit For
                    End Try
                Next

                NoPoints = k
                Return True
            Else
                Return False
            End If
        Else
            Return False
        End If
    End Function
End Module
