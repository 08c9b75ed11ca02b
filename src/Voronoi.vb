' Holds a set of 2D points together with plane-geometry helpers built on WPF types. The
' constructors keep the caller's PointCollection, make copies sorted by Y (and by X in the
' one-argument form) through SortPoints, and build a Boundary box either from the sorted points or
' from two given corners. ParabolicCut and Intersection2 work with parabolas whose focus is a
' point and whose directrix is a horizontal sweep line, finding where two such parabolas meet and
' a parabola's Y at a given X. The nested Circle fits a circle through three points by solving a
' 3x3 linear system in its Elimination class, and VoronoiLine holds a segment with parent and
' child links and derives slope coefficients from its end points. Several members draw their
' results by adding shapes to a Canvas that the caller passes in.
Imports System.Math
Imports System.Collections.Generic
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes

Public Class Voronoi
    ''' <summary>
    ''' The constructors assign the caller's collection itself to this field, so later changes the
    ''' caller makes to it also show through here; the sorted fields are separate collections built
    ''' by SortPoints.
    ''' </summary>
    Dim OriginalPointCollection As New PointCollection
    ''' <summary>
    ''' Sorted copies of the points: the _Y field is ordered by Y then X, the _X field by X then Y,
    ''' using the PointSort comparer.
    ''' </summary>
    Dim SortedPointCollection_Y As New PointCollection
    Dim SortedPointCollection_X As New PointCollection
    Dim VoronoiBoundery As Boundary

    ''' <summary>
    ''' Sorts the points both ways and hands both orderings to Boundary, which works out its box
    ''' from those points.
    ''' </summary>
    Public Sub New(ByVal Points As PointCollection)


        OriginalPointCollection = Points
        SortedPointCollection_X = SortPoints(OriginalPointCollection, True)

        SortedPointCollection_Y = SortPoints(OriginalPointCollection, False)

        VoronoiBoundery = New Boundary(SortedPointCollection_X, SortedPointCollection_Y)
    End Sub
    Public Sub New(ByVal Points As PointCollection, ByVal TopLeft As Point, ByVal BottomRight As Point)


        OriginalPointCollection = Points
        ' This constructor keeps only the Y-sorted copy, so SortedPointCollection_X is Nothing
        ' afterwards. The Boundary is the box given by the two corners.
        SortedPointCollection_X = Nothing
        SortedPointCollection_Y = SortPoints(OriginalPointCollection, False)

        VoronoiBoundery = New Boundary(TopLeft, BottomRight)
    End Sub
    ''' <summary>
    ''' Returns the Produced Voronoi Graph
    ''' </summary>
    Public Function ReturnVoronoiGraph() As VoronoiGraph
        Dim vg As New VoronoiGraph
        Return vg
    End Function

    Private Function ParabolicCut(ByVal Point1 As Point, ByVal point2 As Point, ByVal ys As Double) As Polyline
        ' The sweep line used in the rest of this method lies 500 units beyond the ys the caller
        ' passes in.
        ys = ys + 500
        Dim Focus1, Focus2 As Double
        Focus1 = Point1.X
        Focus2 = point2.X
        Dim P01, p02 As Double
        P01 = Point1.Y
        p02 = point2.Y
        ' For a parabola with focus (fx, fy) and directrix y = ys, y = ((x - fx)^2 + fy^2 - ys^2)
        ' / (2(fy - ys)); a and b are the 1/(2(fy - ys)) factors of the two parabolas.
        Dim a As Double = (1 / (2 * (P01 - ys)))
        Dim b As Double = (1 / (2 * (p02 - ys)))
        Dim x1, x2, xx1, xx2 As Double
        ' Setting the two parabolas equal gives a quadratic (a - b)x^2 - 2(a*f1 - b*f2)x + ... =
        ' 0; x1 and x2 are its two roots from the quadratic formula, written out in expanded form.
        ' When both points share the same Y, a equals b and the divisor is zero, so under Double
        ' arithmetic the results are infinite or NaN, and a negative radicand makes Sqrt return
        ' NaN.
        x1 = (((1 / 2) / ((2 * a) - (2 * b))) * ((4 * a * Focus1) - (4 * b * Focus2) + (2 * Math.Sqrt((-8 * a * Focus1 * b * Focus2) - (2 * a * P01) + (2 * a * p02) + (4 * a * b * Focus2 * Focus2) + (2 * b * P01) + (4 * b * a * Focus1 * Focus1) - (2 * b * p02)))))
        x2 = (((1 / 2) / ((2 * a) - (2 * b))) * ((4 * a * Focus1) - (4 * b * Focus2) - (2 * Math.Sqrt((-8 * a * Focus1 * b * Focus2) - (2 * a * P01) + (2 * a * p02) + (4 * a * b * Focus2 * Focus2) + (2 * b * P01) + (4 * b * a * Focus1 * Focus1) - (2 * b * p02)))))

        Dim InterSectionPoints, InterSectionPoints2 As Point
        InterSectionPoints = New Point
        InterSectionPoints2 = New Point

        InterSectionPoints.X = x1
        InterSectionPoints2.X = x2
        InterSectionPoints.Y = 0
        InterSectionPoints2.Y = 0
        ' Both X values lie on both parabolas, so evaluating just Point1's parabola gives the
        ' shared Y of each crossing point.
        InterSectionPoints.Y = Intersection2(InterSectionPoints, Point1, ys)
        InterSectionPoints2.Y = Intersection2(InterSectionPoints2, Point1, ys)

        Dim pl As New Polyline
        pl.Points.Add(InterSectionPoints)
        pl.Points.Add(InterSectionPoints2)

        pl.Stroke = Brushes.Black
        pl.StrokeThickness = 2
        Return pl
    End Function
    ''' <summary>
    ''' Returns the Y of the parabola with focus OldPoint and directrix y = SweepLine at x =
    ''' NewPoint.X. Example: OldPoint (0, 2), SweepLine 0, NewPoint.X 2 gives (1/4) * (4 - 0 + 0 + 4
    ''' - 0) = 2, and (2, 2) is indeed 2 from the focus and 2 from the line.
    ''' </summary>
    Private Function Intersection2(ByVal NewPoint As Point, ByVal OldPoint As Point, ByVal SweepLine As Double) As Double
        Dim a As Double = (1 / (2 * (OldPoint.Y - SweepLine)))
        a *= (Math.Pow(NewPoint.X, 2) - (2 * OldPoint.X * NewPoint.X) + Math.Pow(OldPoint.X, 2) + Math.Pow(OldPoint.Y, 2) - Math.Pow(SweepLine, 2))


        Return a
    End Function
    ''' <summary>
    ''' Uses the same parabola formula as Intersection2, but returns a red two-point Polyline from
    ''' NewPoint down or up to the point on OldPoint's parabola with the same X.
    ''' </summary>
    Private Function Intersection(ByVal NewPoint As Point, ByVal OldPoint As Point, ByVal SweepLine As Double) As Polyline
        Dim a As New Polyline
        a.Points.Add(NewPoint)
        Dim nn As Point = NewPoint
        Dim t As Double = (1 / (2 * (OldPoint.Y - SweepLine)))
        t *= (Math.Pow(NewPoint.X, 2) - (2 * OldPoint.X * NewPoint.X) + Math.Pow(OldPoint.X, 2) + Math.Pow(OldPoint.Y, 2) - Math.Pow(SweepLine, 2))

        nn.Y = t

        a.Points.Add(nn)
        a.Stroke = Brushes.Red
        a.StrokeThickness = 2
        Return a
    End Function
    ''' <summary>
    ''' Sorts Poinst in a pointcollection Horisontial of Vertical Matters what you insert in the bool of sortbyXdirection
    ''' If it is set to True it will sort the points according to X-direction
    ''' </summary>
    ''' <returns>Returns the samplepoints sorted in pointcollection according to specified direction</returns>
    Public Function SortPoints(ByVal samplepoints As PointCollection, ByVal SortByXdirection As Boolean) As PointCollection
        ' Copies into an array so Array.Sort reorders the copy and leaves the input collection as
        ' it was; for an empty input the bound is -1, the array is empty and an empty collection
        ' comes back.
        Dim a(samplepoints.Count - 1) As Point
        samplepoints.CopyTo(a, 0)
        If SortByXdirection Then
            Array.Sort(a, New PointSort(PointSort.Mode.X))
        Else
            Array.Sort(a, New PointSort(PointSort.Mode.Y))
        End If

        Dim pc As New PointCollection
        For Each p As Point In a
            pc.Add(p)
        Next
        Return pc
    End Function

    ''' <summary>
    ''' Non-generic IComparer, so Array.Sort passes each Point boxed as Object and Compare unboxes
    ''' it with CType.
    ''' </summary>
    Private Class PointSort
        Implements IComparer

        Public Sub New(ByVal sortMode As Mode)
            MyBase.New()
            currentMode = sortMode
        End Sub

        Private Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare

            Dim p1 As Point = CType(a, Point)
            Dim p2 As Point = CType(b, Point)

            ' Orders lexicographically: by the primary axis first and by the other axis only on a
            ' tie. Example in X mode: (1, 5) against (1, 3) has equal X, so Y decides and the
            ' result is 1; identical points give 0.
            If currentMode = Mode.X Then
                ' compare X
                If p1.X > p2.X Then
                    Return 1
                ElseIf p1.X < p2.X Then
                    Return -1
                End If

                ' compare Y
                If p1.Y > p2.Y Then
                    Return 1
                ElseIf p1.Y < p2.Y Then
                    Return -1
                End If

                Return 0
            Else
                ' compare Y
                If p1.Y > p2.Y Then
                    Return 1
                ElseIf p1.Y < p2.Y Then
                    Return -1
                End If

                ' compare X
                If p1.X > p2.X Then
                    Return 1
                ElseIf p1.X < p2.X Then
                    Return -1
                End If

                Return 0
            End If
        End Function

        ''' <summary>
        ''' Defaults to X, but the only constructor overwrites it with the mode it is given.
        ''' </summary>
        Private currentMode As Mode = Mode.X

        Enum Mode
            X = 0
            Y
        End Enum
    End Class

    ''' <summary>
    ''' A circle given by CenterPoint and Radius, plus the list of points known to lie on it.
    ''' </summary>
    Private Class Circle
        Dim _CreationPoints As New List(Of Point)()
        Public Property CreationPoints() As List(Of Point)

            Get
                Return _CreationPoints
            End Get
            Set(ByVal value As List(Of Point))
                _CreationPoints = value
            End Set
        End Property

        Dim _CenterPoint As Point
        Dim _radius As Double
        Public Sub New()

        End Sub
        Public Property CenterPoint() As Point

            Get
                Return _CenterPoint
            End Get
            Set(ByVal value As Point)
                _CenterPoint = value
            End Set
        End Property

        Public Property Radius() As Double

            Get
                Return _radius
            End Get
            Set(ByVal value As Double)
                _radius = value
            End Set
        End Property

        Private Function Distance(ByVal p1 As Point, ByVal p2 As Point) As Double
            Return Math.Sqrt(Math.Pow((p1.X - p2.X), 2) + Math.Pow((p1.Y - p2.Y), 2))
        End Function

        ''' <summary>
        ''' Returns True only for points strictly inside. A point at exactly Radius, compared as
        ''' Doubles with no tolerance, is appended to CreationPoints and still returns False.
        ''' </summary>
        Public Function DoesCircleContainPoint(ByVal p1 As Point) As Boolean
            Dim a As Double = Distance(p1, CenterPoint)
            If a < Radius Then
                Return True
            ElseIf a = Radius Then
                CreationPoints.Add(p1)
            End If
            Return False
        End Function
        ''' <summary>
        ''' Draws a 5x5 blue dot; subtracting half the width and height centres the dot on
        ''' CenterPoint, since Canvas positions place the top-left corner.
        ''' </summary>
        Public Sub ReturnCenterPoint(ByVal can As Controls.Canvas)
            Dim e As New Ellipse
            e.Fill = Brushes.Blue
            e.StrokeThickness = 2
            e.Stroke = Brushes.Blue
            e.Width = 5
            e.Height = 5
            can.Children.Add(e)
            Controls.Canvas.SetLeft(e, CenterPoint.X - e.Width / 2)
            Controls.Canvas.SetTop(e, CenterPoint.Y - e.Height / 2)
        End Sub
        ''' <summary>
        ''' Fills with opaque yellow (alpha 255, red 255, green 255, blue 0) and offsets by Radius
        ''' so the ellipse's bounding box is centred on CenterPoint.
        ''' </summary>
        Public Sub ReturnEllipse(ByVal can As Controls.Canvas)
            Dim e As New Ellipse
            Dim c As New System.Windows.Media.SolidColorBrush()
            c.Color = System.Windows.Media.Color.FromArgb(255, 255, 255, 0)
            e.Fill = c
            e.StrokeThickness = 2
            e.Stroke = Brushes.Black
            e.Width = Radius * 2
            e.Height = Radius * 2
            can.Children.Add(e)
            Controls.Canvas.SetLeft(e, CenterPoint.X - Radius)
            Controls.Canvas.SetTop(e, CenterPoint.Y - Radius)
        End Sub
        ''' <summary>
        ''' Records the three points as creation points and then sets CenterPoint and Radius from
        ''' them.
        ''' </summary>
        Public Sub CreatCircleFromThreePoints(ByVal Point1 As Point, ByVal Point2 As Point, ByVal Point3 As Point)
            Dim p(2) As Point
            p(0) = Point1
            p(1) = Point2
            p(2) = Point3
            CreationPoints.AddRange(p)
            GetCircleRectFromPoints(p)
        End Sub
        ''' <summary>
        ''' Writes the circle as x^2 + y^2 = c0 + c1*x + c2*y, so each point gives the row [1, x, y]
        ''' with right-hand side x^2 + y^2. Solving yields c1 = 2*cx, c2 = 2*cy and c0 = r^2 - cx^2
        ''' - cy^2. Example: (1, 0), (-1, 0), (0, 1) give c0 = 1, c1 = c2 = 0, so the centre is (0,
        ''' 0) and the radius is Sqrt(1 + 0 + 0) = 1.
        ''' </summary>
        Private Sub GetCircleRectFromPoints(ByVal Pts() As Point)
            Dim CircleCenterX As Single
            Dim CircleCenterY As Single
            Dim CircleRadius As Single

            Dim ElimX As Elimination
            Dim NumPoints As Integer = Pts.Length - 1
            Dim A(NumPoints, NumPoints) As Double
            Dim X(NumPoints) As Double
            Dim i As Integer

            For i = 0 To NumPoints
                A(i, 0) = 1.0#
                A(i, 1) = Pts(i).X
                A(i, 2) = Pts(i).Y
                X(i) = A(i, 1) * A(i, 1) + A(i, 2) * A(i, 2)

            Next i

            ' Put the points and their squared distances
            ' from the origin in a spreadsheet.
            ElimX = New Elimination
            ' The arrays are passed by reference even though the parameters are ByVal, so
            ' ComputeCoefficents changes A and X in place, and afterwards X holds the coefficients
            ' c0, c1, c2.
            ElimX.ComputeCoefficents(A, X)


            ' Centre and radius are narrowed to Single here before being widened back into the
            ' Point and the Double Radius.
            CircleCenterX = CSng(X(1) / 2#)
            CircleCenterY = CSng(X(2) / 2#)
            CircleRadius = CSng(Math.Sqrt(X(0) + CircleCenterX * CircleCenterX + CircleCenterY * CircleCenterY))

            CenterPoint = New Point(CircleCenterX, CircleCenterY)
            Radius = CircleRadius

        End Sub
        Private Class Elimination
            ''' <summary>
            ''' Gaussian elimination with no row swapping: it forward-eliminates to an upper form
            ''' with an implied unit diagonal, then back-substitutes, leaving the solution in Y.
            ''' </summary>
            Public Sub ComputeCoefficents(ByVal X(,) As Double, ByVal Y() As Double)
                'bryter ned X og Y til en scoll som inneholder aX+B som scholler vi C og D
                Dim ScollSize As Integer = Y.Length
                Dim col As Integer
                Dim colp1 As Integer
                Dim row As Integer
                Dim j As Integer

                ' Reduce the determinant to a lower triangle matrix.
                For col = 0 To ScollSize - 1
                    colp1 = col + 1

                    ' Divides each remaining row by its entry in this column. Because j starts
                    ' after col, X(row, col) itself is never overwritten, so the same divisor is
                    ' used for every j and for Y(row).
                    For row = col To ScollSize - 1
                        ' See if this row has a non-zero entry in
                        ' this column.
                        If (X(row, col) <> 0#) Then
                            For j = colp1 To ScollSize - 1
                                X(row, j) = X(row, j) / X(row, col)
                            Next j
                            Y(row) = Y(row) / X(row, col)
                        End If
                    Next row

                    ' Use the pivot to zero all lower entries
                    ' in this column.
                    For row = colp1 To ScollSize - 1
                        ' After the division every nonzero row has an implied 1 in this column, so
                        ' subtracting the pivot row clears it; rows that already had zero there
                        ' are skipped.
                        If (X(row, col) <> 0#) Then
                            For j = colp1 To ScollSize - 1
                                X(row, j) = X(row, j) - X(col, j)
                            Next j
                            Y(row) = Y(row) - Y(col)
                        End If
                    Next row
                Next col

                ' Perform backward substitutions to solve.
                For row = ScollSize - 2 To 0 Step -1
                    For col = ScollSize - 1 To row + 1 Step -1
                        Y(row) = Y(row) - X(row, col) * Y(col)
                    Next col
                Next row
            End Sub
        End Class
    End Class
    Partial Public Class Boundary
        ''' <summary>
        ''' Corners of the box; they can be read from outside but are set only by the corner
        ''' constructor or inside this class.
        ''' </summary>
        Dim _TopLeft As Point
        Public ReadOnly Property TopLeft() As Point

            Get
                Return _TopLeft
            End Get

        End Property

        Dim _BottomRight As Point
        Public ReadOnly Property BottomRight() As Point

            Get
                Return _BottomRight
            End Get

        End Property
        ''' <summary>
        ''' Start as empty collections, and the corner and parameterless constructors leave them so.
        ''' </summary>
        Dim pSortedByXdirection As New PointCollection
        Dim pSortedByYdirection As New PointCollection
        Sub New(ByVal pTopLeft As Point, ByVal pBottomRight As Point)
            _TopLeft = pTopLeft
            _BottomRight = pBottomRight

        End Sub
        Sub New(ByVal SortedByX_directioon As PointCollection, ByVal SortedByYdirection As PointCollection)

            CalculateBondariesFromPointCollection(SortedByX_directioon, SortedByYdirection)
            pSortedByXdirection = SortedByX_directioon
            pSortedByYdirection = SortedByYdirection

        End Sub
        ''' <summary>
        ''' Sorts the raw points both ways itself before the boundary calculation, which then gets
        ''' the same inputs as the two-collection constructor.
        ''' </summary>
        Sub New(ByVal OriginalPointcollection As PointCollection)
            pSortedByXdirection = SortPoints(OriginalPointcollection, True)
            pSortedByYdirection = SortPoints(OriginalPointcollection, False)
            CalculateBondariesFromPointCollection(pSortedByXdirection, pSortedByYdirection)

        End Sub
        Sub New()

        End Sub
        ''' <summary>
        ''' Same ordering as Voronoi.SortPoints, using this class's own nested PointSort.
        ''' </summary>
        Private Function SortPoints(ByVal samplepoints As PointCollection, ByVal SortByXdirection As Boolean) As PointCollection
            Dim a(samplepoints.Count - 1) As Point
            samplepoints.CopyTo(a, 0)
            If SortByXdirection Then
                Array.Sort(a, New PointSort(PointSort.Mode.X))
            Else
                Array.Sort(a, New PointSort(PointSort.Mode.Y))
            End If

            Dim pc As New PointCollection
            For Each p As Point In a
                pc.Add(p)
            Next

            Return pc
        End Function
        ''' <summary>
        ''' Width and height use Abs, but the rectangle is placed at _TopLeft, so the drawn box
        ''' covers the corners only when _TopLeft holds the smaller X and Y.
        ''' </summary>
        Public Sub ReturnRectangle(ByVal can As Controls.Canvas)
            Dim e As New Rectangle
            e.Fill = Nothing
            e.StrokeThickness = 2
            e.Stroke = Brushes.Blue
            e.Width = Math.Abs(_BottomRight.X - _TopLeft.X)
            e.Height = Math.Abs(_BottomRight.Y - _TopLeft.Y)
            can.Children.Add(e)

            Controls.Canvas.SetLeft(e, _TopLeft.X)
            Controls.Canvas.SetTop(e, _TopLeft.Y)
        End Sub
        Public Function CutLinesToBoundaries() As Object

        End Function
        Private Class PointSort
            Implements IComparer

            Public Sub New(ByVal sortMode As Mode)
                MyBase.New()
                currentMode = sortMode
            End Sub

            Private Function Compare(ByVal a As Object, ByVal b As Object) As Integer Implements IComparer.Compare

                Dim p1 As Point = CType(a, Point)
                Dim p2 As Point = CType(b, Point)

                If currentMode = Mode.X Then
                    ' compare X
                    If p1.X > p2.X Then
                        Return 1
                    ElseIf p1.X < p2.X Then
                        Return -1
                    End If

                    ' compare Y
                    If p1.Y > p2.Y Then
                        Return 1
                    ElseIf p1.Y < p2.Y Then
                        Return -1
                    End If

                    Return 0
                Else
                    ' compare Y
                    If p1.Y > p2.Y Then
                        Return 1
                    ElseIf p1.Y < p2.Y Then
                        Return -1
                    End If

                    ' compare X
                    If p1.X > p2.X Then
                        Return 1
                    ElseIf p1.X < p2.X Then
                        Return -1
                    End If

                    Return 0
                End If
            End Function

            Private currentMode As Mode = Mode.X

            Enum Mode
                X = 0
                Y
            End Enum
        End Class
        ''' <summary>
        ''' Defaults to 50. Setting it re-runs CalculateBondariesFromPointCollection on the stored
        ''' sorted collections, which for a Boundary built from corners are still the empty initial
        ''' collections.
        ''' </summary>
        Dim _ProcentIncrease As Double = 50
        Public Property ProcentIncrease() As Double

            Get
                Return _ProcentIncrease
            End Get
            Set(ByVal value As Double)
                _ProcentIncrease = value
                CalculateBondariesFromPointCollection(pSortedByXdirection, pSortedByYdirection)
            End Set
        End Property

    End Class
    ''' <summary>
    ''' A segment between StartPoint and EndPoint, with the two creation points, a parent link, a
    ''' child list and the circle-event centres added to it.
    ''' </summary>
    Private Class VoronoiLine
        ''' <summary>
        ''' False unless the parameterless constructor is used, so lines built from points are not
        ''' empty.
        ''' </summary>
        Dim _IsEmpty As Boolean = False
        Public Property IsEmpty() As Boolean

            Get
                Return _IsEmpty
            End Get
            Set(ByVal value As Boolean)
                _IsEmpty = value
            End Set
        End Property
        Public Sub New()
            IsEmpty = True
        End Sub
        Public Sub New(ByVal p1 As Point, ByVal p2 As Point)
            StartPoint = p1
            EndPoint = p2
        End Sub

        Dim _VoronoiParent As VoronoiLine
        Public Property VoronoiParent() As VoronoiLine

            Get
                Return _VoronoiParent
            End Get
            Set(ByVal value As VoronoiLine)
                _VoronoiParent = value
            End Set
        End Property

        Dim _VoronoiChildren As New List(Of VoronoiLine)
        Public Property VoronoiChildren() As List(Of VoronoiLine)

            Get
                Return _VoronoiChildren
            End Get
            Set(ByVal value As List(Of VoronoiLine))
                _VoronoiChildren = value
            End Set
        End Property

        ''' <summary>
        ''' StartPoint and EndPoint must be set before CutLinesByBoundaries, because it reads them
        ''' to compute the line equation.
        ''' </summary>
        Public Sub New(ByVal p1 As Point, ByVal p2 As Point, ByVal bounds As Boundary)
            StartPoint = p1
            EndPoint = p2
            CutLinesByBoundaries(bounds)

        End Sub

        Dim _CreationPoint1 As Point
        Public Property CreationPoint1() As Point

            Get
                Return _CreationPoint1
            End Get
            Set(ByVal value As Point)
                _CreationPoint1 = value
            End Set
        End Property
        Dim _CreationPoint2 As Point
        Public Property CreationPoint2() As Point

            Get
                Return _CreationPoint2
            End Get
            Set(ByVal value As Point)
                _CreationPoint2 = value
            End Set
        End Property
        Dim _StartPoint As Point
        Public Property StartPoint() As Point

            Get
                Return _StartPoint
            End Get
            Set(ByVal value As Point)
                _StartPoint = value
            End Set
        End Property


        Dim _EndPoint As Point
        Public Property EndPoint() As Point

            Get
                Return _EndPoint
            End Get
            Set(ByVal value As Point)
                _EndPoint = value
            End Set
        End Property

        ''' <summary>
        ''' Derives the line coefficients A and B from the current StartPoint and EndPoint.
        ''' </summary>
        Public Sub CutLinesByBoundaries(ByVal Box As Boundary)
            CalculateLineEquation(StartPoint, EndPoint)
        End Sub
        Dim CircleEvents As New List(Of Point)
        ''' <summary>
        ''' Keeps only the circle's centre; the radius and creation points are not stored.
        ''' </summary>
        Public Sub AddCircleEvent(ByVal CircleCenter As Circle)
            CircleEvents.Add(CircleCenter.CenterPoint)
        End Sub

        Private Sub CutyByCircleEvent()
            If CircleEvents.Count = 0 Then


            ElseIf CircleEvents.Count = 1 Then

            Else

            End If
        End Sub

        ''' <summary>
        ''' Line coefficients set by CalculateLineEquation.
        ''' </summary>
        Private A, B As Double
        ''' <summary>
        ''' A is the slope dy/dx, and B is slope*p1.X - p1.Y. A vertical segment (equal X) makes dx
        ''' zero, so under Double arithmetic A becomes infinite or NaN. Example: (0, 1) to (2, 5)
        ''' gives A = 2 and B = 2*0 - 1 = -1.
        ''' </summary>
        Private Sub CalculateLineEquation(ByVal p1 As Point, ByVal p2 As Point)

            Dim slope As Double = (p2.Y - p1.Y) / (p2.X - p1.X)
            A = slope
            B = (slope * p1.X) - p1.Y

        End Sub
        ''' <summary>
        ''' Evaluates the line with A and B at the box's left and right X, and solves it for x at
        ''' the top and bottom Y; the results stay in local variables.
        ''' </summary>
        Private Sub CutLineOnEquation(ByVal box As Boundary)
            Dim y, y1, s As Double
            y = (box.TopLeft.X * A) + B
            s = (box.TopLeft.Y - B) / A
            y1 = (box.BottomRight.X * A) + B

            s = (box.BottomRight.Y - B) / A

        End Sub

    End Class
    Private Class VoronoiPoint

    End Class
    Public Class VoronoiGraph

    End Class
End Class
