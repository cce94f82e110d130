Imports System.IO
''' <summary>
''' Represent a grid oriented to the North (not skewed) with constant row and col pitch
''' allows to extract the elevation from a point
''' </summary>
''' <remarks>Values that imagine a point outside the grid are Null, it is however known that most of the point
''' placed at the grid margins are not represented correctly if interpolated</remarks>
Public Class Grid
    ''' <summary>
    ''' GridDtm is indexed (row, column), and row 0 lies at Ymin. Cells without data hold
    ''' Double.NaN, never a sentinel number.
    ''' </summary>
    Dim GridDtm(,) As Double
    Dim Xmin, Xmax, Ymin, Ymax, Zmin, Zmax As Double
    Dim ColInt, RowInt As Double
    Dim PntOk, PntAll, CountRow, CountCol As Integer
    Dim LoadOk As Boolean
    ReadOnly Property EastMin As Double
        Get
            Return Xmin
        End Get
    End Property
    ReadOnly Property NorthMin As Double
        Get
            Return Ymin
        End Get
    End Property
    ReadOnly Property ElevationMin As Double
        Get
            Return Zmin
        End Get
    End Property
    ReadOnly Property EastMax As Double
        Get
            Return Xmax
        End Get
    End Property
    ReadOnly Property NorthMax As Double
        Get
            Return Ymax
        End Get
    End Property
    ReadOnly Property ElevationMax As Double
        Get
            Return Zmax
        End Get
    End Property
    ReadOnly Property EastRange As Double
        Get
            Return Xmax - Xmin
        End Get
    End Property
    ReadOnly Property NorthRange As Double
        Get
            Return Ymax - Ymin
        End Get
    End Property
    ReadOnly Property ElevationRange As Double
        Get
            Return Zmax - Zmin
        End Get
    End Property
    ReadOnly Property AllCells As Integer
        Get
            Return PntAll
        End Get
    End Property
    ReadOnly Property ValidCells As Integer
        Get
            Return PntOk
        End Get
    End Property
    ReadOnly Property Rows As Integer
        Get
            Return CountRow
        End Get
    End Property
    ReadOnly Property RowInterval As Double
        Get
            Return RowInt
        End Get
    End Property
    ReadOnly Property Cols As Integer
        Get
            Return CountCol
        End Get
    End Property
    ReadOnly Property ColInterval As Double
        Get
            Return ColInt
        End Get
    End Property
    ReadOnly Property IsGridLoaded As Boolean
        Get
            Return LoadOk
        End Get
    End Property

    ''' <summary>
    ''' Only files that start with "LKPG" or "DSRB" can load. Otherwise LoadOk stays False and
    ''' GridDtm may be Nothing, so check IsGridLoaded before querying. A missing file throws from
    ''' the FileStream constructor.
    ''' </summary>
    Public Sub New(ByVal FileName As String)
        Dim NullEl, tE As Double
        Dim xx, tr, tc As Integer
        Dim TmpSngl As Single
        Dim NoDataSngl As Single
        Dim tTmp As Integer
        Dim fsDtm As FileStream
        Dim fInfo As FileInfo
        Dim byteLength As Long
        ' apre il file in modo sequenziale
        fsDtm = New FileStream(FileName, FileMode.Open, FileAccess.Read)
        fInfo = New FileInfo(FileName)
        byteLength = fInfo.Length
        Dim typChk As String
        LoadOk = False
        Dim dtmBinRead As BinaryReader
        dtmBinRead = New BinaryReader(fsDtm)
        Using dtmBinRead
            typChk = dtmBinRead.ReadChars(4)
            Select Case typChk
                ' verifica il tipo di file
                Case "LKPG"
                    ' Se è di tipo L2L legge i dati nell'intestazione: ci sono alcune cose in comune
                    tTmp = dtmBinRead.ReadInt32        'Tipo file 0
                    tTmp = dtmBinRead.ReadInt32        'Versione file 1
                    CountRow = dtmBinRead.ReadInt32     'Numero righe 2
                    CountCol = dtmBinRead.ReadInt32     'numero colonne 3
                    PntAll = dtmBinRead.ReadInt32
                    PntOk = dtmBinRead.ReadInt32
                    tTmp = dtmBinRead.ReadInt32        'numero punti non interpolati
                    tTmp = dtmBinRead.ReadInt32        'numero punti non validi
                    tTmp = dtmBinRead.ReadInt32        'numero punti bordo
                    tTmp = dtmBinRead.ReadInt32        'numero punti controllo
                    tTmp = dtmBinRead.ReadInt32        'tipo grigliato
                    tTmp = dtmBinRead.ReadInt32        'numero passaggi
                    tTmp = dtmBinRead.ReadInt32        'tolleranza
                    NoDataSngl = dtmBinRead.ReadSingle     'Valore di NoData
                    tTmp = dtmBinRead.ReadInt32        'Riserve
                    RowInt = dtmBinRead.ReadDouble      'Intervallo Y
                    ColInt = dtmBinRead.ReadDouble      'Intervallo X
                    Xmin = dtmBinRead.ReadDouble        'X minimo
                    Ymin = dtmBinRead.ReadDouble        'Y minimo
                    Zmin = dtmBinRead.ReadDouble        'Z minimo
                    Xmax = dtmBinRead.ReadDouble        'X massimo
                    Ymax = dtmBinRead.ReadDouble        'Y massimo
                    Zmax = dtmBinRead.ReadDouble        'Z massimo
                    tE = dtmBinRead.ReadDouble          ' Media di Z
                    tE = dtmBinRead.ReadDouble          ' Minimo scostamento
                    tE = dtmBinRead.ReadDouble          ' Massimo scostamento
                    ' The remaining bytes must hold rows*cols singles plus 82 skipped singles. For
                    ' example, 100 x 200 cells need (20000 + 82) * 4 = 80328 bytes. CLng keeps the
                    ' product from overflowing Int32.
                    If CountRow < 0 OrElse CountCol < 0 OrElse _
                        CLng(CountRow) * CountCol + 82 > (byteLength - dtmBinRead.BaseStream.Position) \ 4 Then
                        LoadOk = False
                        Exit Select
                    End If
                    ReDim GridDtm(CountRow - 1, CountCol - 1)
                    ' These 82 singles (328 bytes) sit between the header and the cell data; they
                    ' are read and discarded.
                    For xx = 0 To 81
                        TmpSngl = dtmBinRead.ReadSingle
                    Next
                    Try
                        ' PntAll and PntOk come from the header and are not recounted here. If a
                        ' read fails part way, LoadOk stays False and the rows read so far remain
                        ' in GridDtm.
                        For tr = 0 To CountRow - 1
                            For tc = 0 To CountCol - 1
                                TmpSngl = dtmBinRead.ReadSingle
                                ' Only an exact match with the header's NoData value becomes NaN;
                                ' every other single is widened to Double.
                                If TmpSngl = NoDataSngl Then
                                    GridDtm(tr, tc) = Double.NaN
                                Else
                                    GridDtm(tr, tc) = TmpSngl
                                End If
                            Next
                        Next
                        LoadOk = True
                    Catch ex As Exception
                        LoadOk = False
                    End Try
                    Exit Select
                Case "DSRB"
                    Dim DataRead, GridRead As Boolean
                    Dim bTmp() As Byte
                    GridRead = False
                    DataRead = False
                    tTmp = dtmBinRead.ReadInt32  'Lunghezza banco 0
                    xx = dtmBinRead.ReadInt32    'Attributi grigliato 1
                    'Salta se necessario il resto dell'intestazione standard
                    If tTmp > 4 Then
                        bTmp = dtmBinRead.ReadBytes(tTmp - 4)
                    End If
                    ' Each block is a 4-char tag followed by an Int32 length. If the file ends
                    ' before both GRID and DATA are read, ReadInt32 throws EndOfStreamException
                    ' out of the constructor.
                    Do 'Inizio loop per trovare i banchi
                        typChk = dtmBinRead.ReadChars(4)
                        tTmp = dtmBinRead.ReadInt32  'Lunghezza banco 0
                        Select Case typChk
                            'Banco intestazione grigliato
                            Case "GRID"
                                CountRow = dtmBinRead.ReadInt32 'Numero righe 0
                                CountCol = dtmBinRead.ReadInt32 'Numero colonne 1
                                Xmin = dtmBinRead.ReadDouble    'X minimo 2
                                Ymin = dtmBinRead.ReadDouble    'Y minimo 3
                                ColInt = dtmBinRead.ReadDouble  'Intervallo X 4
                                RowInt = dtmBinRead.ReadDouble  'Intervallo Y 5
                                Zmin = dtmBinRead.ReadDouble    'Z minimo 6
                                Zmax = dtmBinRead.ReadDouble    'Z massimo 7
                                tE = dtmBinRead.ReadDouble      'Media di Z 8
                                NullEl = dtmBinRead.ReadDouble  'Valore NULL per Z 9
                                'Qui aggiunge i dati calcolati
                                PntAll = CountCol * CountRow
                                PntOk = 0
                                ' Max values are derived, not read. For example, Xmin 1000, ColInt
                                ' 25 and 41 columns give Xmax = 1000 + 40 * 25 = 2000.
                                Xmax = Xmin + (CountCol - 1) * ColInt
                                Ymax = Ymin + (CountRow - 1) * RowInt
                                ' Eight bytes per double must remain for every cell.
                                If CountRow < 0 OrElse CountCol < 0 OrElse _
                                    CLng(CountRow) * CountCol > (byteLength - dtmBinRead.BaseStream.Position) \ 8 Then
                                    LoadOk = False
                                    Exit Do
                                End If
                                ReDim GridDtm(CountRow - 1, CountCol - 1)
                                GridRead = True
                                ' Only GRID followed by DATA sets LoadOk. If DATA comes first,
                                ' CountRow is still 0 so no values are read, and the loop ends
                                ' here with LoadOk False.
                                If DataRead Then
                                    Exit Do
                                Else
                                    ' The fields read above take 72 bytes (2 Int32 plus 8 Double).
                                    ' Any extra bytes in the block are skipped so the next tag is
                                    ' aligned.
                                    If tTmp > 72 Then
                                        bTmp = dtmBinRead.ReadBytes(tTmp - 72)
                                    End If
                                End If
                                'Banco dati in double
                            Case "DATA"
                                Try
                                    For tr = 0 To CountRow - 1
                                        For tc = 0 To CountCol - 1
                                            tE = dtmBinRead.ReadDouble
                                            ' Any value at or above NullEl counts as missing, not
                                            ' only an exact match. PntOk counts the rest.
                                            If tE >= NullEl Then
                                                GridDtm(tr, tc) = Double.NaN
                                            Else
                                                GridDtm(tr, tc) = tE
                                                PntOk += 1
                                            End If
                                        Next
                                    Next
                                    DataRead = True
                                    If GridRead Then
                                        LoadOk = True
                                        Exit Do
                                    End If
                                Catch ex As Exception
                                    LoadOk = False
                                    Exit Do
                                End Try
                            Case Else
                                bTmp = dtmBinRead.ReadBytes(tTmp)
                        End Select
                    Loop
                Case Else
                    LoadOk = False
            End Select
        End Using
        fsDtm.Close()
    End Sub
    ''' <summary>
    ''' Return the elevation stored in the GridDtm Array at the given cell, null value if outside the grid
    ''' </summary>
    ''' <param name="Row">Row index of the cell</param>
    ''' <param name="Column">Column index of the cell</param>
    ''' <remarks></remarks>
    Public Function GetCellElevation(Row As Integer, Column As Integer) As Double
        ' An out-of-range index, or a grid that never loaded, is caught here and yields NaN. A
        ' missing cell also returns NaN.
        Try
            GetCellElevation = GridDtm(Row, Column)
        Catch ex As Exception
            GetCellElevation = Double.NaN
        End Try
    End Function
    ''' <summary>
    ''' Extract elevation from the value of the grid, null value if outside the grid
    ''' </summary>
    ''' <param name="RefPoint">The point to extract the elevation</param>
    ''' <returns>The elevation at the selected point</returns>
    ''' <remarks>The elevation is determined by the 4 point m-around as the mean value
    ''' of 1 o 2 triangles that describe the quad without holes or obtained from the
    ''' contribution of 4 triangles with the center of the quad as apex if there is a hole</remarks>
    Public Function GetPointElevation(RefPoint As Point3D) As Double
        ' The bounds checks are strict, so points lying on the outer edge return NaN.
        ' Cerca la posizione del punto e interpola nella posizione stessa, assumendo il centro del quadrato come punto in cui è calcolata la figura
        Dim TriEl(4) As Point3D
        ' Elabora la quota del punto cercato, senza possibilità di errore
        Dim Ccol, Crow As Integer
        Dim XA(2), XB(2), YA(2), YB(2) As Point3D
        ' Elaborazione del punto, se presente nella maglia di base
        If RefPoint.X > Xmin And RefPoint.X < Xmax Then
            If RefPoint.Y > Ymin And RefPoint.Y < Ymax Then
                ' For example, Xmin 0, ColInt 10 and X 25 give Ccol 2, so the cell spans X 20 to
                ' 30.
                Ccol = Math.Floor((RefPoint.X - Xmin) / ColInt)
                Crow = Math.Floor((RefPoint.Y - Ymin) / RowInt)
                ' Corners run clockwise from the north-west, given a positive RowInt: 0 NW, 1 NE,
                ' 2 SE, 3 SW. Crow + 1 is the northern row.
                TriEl(0).X = Xmin + ColInt * Ccol
                TriEl(0).Y = Ymin + RowInt * (Crow + 1)
                TriEl(0).Z = GridDtm(Crow + 1, Ccol)
                TriEl(1).X = Xmin + ColInt * (Ccol + 1)
                TriEl(1).Y = Ymin + RowInt * (Crow + 1)
                TriEl(1).Z = GridDtm(Crow + 1, Ccol + 1)
                TriEl(2).X = Xmin + ColInt * (Ccol + 1)
                TriEl(2).Y = Ymin + RowInt * (Crow)
                TriEl(2).Z = GridDtm(Crow, Ccol + 1)
                TriEl(3).X = Xmin + ColInt * Ccol
                TriEl(3).Y = Ymin + RowInt * (Crow)
                TriEl(3).Z = GridDtm(Crow, Ccol)
                ' Ricava il caso con cui comportarsi
                Dim KeyArr As Integer = 0
                If Double.IsNaN(TriEl(0).Z) Then
                    KeyArr += 1000
                Else
                    KeyArr += 2000
                End If
                If Double.IsNaN(TriEl(1).Z) Then
                    KeyArr += 100
                Else
                    KeyArr += 200
                End If
                If Double.IsNaN(TriEl(2).Z) Then
                    KeyArr += 10
                Else
                    KeyArr += 20
                End If
                If Double.IsNaN(TriEl(3).Z) Then
                    KeyArr += 1
                Else
                    KeyArr += 2
                End If
                Select Case KeyArr
                    Case 2222 ' Tutti i punti uguali
                        ' verifica che il punto sia contenuto nei triangoli e restituisce la loro media
                        ' 0123
                        TriEl(4).X = Xmin + ColInt * Ccol + ColInt / 2
                        TriEl(4).Y = Ymin + RowInt * Crow + RowInt / 2
                        TriEl(4).Z = ((TriEl(1).Z + TriEl(3).Z) / 2 + (TriEl(0).Z + TriEl(2).Z) / 2) / 2
                        ' The first triangle that contains the point is used, so the order of
                        ' these tests decides points on a shared edge.
                        If DtmFunctions.IsPointInsideTriangle(TriEl(0), TriEl(1), TriEl(4), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(0), TriEl(1), TriEl(4), RefPoint)
                        ElseIf DtmFunctions.IsPointInsideTriangle(TriEl(1), TriEl(2), TriEl(4), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(1), TriEl(2), TriEl(4), RefPoint)
                        ElseIf DtmFunctions.IsPointInsideTriangle(TriEl(2), TriEl(3), TriEl(4), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(2), TriEl(3), TriEl(4), RefPoint)
                        ElseIf DtmFunctions.IsPointInsideTriangle(TriEl(3), TriEl(0), TriEl(4), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(3), TriEl(0), TriEl(4), RefPoint)
                        Else
                            Return Double.NaN
                        End If
                    ' With one corner missing, the other three form a single triangle. Points in
                    ' the half next to the missing corner return NaN.
                    Case 2221
                        ' 012-
                        If DtmFunctions.IsPointInsideTriangle(TriEl(0), TriEl(1), TriEl(2), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(0), TriEl(1), TriEl(2), RefPoint)
                        Else
                            Return Double.NaN
                        End If
                    Case 2212
                        ' 01-3
                        If DtmFunctions.IsPointInsideTriangle(TriEl(0), TriEl(1), TriEl(3), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(0), TriEl(1), TriEl(3), RefPoint)
                        Else
                            Return Double.NaN
                        End If
                    Case 2122
                        ' 0-23
                        If DtmFunctions.IsPointInsideTriangle(TriEl(0), TriEl(2), TriEl(3), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(0), TriEl(2), TriEl(3), RefPoint)
                        Else
                            Return Double.NaN
                        End If
                    Case 1222
                        ' -123
                        If DtmFunctions.IsPointInsideTriangle(TriEl(1), TriEl(2), TriEl(3), RefPoint) Then
                            Return DtmFunctions.ExtractElevation(TriEl(1), TriEl(2), TriEl(3), RefPoint)
                        Else
                            Return Double.NaN
                        End If
                    ' Two or more missing corners give no triangle, so the result is NaN.
                    Case Else
                        Return Double.NaN
                End Select
            Else
                Return Double.NaN
            End If
        Else
            Return Double.NaN
        End If
    End Function
    ''' <summary>
    ''' Returns a vector of Points3D that describe the valid points of the Grid
    ''' </summary>
    ''' <returns>Vector of Points3D</returns>
    ''' <remarks></remarks>
    Public Function GetValidPoints(ByRef PointArray() As Point3D) As Integer
        ' Returns the index of the last point, that is the count minus one. Three valid cells
        ' return 2 with an array of length 3. With none, it returns -1 and PointArray still holds
        ' one default Point3D.
        Dim Zt, Xt, Xbase, Yt, Ybase As Double
        Dim ic, ir As Integer
        Dim keepCount As Integer
        Dim GdtmOut(0) As Point3D
        ' acquisisce le coordinate di base
        Xbase = Me.EastMin
        Ybase = Me.NorthMin
        ' Yt starts one interval below Ymin so that the increment at the start of each row lands
        ' on that row's Y.
        Xt = Xbase - Me.ColInterval
        Yt = Ybase - Me.RowInterval
        keepCount = -1
        For ir = 0 To CountRow - 1
            Yt = Yt + Me.RowInterval
            Xt = Xbase
            For ic = 0 To CountCol - 1
                Zt = Me.GetCellElevation(ir, ic)
                If Double.IsNaN(Zt) Then
                    Xt = Xt + Me.ColInterval
                Else
                    keepCount = keepCount + 1
                    ReDim Preserve GdtmOut(keepCount)
                    Dim newPoint As Point3D
                    newPoint.X = Xt
                    newPoint.Y = Yt
                    newPoint.Z = Zt
                    GdtmOut(keepCount) = newPoint
                    Xt = Xt + Me.ColInterval
                End If
            Next
        Next
        PointArray = GdtmOut
        Return keepCount
    End Function

    
End Class
