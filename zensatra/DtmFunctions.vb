''' <summary>
''' Triangle tests for the grid and TIN models: containment in plan and the elevation of the plane
''' through three vertices.
''' </summary>
Module DtmFunctions

    Public Function IsPointInsideTriangle(ByVal T As Triangle, ByVal P As Point3D) As Boolean
        Return IsPointInsideTriangle(T.V1, T.V2, T.V3, P)
    End Function

    ''' <summary>
    ''' True when P lies inside the triangle or on one of its edges, whatever the vertex order.
    ''' </summary>
    Public Function IsPointInsideTriangle(ByVal V1 As Point3D, ByVal V2 As Point3D, ByVal V3 As Point3D, ByVal P As Point3D) As Boolean
        Dim S1 As Double = (V2.X - V1.X) * (P.Y - V1.Y) - (V2.Y - V1.Y) * (P.X - V1.X)
        Dim S2 As Double = (V3.X - V2.X) * (P.Y - V2.Y) - (V3.Y - V2.Y) * (P.X - V2.X)
        Dim S3 As Double = (V1.X - V3.X) * (P.Y - V3.Y) - (V1.Y - V3.Y) * (P.X - V3.X)
        Dim HasNegative As Boolean = S1 < 0 Or S2 < 0 Or S3 < 0
        Dim HasPositive As Boolean = S1 > 0 Or S2 > 0 Or S3 > 0
        Return Not (HasNegative And HasPositive)
    End Function

    Public Function ExtractElevation(ByVal T As Triangle, ByVal P As Point3D) As Double
        Return ExtractElevation(T.V1, T.V2, T.V3, P)
    End Function

    ''' <summary>
    ''' Z at P's X and Y on the plane through the three vertices.
    ''' </summary>
    Public Function ExtractElevation(ByVal V1 As Point3D, ByVal V2 As Point3D, ByVal V3 As Point3D, ByVal P As Point3D) As Double
        ' Normal of the plane as the cross product of the two edges from V1.
        Dim Nx As Double = (V2.Y - V1.Y) * (V3.Z - V1.Z) - (V2.Z - V1.Z) * (V3.Y - V1.Y)
        Dim Ny As Double = (V2.Z - V1.Z) * (V3.X - V1.X) - (V2.X - V1.X) * (V3.Z - V1.Z)
        Dim Nz As Double = (V2.X - V1.X) * (V3.Y - V1.Y) - (V2.Y - V1.Y) * (V3.X - V1.X)
        Return V1.Z - (Nx * (P.X - V1.X) + Ny * (P.Y - V1.Y)) / Nz
    End Function

End Module
