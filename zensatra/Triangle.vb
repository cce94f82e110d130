''' <summary>
''' A triangle given by its three vertices.
''' </summary>
Public Structure Triangle
    Dim V1 As Point3D
    Dim V2 As Point3D
    Dim V3 As Point3D
End Structure
