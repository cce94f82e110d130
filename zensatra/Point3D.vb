''' <summary>
''' A point in plan coordinates with an elevation. A Structure, so arrays and locals hold a value
''' whose fields can be written at once.
''' </summary>
Public Structure Point3D
    Dim X As Double
    Dim Y As Double
    Dim Z As Double
End Structure
