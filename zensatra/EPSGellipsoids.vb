''' <summary>
''' Built-in table of common EPSG ellipsoids: code, name, semi-major axis in metres and inverse
''' flattening.
''' </summary>
Module EPSGellipsoids

    ''' <summary>
    ''' Fills Ellipsoids with exactly the table and returns the last index.
    ''' </summary>
    Public Function PopulateArray(ByRef Ellipsoids() As Ellipsoid) As Integer
        Ellipsoids = {
            New Ellipsoid(7030, "WGS 84", 6378137.0, 298.257223563),
            New Ellipsoid(7019, "GRS 1980", 6378137.0, 298.257222101),
            New Ellipsoid(7022, "International 1924", 6378388.0, 297.0),
            New Ellipsoid(7004, "Bessel 1841", 6377397.155, 299.1528128),
            New Ellipsoid(7001, "Airy 1830", 6377563.396, 299.3249646),
            New Ellipsoid(7008, "Clarke 1866", 6378206.4, 294.978698214),
            New Ellipsoid(7012, "Clarke 1880 (RGS)", 6378249.145, 293.465),
            New Ellipsoid(7043, "WGS 72", 6378135.0, 298.26),
            New Ellipsoid(7024, "Krassowsky 1940", 6378245.0, 298.3)
        }
        Return Ellipsoids.GetUpperBound(0)
    End Function

End Module
