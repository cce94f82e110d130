''' <summary>
''' How many triangles a TIN line is already assigned to; IsLimit marks a boundary line.
''' </summary>
Enum SegmentStatus
    NotDefined = 0
    IsLimit = 1
    FirstAssigned = 2
    SecondAssigned = 3
End Enum
