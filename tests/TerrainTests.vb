''' <summary>
''' Writes small grid and TIN files field by field, loads them with Grid and TIN, and checks
''' elevations, validity and null handling. The surfaces are planes, so each expected value can be
''' worked by hand. Query points come from At, which sets only X and Y.
''' </summary>
Public Class TerrainTests

    Private Shared Function At(X As Double, Y As Double) As Point3D
        Dim P As Point3D
        P.X = X : P.Y = Y
        Return P
    End Function

    ''' <summary>
    ''' A DSRB grid of 3 rows by 4 columns, 10 apart from (0,0), on z = x + 2y, with the north-east
    ''' cell null.
    ''' </summary>
    Private Shared Function WriteDsrb(Tag As String) As String
        Dim FileName As String = NewTempPath(".grd")
        Using W As New BinaryWriter(File.Create(FileName))
            W.Write(Tag.ToCharArray()) : W.Write(4) : W.Write(0)
            ' 72 is the byte count of what follows in this block: two Int32 and eight Double
            ' values, 2·4 + 8·8.
            W.Write("GRID".ToCharArray()) : W.Write(72) : W.Write(3) : W.Write(4)
            For Each Value As Double In {0.0, 0.0, 10.0, 10.0, 0.0, 70.0, 35.0, 1.0E+30}
                W.Write(Value)
            Next
            ' 96 bytes hold the twelve Double cells, 3 rows times 4 columns times 8.
            W.Write("DATA".ToCharArray()) : W.Write(96)
            For Row As Integer = 0 To 2
                For Col As Integer = 0 To 3
                    ' Cell z is 10·column + 20·row, which is x + 2y with cells 10 apart.
                    W.Write(If(Row = 2 And Col = 3, 1.0E+30, 10.0 * Col + 20.0 * Row))
                Next
            Next
        End Using
        Return FileName
    End Function

    <Fact>
    Public Sub DsrbGridLoadsAndInterpolates()
        Dim FileName As String = WriteDsrb("DSRB")
        Dim Dtm As New Grid(FileName)
        Assert.True(Dtm.IsGridLoaded)
        Assert.Equal(11, Dtm.ValidCells)
        ' (15, 5) falls between columns 1 and 2 and rows 0 and 1, where x + 2y = 15 + 10 = 25.
        Assert.Equal(25.0, Dtm.GetPointElevation(At(15, 5)), 9)
        ' x = −5 lies left of the first column, so there is no elevation.
        Assert.True(Double.IsNaN(Dtm.GetPointElevation(At(-5, 5))))
        Dim Points() As Point3D = Nothing
        ' The call returns 10 with eleven valid cells; Points(10) lies at y = 20 with z = 60, so x
        ' = 20 on z = x + 2y.
        Assert.Equal(10, Dtm.GetValidPoints(Points))
        Assert.Equal(20.0, Points(10).Y)
        Assert.Equal(60.0, Points(10).Z)
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub GridWithAnotherTagIsNotLoaded()
        Dim FileName As String = WriteDsrb("DSRX")
        ' Only the DSRB tag is accepted; the rest of the file is the same.
        Assert.False(New Grid(FileName).IsGridLoaded)
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub LkpgGridLoadsItsCells()
        Dim FileName As String = NewTempPath(".grd")
        Using W As New BinaryWriter(File.Create(FileName))
            W.Write("LKPG".ToCharArray())
            For Each Value As Integer In {0, 1, 2, 2, 4, 3, 0, 1, 0, 0, 0, 0, 0}
                W.Write(Value)
            Next
            W.Write(-9999.0F) : W.Write(0)
            For Each Value As Double In {5.0, 5.0, 0.0, 0.0, 1.0, 5.0, 5.0, 3.0, 2.0, 0.0, 0.0}
                W.Write(Value)
            Next
            ' The asserts find cell values 2 and 3 among the last four singles; the cell written
            ' as -9999, the same value written in the header, reads back as NaN.
            For Each Value As Single In Enumerable.Repeat(0.0F, 82).Concat({1.0F, 2.0F, 3.0F, -9999.0F})
                W.Write(Value)
            Next
        End Using
        Dim Dtm As New Grid(FileName)
        Assert.True(Dtm.IsGridLoaded)
        Assert.Equal(2.0, Dtm.GetCellElevation(0, 1))
        Assert.Equal(3.0, Dtm.GetCellElevation(1, 0))
        Assert.True(Double.IsNaN(Dtm.GetCellElevation(1, 1)))
        File.Delete(FileName)
    End Sub

    ''' <summary>
    ''' A TIN file of the square (0,0)-(10,10) cut along its diagonal, on z = x + y, with its lines in
    ''' the order given.
    ''' </summary>
    Private Shared Function WriteTin(PointCount As Integer, TriangleCount As Integer, ParamArray Lines As Integer()()) As String
        Dim FileName As String = NewTempPath(".tin")
        Using W As New BinaryWriter(File.Create(FileName))
            W.Write(0) : W.Write(0) : W.Write(PointCount)
            For i As Integer = 0 To 19 : W.Write(0) : Next
            W.Write(TriangleCount) : W.Write(Lines.Length)
            For i As Integer = 0 To 18 : W.Write(0) : Next
            For Each Value As Double In {0.0, 0.0, 0.0, 10.0, 10.0, 20.0}
                W.Write(Value)
            Next
            For i As Integer = 1 To 87 : W.Write(0.0) : Next
            For Each Value As Double In {0, 0, 0, 10, 0, 10, 10, 10, 20, 0, 10, 10}
                W.Write(Value)
            Next
            ' Each point record's second field names the other end of its boundary line.
            For Each EndPoint As Integer In {1, 2, 3, 2}
                W.Write(0) : W.Write(EndPoint) : W.Write(0) : W.Write(0) : W.Write(0) : W.Write(0)
            Next
            For Each Line As Integer() In Lines
                W.Write(Line(0)) : W.Write(0) : W.Write(Line(1)) : W.Write(0)
            Next
        End Using
        Return FileName
    End Function

    <Fact>
    Public Sub TinGivesElevationOfTheTriangleUnderThePoint()
        ' Five lines: the four sides of the square and the diagonal 0–2, which splits it into
        ' triangles 0,1,2 and 0,2,3.
        Dim FileName As String = WriteTin(4, 2, {0, 1}, {1, 2}, {2, 3}, {3, 0}, {0, 2})
        Dim Model As New TIN(FileName)
        ' (7, 3) lies below the diagonal, in triangle 0,1,2, where z = x + y = 10; (2, 7) lies in
        ' the other triangle, where z = 9.
        Assert.Equal(10.0, Model.GetPointElevation(At(7, 3)), 9)
        Assert.Equal(9.0, Model.GetPointElevation(At(2, 7)), 9)
        Dim Found As Triangle
        Assert.True(Model.GetTriangleByPoint(At(2, 7), Found))
        Assert.False(Model.GetTriangleByPoint(At(20, 20), Found))
        ' The file is no longer held open once loaded.
        File.Open(FileName, FileMode.Open, FileAccess.ReadWrite, FileShare.None).Close()
        File.Delete(FileName)
    End Sub

    ''' <summary>
    ''' With the diagonal first, the second triangle starts on a line that already holds one; a header
    ''' that counts a third triangle gets none.
    ''' </summary>
    <Fact>
    Public Sub TinFindsEachTriangleOnceWhateverTheLineOrder()
        Dim FileName As String = WriteTin(4, 3, {0, 2}, {0, 1}, {1, 2}, {2, 3}, {3, 0})
        Dim Model As New TIN(FileName)
        Assert.Equal(10.0, Model.GetPointElevation(At(7, 3)), 9)
        ' (7, 8) lies above the diagonal with z = 15, so the second triangle was built even though
        ' its first line was the shared diagonal.
        Assert.Equal(15.0, Model.GetPointElevation(At(7, 8)), 9)
        Dim Found As Triangle
        ' (0, 20) is outside the square, so False shows that the third triangle the header counts
        ' matches nothing.
        Assert.False(Model.GetTriangleByPoint(At(0, 20), Found))
        File.Delete(FileName)
    End Sub

    <Fact>
    Public Sub TinHeaderCountsLargerThanTheFileThrow()
        ' The header claims 1000 points while only four are written, and the constructor throws
        ' InvalidDataException instead of reading past the end.
        Dim FileName As String = WriteTin(1000, 2, {0, 1})
        Assert.Throws(Of InvalidDataException)(Function() New TIN(FileName))
        File.Delete(FileName)
    End Sub

End Class
