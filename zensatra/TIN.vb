''' <summary>
''' Loads a binary terrain triangulation file into arrays of points, edges and triangles, then
''' answers elevation and triangle queries by scanning those triangles. The constructor skips fixed
''' header fields, reads the counts and bounding box, checks the counts against the bytes left in
''' the file, and loads vertex coordinates, per-vertex records and edges. Triangles are not read
''' from the file: they are rebuilt from the edge list, and each edge's status and T1/T2 record how
''' many rebuilt triangles already use it. The query methods walk triangles 0 to HdrTrglCount - 1 in
''' order and use the first triangle that contains the point.
''' </summary>
Public Class TIN
    ''' <summary>
    ''' Edge between two point indices, stored with V1 &lt;= V2; SegStat counts the triangles using
    ''' it, and T1/T2 hold their indices.
    ''' </summary>
    Private Structure Segment
        Dim V1 As Int32
        Dim V2 As Int32
        Dim SegStat As SegmentStatus
        Dim T1 As Int32
        Dim T2 As Int32
    End Structure
    Private Structure TriangleIDs
        Dim V1 As Int32
        Dim V2 As Int32
        Dim V3 As Int32
    End Structure

    Private ClPoints() As Point3D
    Private ClLines() As Segment
    Private ClTriangles() As TriangleIDs

    ''' <summary>
    ''' HdrTrglCount starts as the header value but is lowered to the number of triangles actually
    ''' rebuilt, so the query loops never read unfilled entries.
    ''' </summary>
    Private HdrPntCount As Int32
    Private HdrTrglCount As Int32
    Private HdrLineCount As Int32

    Private Xmin As Double
    Private Xmax As Double
    Private Ymin As Double
    Private Ymax As Double
    Private Zmin As Double
    Private Zmax As Double

    Private AvgLineLenght As Double

    Public ReadOnly Property Points() As Point3D()
        Get
            Return ClPoints
        End Get
    End Property
    Public ReadOnly Property EastMin() As Double
        Get
            Return Xmin
        End Get
    End Property
    Public ReadOnly Property NorthMin() As Double
        Get
            Return Ymin
        End Get
    End Property
    Public ReadOnly Property ElevationMin() As Double
        Get
            Return Zmin
        End Get
    End Property
    Public ReadOnly Property EastMax() As Double
        Get
            Return Xmax
        End Get
    End Property
    Public ReadOnly Property NorthMax() As Double
        Get
            Return Ymax
        End Get
    End Property
    Public ReadOnly Property ElevationMax() As Double
        Get
            Return Zmax
        End Get
    End Property
    ''' <summary>
    ''' The ranges come from the header bounds, not from the loaded points.
    ''' </summary>
    Public ReadOnly Property EastRange() As Double
        Get
            Return Xmax - Xmin
        End Get
    End Property
    Public ReadOnly Property NorthRange() As Double
        Get
            Return Ymax - Ymin
        End Get
    End Property
    Public ReadOnly Property ElevationRange() As Double
        Get
            Return Zmax - Zmin
        End Get
    End Property
    ''' <summary>
    ''' Holds 0 when the file has no edges; see the running average in the constructor.
    ''' </summary>
    Public ReadOnly Property AveragePointDistance() As Double
        Get
            Return AvgLineLenght
        End Get
    End Property

    ''' <summary>
    ''' Throws InvalidDataException for negative or oversized counts or an edge vertex out of range;
    ''' a file shorter than its records ends in an EndOfStreamException from the reader.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        Dim dnt As Int32

        Dim UpCandidate As Int32
        Dim LeftCandidate As Int32

        Dim UpLineID As Int32
        Dim LeftLineID As Int32
        Dim RightLineID As Int32
        Dim TriBuff As TriangleIDs
        Dim OldV3 As Int32

        Dim FI As New System.IO.FileInfo(FileName)
        Dim FileSize As Int64
        FileSize = FI.Length()
        Dim FStr As New System.IO.FileStream(FileName, IO.FileMode.Open, IO.FileAccess.Read)
        ' Disposing the reader also closes FStr, so the stream is released on both normal and
        ' error exits.
        Using BStr As New System.IO.BinaryReader(FStr)
            ' Header layout: 2 Int32, point count, 20 Int32, triangle count, line count, 19 Int32,
            ' six bound doubles and 87 more doubles, which is 920 bytes before the point data.
            dnt = BStr.ReadInt32

            dnt = BStr.ReadInt32
            HdrPntCount = BStr.ReadInt32
            Dim LineStart As Point3D
            Dim LineEnd As Point3D

            For i = 0 To 19
                dnt = BStr.ReadInt32
            Next
            HdrTrglCount = BStr.ReadInt32
            HdrLineCount = BStr.ReadInt32
            For i = 0 To 18
                dnt = BStr.ReadInt32
            Next
            Xmin = BStr.ReadDouble
            Ymin = BStr.ReadDouble
            Zmin = BStr.ReadDouble
            Xmax = BStr.ReadDouble
            Ymax = BStr.ReadDouble
            Zmax = BStr.ReadDouble

            Dim dbl As Double
            dbl = BStr.ReadDouble
            dbl = BStr.ReadDouble
            dbl = BStr.ReadDouble
            For i = 1 To 84
                dbl = BStr.ReadDouble
            Next
            ' Each point takes 24 bytes of coordinates plus a 24-byte record, and each edge takes
            ' 16 bytes; triangles are not stored. CLng keeps the products from overflowing Int32.
            ' For example, 1000 points and 3000 edges need 96000 bytes after the header.
            If HdrPntCount < 0 OrElse HdrLineCount < 0 OrElse HdrTrglCount < 0 OrElse
                CLng(HdrPntCount) * 48L + CLng(HdrLineCount) * 16L > FileSize - FStr.Position Then
                BStr.Close()
                Throw New System.IO.InvalidDataException("Invalid TIN header counts.")
            End If
            ' A zero count gives ReDim(-1), an empty array, so the loops below do nothing.
            ReDim ClPoints(HdrPntCount - 1)
            For g = 0 To HdrPntCount - 1
                ClPoints(g).X = BStr.ReadDouble
                ClPoints(g).Y = BStr.ReadDouble
                ClPoints(g).Z = BStr.ReadDouble
            Next

            ' Only the second Int32 of each vertex record is kept; the edge-marking pass compares
            ' it with edge ends.
            Dim save_lines(HdrPntCount - 1) As Integer ' Annoto a quale linea appartiene ogni vertice per harvesare i triangoto piu avanti

            For f = 0 To HdrPntCount - 1
                dnt = BStr.ReadInt32  ' Line
                save_lines(f) = BStr.ReadInt32 ' Address
                dnt = BStr.ReadInt32 ' Triangle
                dnt = BStr.ReadInt32 ' Status
                dnt = BStr.ReadInt32
                dnt = BStr.ReadInt32
            Next


            ' Legge le righe
            ReDim ClLines(HdrLineCount - 1)
            Dim v1, v2 As Integer
            For i = 0 To HdrLineCount - 1
                v1 = BStr.ReadInt32
                dnt = BStr.ReadInt32
                v2 = BStr.ReadInt32
                dnt = BStr.ReadInt32
                If v1 < 0 OrElse v1 >= HdrPntCount OrElse v2 < 0 OrElse v2 >= HdrPntCount Then
                    BStr.Close()
                    Throw New System.IO.InvalidDataException("Invalid TIN vertex index.")
                End If
                ' Storing the lower index first lets later matching compare fixed ends. For
                ' example, an edge read as (7,3) is stored as (3,7).
                If v1 > v2 Then
                    ClLines(i).V1 = v2
                    ClLines(i).V2 = v1
                Else
                    ClLines(i).V1 = v1
                    ClLines(i).V2 = v2
                End If
                ClLines(i).SegStat = SegmentStatus.NotDefined
                If i = 0 Then
                    LineStart = ClPoints(ClLines(0).V1)
                    LineEnd = ClPoints(ClLines(0).V2)
                    AvgLineLenght = EMath.Distance(LineStart, LineEnd, False)

                Else
                    LineStart = ClPoints(ClLines(i).V1)
                    LineEnd = ClPoints(ClLines(i).V2)
                    ' Each new length is averaged with the previous result, so later edges weigh
                    ' more. For example, lengths 2, 4 and 6 give 3, then 4.5.
                    AvgLineLenght = (AvgLineLenght + EMath.Distance(LineStart, LineEnd, False)) / 2
                End If
            Next
            ' For vertex i, an edge is marked IsLimit when its low end is i and its high end
            ' equals save_lines(i). Each edge has exactly one V1, so only one iteration can write
            ' a given edge and the parallel writes do not overlap. The cost is points times edges.
            Parallel.For(0, HdrPntCount, Sub(i)

                                             For LineID As Int32 = 0 To HdrLineCount - 1
                                                 If i = ClLines(LineID).V1 AndAlso save_lines(i) = ClLines(LineID).V2 Then

                                                     ClLines(LineID).SegStat = SegmentStatus.IsLimit
                                                     ClLines(LineID).T1 = Int32.MinValue
                                                 End If
                                             Next
                                         End Sub)

            ' Legge i triangoli
            ReDim ClTriangles(HdrTrglCount - 1)
            ' For each triangle slot, the first edge that is not yet SecondAssigned becomes the Up
            ' edge. A Left edge sharing Up's V2 supplies a third vertex, and a Right edge joining
            ' V1 to that vertex closes the triangle. The nested scans make each slot cost up to
            ' edges cubed.
            For T = 0 To HdrTrglCount - 1
                UpLineID = Int32.MinValue
                LeftLineID = Int32.MinValue
                RightLineID = Int32.MinValue

                For UpCandidate = 0 To HdrLineCount - 1
                    If ClLines(UpCandidate).SegStat <> SegmentStatus.SecondAssigned Then
                        ' Each candidate line starts its search afresh, with no third vertex yet.
                        LeftLineID = Int32.MinValue
                        RightLineID = Int32.MinValue
                        TriBuff.V3 = -1
                        UpLineID = UpCandidate
                        TriBuff.V1 = ClLines(UpCandidate).V1
                        TriBuff.V2 = ClLines(UpCandidate).V2
                        ' A line that already holds one triangle needs a third vertex other than that
                        ' triangle's.
                        OldV3 = -1
                        If ClLines(UpCandidate).SegStat = SegmentStatus.FirstAssigned Then
                            With ClTriangles(ClLines(UpCandidate).T1)
                                ' Subtracting the shared pair from the vertex sum leaves the old
                                ' third vertex. For example, triangle (3,7,9) on edge (3,7) gives
                                ' 19 - 10 = 9.
                                OldV3 = .V1 + .V2 + .V3 - TriBuff.V1 - TriBuff.V2
                            End With
                        End If

                        For LeftCandidate = 0 To HdrLineCount - 1
                            ' Both orientations are tested because the shared vertex may be either
                            ' end of the normalized candidate. The Right search runs after every
                            ' candidate, so the first Left edge whose vertex closes a triangle
                            ' wins.
                            If ClLines(LeftCandidate).V1 = ClLines(UpLineID).V2 AndAlso LeftCandidate <> UpCandidate AndAlso ClLines(LeftCandidate).V2 <> OldV3 Then

                                LeftLineID = LeftCandidate
                                TriBuff.V3 = ClLines(LeftCandidate).V2
                            End If
                            If ClLines(LeftCandidate).V2 = ClLines(UpLineID).V2 AndAlso LeftCandidate <> UpCandidate AndAlso ClLines(LeftCandidate).V1 <> OldV3 Then

                                LeftLineID = LeftCandidate
                                TriBuff.V3 = ClLines(LeftCandidate).V1
                            End If

                            ' Before any Left match, TriBuff.V3 is -1, which no edge contains, so
                            ' RightLineID stays unset.
                            For RightCandidate = 0 To HdrLineCount - 1
                                If (ClLines(RightCandidate).V1 = TriBuff.V1 And ClLines(RightCandidate).V2 = TriBuff.V3) Then
                                    RightLineID = RightCandidate
                                    Exit For
                                End If
                                If (ClLines(RightCandidate).V1 = TriBuff.V3 And ClLines(RightCandidate).V2 = TriBuff.V1) Then
                                    RightLineID = RightCandidate
                                    Exit For
                                End If
                            Next

                            If RightLineID > Int32.MinValue Then Exit For
                        Next

                        ' Each of the three edges takes T in T1 when free, otherwise in T2. An
                        ' IsLimit edge is not NotDefined, so its single triangle goes into T2 and
                        ' it becomes SecondAssigned at once.
                        If LeftLineID > Int32.MinValue And RightLineID > Int32.MinValue Then
                            If ClLines(UpLineID).SegStat = SegmentStatus.NotDefined Then
                                ClLines(UpLineID).T1 = T
                                ClLines(UpLineID).SegStat = SegmentStatus.FirstAssigned
                            Else
                                ClLines(UpLineID).T2 = T
                                ClLines(UpLineID).SegStat = SegmentStatus.SecondAssigned
                            End If

                            If ClLines(LeftLineID).SegStat = SegmentStatus.NotDefined Then
                                ClLines(LeftLineID).T1 = T
                                ClLines(LeftLineID).SegStat = SegmentStatus.FirstAssigned
                            Else
                                ClLines(LeftLineID).T2 = T
                                ClLines(LeftLineID).SegStat = SegmentStatus.SecondAssigned
                            End If

                            If ClLines(RightLineID).SegStat = SegmentStatus.NotDefined Then
                                ClLines(RightLineID).T1 = T
                                ClLines(RightLineID).SegStat = SegmentStatus.FirstAssigned
                            Else
                                ClLines(RightLineID).T2 = T
                                ClLines(RightLineID).SegStat = SegmentStatus.SecondAssigned
                            End If
                            ' Leaving the Up scan makes the next slot restart from edge 0.
                            Exit For
                        End If
                    End If
                Next

                ' No line could take another triangle, so the file holds no more than those found, and
                ' lookups see only them.
                If LeftLineID = Int32.MinValue OrElse RightLineID = Int32.MinValue Then
                    HdrTrglCount = T
                    Exit For
                End If
                ClTriangles(T) = TriBuff
            Next
        End Using

    End Sub

    ''' <summary>
    ''' Valid IDs run from 0 to HdrTrglCount - 1; IDs beyond the array throw
    ''' IndexOutOfRangeException.
    ''' </summary>
    Public Function GetTriangleByID(ByVal ID As Int32) As Triangle
        Dim tmp As Triangle
        tmp.V1 = ClPoints(ClTriangles(ID).V1)
        tmp.V2 = ClPoints(ClTriangles(ID).V2)
        tmp.V3 = ClPoints(ClTriangles(ID).V3)
        Return tmp
    End Function

    ''' <summary>
    ''' Returns NaN when no triangle contains the point. A point on a shared edge gets its value
    ''' from whichever containing triangle has the lowest ID.
    ''' </summary>
    Public Function GetPointElevation(ByVal RefPoint As Point3D) As Double
        Dim TriangleID As Int32

        Dim RealZ As Double = Double.NaN

        For TriangleID = 0 To HdrTrglCount - 1
            If DtmFunctions.IsPointInsideTriangle(GetTriangleByID(TriangleID), RefPoint) Then
                RealZ = DtmFunctions.ExtractElevation(GetTriangleByID(TriangleID), RefPoint)
                Exit For
            End If
        Next

        Return RealZ
    End Function

    ''' <summary>
    ''' Uses the same first-match order as GetPointElevation; on a miss, ResultTriangle is set to
    ''' Nothing and the method returns False.
    ''' </summary>
    Public Function GetTriangleByPoint(ByVal RefPoint As Point3D, ByRef ResultTriangle As Triangle) As Boolean
        Dim TriangleID As Integer
        Dim FoundTriangle As Triangle

        Dim Found As Boolean

        For TriangleID = 0 To HdrTrglCount - 1
            If DtmFunctions.IsPointInsideTriangle(GetTriangleByID(TriangleID), RefPoint) Then
                FoundTriangle = GetTriangleByID(TriangleID)
                Found = True
                Exit For
            End If
        Next
        If Found = True Then
            ResultTriangle = FoundTriangle
            Return True
        Else
            ResultTriangle = Nothing
            Return False
        End If

    End Function

End Class
