' Renders a twelve-dot circular spinner into one reusable bitmap. The constructor works out the
' twelve ring positions once and draws frame 0. Each NextStep call then advances the current step
' and redraws the same bitmap in place, so AnimBitmap shows the new frame after each call. The dot
' at the current step is lightest, the next eight darken toward almost black, and the last three
' stay light, so the shading pattern moves one position per call.
Imports System.ComponentModel

Public Class Class_BgwAnim

    Private CenterCoord As Point

    ''' <summary>
    ''' Ring positions indexed 0 to 11, 30 degrees apart; every step index used against this array
    ''' must stay in that range.
    ''' </summary>
    Private PointsCoord(11) As Point

    Private FirstRadious As Integer

    Private SecondRadious As Integer

    ''' <summary>
    ''' Current frame, kept in 0 to 11 so it can index PointsCoord directly.
    ''' </summary>
    Private ActStep As Integer = 0

    ''' <summary>
    ''' Drawn over on every step rather than replaced, so a caller holding this bitmap sees each new
    ''' frame without fetching it again.
    ''' </summary>
    Private IconGraph As Bitmap

    ''' <summary>
    ''' Sine of 30 and 60 degrees; the cosine of one angle is the sine of the other, so these two
    ''' values place every ring point.
    ''' </summary>
    Private Const Sen30 As Double = 0.5

    Private Const Sen60 As Double = 0.866

    ''' <summary>
    ''' Returns the shared bitmap itself, which the next NextStep overwrites.
    ''' </summary>
    ReadOnly Property AnimBitmap() As Bitmap
        Get
            Return IconGraph
        End Get
    End Property

    ReadOnly Property AnimStep() As Integer
        Get
            Return ActStep
        End Get
    End Property

    Public Sub New(ByVal Size As Integer)

        IconGraph = New Bitmap(Size, Size)

        ' Point fields are integers, so coordinates are rounded to whole pixels; for Size 40 the
        ' centre is (20,20), FirstRadious 16 and SecondRadious 6.
        CenterCoord.X = Size / 2
        CenterCoord.Y = CenterCoord.X

        FirstRadious = Size * 0.4
        SecondRadious = Size * 0.15

        'Step 0
        PointsCoord(0).X = CenterCoord.X
        ' Screen Y grows downward, so step 0 is the bottom of the ring, step 3 the right, step 6
        ' the top and step 9 the left, and rising indices move counterclockwise on screen. For
        ' Size 40, step 1 is (20+8, 20+13.856), rounded to (28,34).
        PointsCoord(0).Y = CenterCoord.Y + FirstRadious

        'Step 1
        PointsCoord(1).X = CenterCoord.X + FirstRadious * Sen30
        PointsCoord(1).Y = CenterCoord.Y + FirstRadious * Sen60

        'Step 2
        PointsCoord(2).X = CenterCoord.X + FirstRadious * Sen60
        PointsCoord(2).Y = CenterCoord.Y + FirstRadious * Sen30

        'Step 3
        PointsCoord(3).X = CenterCoord.X + FirstRadious
        PointsCoord(3).Y = CenterCoord.Y

        'Step 4
        PointsCoord(4).X = CenterCoord.X + FirstRadious * Sen60
        PointsCoord(4).Y = CenterCoord.Y + FirstRadious * (-Sen30)

        'Step 5
        PointsCoord(5).X = CenterCoord.X + FirstRadious * Sen30
        PointsCoord(5).Y = CenterCoord.Y + FirstRadious * (-Sen60)

        'Step 6
        PointsCoord(6).X = CenterCoord.X
        PointsCoord(6).Y = CenterCoord.Y - FirstRadious

        'Step 7
        PointsCoord(7).X = CenterCoord.X + FirstRadious * (-Sen30)
        PointsCoord(7).Y = CenterCoord.Y + FirstRadious * (-Sen60)

        'Step 8
        PointsCoord(8).X = CenterCoord.X + FirstRadious * (-Sen60)
        PointsCoord(8).Y = CenterCoord.Y + FirstRadious * (-Sen30)

        'Step 9
        PointsCoord(9).X = CenterCoord.X - FirstRadious
        PointsCoord(9).Y = CenterCoord.Y

        'Step 10
        PointsCoord(10).X = CenterCoord.X + FirstRadious * (-Sen60)
        PointsCoord(10).Y = CenterCoord.Y + FirstRadious * Sen30

        'Step 11
        PointsCoord(11).X = CenterCoord.X + FirstRadious * (-Sen30)
        PointsCoord(11).Y = CenterCoord.Y + FirstRadious * Sen60

        ' Draws frame 0 so AnimBitmap holds a complete image before the first NextStep.
        DrawIcon(0)

    End Sub

    Public Sub NextStep()
        ' Wraps 11 back to 0, keeping ActStep a valid index.
        ActStep = If(ActStep = 11, 0, ActStep + 1)

        DrawIcon(ActStep)
    End Sub

    ''' <summary>
    ''' Paints frame AnimStep by visiting all twelve ring points once, starting at that index and
    ''' wrapping past 11, with each point taking the next brush in the light-to-dark order. The
    ''' result is always True.
    ''' </summary>
    Private Function DrawIcon(ByVal AnimStep As Integer) As Boolean
        Dim IconCNC As Graphics = Graphics.FromImage(IconGraph)
        Dim DrawStep As Integer
        Dim WhiteBrush As New SolidBrush(Color.FromArgb(230, 230, 230))
        Dim Grey01Brush As New SolidBrush(Color.FromArgb(204, 204, 204))
        Dim Grey02Brush As New SolidBrush(Color.FromArgb(178, 178, 178))
        Dim Grey03Brush As New SolidBrush(Color.FromArgb(153, 153, 153))
        Dim Grey04Brush As New SolidBrush(Color.FromArgb(128, 128, 128))
        Dim Grey05Brush As New SolidBrush(Color.FromArgb(102, 102, 102))
        Dim Grey06Brush As New SolidBrush(Color.FromArgb(76, 76, 76))
        Dim Grey07Brush As New SolidBrush(Color.FromArgb(51, 51, 51))
        Dim Grey08Brush As New SolidBrush(Color.FromArgb(26, 26, 26))

        ' Clears the previous frame first; without this the old dots would stay visible under the
        ' new ones.
        IconCNC.Clear(Color.Transparent)
        ' The point is the upper-left corner of the dot's bounding box, so shifting the drawing
        ' back by half a dot puts each dot's centre on its ring point.
        IconCNC.TranslateTransform(-SecondRadious / 2.0F, -SecondRadious / 2.0F)

        DrawStep = AnimStep
        ' For Size 40 at step 1, the shift moves this dot's 6-pixel box to start at (25,31), which
        ' centres it on (28,34).
        IconCNC.FillEllipse(WhiteBrush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey01Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey02Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey03Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey04Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey05Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey06Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey07Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(Grey08Brush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        ' The three positions after the darkest dot reuse the lightest shade.
        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(WhiteBrush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(WhiteBrush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        DrawStep = If(DrawStep = 11, 0, DrawStep + 1)
        IconCNC.FillEllipse(WhiteBrush, PointsCoord(DrawStep).X, PointsCoord(DrawStep).Y, SecondRadious, SecondRadious)

        ' Graphics and brushes hold GDI handles, released here on every step.
        For Each UsedBrush As SolidBrush In {WhiteBrush, Grey01Brush, Grey02Brush, Grey03Brush, Grey04Brush, Grey05Brush, Grey06Brush, Grey07Brush, Grey08Brush}
            UsedBrush.Dispose()
        Next
        IconCNC.Dispose()

        Return True

    End Function

End Class
