''' <summary>
''' Holds the drawing settings for a plotted track, its labels, its symbols, a fixed angle and a
''' 256-entry colour palette, and reads and writes them as one XML file. The constructor sets the
''' defaults. SaveConfigXml writes a NavCfg root with a Track, Label, Simbol, Orientation and
''' ColorTable section, stamped version "0.2", with enum values stored as integers. LoadConfigXml
''' reads into a fresh instance section by section, then copies that instance's values onto this one
''' only when every section parsed. Colours are the exception: they go straight into this instance's
''' table as they are read.
''' </summary>
Public Class PlotSettings

    Public TrackSize As Double
    Public TrackStyle As LineStyle
    Public TrackFont As FontStyle
    Public TrackType As PlotStyle

    ''' <summary>
    ''' The label group is saved in the Label element; LabelsTimeFormat is the text of its
    ''' TimeFormat child and LabelsTimeEnabled is that child's Enabled attribute.
    ''' </summary>
    Public LabelsEnabled As Boolean
    Public LabelsTimeEnabled As Boolean
    Public LabelsStep As Integer
    Public LabelsTimeFormat As String
    Public LabelsStyle As LineStyle
    Public LabelsFont As FontStyle

    Public SimbolsEnabled As Boolean
    Public SimbolsStep As Integer
    Public SimbolsSize As Double
    Public SimbolsStyle As LineStyle
    Public SimbolsType As PlotStyle

    ''' <summary>
    ''' Both angle fields are saved in one Orientation element: the value as its text, the manual
    ''' flag as its IsManual attribute.
    ''' </summary>
    Public AngleUseManual As Boolean
    Public AngleValue As Double
    Public TrackEnabled As Boolean


    ''' <summary>
    ''' The upper bound 255 gives 256 entries, indices 0 to 255, saved as elements ID000 through
    ''' ID255.
    ''' </summary>
    Public ColorTable(255) As System.Drawing.Color

    ''' <summary>
    ''' These defaults also apply to any section missing from a file, because LoadConfigXml starts
    ''' from a new instance and copies all of its fields back.
    ''' </summary>
    Sub New()

        'Traçado
        TrackEnabled = True
        TrackSize = 5
        TrackStyle.ColorID = 0
        TrackStyle.Style = LineSimbology.Continuous
        TrackStyle.Weight = 0
        TrackFont.Name = "Arial"
        TrackFont.Height = 5
        TrackFont.Width = 5
        TrackFont.Align = TextAlignement.RightCenter
        TrackType = PlotStyle.Line

        'Labels
        LabelsEnabled = True
        LabelsTimeEnabled = False
        LabelsStep = 10
        LabelsTimeFormat = ""
        LabelsStyle.ColorID = 0
        LabelsStyle.Style = LineSimbology.Continuous
        LabelsStyle.Weight = 0
        LabelsFont.Name = "Arial"
        LabelsFont.Height = 5
        LabelsFont.Width = 5
        LabelsFont.Align = TextAlignement.LeftCenter

        'Simbolos
        SimbolsEnabled = True
        SimbolsStep = 2
        SimbolsSize = 5
        SimbolsStyle.ColorID = 0
        SimbolsStyle.Style = LineSimbology.Continuous
        SimbolsStyle.Weight = 0
        SimbolsType = PlotStyle.Circle

        'Angulo  fixo
        AngleUseManual = False
        AngleValue = 0

        ' The loader's temporary instance runs this call too, but only this instance's ColorTable
        ' is ever filled from a file.
        DgnFunctions.DefaultColorTable(ColorTable)

    End Sub

    ''' <summary>
    ''' The integer values are what version "0.2" files store in Style, so renumbering these members
    ''' changes how existing files are read.
    ''' </summary>
    Public Enum LineSimbology
        Continuous = 0
        Dotted = 1
        ShortDash = 2
        LongDash = 3
        DashDot = 4
    End Enum

    ''' <summary>
    ''' Files stored as integers depend on these numbers; version "0.1" files use the names Line,
    ''' Cross, Circle and Depths, and Point has no name there.
    ''' </summary>
    Public Enum PlotStyle
        Cross = 0
        Circle = 1
        Point = 2
        Line = 3
        Depth = 4
    End Enum

    ''' <summary>
    ''' Files store 0 to 8; version "0.1" files use spaced names such as "Right Center" instead.
    ''' </summary>
    Public Enum TextAlignement
        LeftTop = 0
        LeftCenter = 1
        LeftBottom = 2
        CenterTop = 3
        CenterCenter = 4
        CenterBottom = 5
        RightTop = 6
        RightCenter = 7
        RightBottom = 8
    End Enum


    ''' <summary>
    ''' Dim members of a Structure are Public. Code such as TrackStyle.ColorID = 0 only compiles
    ''' because TrackStyle is a field; the same assignment through a property returning this value
    ''' type would be rejected.
    ''' </summary>
    Public Structure LineStyle
        Dim ColorID As Integer
        Dim Weight As Integer
        Dim Style As LineSimbology
    End Structure


    Public Structure FontStyle
        Dim Name As String
        Dim Align As TextAlignement
        Dim Height As Double
        Dim Width As Double
    End Structure

    ''' <summary>
    ''' Returns False when the file cannot be loaded or parsed, or when any section throws while
    ''' being read; that leaves every field except ColorTable unchanged. Returns True after copying
    ''' the parsed values onto this instance.
    ''' </summary>
    Public Function LoadConfigXml(FileName As String) As Boolean

        ' Starting from constructor defaults means a section absent from the file resets its
        ' fields to those defaults, not to the values held before the call.
        Dim CurrentConfig As New PlotSettings
        Dim XmlDoc As XDocument
        Dim Simb As XElement, Font As XElement
        Try
            XmlDoc = XDocument.Load(FileName)
        Catch ex As Exception
            Return False
        End Try

        'verifica á qual versão pertence o arquivo
        Dim Ver As Integer
        ' Only "0.1" selects the text-named format. Any other version, including the "0.2" written
        ' by SaveConfigXml, or none, is read as numeric enum values.
        Select Case XmlDoc.Root.Attribute("version")?.Value
            Case "0.1"
                Ver = 1
            Case Else
                Ver = 2
        End Select

        Try
            ' Every Track element anywhere in the document is visited, so with several the last
            ' one wins.
            For Each Track In XmlDoc.Descendants("Track")
                If Track.HasAttributes Then
                    ' Attribute and element text is converted implicitly: "True" or "true" to
                    ' Boolean, and numbers parsed with the current culture, the same culture
                    ' SaveConfigXml uses to format them.
                    CurrentConfig.TrackEnabled = Track.Attribute("Enabled").Value
                End If
                If Track.HasElements Then
                    ' First throws when there is no LineStyle, and a missing child element makes
                    ' .Value throw on Nothing; either exception returns False. So once Track has
                    ' children, Color, Weight, Style, Name, Height, Width, SimbSize, Alignment and
                    ' PlotStyle must all be present.
                    Simb = Track.Descendants("LineStyle").First
                    CurrentConfig.TrackStyle.ColorID = Simb.Element("Color").Value
                    CurrentConfig.TrackStyle.Weight = Simb.Element("Weight").Value
                    CurrentConfig.TrackStyle.Style = Simb.Element("Style").Value
                    Font = Track.Descendants("Font").First
                    CurrentConfig.TrackFont.Name = Font.Element("Name").Value
                    CurrentConfig.TrackFont.Height = Font.Element("Height").Value
                    CurrentConfig.TrackFont.Width = Font.Element("Width").Value
                    CurrentConfig.TrackSize = Track.Element("SimbSize").Value
                    ' Version "0.1" files name alignment and plot style as text, mapped here;
                    ' unrecognised text falls back to LeftTop or Line.
                    If Ver = 1 Then
                        Select Case Font.Element("Alignment").Value
                            Case "Left Top"
                                CurrentConfig.TrackFont.Align = TextAlignement.LeftTop
                            Case "Left Center"
                                CurrentConfig.TrackFont.Align = TextAlignement.LeftCenter
                            Case "Left Bottom"
                                CurrentConfig.TrackFont.Align = TextAlignement.LeftBottom
                            Case "Center Top"
                                CurrentConfig.TrackFont.Align = TextAlignement.CenterTop
                            Case "Center Center"
                                CurrentConfig.TrackFont.Align = TextAlignement.CenterCenter
                            Case "Center Bottom"
                                CurrentConfig.TrackFont.Align = TextAlignement.CenterBottom
                            Case "Right Top"
                                CurrentConfig.TrackFont.Align = TextAlignement.RightTop
                            Case "Right Center"
                                CurrentConfig.TrackFont.Align = TextAlignement.RightCenter
                            Case "Right Bottom"
                                CurrentConfig.TrackFont.Align = TextAlignement.RightBottom
                            Case Else
                                CurrentConfig.TrackFont.Align = TextAlignement.LeftTop
                        End Select
                        Select Case Track.Element("PlotStyle").Value
                            Case "Line"
                                CurrentConfig.TrackType = PlotStyle.Line
                            Case "Cross"
                                CurrentConfig.TrackType = PlotStyle.Cross
                            Case "Circle"
                                CurrentConfig.TrackType = PlotStyle.Circle
                            ' The file text "Depths" maps to Depth. "Point" is not listed and
                            ' becomes Line.
                            Case "Depths"
                                CurrentConfig.TrackType = PlotStyle.Depth
                            Case Else
                                CurrentConfig.TrackType = PlotStyle.Line
                        End Select
                    Else
                        ' Version 2 text is the integer converted to the enum, e.g. "7" gives
                        ' RightCenter and "3" gives Line.
                        CurrentConfig.TrackFont.Align = Font.Element("Alignment").Value
                        CurrentConfig.TrackType = Track.Element("PlotStyle").Value
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Try
            ' A Label with children must also hold Step and TimeFormat; labels have no PlotStyle.
            For Each Label In XmlDoc.Descendants("Label")
                If Label.HasAttributes Then
                    CurrentConfig.LabelsEnabled = Label.Attribute("Enabled").Value
                End If
                If Label.HasElements Then
                    Simb = Label.Descendants("LineStyle").First
                    CurrentConfig.LabelsStyle.ColorID = Simb.Element("Color").Value
                    CurrentConfig.LabelsStyle.Weight = Simb.Element("Weight").Value
                    CurrentConfig.LabelsStyle.Style = Simb.Element("Style").Value
                    Font = Label.Descendants("Font").First
                    CurrentConfig.LabelsFont.Name = Font.Element("Name").Value
                    CurrentConfig.LabelsFont.Height = Font.Element("Height").Value
                    CurrentConfig.LabelsFont.Width = Font.Element("Width").Value
                    CurrentConfig.LabelsStep = Label.Element("Step").Value
                    CurrentConfig.LabelsTimeFormat = Label.Element("TimeFormat").Value
                    ' TimeFormat must carry an Enabled attribute; without it Attribute returns
                    ' Nothing, .Value throws and the load returns False.
                    CurrentConfig.LabelsTimeEnabled = Label.Element("TimeFormat").Attribute("Enabled").Value
                    If Ver = 1 Then
                        Select Case Font.Element("Alignment").Value
                            Case "Left Top"
                                CurrentConfig.LabelsFont.Align = TextAlignement.LeftTop
                            Case "Left Center"
                                CurrentConfig.LabelsFont.Align = TextAlignement.LeftCenter
                            Case "Left Bottom"
                                CurrentConfig.LabelsFont.Align = TextAlignement.LeftBottom
                            Case "Center Top"
                                CurrentConfig.LabelsFont.Align = TextAlignement.CenterTop
                            Case "Center Center"
                                CurrentConfig.LabelsFont.Align = TextAlignement.CenterCenter
                            Case "Center Bottom"
                                CurrentConfig.LabelsFont.Align = TextAlignement.CenterBottom
                            Case "Right Top"
                                CurrentConfig.LabelsFont.Align = TextAlignement.RightTop
                            Case "Right Center"
                                CurrentConfig.LabelsFont.Align = TextAlignement.RightCenter
                            Case "Right Bottom"
                                CurrentConfig.LabelsFont.Align = TextAlignement.RightBottom
                            Case Else
                                CurrentConfig.LabelsFont.Align = TextAlignement.LeftTop
                        End Select
                    Else
                        CurrentConfig.LabelsFont.Align = Font.Element("Alignment").Value
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try


        Try
            ' Symbols read no Font, even when the file contains one.
            For Each Simbol In XmlDoc.Descendants("Simbol")
                If Simbol.HasAttributes Then
                    CurrentConfig.SimbolsEnabled = Simbol.Attribute("Enabled").Value
                End If
                If Simbol.HasElements Then
                    Simb = Simbol.Descendants("LineStyle").First
                    CurrentConfig.SimbolsStyle.ColorID = Simb.Element("Color").Value
                    CurrentConfig.SimbolsStyle.Weight = Simb.Element("Weight").Value
                    CurrentConfig.SimbolsStyle.Style = Simb.Element("Style").Value
                    CurrentConfig.SimbolsStep = Simbol.Element("Step").Value
                    CurrentConfig.SimbolsSize = Simbol.Element("SimbSize").Value
                    If Ver = 1 Then
                        ' Same text mapping as for Track, with the same Line fallback.
                        Select Case Simbol.Element("PlotStyle").Value
                            Case "Line"
                                CurrentConfig.SimbolsType = PlotStyle.Line
                            Case "Cross"
                                CurrentConfig.SimbolsType = PlotStyle.Cross
                            Case "Circle"
                                CurrentConfig.SimbolsType = PlotStyle.Circle
                            Case "Depths"
                                CurrentConfig.SimbolsType = PlotStyle.Depth
                            Case Else
                                CurrentConfig.SimbolsType = PlotStyle.Line
                        End Select
                    Else
                        CurrentConfig.SimbolsType = Simbol.Element("PlotStyle").Value
                    End If
                End If
            Next
        Catch ex As Exception
            Return False
        End Try

        Try
            ' An Orientation element without attributes is skipped, keeping the defaults of False
            ' and 0. Otherwise the element's text becomes AngleValue, parsed as a Double.
            For Each Angulo In XmlDoc.Descendants("Orientation")
                If Angulo.HasAttributes Then
                    CurrentConfig.AngleUseManual = Angulo.Attribute("IsManual").Value
                    CurrentConfig.AngleValue = Angulo.Value
                End If
            Next
        Catch ex As Exception
            Return False
        End Try
        Try
            ' Each descendant of ColorTable is one palette entry. Entries are written into this
            ' instance, not CurrentConfig, so those parsed before an exception stay in place even
            ' though the method returns False.
            For Each element In XmlDoc.Descendants("ColorTable")
                For Each xColor As XElement In element.Descendants
                    ' The value is nine digits, three per channel: "255128000" gives R 255, G 128,
                    ' B 0. Shorter text makes Substring throw, and a channel over 255 makes
                    ' FromArgb throw.
                    Dim Red As Integer = xColor.Value.Substring(0, 3)
                    Dim Green As Integer = xColor.Value.Substring(3, 3)
                    Dim Blue As Integer = xColor.Value.Substring(6, 3)
                    ' The digits after "ID" give the slot: "ID042" gives 42. An index over 255
                    ' throws and ends the load with False.
                    Dim ColorIndex As Integer = xColor.Name.ToString.Substring(2, 3)
                    ColorTable(ColorIndex) = Color.FromArgb(Red, Green, Blue)
                Next
            Next
        Catch ex As Exception
            Return False
        End Try

        'atualiza o que ja foi carregado
        TrackEnabled = CurrentConfig.TrackEnabled
        ' Reached only when every section parsed. Values are copied one by one, so a new setting
        ' must be added here as well as to the reader and to SaveConfigXml. CurrentConfig's own
        ' ColorTable is not copied.
        TrackSize = CurrentConfig.TrackSize
        TrackStyle.ColorID = CurrentConfig.TrackStyle.ColorID
        TrackStyle.Style = CurrentConfig.TrackStyle.Style
        TrackStyle.Weight = CurrentConfig.TrackStyle.Weight
        TrackFont.Name = CurrentConfig.TrackFont.Name
        TrackFont.Height = CurrentConfig.TrackFont.Height
        TrackFont.Width = CurrentConfig.TrackFont.Width
        TrackFont.Align = CurrentConfig.TrackFont.Align
        TrackType = CurrentConfig.TrackType

        LabelsEnabled = CurrentConfig.LabelsEnabled
        LabelsTimeEnabled = CurrentConfig.LabelsTimeEnabled
        LabelsStep = CurrentConfig.LabelsStep
        LabelsTimeFormat = CurrentConfig.LabelsTimeFormat
        LabelsStyle.ColorID = CurrentConfig.LabelsStyle.ColorID
        LabelsStyle.Style = CurrentConfig.LabelsStyle.Style
        LabelsStyle.Weight = CurrentConfig.LabelsStyle.Weight
        LabelsFont.Name = CurrentConfig.LabelsFont.Name
        LabelsFont.Height = CurrentConfig.LabelsFont.Height
        LabelsFont.Width = CurrentConfig.LabelsFont.Width
        LabelsFont.Align = CurrentConfig.LabelsFont.Align

        SimbolsEnabled = CurrentConfig.SimbolsEnabled
        SimbolsStep = CurrentConfig.SimbolsStep
        SimbolsSize = CurrentConfig.SimbolsSize
        SimbolsStyle.ColorID = CurrentConfig.SimbolsStyle.ColorID
        SimbolsStyle.Style = CurrentConfig.SimbolsStyle.Style
        SimbolsStyle.Weight = CurrentConfig.SimbolsStyle.Weight
        SimbolsType = CurrentConfig.SimbolsType

        AngleUseManual = CurrentConfig.AngleUseManual
        AngleValue = CurrentConfig.AngleValue

        Return True

    End Function

    ''' <summary>
    ''' Exceptions from XmlDoc.Save are not caught and reach the caller; otherwise the method
    ''' returns True. Each section is assembled separately and then attached to the NavCfg root.
    ''' </summary>
    Public Function SaveConfigXml(FileName As String) As Boolean

        Dim XmlDoc As New XDocument

        Dim xTrack As New XElement("Track")
        Dim xLabels As New XElement("Label")
        Dim xSimbols As New XElement("Simbol")
        Dim xTop = New XElement("NavCfg")
        Dim xTrackLine As New XElement("LineStyle")
        Dim xTrackFont As New XElement("Font")
        Dim xTrackType As New XElement("PlotStyle")
        Dim xTrackSize As New XElement("SimbSize")

        Dim xLabelsLine As New XElement("LineStyle")
        Dim xLabelsFont As New XElement("Font")
        Dim xLabelsStep As New XElement("Step")
        Dim xLabelsTimeFormat As New XElement("TimeFormat")

        Dim xSimbolsLine As New XElement("LineStyle")
        Dim xSimbolsFont As New XElement("Font")
        Dim xSimbolsType As New XElement("PlotStyle")
        Dim xSimbolsSize As New XElement("SimbSize")
        Dim xSimbolsStep As New XElement("Step")

        Dim xAngle As New XElement("Orientation")

        'Track
        xTrackSize.Value = TrackSize.ToString
        ' CInt stores the enum as its number, e.g. Line becomes "3", which the loader reads back
        ' for any version other than "0.1".
        xTrackType.Value = CInt(TrackType).ToString

        xTrackLine.Add(New XElement("Color", TrackStyle.ColorID.ToString))
        xTrackLine.Add(New XElement("Weight", TrackStyle.Weight.ToString))
        xTrackLine.Add(New XElement("Style", CInt(TrackStyle.Style).ToString))

        xTrackFont.Add(New XElement("Name", TrackFont.Name))
        xTrackFont.Add(New XElement("Alignment", CInt(TrackFont.Align).ToString))
        xTrackFont.Add(New XElement("Height", TrackFont.Height.ToString))
        xTrackFont.Add(New XElement("Width", TrackFont.Width.ToString))

        ' CStr gives "True" here, while the other Enabled attributes take a Boolean that
        ' XAttribute writes as "true"; the loader's implicit conversion ignores case and reads
        ' both.
        xTrack.SetAttributeValue("Enabled", CStr(TrackEnabled))
        xTrack.Add(xTrackLine)
        xTrack.Add(xTrackFont)
        xTrack.Add(xTrackType)
        ' Child order does not matter to LoadConfigXml, which looks children up by name.
        xTrack.Add(xTrackSize)
        xTop.Add(xTrack)


        'Labels
        xLabelsStep.Value = LabelsStep.ToString
        xLabelsTimeFormat.Value = LabelsTimeFormat
        ' Always writing this attribute matters because the loader fails when TimeFormat lacks
        ' Enabled.
        xLabelsTimeFormat.SetAttributeValue("Enabled", LabelsTimeEnabled)
        xLabelsLine.Add(New XElement("Color", LabelsStyle.ColorID.ToString))
        xLabelsLine.Add(New XElement("Weight", LabelsStyle.Weight.ToString))
        xLabelsLine.Add(New XElement("Style", CInt(LabelsStyle.Style).ToString))

        xLabelsFont.Add(New XElement("Name", LabelsFont.Name))
        xLabelsFont.Add(New XElement("Alignment", CInt(LabelsFont.Align).ToString))
        xLabelsFont.Add(New XElement("Height", LabelsFont.Height.ToString))
        xLabelsFont.Add(New XElement("Width", LabelsFont.Width.ToString))
        xLabels.SetAttributeValue("Enabled", LabelsEnabled)
        xLabels.Add(xLabelsLine)
        xLabels.Add(xLabelsFont)
        xLabels.Add(xLabelsStep)

        xLabels.Add(xLabelsTimeFormat)
        xTop.Add(xLabels)


        'Simbolos
        xSimbolsStep.Value = SimbolsStep.ToString
        xSimbolsType.Value = CInt(SimbolsType).ToString
        xSimbolsSize.Value = SimbolsSize.ToString
        xSimbolsLine.Add(New XElement("Color", SimbolsStyle.ColorID.ToString))
        xSimbolsLine.Add(New XElement("Weight", SimbolsStyle.Weight.ToString))
        xSimbolsLine.Add(New XElement("Style", CInt(SimbolsStyle.Style).ToString))
        xSimbols.SetAttributeValue("Enabled", SimbolsEnabled)
        xSimbols.Add(xSimbolsLine)
        xSimbols.Add(xSimbolsType)
        xSimbols.Add(xSimbolsSize)
        xSimbols.Add(xSimbolsStep)
        xTop.Add(xSimbols)

        'Angulo
        xAngle.Value = AngleValue.ToString
        ' Setting the attribute ensures the loader's HasAttributes test passes, so the angle is
        ' read back rather than reset to 0.
        xAngle.SetAttributeValue("IsManual", AngleUseManual)
        xTop.Add(xAngle)

        'definição das cores
        Dim xColorTable As New XElement("ColorTable")
        Dim xColorName As String
        Dim xColorValue As String


        ' Salva as 256 Posições da Paleta
        For P As Integer = 0 To 255
            ' P = 7 gives "ID007". A colour with R 255, G 128, B 0 gives "255128000". Byte
            ' channels always fit three digits, which keeps the loader's fixed Substring offsets
            ' valid.
            xColorName = "ID" & Format(P, "000")
            xColorValue = Format(ColorTable(P).R, "000") & Format(ColorTable(P).G, "000") & Format(ColorTable(P).B, "000")
            xColorTable.Add(New XElement(xColorName, xColorValue))
        Next
        xTop.Add(xColorTable)
        ' Any version other than "0.1" makes the loader read alignment and plot style as integers.
        xTop.SetAttributeValue("version", "0.2")

        Dim xDecl As New XDeclaration("1.0", "UTF-8", "yes")

        XmlDoc.Declaration = xDecl
        XmlDoc.Add(xTop)

        ' An existing file at FileName is replaced, and SaveOptions.None writes indented XML.
        XmlDoc.Save(FileName, SaveOptions.None)

        Return True

    End Function

End Class
