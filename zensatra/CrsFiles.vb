' Reads and writes a coordinate reference system, made of an ellipsoid, a map projection and
' datum-shift parameters, in three formats: a labelled text file, an XML document and the WKT text
' of .prj files. Each Save function takes the three objects and writes them. Each Load function
' hands them back through ByRef arguments and reports success as a Boolean. The loaders first
' gather raw values into locals seeded with defaults, then build the objects through the Ellipsoid
' constructor and the Projection and DatumShift.SetConversion factories, choosing the factory from
' the method code. In memory angles are radians; the XML and .prj formats store degrees or
' arc-seconds and convert back on load.
Imports System.IO
Imports System.Xml ' in order to access to the XML methods
Imports System.Xml.Linq ' in order to access to LINQ queries, e.g. "Descendents"
Public Module CrsFiles

  ''' <summary>
  ''' Save specifications into a text file -  OBSOLETE
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <param name="Ellipsoid"></param>
  ''' <param name="Projection"></param>
  ''' <param name="ConversionParam"></param>
  ''' <returns></returns>
  Public Function SaveDatum(ByVal FileName As String, _
  ByVal Ellipsoid As zensatra.Ellipsoid, ByVal Projection As zensatra.Projection, ByVal ConversionParam As DatumShift) As Boolean

    Dim success As Boolean = False
    ' The StreamWriter creates or overwrites the file. Each line is a label, a colon and a value,
    ' which is the layout LoadDatum parses by taking the label text up to the first colon.
    Using outfile As New System.IO.StreamWriter(FileName)

      ' Values are joined with &, so numbers take the current culture's format and Booleans appear
      ' as True or False. The CType calls in LoadDatum read them back.
      outfile.WriteLine("Ellipsoid Code: " & Ellipsoid.ID)
      outfile.WriteLine("Ellipsoid Name: " & Ellipsoid.Name)
      outfile.WriteLine("Ellipsoid Semi Major Axis: " & Ellipsoid.SemiMayorAxis)
      outfile.WriteLine("Ellipsoid Inverse Flattening: " & Ellipsoid.InvFlattening)
      outfile.WriteLine("Ellipsoid Unit: " & Ellipsoid.Unit)
      ' The method string is written as stored. LoadDatum matches UTM, TMerc, Merc, LCC1 and LCC2
      ' with exact case, and any other text reloads as UTM zone 32 North.
      outfile.WriteLine("Projection Method: " & Projection.Method)
      outfile.WriteLine("Projection UTM Zone: " & Projection.UTMzone)
      outfile.WriteLine("Projection Hemisphere: " & Projection.IsNorthHemisphere)
      outfile.WriteLine("Projection Origin Latitude: " & Projection.LatOrigin)
      outfile.WriteLine("Projection Origin Longitude: " & Projection.LongOrigin)
      outfile.WriteLine("Projection First Parallel: " & Projection.FirstParallel)
      outfile.WriteLine("Projection Second Parallel: " & Projection.SecondParallel)
      outfile.WriteLine("Projection Scale Factor: " & Projection.OriginScale)
      outfile.WriteLine("Projection False East: " & Projection.FalseEasting)
      outfile.WriteLine("Projection False North: " & Projection.FalseNorthing)
      ' LoadDatum looks only at the first letter of this value (G, P, C or M) to pick the
      ' SetConversion overload.
      outfile.WriteLine("Conversion Method: " & ConversionParam.Method)
      outfile.WriteLine("Conversion Delta X: " & ConversionParam.DeltaX)
      outfile.WriteLine("Conversion Delta Y: " & ConversionParam.DeltaY)
      outfile.WriteLine("Conversion Delta Z: " & ConversionParam.DeltaZ)
      ' Rotations are written in radians here and LoadDatum passes them back unconverted, unlike
      ' the XML format, which stores arc-seconds.
      outfile.WriteLine("Conversion Rotation X: " & ConversionParam.RotationXrad)
      outfile.WriteLine("Conversion Rotation Y: " & ConversionParam.RotationYrad)
      outfile.WriteLine("Conversion Rotation Z: " & ConversionParam.RotationZrad)
      outfile.WriteLine("Conversion Scale Factor: " & ConversionParam.ScaleFactorPPM)
      outfile.WriteLine("Conversion Ref.Point X: " & ConversionParam.RotationPointX)
      outfile.WriteLine("Conversion Ref.Point Y: " & ConversionParam.RotationPointY)
      outfile.WriteLine("Conversion Ref.Point Z: " & ConversionParam.RotationPointZ)
    End Using
    ' An I/O failure surfaces as an exception from the writer; no path in this function returns
    ' False.
    Return True
  End Function

  ''' <summary>
  ''' Load a CRS from a text file - OBSOLETE
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <param name="Ellipsoid"></param>
  ''' <param name="Projection"></param>
  ''' <param name="ConversionParam"></param>
  ''' <returns></returns>
  ''' <remarks>NOTE: if some parameter is missing. the module will use a default value (typically assuming WGS84 and Geodetic)! </remarks>
  Public Function LoadDatum(ByVal FileName As String, _
  ByRef Ellipsoid As zensatra.Ellipsoid, ByRef Projection As zensatra.Projection, ByRef ConversionParam As DatumShift) As Boolean

    ' Every parameter starts from a default so a file may omit lines. The ellipsoid falls back to
    ' WGS 84 figures with code 9999, the projection to UTM zone 31 North, and numeric values that
    ' are never set stay 0.
    Dim EllipsoidID As Integer = 9999
    Dim EllipsoidName As String = "WGS 84"
    Dim SemimayorAxis As Double = 6378137.0
    Dim InvFlattening As Double = 298.25722356

    Dim ProjectionMethod As String = "UTM"
    Dim ProjectionUnit As String = "metre"
    Dim ProjectionUTMZone As Integer = 31
    Dim ProjectionNorth As Boolean = True
    Dim ProjectionOriginLon, ProjectionOriginLat As Double
    Dim ProjectionFirstParallel, ProjectionSecondParallel As Double
    Dim ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing As Double

    ' G selects the translation-only overload in the final Select, so a file without a Conversion
    ' Method line loads as a pure three-parameter shift.
    Dim ConversionMethod As String = "G"
    Dim ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ As Double
    Dim ConversionRotX, ConversionRotY, ConversionRotZ As Double
    Dim ConversionScale As Double
    Dim ConversionRefX, ConversionRefY, ConversionRefZ As Double


    Dim myShortLine As String
    Dim posColonnes As Integer
    Dim strParam As String

    ' Parsing fills only the locals and the ByRef outputs are assigned after the loop, so an early
    ' Return False leaves the caller's objects untouched.
    Using sr As New StreamReader(FileName)

      While Not sr.EndOfStream

        myShortLine = sr.ReadLine()

        ' A line without a colon, including a blank line, returns False like an unknown label. Only
        ' the first colon splits, so a value may contain further colons.
        posColonnes = InStr(myShortLine, ":", CompareMethod.Text)
        If posColonnes = 0 Then Return False
        ' Example: in "Ellipsoid Code: 42" the colon is at position 15. Left takes the 14
        ' characters "Ellipsoid Code", and Mid from position 16 gives " 42", which is trimmed to
        ' 42.
        strParam = Strings.Left(myShortLine, posColonnes - 1)
        ' Trimming and upper-casing make the match ignore case and outer spaces, but the inner
        ' spacing and the dot in REF.POINT must match exactly.
        strParam = UCase(Trim(strParam))

        ' Each label sets one local, so a repeated label overwrites the earlier value and the last
        ' occurrence wins. A CType that cannot parse its text throws, and the exception leaves the
        ' function instead of returning False.
        Select Case (strParam)
          Case "ELLIPSOID CODE"
            EllipsoidID = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Integer)
          Case "ELLIPSOID NAME"
            EllipsoidName = Strings.Trim(Mid(myShortLine, posColonnes + 1))
          Case "ELLIPSOID SEMI MAJOR AXIS"
            SemimayorAxis = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "ELLIPSOID INVERSE FLATTENING"
            InvFlattening = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "ELLIPSOID UNIT"
            ProjectionUnit = Strings.Trim(Mid(myShortLine, posColonnes + 1))
          Case "PROJECTION METHOD"
            ProjectionMethod = Strings.Trim(Mid(myShortLine, posColonnes + 1))
          Case "PROJECTION UTM ZONE"
            ProjectionUTMZone = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Integer)
          Case "PROJECTION HEMISPHERE"
            ' CType to Boolean accepts the True/False text that SaveDatum writes for
            ' IsNorthHemisphere.
            ProjectionNorth = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Boolean)
          Case "PROJECTION ORIGIN LATITUDE"
            ProjectionOriginLat = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "PROJECTION ORIGIN LONGITUDE"
            ProjectionOriginLon = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "PROJECTION FIRST PARALLEL"
            ProjectionFirstParallel = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "PROJECTION SECOND PARALLEL"
            ProjectionSecondParallel = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "PROJECTION SCALE FACTOR"
            ProjectionOriginScale = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "PROJECTION FALSE EAST"
            ProjectionFalseEasting = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "PROJECTION FALSE NORTH"
            ProjectionFalseNorthing = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION METHOD"
            ConversionMethod = Strings.Trim(Mid(myShortLine, posColonnes + 1))
          Case "CONVERSION DELTA X"
            ConversionDeltaX = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION DELTA Y"
            ConversionDeltaY = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION DELTA Z"
            ConversionDeltaZ = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION ROTATION X"
            ConversionRotX = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION ROTATION Y"
            ConversionRotY = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION ROTATION Z"
            ConversionRotZ = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION SCALE FACTOR"
            ConversionScale = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION REF.POINT X"
            ConversionRefX = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION REF.POINT Y"
            ConversionRefY = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          Case "CONVERSION REF.POINT Z"
            ConversionRefZ = CType(Strings.Trim(Mid(myShortLine, posColonnes + 1)), Double)
          ' An unknown label aborts the whole load, so a file may contain only the labels listed
          ' above.
          Case Else
            Return False
        End Select
      End While
    End Using

    ' once we collected ALL parameters, then set ellipsoid and projection:
    Ellipsoid = New Ellipsoid(EllipsoidID, EllipsoidName, SemimayorAxis, InvFlattening)

    ' Matching is case-sensitive. Parameters the chosen factory does not take are read but
    ' ignored, and "nd" is passed as the projection name.
    Select Case ProjectionMethod
      Case "UTM"
        ' UTM uses only zone and hemisphere; origin, scale and false coordinates read from the
        ' file play no part.
        Projection = zensatra.Projection.SetUTM(ProjectionUTMZone, ProjectionNorth)
      Case "TMerc"
        Projection = zensatra.Projection.SetTMerc(ProjectionOriginLat, ProjectionOriginLon, _
           ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing, "nd")
      Case "Merc"
        ' SetMerc takes no origin latitude, so a Projection Origin Latitude line has no effect for
        ' Merc.
        Projection = zensatra.Projection.SetMerc(ProjectionOriginLon, _
           ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing, "nd")
      Case "LCC1"
        Projection = zensatra.Projection.SetLambertConical1parallel(ProjectionOriginLat, ProjectionOriginLon, _
           ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing, "nd")
      Case "LCC2"
        ' The two-parallel form takes the standard parallels in place of a scale factor.
        Projection = zensatra.Projection.SetLambertConical2parallels(ProjectionOriginLat, ProjectionOriginLon, _
           ProjectionFirstParallel, ProjectionSecondParallel, ProjectionFalseEasting, ProjectionFalseNorthing, "nd")
      Case Else
        ' An unrecognised method lands here and gives zone 32 North, not the zone read from the
        ' file.
        Projection = zensatra.Projection.SetUTM(32, True)   ' default to UTM32N
    End Select
    ' conversion parameters
    Select Case Left(ConversionMethod, 1)
      ' Only the first character is compared, with exact case. "GC3p" and "G" both select the
      ' translation-only overload, while "g" falls through to the zero shift.
      Case "G"
        ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, "nd")
      ' P and C share the seven-parameter overload and differ only in the Boolean flag, True for P
      ' and False for C. Rotations go in as read, in radians.
      Case "P"
        ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
         ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScale, True, "nd")
      Case "C"
        ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
         ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScale, False, "nd")
      ' M adds the reference point, giving the ten-parameter overload.
      Case "M"
        ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
        ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScale, ConversionRefX, ConversionRefY, ConversionRefZ, "nd")
      Case Else
        ' Any other first letter yields a zero translation, so an unknown method loads without
        ' error as no shift.
        ConversionParam = zensatra.DatumShift.SetConversion(0, 0, 0, "nd")
    End Select
    Return True
  End Function

  ''' <summary>
  ''' Save CRS parameters into a XML file (preferred format, hence the opposite Load procedure submitted below)
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <param name="Ellipsoid"></param>
  ''' <param name="Projection"></param>
  ''' <param name="ConversionParam"></param>
  ''' <returns></returns>
  Public Function SaveDatumX(ByVal FileName As String, _
  ByVal Ellipsoid As zensatra.Ellipsoid, ByVal Projection As zensatra.Projection, ByVal ConversionParam As DatumShift) As Boolean

    ' The tree CRS(version) > ellipsoid, projection, conversion is built in memory and written by
    ' a single Save at the end, so nothing reaches disk if a property access throws before then.
    Dim myXdoc As New XDocument
    Dim eCRS As XElement
    Dim eConv, eRot As XElement

    Dim eE As New XElement("ellipsoid")
    Dim eP As New XElement("projection")
    eConv = New XElement("conversion")
    eCRS = New XElement("CRS")
    ' LoadDatumX reads projcs and datum only when this version is above 0.1, so lowering it would
    ' drop the projection and datum names on reload.
    eCRS.SetAttributeValue("version", "0.2")  ' we keep track of the XML format, independently from the code version

    Dim e1, e2, e3 As XElement
    ' a) elements of the Ellipsoid
    Dim eID, eName, eAxis, eFlat As XElement
    eID = New XElement("code")
    eID.Value = Ellipsoid.ID
    eName = New XElement("name")
    eName.Value = Ellipsoid.Name
    eAxis = New XElement("semimajoraxis")
    eAxis.Value = Ellipsoid.SemiMayorAxis
    eFlat = New XElement("inverseflattening")
    eFlat.Value = Ellipsoid.InvFlattening
    eE.Add(eID)
    eE.Add(eName)
    eE.Add(eAxis)
    eE.Add(eFlat)
    eCRS.Add(eE)

    ' b) elements of the projection
    eP.Add(New XElement("projcs", Projection.Name))
    ' Upper-casing makes the match case-insensitive, and each branch writes the canonical spelling
    ' back as the attribute. Every non-UTM branch stores origin as longitude then latitude in
    ' degrees, the order LoadDatumX splits them in, although the Set factories take latitude
    ' first.
    Select Case UCase(Projection.Method)
      Case "UTM"
        ' NOTE: these tags (attributes and elements) should be the same ones in the class "CrsReadFromDbf" and the corresponding procedure
        eP.SetAttributeValue("method", "UTM")
        eP.Add(New XElement("zone", CStr(Projection.UTMzone)))
        ' The loader checks only the first letter, N meaning north, so the full word reads back
        ' correctly.
        eP.Add(New XElement("hemisphere", If(Projection.IsNorthHemisphere, "North", "South")))
      Case "TMERC"
        eP.SetAttributeValue("method", "TMerc")
        ' Example: a LongOrigin of 0.2094395 rad becomes about 12 degrees and is stored with unit
        ' deg; LoadDatumX converts it back to radians because the unit starts with D.
        e1 = New XElement("origin", EMath.RadDeg(Projection.LongOrigin) & "," & EMath.RadDeg(Projection.LatOrigin))
        e1.SetAttributeValue("unit", "deg")
        eP.Add(e1)
        eP.Add(New XElement("scalefactor", CStr(Projection.OriginScale)))
        eP.Add(New XElement("falsecoords", Projection.FalseEasting & "," & Projection.FalseNorthing))
      Case "MERC"
        eP.SetAttributeValue("method", "Merc")
        e1 = New XElement("origin")
        e1.SetAttributeValue("unit", "deg")
        ' Merc stores a latitude too, although the loader's SetMerc call does not use it.
        e1.Value = EMath.RadDeg(Projection.LongOrigin) & "," & EMath.RadDeg(Projection.LatOrigin)
        e2 = New XElement("scalefactor")
        e2.Value = Projection.OriginScale
        e3 = New XElement("falsecoords")
        e3.Value = Projection.FalseEasting & "," & Projection.FalseNorthing
        eP.Add(e1)
        eP.Add(e2)
        eP.Add(e3)
      Case "LCC1"
        eP.SetAttributeValue("method", "LCC1")
        e1 = New XElement("origin", EMath.RadDeg(Projection.LongOrigin) & "," & EMath.RadDeg(Projection.LatOrigin))
        e1.SetAttributeValue("unit", "deg")
        eP.Add(e1)
        eP.Add(New XElement("scalefactor", CStr(Projection.OriginScale)))
        eP.Add(New XElement("falsecoords", Projection.FalseEasting & "," & Projection.FalseNorthing))
      Case "LCC2"
        eP.SetAttributeValue("method", "LCC2")
        e1 = New XElement("origin", EMath.RadDeg(Projection.LongOrigin) & "," & EMath.RadDeg(Projection.LatOrigin))
        e1.SetAttributeValue("unit", "deg")
        eP.Add(e1)
        ' LCC2 writes both standard parallels in one element and no scale factor, matching what
        ' SetLambertConical2parallels takes on load.
        e2 = New XElement("stdparallel", EMath.RadDeg(Projection.FirstParallel) & "," & EMath.RadDeg(Projection.SecondParallel))
        e2.SetAttributeValue("unit", "deg")
        eP.Add(e2)
        eP.Add(New XElement("falsecoords", Projection.FalseEasting & "," & Projection.FalseNorthing))
      Case Else
        ' An unknown method is saved as UTM zone 31 North, and the projection's own parameters are
        ' not written.
        eP.SetAttributeValue("method", "UTM")
        eP.Add(New XElement("zone", "31"))
        eP.Add(New XElement("hemisphere", "North"))
    End Select
    eCRS.Add(eP)

    ' c) elements of the conversion procedure
    eConv.Add(New XElement("datum", ConversionParam.DatumName))
    ' The short code, such as GC3p or MB10p, is written in full, but LoadDatumX branches on its
    ' first letter only.
    eConv.SetAttributeValue("method", ConversionParam.ShortMethod)
    ' rotations expressed in seconds (even though Caltech's convention uses radiants)
    ' because the magnitude of radiants is sometimes too small ("e-06") with no heading zeros ("0.000000027") that could lead to confusion when plotted in Excel, etc.
    eRot = New XElement("rotation")
    ' Example: 1.5 seconds reloads as 1.5/3600 = 0.000416667 degrees, about 7.27e-6 radians.
    eRot.SetAttributeValue("unit", "sec")
    eRot.Value = ConversionParam.RotationXsec & "," & ConversionParam.RotationYsec & "," & ConversionParam.RotationZsec

    ' The rotation element is built for every method but attached only where rotations are used,
    ' so each branch writes exactly the elements its loader case reads.
    Select Case ConversionParam.ShortMethod
      Case "GC3p"
        eConv.Add(New XElement("shift", ConversionParam.DeltaX & "," & ConversionParam.DeltaY & "," & ConversionParam.DeltaZ))
      Case "PV7p", "CF7p"
        eConv.Add(New XElement("shift", ConversionParam.DeltaX & "," & ConversionParam.DeltaY & "," & ConversionParam.DeltaZ))
        eConv.Add(eRot)
        ' The scale factor is written in ppm and read back unconverted.
        eConv.Add(New XElement("scalefactor", CStr(ConversionParam.ScaleFactorPPM)))
      Case "MB10p"
        eConv.Add(New XElement("shift", ConversionParam.DeltaX & "," & ConversionParam.DeltaY & "," & ConversionParam.DeltaZ))
        eConv.Add(eRot)
        eConv.Add(New XElement("scalefactor", CStr(ConversionParam.ScaleFactorPPM)))
        eConv.Add(New XElement("referencepoint", ConversionParam.RotationPointX & "," & ConversionParam.RotationPointY & "," & ConversionParam.RotationPointZ))
      Case Else
        ' Other codes store only the shift; on load the first letter of the code decides which
        ' elements are required.
        eConv.Add(New XElement("shift", ConversionParam.DeltaX & "," & ConversionParam.DeltaY & "," & ConversionParam.DeltaZ))
    End Select
    eCRS.Add(eConv)

    ' The declaration marks the file as UTF-8 and standalone, and SaveOptions.None writes it
    ' indented.
    myXdoc.Declaration = New XDeclaration("1.0", "UTF-8", "yes")
    myXdoc.Add(eCRS)
    myXdoc.Save(FileName, SaveOptions.None)
    Return True
  End Function

  ''' <summary>
  ''' Load a CRS from an XML file
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <param name="Ellipsoid"></param>
  ''' <param name="Projection"></param>
  ''' <param name="ConversionParam"></param>
  ''' <returns></returns>
  ''' <remarks></remarks>
  Public Function LoadDatumX(ByVal FileName As String, _
  ByRef Ellipsoid As zensatra.Ellipsoid, ByRef Projection As zensatra.Projection, ByRef ConversionParam As DatumShift) As Boolean

    Dim xdoc As XDocument
    Dim myXattribute As String
    Dim myXvalue As String
    Dim versionNo As Decimal
    Dim ConversionMethod As String = "G"

    ' Nothing assigned to a Double gives 0.
    Dim ConversionDeltaX As Double = Nothing
    Dim ConversionDeltaY As Double = Nothing
    Dim ConversionDeltaZ As Double = Nothing
    Dim ConversionRotX As Double
    Dim ConversionRotY As Double
    Dim ConversionRotZ As Double
    Dim ConversionScale As Double
    Dim ConversionRefX As Double
    Dim ConversionRefY As Double
    Dim ConversionRefZ As Double
    ' One string array is reused for every comma-separated list below. Indexing past what Split
    ' returned throws, and the surrounding Try then returns False.
    Dim ConversionParams(0) As String
    Dim conversionDatumName As String = "nd"

    ' a) load elements of the ellipsoid
    Dim EllipsoidID As Integer = 9999
    Dim EllipsoidName As String = "WGS 84"
    Dim SemimayorAxis As Double = 6378137.0
    Dim InvFlattening As Double = 298.25722356

    ' b) load elements of the projection
    Dim ProjectionName As String = "nd" '<projcs>
    Dim ProjectionMethod As String = "UTM" '<projection method="" />
    Dim ProjectionUnit As String = "metre"  '<origin unit="" />  or  scalefactor   or    falsecoords
    Dim ProjectionUTMZone As Integer = 31  '<zone>...
    Dim ProjectionNorth As Boolean = True  '  '<hemisphere>...
    Dim myElement As XElement '<origin> contains both lat and long
    Dim ProjectionOriginLon, ProjectionOriginLat As Double
    Dim ProjectionFirstParallel, ProjectionSecondParallel As Double
    Dim ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing As Double


    Try
      Dim settings As New XmlReaderSettings()
      ' The reader ignores any DTD and has no XmlResolver, so no external entity or schema is
      ' fetched while loading.
      settings.DtdProcessing = DtdProcessing.Ignore
      settings.XmlResolver = Nothing
      Using reader As XmlReader = XmlReader.Create(FileName, settings)
        xdoc = XDocument.Load(reader)
      End Using
    Catch ex As Exception
      ' A missing or malformed file returns False before any output is touched.
      Return False
    End Try

    Try
      ' The root must carry a numeric version attribute; without it the Value access throws and
      ' the load fails. The number later decides whether projcs and datum are expected.
      versionNo = CType(xdoc.Root.Attribute("version").Value, Decimal)
    Catch ex As Exception
      Return False
    End Try
    ' Read Ellipsoid
    Try
      ' Each ellipsoid element with children replaces the output, so the last one wins. If none
      ' has children, Ellipsoid is left as the caller passed it and the WGS 84 defaults above are
      ' not applied.
      For Each e As XElement In xdoc.Descendants("ellipsoid")
        If e.HasElements Then
          ' These lines rely on implicit conversion from text to numbers. A missing child element
          ' makes Element return Nothing, whose Value access throws.
          EllipsoidID = e.Element("code").Value
          EllipsoidName = e.Element("name").Value
          SemimayorAxis = e.Element("semimajoraxis").Value
          InvFlattening = e.Element("inverseflattening").Value
          Ellipsoid = New Ellipsoid(EllipsoidID, EllipsoidName, SemimayorAxis, InvFlattening)
        End If
      Next
    Catch ex As Exception
      ' Each section has its own Try, so a failure in a later section returns False after
      ' Ellipsoid, and possibly Projection, have already been replaced in the caller's variables.
      Return False
    End Try


    ' Read Projection
    Try
      For Each e As XElement In xdoc.Descendants("projection")
        ' A projection element needs its method attribute. One without attributes is skipped, and
        ' Projection keeps the caller's value.
        If e.HasAttributes() Then
          ' the first method is the official method code, then the projection name is optional!
          ' either there is a tag "projcs" - as recommended for V.02 - or nothing in cases of GEOGRAPHIC or UTM
          ProjectionMethod = e.Attribute("method").Value
          If e.HasElements Then
            ' Version 0.1 files have no projcs element and get the name nd.
            ProjectionName = If(versionNo > 0.1, e.Element("projcs").Value, "nd")
            ' An unknown method matches no case and leaves Projection as passed in.
            Select Case UCase(ProjectionMethod)
              Case "UTM"
                ProjectionUTMZone = e.Element("zone").Value
                myXvalue = e.Element("hemisphere").Value
                ' Only the first letter counts, case-insensitively: North, n or N gives the
                ' northern hemisphere, and anything else the southern.
                ProjectionNorth = If(UCase(Strings.Left(myXvalue, 1)) = "N", True, False)
                Projection = zensatra.Projection.SetUTM(ProjectionUTMZone, ProjectionNorth)
              Case "TMERC"
                myElement = e.Element("origin")
                myXattribute = myElement.Attribute("unit").Value
                ' origin holds longitude first, then latitude, as SaveDatumX writes it.
                ConversionParams = Split(myElement.Value, ",")
                ProjectionOriginLon = CType(ConversionParams(0), Double)
                ProjectionOriginLat = CType(ConversionParams(1), Double)
                ' Only a unit starting with D triggers conversion; any other unit is taken to be
                ' radians already. Example: "12,0" with unit deg becomes about 0.2094 and 0
                ' radians.
                If UCase(Strings.Left(myXattribute, 1)) = "D" Then
                  ProjectionOriginLon = EMath.DegRad(ProjectionOriginLon)
                  ProjectionOriginLat = EMath.DegRad(ProjectionOriginLat)
                End If
                ProjectionOriginScale = e.Element("scalefactor").Value
                ConversionParams = Split(e.Element("falsecoords").Value, ",")
                ProjectionFalseEasting = CType(ConversionParams(0), Double)
                ProjectionFalseNorthing = CType(ConversionParams(1), Double)
                ' SetTMerc takes latitude before longitude, the reverse of the order in the file.
                Projection = zensatra.Projection.SetTMerc(ProjectionOriginLat, ProjectionOriginLon, ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing, ProjectionName)
              Case "MERC"
                myElement = e.Element("origin")
                myXattribute = myElement.Attribute("unit").Value
                ConversionParams = Split(myElement.Value, ",")
                ProjectionOriginLon = CType(ConversionParams(0), Double)
                ' Latitude is parsed and converted, but SetMerc receives only the longitude.
                ProjectionOriginLat = CType(ConversionParams(1), Double)
                If UCase(Strings.Left(myXattribute, 1)) = "D" Then
                  ProjectionOriginLon = EMath.DegRad(ProjectionOriginLon)
                  ProjectionOriginLat = EMath.DegRad(ProjectionOriginLat)
                End If
                ProjectionOriginScale = e.Element("scalefactor").Value
                ConversionParams = Split(e.Element("falsecoords").Value, ",")
                ProjectionFalseEasting = CType(ConversionParams(0), Double)
                ProjectionFalseNorthing = CType(ConversionParams(1), Double)
                Projection = zensatra.Projection.SetMerc(ProjectionOriginLon, ProjectionOriginScale, ProjectionFalseEasting, ProjectionFalseNorthing, ProjectionName)
              Case "LCC1"
                myElement = e.Element("origin")
                myXattribute = myElement.Attribute("unit").Value
                ConversionParams = Split(myElement.Value, ",")
                ProjectionOriginLon = CType(ConversionParams(0), Double)
                ProjectionOriginLat = CType(ConversionParams(1), Double)
                If UCase(Strings.Left(myXattribute, 1)) = "D" Then
                  ProjectionOriginLon = EMath.DegRad(ProjectionOriginLon)
                  ProjectionOriginLat = EMath.DegRad(ProjectionOriginLat)
                End If
                ProjectionOriginScale = e.Element("scalefactor").Value
                ConversionParams = Split(e.Element("falsecoords").Value, ",")
                ProjectionFalseEasting = CType(ConversionParams(0), Double)
                ProjectionFalseNorthing = CType(ConversionParams(1), Double)
                Projection = zensatra.Projection.SetLambertConical1parallel(ProjectionOriginLat, ProjectionOriginLon, ProjectionOriginScale, _
                                                           ProjectionFalseEasting, ProjectionFalseNorthing, ProjectionName)
              Case "LCC2"
                ' in the parallels' list, assume they are always given in pairs
                myElement = e.Element("origin")
                myXattribute = myElement.Attribute("unit").Value
                ConversionParams = Split(myElement.Value, ",")
                ProjectionOriginLon = CType(ConversionParams(0), Double)
                ProjectionOriginLat = CType(ConversionParams(1), Double)
                If UCase(Strings.Left(myXattribute, 1)) = "D" Then
                  ProjectionOriginLon = EMath.DegRad(ProjectionOriginLon)
                  ProjectionOriginLat = EMath.DegRad(ProjectionOriginLat)
                End If
                ' The standard parallels carry their own unit attribute, checked separately from
                ' the origin's.
                myElement = e.Element("stdparallel")
                myXattribute = myElement.Attribute("unit").Value
                ConversionParams = Split(myElement.Value, ",")
                ProjectionFirstParallel = CType(ConversionParams(0), Double)
                ProjectionSecondParallel = CType(ConversionParams(1), Double)
                If UCase(Strings.Left(myXattribute, 1)) = "D" Then
                  ProjectionFirstParallel = EMath.DegRad(ProjectionFirstParallel)
                  ProjectionSecondParallel = EMath.DegRad(ProjectionSecondParallel)
                End If
                ConversionParams = Split(e.Element("falsecoords").Value, ",")
                ProjectionFalseEasting = CType(ConversionParams(0), Double)
                ProjectionFalseNorthing = CType(ConversionParams(1), Double)
                Projection = zensatra.Projection.SetLambertConical2parallels(ProjectionOriginLat, ProjectionOriginLon, ProjectionFirstParallel, ProjectionSecondParallel, _
                                                            ProjectionFalseEasting, ProjectionFalseNorthing, ProjectionName)
            End Select
          End If
        End If
      Next
    Catch ex As Exception
      Return False
    End Try


    'Read Datum shift
    Try
      For Each e As XElement In xdoc.Descendants("conversion")
        If e.HasAttributes() Then
          ' the Convention method can be declared with just the 1st letter ("G","C","P","M") or also with the full methodName
          ' method="Caltech code(s)" like "MB10p" and other codes described in the class CrsConvertAcrossDatumsCaltech at the bottom of this nameSpace
          ConversionMethod = Strings.UCase(Strings.Left(e.Attribute("method").Value, 1))
          ' From version 0.2 on the datum element is required; without it this line throws and the
          ' load returns False.
          conversionDatumName = If(versionNo > 0.1, e.Element("datum").Value, "nd")
          Select Case UCase(Strings.Left(ConversionMethod, 1))
            Case "G"
              ConversionParams = Split(e.Element("shift").Value, ",")
              ConversionDeltaX = CType(ConversionParams(0), Double)
              ConversionDeltaY = CType(ConversionParams(1), Double)
              ConversionDeltaZ = CType(ConversionParams(2), Double)
              ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, conversionDatumName)
            ' P and C read the same elements; the flag passed to SetConversion is True for P and
            ' False for C.
            Case "P", "C"
              ConversionParams = Split(e.Element("shift").Value, ",")
              ConversionDeltaX = CType(ConversionParams(0), Double)
              ConversionDeltaY = CType(ConversionParams(1), Double)
              ConversionDeltaZ = CType(ConversionParams(2), Double)
              ConversionParams = Split(e.Element("rotation").Value, ",")
              ConversionRotX = CType(ConversionParams(0), Double)
              ConversionRotY = CType(ConversionParams(1), Double)
              ConversionRotZ = CType(ConversionParams(2), Double)
              myXattribute = e.Element("rotation").Attribute("unit").Value
              ' conversion factors should anyway be expressed for PVU/CFU in radiant or degrees, even if most files assume seconds
              Select Case UCase(Strings.Left(myXattribute, 3))
                Case "DEG"
                  ConversionRotX = EMath.DegRad(ConversionRotX)
                  ConversionRotY = EMath.DegRad(ConversionRotY)
                  ConversionRotZ = EMath.DegRad(ConversionRotZ)
                Case "SEC"
                  ConversionRotX = EMath.DegRad(ConversionRotX / 3600)
                  ConversionRotY = EMath.DegRad(ConversionRotY / 3600)
                  ConversionRotZ = EMath.DegRad(ConversionRotZ / 3600)
              End Select
              ' The scale is passed on as read, with no unit conversion.
              ConversionScale = CType(e.Element("scalefactor").Value, Double)
              If ConversionMethod = "P" Then
                ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
                                                             ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScale, True, conversionDatumName)
              Else
                ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
                                                             ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScale, False, conversionDatumName)
              End If
            Case "M"
              ConversionParams = Split(e.Element("shift").Value, ",")
              ConversionDeltaX = CType(ConversionParams(0), Double)
              ConversionDeltaY = CType(ConversionParams(1), Double)
              ConversionDeltaZ = CType(ConversionParams(2), Double)
              ConversionParams = Split(e.Element("rotation").Value, ",")
              ConversionRotX = CType(ConversionParams(0), Double)
              ConversionRotY = CType(ConversionParams(1), Double)
              ConversionRotZ = CType(ConversionParams(2), Double)
              myXattribute = e.Element("rotation").Attribute("unit").Value
              Select Case UCase(Strings.Left(myXattribute, 3))
                Case "DEG"
                  ConversionRotX = EMath.DegRad(ConversionRotX)
                  ConversionRotY = EMath.DegRad(ConversionRotY)
                  ConversionRotZ = EMath.DegRad(ConversionRotZ)
                Case "SEC"
                  ConversionRotX = EMath.DegRad(ConversionRotX / 3600)
                  ConversionRotY = EMath.DegRad(ConversionRotY / 3600)
                  ConversionRotZ = EMath.DegRad(ConversionRotZ / 3600)
              End Select
              ConversionScale = CType(e.Element("scalefactor").Value, Double)
              ' Only the M branch requires a referencepoint element with three values.
              ConversionParams = Split(e.Element("referencepoint").Value, ",")
              ConversionRefX = CType(ConversionParams(0), Double)
              ConversionRefY = CType(ConversionParams(1), Double)
              ConversionRefZ = CType(ConversionParams(2), Double)
              ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
                                                     ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScale, ConversionRefX, ConversionRefY, ConversionRefZ, conversionDatumName)
            Case Else
              ' A method starting with any other letter builds a zero shift that still keeps the
              ' datum name.
              ConversionParam = zensatra.DatumShift.SetConversion(0, 0, 0, conversionDatumName)
          End Select
        End If
      Next
    Catch ex As Exception
      Return False
    End Try

    ' True is returned even when the document had no ellipsoid, projection or conversion element;
    ' the matching outputs are then unchanged.
    Return True
  End Function

  ''' <summary>
  ''' read file prj (for ESRI)
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <param name="Ellipsoid"></param>
  ''' <param name="Projection"></param>
  ''' <param name="ConversionParam"></param>
  ''' <returns></returns>
  Public Function LoadEsriPrj(ByVal FileName As String, _
ByRef Ellipsoid As zensatra.Ellipsoid, ByRef Projection As zensatra.Projection, ByRef ConversionParam As DatumShift) As Boolean


    ' The defaults are WGS 84 and the Transverse Mercator values of UTM zone 31 (central meridian
    ' 3 degrees, scale 0.9996, false easting 500000). Any value no token overwrites is used as is.
    Dim EllipsoidName As String = "CUSTOM"
    Dim EllipsoidID As Integer = 9999
    Dim EllipsoidSemimayor As Double = 6378137.0
    Dim EllipsoidInvFlattening As Double = 298.257223563
    Dim ProjectionName As String = "nd"
    Dim ProjectionMethod As String = "UTM"
    Dim UTMZone As Integer = 31
    Dim UTMNorthHemi As Boolean = True
    Dim OriginLongitude As Double = EMath.DegRad(3.0)
    Dim OriginLatitude As Double = 0.0
    Dim FirstParallel As Double = 0.0
    Dim SecondParallel As Double = 0.0
    Dim ScaleFactor As Double = 0.9996
    Dim FalseEasting As Double = 500000.0
    Dim FalseNorthing As Double = 0.0
    Dim DatumName As String = "nd"
    Dim DatumMethod As String = "GC3p"
    Dim ConversionDeltaX As Double = 0.0
    Dim ConversionDeltaY As Double = 0.0
    Dim ConversionDeltaZ As Double = 0.0
    Dim ConversionRotX As Double = 0.0
    Dim ConversionRotY As Double = 0.0
    Dim ConversionRotZ As Double = 0.0
    Dim ConversionScalePPM As Double = 0.0
    Dim ConversionRefX As Double = 0.0
    Dim ConversionRefY As Double = 0.0
    Dim ConversionRefZ As Double = 0.0
    Dim strprj As String
    Dim AllPrm As String
    Dim AllParams(0) As String
    Dim NoParams As Integer
    Dim firstParam As Integer = 0
    Dim Provider As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture

    ' The whole file is read at once. No exception is caught here, so a missing file, a short
    ' token list or an unparsable number reaches the caller instead of returning False.
    Using sr As New StreamReader(FileName)
      AllPrm = sr.ReadToEnd()
    End Using

    ' The bracketed WKT is flattened into one comma-separated token list. Example:
    ' SPHEROID["GRS_1980",6378137.0,298.257222101] becomes the tokens SPHEROID, GRS_1980,
    ' 6378137.0 and 298.257222101.
    AllPrm = Strings.Replace(AllPrm, vbCr, "")
    AllPrm = Strings.Replace(AllPrm, vbLf, "")
    AllPrm = Strings.Replace(AllPrm, "[", ",")
    AllPrm = Strings.Replace(AllPrm, "]", "")
    AllPrm = Strings.Replace(AllPrm, Chr(34), "")
    ' Tokens are not trimmed, so a keyword matches only with no whitespace beside it, and a quoted
    ' name containing a comma splits into two tokens.
    AllParams = Split(AllPrm, ",")
    NoParams = AllParams.Count - 1
    Dim i As Integer
    ' After handling a keyword the body advances i past the values it consumed, and Next adds one
    ' more, so the following iteration starts on the next keyword. Unmatched tokens are stepped
    ' over one at a time.
    For i = firstParam To NoParams

      ' Matching is exact and case-sensitive, so keywords must be upper case as in standard WKT.
      Select Case AllParams(i)

        Case "COMPD_CS"   ' combined system
          ' not foreseen!
          i = i + 1

        Case "PROJCS" ' for projected systems, name is after
          ' The name is the token right after PROJCS; a file with only GEOGCS keeps the name nd.
          ProjectionName = AllParams(i + 1)
          i = i + 1

        Case "GEOGCS"
          i = i + 1

        Case "SPHEROID" ' we can have definition of the Ellipsoids (and some coincide with EPSG codes)
          ' Consumes the three tokens after SPHEROID: name, semi-major axis and inverse
          ' flattening.
          EllipsoidName = AllParams(i + 1)
          ' Numeric tokens are parsed with a dot as decimal separator, as .prj files write them,
          ' whatever the current culture.
          EllipsoidSemimayor = Double.Parse(AllParams(i + 2), Provider)
          EllipsoidInvFlattening = Double.Parse(AllParams(i + 3), Provider)
          i = i + 3

        Case "DATUM" ' datum definition is important for datum conversions
          ' only the datum name (then for datum conversion we need the database of GDAL)
          DatumName = AllParams(i + 1)
          i = i + 1

        ' The values are dX, dY, dZ, three rotations in arc-seconds and the scale in ppm, hence
        ' offsets 1 to 7. Rotations go from seconds to degrees to radians; for example, 1.5
        ' becomes 0.000416667 degrees, about 7.27e-6 rad.
        Case "TOWGS84" ' Conversion parameters (e.g. for WGS94 to ED79)
          ConversionDeltaX = Double.Parse(AllParams(i + 1), Provider)
          ConversionDeltaY = Double.Parse(AllParams(i + 2), Provider)
          ConversionDeltaZ = Double.Parse(AllParams(i + 3), Provider)
          ConversionScalePPM = Double.Parse(AllParams(i + 7), Provider)
          ConversionRotX = EMath.DegRad(Double.Parse(AllParams(i + 4), Provider) / 3600)
          ConversionRotY = EMath.DegRad(Double.Parse(AllParams(i + 5), Provider) / 3600)
          ConversionRotZ = EMath.DegRad(Double.Parse(AllParams(i + 6), Provider) / 3600)
          i = i + 7

        Case "PROJECTION" ' define the method: TMerc, Merc, UTM, etc.
          strprj = Strings.LCase(AllParams(i + 1))
          ' The spaced and underscored spellings are both accepted after lower-casing. Any other
          ' projection name returns False before the outputs are set.
          If strprj = "transverse mercator" Or strprj = "transverse_mercator" Then
            ProjectionMethod = "TMerc"
          ElseIf strprj = "lambert conformal conic" Or strprj = "lambert_conformal_conic" Then
            ' Lambert is first recorded as LCC2; after the scan the parallels decide between the
            ' one- and two-parallel forms.
            ProjectionMethod = "LCC2"
          ElseIf strprj = "mercator" Then
            ProjectionMethod = "Merc"
          Else
            Return False
          End If
          i = i + 1

        Case "PARAMETER" ' projection parameters depend on the method, UTM has (central_meridian, latitude of origin); TMerc has also the scale factor!
          strprj = Strings.LCase(AllParams(i + 1))
          ' Unrecognised parameter names are ignored, but their name and value are still skipped.
          ' Angles are converted from degrees to radians; distances and the scale are kept as
          ' read.
          If strprj = "central_meridian" Then
            OriginLongitude = EMath.DegRad(Double.Parse(AllParams(i + 2), Provider))
          ElseIf strprj = "scale_factor" Then
            ScaleFactor = Double.Parse(AllParams(i + 2), Provider)
          ElseIf strprj = "standard_parallel_1" Then
            FirstParallel = EMath.DegRad(Double.Parse(AllParams(i + 2), Provider))
          ElseIf strprj = "standard_parallel_2" Then
            SecondParallel = EMath.DegRad(Double.Parse(AllParams(i + 2), Provider))
          ElseIf strprj = "latitude_of_origin" Then
            OriginLatitude = EMath.DegRad(Double.Parse(AllParams(i + 2), Provider))
          ElseIf strprj = "false_easting" Then
            FalseEasting = Double.Parse(AllParams(i + 2), Provider)
          ElseIf strprj = "false_northing" Then
            FalseNorthing = Double.Parse(AllParams(i + 2), Provider)
          End If
          i = i + 2

        ' The authority name and code are skipped; the code is not read.
        Case "AUTHORITY" ' gives a name (of the system) and a code (e.g.EPSG 4258)
          i = i + 2

        ' AXIS and PRIMEM each carry two values, which are skipped unread.
        Case "AXIS"
          i = i + 2

        Case "PRIMEM"
          i = i + 2

      End Select

    Next

    ' then set Ellipsoid and Projection

    If EllipsoidID <> 9999 Then
      Ellipsoid = New Ellipsoid(EllipsoidID)
    Else
      ' The ellipsoid comes from the SPHEROID values, or from the WGS 84 defaults under the name
      ' CUSTOM when no SPHEROID appeared.
      Ellipsoid = New Ellipsoid(EllipsoidID, EllipsoidName, EllipsoidSemimayor, EllipsoidInvFlattening)
    End If

    ' Without a PROJECTION keyword the method stays UTM, which no case handles, so Projection
    ' keeps the value the caller passed in.
    Select Case ProjectionMethod
      Case "TMerc"
        Projection = zensatra.Projection.SetTMerc(OriginLatitude, OriginLongitude, ScaleFactor, FalseEasting, FalseNorthing, ProjectionName)
      Case "Merc"
        Projection = zensatra.Projection.SetMerc(OriginLongitude, ScaleFactor, FalseEasting, FalseNorthing, ProjectionName)
      Case "LCC2"
        ' Two distinct parallels with a non-zero second one give the two-parallel form; otherwise
        ' the one-parallel form uses the scale factor. Example: parallels 45 and 45 give LCC1, as
        ' does a file with only standard_parallel_1.
        If FirstParallel <> SecondParallel And SecondParallel <> 0 Then
          Projection = zensatra.Projection.SetLambertConical2parallels(OriginLatitude, OriginLongitude, FirstParallel, SecondParallel, FalseEasting, FalseNorthing, ProjectionName)
        Else
          Projection = zensatra.Projection.SetLambertConical1parallel(OriginLatitude, OriginLongitude, ScaleFactor, FalseEasting, FalseNorthing, ProjectionName)
        End If
    End Select

    ' Set conversion parameters
    ConversionParam = zensatra.DatumShift.SetConversion(ConversionDeltaX, ConversionDeltaY, ConversionDeltaZ, _
         ConversionRotX, ConversionRotY, ConversionRotZ, ConversionScalePPM, True, DatumName)


    ' ConversionParam is built as a seven-parameter position-vector shift named after DATUM, with
    ' all zeros when no TOWGS84 appeared. True is returned whenever the scan completes.
    Return True

  End Function

  ''' <summary>
  ''' Saves CRS information into prj files, as used in ESRI formats
  ''' </summary>
  ''' <param name="FileName"></param>
  ''' <param name="Ellipsoid"></param>
  ''' <param name="Projection"></param>
  ''' <param name="ConversionParam"></param>
  ''' <returns></returns>
  Public Function SaveEsriPrj(ByVal FileName As String, _
  ByVal Ellipsoid As zensatra.Ellipsoid, ByVal Projection As zensatra.Projection, ByVal ConversionParam As DatumShift) As Boolean

    ' The whole WKT text is assembled in memory by concatenation and written in one call at the
    ' end.
    Dim strprj As String
    strprj = "PROJCS[" & Chr(34) & Projection.Name & Chr(34) & ","

    ' GEOGCS and DATUM both take the datum name, which LoadEsriPrj reads back from the DATUM
    ' token.
    strprj = strprj & "GEOGCS[" & Chr(34) & ConversionParam.DatumName & Chr(34) & ","
    strprj = strprj & "DATUM[" & Chr(34) & ConversionParam.DatumName & Chr(34) & ","
    strprj = strprj & "SPHEROID[" & Chr(34) & Ellipsoid.Name & Chr(34) & "," & Ellipsoid.SemiMayorAxis & "," & Ellipsoid.InvFlattening
    ' With code 9999 only SPHEROID is closed. Any other code appends an EPSG AUTHORITY and closes
    ' both it and SPHEROID.
    strprj = strprj & If(Ellipsoid.ID = 9999, "]", ",AUTHORITY[" & Chr(34) & "EPSG" & Chr(34) & "," & Chr(34) & Ellipsoid.ID & Chr(34) & "]]")
    ' TOWGS84 holds position-vector rotations, so a coordinate-frame shift is written with the
    ' signs of its rotations changed.
    If ConversionParam.ShortMethod = "CF7p" Then ConversionParam = DatumShift.InvertRotations(ConversionParam)
    ' TOWGS84 holds seven values, so a ten-parameter MB10p shift writes no TOWGS84 and only closes
    ' DATUM.
    If ConversionParam.ShortMethod <> "MB10p" Then
      strprj = strprj & "," & "TOWGS84[" & ConversionParam.DeltaX & "," & ConversionParam.DeltaY & "," & ConversionParam.DeltaZ
      ' Rotations are written in arc-seconds, which LoadEsriPrj divides by 3600 and converts to
      ' radians.
      strprj = strprj & "," & ConversionParam.RotationXsec & "," & ConversionParam.RotationYsec & "," & ConversionParam.RotationZsec
      ' The two brackets close TOWGS84 and then DATUM.
      strprj = strprj & "," & ConversionParam.ScaleFactorPPM & "]],"
    Else
      strprj = strprj & "],"
    End If
    strprj = strprj & "PRIMEM[" & Chr(34) & "Greenwich" & Chr(34) & "," & "0.0],"
    ' The second bracket closes GEOGCS, and the projection parameters follow inside PROJCS.
    strprj = strprj & "UNIT[" & Chr(34) & "Degree" & Chr(34) & "," & "0.0174532925199433]],"

    ' Projection parameters, depending on the method
    Select Case Projection.Method
      ' Method names are matched with exact case. UTM is written as plain Transverse_Mercator from
      ' the stored origin, scale and false coordinates, so LoadEsriPrj reads it back as TMerc, not
      ' UTM.
      Case "UTM", "TMerc"
        strprj = strprj & "PROJECTION[" & Chr(34) & "Transverse_Mercator" & Chr(34) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_easting" & Chr(34) & "," & Projection.FalseEasting & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_northing" & Chr(34) & "," & Projection.FalseNorthing & "]" & ","
        ' Angles are written in degrees; LoadEsriPrj converts them back to radians.
        strprj = strprj & "PARAMETER[" & Chr(34) & "central_meridian" & Chr(34) & "," & EMath.RadDeg(Projection.LongOrigin) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "scale_factor" & Chr(34) & "," & Projection.OriginScale & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "latitude_of_origin" & Chr(34) & "," & EMath.RadDeg(Projection.LatOrigin) & "]" & ","
      Case "Merc"
        strprj = strprj & "PROJECTION[" & Chr(34) & "Mercator" & Chr(34) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_easting" & Chr(34) & "," & Projection.FalseEasting & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_northing" & Chr(34) & "," & Projection.FalseNorthing & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "central_meridian" & Chr(34) & "," & EMath.RadDeg(Projection.LongOrigin) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "scale_factor" & Chr(34) & "," & Projection.OriginScale & "]" & ","
      ' LCC1 writes one standard parallel plus a scale factor, so on reload SecondParallel stays 0
      ' and the one-parallel form is chosen again.
      Case "LCC1"
        strprj = strprj & "PROJECTION[" & Chr(34) & "Lambert_Conformal_Conic" & Chr(34) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_easting" & Chr(34) & "," & Projection.FalseEasting & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_northing" & Chr(34) & "," & Projection.FalseNorthing & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "central_meridian" & Chr(34) & "," & EMath.RadDeg(Projection.LongOrigin) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "standard_parallel_1" & Chr(34) & "," & EMath.RadDeg(Projection.FirstParallel) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "scale_factor" & Chr(34) & "," & Projection.OriginScale & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "latitude_of_origin" & Chr(34) & "," & EMath.RadDeg(Projection.LatOrigin) & "]" & ","
      Case "LCC2"
        strprj = strprj & "PROJECTION[" & Chr(34) & "Lambert_Conformal_Conic" & Chr(34) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_easting" & Chr(34) & "," & Projection.FalseEasting & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "false_northing" & Chr(34) & "," & Projection.FalseNorthing & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "central_meridian" & Chr(34) & "," & EMath.RadDeg(Projection.LongOrigin) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "standard_parallel_1" & Chr(34) & "," & EMath.RadDeg(Projection.FirstParallel) & "]" & ","
        ' With two parallels no scale factor is written, matching the two-parallel factory.
        strprj = strprj & "PARAMETER[" & Chr(34) & "standard_parallel_2" & Chr(34) & "," & EMath.RadDeg(Projection.SecondParallel) & "]" & ","
        strprj = strprj & "PARAMETER[" & Chr(34) & "latitude_of_origin" & Chr(34) & "," & EMath.RadDeg(Projection.LatOrigin) & "]" & ","
      Case Else
        ' Nothing to be done here (e.g. when geographic latitude/longitude are assumed. Or when "Helmert" conversion WGS84 to UTM (which does not admit datum conversions)
    End Select
    ' The last bracket closes PROJCS. With an unmatched method no PROJECTION or PARAMETER appears,
    ' leaving only GEOGCS and this unit inside PROJCS.
    strprj = strprj & "UNIT[" & Chr(34) & "Meter" & Chr(34) & "," & "1.0]" & "]"

    'Save file .PRJ (write only the first line)
    Using sw As New StreamWriter(FileName)
      ' Write adds no line terminator, so the file holds a single line.
      sw.Write(strprj)
    End Using

    Return True
  End Function


End Module
