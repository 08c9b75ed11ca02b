' Collects points clicked on a WPF canvas and builds black line segments between them. Each
' segment is drawn clipped to a box. The Voronoi button sorts the points top to bottom and puts a
' placeholder segment at index 0 of AllCreatedLines. It builds the first segment from the two top
' points with ParabolicCut. For each later point, CircleEvent looks for a circle through a
' segment's two creation points and the new point with no clicked point inside it. Each circle
' found ends that segment at the circle's center and adds two segments through AddVoronoiLines.
' Last, every segment from index 1 is clipped to the box and drawn.
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Shapes
Imports System.Windows.Media
Imports System.Windows.Media.Media3D
Imports System.Windows.Threading
''' <summary>
''' Holds the run state in fields shared by the handlers, so a segment's creation points must be set
''' before Circle reads them.
''' </summary>
Public Class MainWindow
    ''' <summary>
    ''' Clicked points in click order; the circle test and GetVoronoiGraph read this list, not the
    ''' sorted copy.
    ''' </summary>
    Private points As New PointCollection
    ''' <summary>
    ''' Replaced on each Voronoi run with a box spanning the canvas's set Width and Height.
    ''' </summary>
    Private box As New Boundary()
    ''' <summary>
    ''' Gets the first two sorted points and each point that produced a circle; it is cleared at the
    ''' start of each run.
    ''' </summary>
    Private BeachLinePoints As New PointCollection
    ''' <summary>
    ''' Each circle found during a run is appended here.
    ''' </summary>
    Private CircleEv As New List(Of Circle)
    ''' <summary>
    ''' Index 0 holds a placeholder with default (0,0) creation points, so the loops over real
    ''' segments start at 1.
    ''' </summary>
    Private AllCreatedLines As New List(Of VoronoiLine)
    Private AllActiveLines As New List(Of VoronoiLine)


    ''' <summary>
    ''' Records the click in canvas coordinates and marks it with a small black dot.
    ''' </summary>
    Private Sub Canvas1_MouseDown(sender As Object, e As System.Windows.Input.MouseButtonEventArgs)

        Dim p As Point = e.GetPosition(Canvas1)

        points.Add(p)

        Dim el As New Ellipse() With {.Fill = Brushes.Black, .StrokeThickness = 2, .Stroke = Brushes.Black, .Width = 5, .Height = 5}
        Canvas1.Children.Add(el)

        ' SetLeft and SetTop place the ellipse's top-left corner, so half the size is taken off to
        ' centre the dot; a click at (100,50) gives left 97.5 and top 47.5.
        Canvas.SetLeft(el, (p.X - (el.Width / 2)))
        Canvas.SetTop(el, (p.Y - (el.Height / 2)))
    End Sub

    ''' <summary>
    ''' Builds and draws the segments for the current points, replacing any segments drawn by an
    ''' earlier run.
    ''' </summary>
    Private Sub btn_Voronoi_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btn_Voronoi.Click

        ' With no points nothing happens; with one point the main loop runs zero times and the
        ' label reports 0 lines.
        If points.Count = 0 Then
            Exit Sub
        ElseIf points.Count = 1 Then

        End If


        'Add the points to a list and sort them with increasing Y value.

        Dim PtsSorted As PointCollection = SortPoints(points, False)

        'Here we make the surrounding box with top left point as 0, 0 and the bottomright as 
        'The extents of the canvas
        Dim topleft As New Point(0, 0)
        ' These are the Width and Height values set on the canvas, not its rendered size.
        Dim bottomright As New Point(Canvas1.Width, Canvas1.Height)
        box = New Boundary(topleft, bottomright)

        Dim NumberOfCirclesFound As Integer = 0

        'Add an empty VoronoiLine to the immediate left of the first point in the pointcollection.
        'The reason for this is that the first real voronoiline is going to be created from the event
        'of the third point in the collection (from the first two). The starting point is going to be
        'from the vertex of the parabolas that determine this line, which will be from an infinite
        'distance away from that vertex.

        'A new run replaces the previous one, so its lines leave the list and the canvas first.
        For Each oldLine As Polyline In Canvas1.Children.OfType(Of Polyline)().ToList()
            ' Only Polylines are removed, so the point dots and any rectangle stay; ToList takes a
            ' snapshot so removing while iterating is allowed.
            Canvas1.Children.Remove(oldLine)
        Next
        ' The old segments go before the placeholder is added again, keeping the placeholder at
        ' index 0.
        AllCreatedLines.Clear()
        BeachLinePoints.Clear()
        ' The placeholder gives the first real segment a parent.
        AllCreatedLines.Add(New VoronoiLine())

        ' Starting at 1 makes index - 1 valid; n points give n - 1 passes, the first building a
        ' segment and the rest testing for circles.
        For interPointsIndex As Integer = 1 To PtsSorted.Count - 1

            'Add the first line to the diagram.
            If interPointsIndex = 1 Then
                Dim newVoronoiLine As New VoronoiLine()

                ' The sweep Y passed is that of the lower of the two points; ParabolicCut moves it
                ' further down before using it.
                newVoronoiLine.ParabolicCut(PtsSorted(interPointsIndex - 1),
                                             PtsSorted(interPointsIndex),
                                             PtsSorted(interPointsIndex).Y)

                ' The first real segment links back to the placeholder as its parent.
                newVoronoiLine.VoronoiParent = AllCreatedLines(0)
                AllCreatedLines.Add(newVoronoiLine)
                ' The two top points seed the beach line in sorted order.
                BeachLinePoints.Add(PtsSorted(interPointsIndex - 1))
                BeachLinePoints.Add(PtsSorted(interPointsIndex))

            Else 'else the Circle Events.
                'this is to check if a new circle event is created from the three points, considering all the points.
                Dim newCircle As Circle = CircleEvent(PtsSorted(interPointsIndex))

                'if the returned circle is not empty i.e. there are no points inside the circle but the 
                'points found on it (Circle EVENT).
                If newCircle.IsEmpty = False Then

                    'add the circle to the circle collection
                    NumberOfCirclesFound += 1
                    ' Ends the circle's old segment at the centre and appends two new segments, so
                    ' each circle adds two; three points with one circle give 1 + 2 = 3 lines.
                    newCircle.AddVoronoiLines(AllCreatedLines)

                    ' The circle is kept after its segments are added.
                    CircleEv.Add(newCircle)
                    BeachLinePoints.Add(PtsSorted(interPointsIndex))
                    For i As Integer = 0 To AllActiveLines.Count - 1
                    Next
                Else

                    'condition that no circle event appeared.
                End If

            End If

        Next

        ' Index 0 is skipped; clipping moves only the ends not fixed by a circle, and GetLine then
        ' draws from the updated ends.
        For i As Integer = 1 To AllCreatedLines.Count - 1
            AllCreatedLines(i).CutLinesByBoundaries(box)
            Canvas1.Children.Add(AllCreatedLines(i).GetLine())
        Next

        ' One is subtracted so the placeholder is not counted.
        stLines.Content = "Number of lines added: " + (AllCreatedLines.Count - 1).ToString + " : Nomber of circles: " + NumberOfCirclesFound.ToString
    End Sub

    Private Function FindOtherCircles()

    End Function

    ''' <summary>
    ''' Returns the index of the first real segment whose two creation points are both among the
    ''' circle's creation points, or -1 if none match.
    ''' </summary>
    Private Function FindDiagram(cir As Circle) As Integer
        For i As Integer = 1 To AllCreatedLines.Count - 1
            If cir.Contains(AllCreatedLines(i)) Then
                Return i
            End If
        Next
        Return -1
    End Function

    ''' <summary>
    ''' For each clicked point, gathers the ends of every segment built from it into one polygon,
    ''' adds it to the canvas and returns the list in click order.
    ''' </summary>
    Private Function GetVoronoiGraph() As List(Of VoronoiGraphPoint)
        Dim pList = New List(Of VoronoiGraphPoint)
        For pointIndex As Integer = 0 To points.Count - 1
            Dim p As Point = points(pointIndex)
            Dim pPoly As New Polygon
            Dim isEnclosed As Boolean = False
            For i As Integer = 1 To AllCreatedLines.Count - 1
                ' A segment belongs to the point when the point is one of its two creation points.
                If AllCreatedLines(i).Contains(p) Then
                    ' If both ends are already in the polygon, this segment closes a loop;
                    ' segments A-B, B-C and then C-A mark the polygon enclosed on the third.
                    If pPoly.Points.Contains(AllCreatedLines(i).StartPoint) And pPoly.Points.Contains(AllCreatedLines(i).EndPoint) Then
                        isEnclosed = True
                    End If
                    ' Ends are added only once, so segments that share a corner do not repeat it.
                    If Not pPoly.Points.Contains(AllCreatedLines(i).StartPoint) Then
                        pPoly.Points.Add(AllCreatedLines(i).StartPoint)
                    End If
                    If Not pPoly.Points.Contains(AllCreatedLines(i).EndPoint) Then
                        pPoly.Points.Add(AllCreatedLines(i).EndPoint)
                    End If

                End If
            Next
            pList.Add(New VoronoiGraphPoint(p, pPoly, isEnclosed))
            ' pList was filled in the same order as points, so pointIndex picks the polygon just
            ' created.
            Canvas1.Children.Add(pList(pointIndex).VoronoiPolygon)
        Next

        For Each obj As VoronoiGraphPoint In pList
            If obj.Enclosed = False Then
                ' A polygon that is not enclosed is only reported to the debug output; it is still
                ' returned and drawn.
                Debug.WriteLine("Polygon not enclosed")
            End If
        Next

        Return pList
    End Function

    ''' <summary>
    ''' True when any segment has both points as creation points; the placeholder, whose creation
    ''' points are (0,0), is scanned too.
    ''' </summary>
    Private Function LinesExist(p1 As Point, p2 As Point) As Boolean
        Dim result As Boolean = False

        For Each line As VoronoiLine In AllCreatedLines
            If line.Contains(p1) And line.Contains(p2) Then
                result = True
            End If
        Next
        Return result
    End Function

    ''' <summary>
    ''' Tries segments in creation order and returns the first circle through a segment's creation
    ''' points and p that has no other clicked point strictly inside it.
    ''' </summary>
    Private Function CircleEvent(p As Point) As Circle

        For i As Integer = 1 To AllCreatedLines.Count - 1
            Dim newCircle As New Circle
            ' Each try uses a fresh Circle, so creation points from an earlier try do not carry
            ' over.
            newCircle.CreatCircleFromVoronoiLine(AllCreatedLines(i), p)

            ' This test also appends clicked points lying exactly on the circle to its
            ' CreationPoints.
            If DoesBeachLineHavePointsInsideThisCircle(newCircle) = False Then
                Return newCircle
            End If

        Next

        ' A flagged circle, rather than Nothing, lets the caller test IsEmpty directly.
        Dim emptycircle As New Circle
        emptycircle.IsEmpty = True
        Return emptycircle
    End Function

    ''' <summary>
    ''' Tests every clicked point, not only beach-line points, and skips the circle's own creation
    ''' points by exact Point equality.
    ''' </summary>
    Private Function DoesBeachLineHavePointsInsideThisCircle(c As Circle) As Boolean

        For Each point As Point In points
            If Not c.CreationPoints.Contains(point) Then
                ' A point at exactly the radius is not counted as inside, but it is added to the
                ' circle's creation points as a side effect.
                If c.DoesCircleContainPoint(point) = True Then

                    Return True
                End If

            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Returns the Y of the parabola with focus OldPoint and directrix y = SweepLine at NewPoint.X,
    ''' from y = ((x - fx)² + fy² - s²) / (2(fy - s)); focus (0,0), s = 2 and x = 2 give 0.
    ''' OldPoint.Y equal to SweepLine divides by zero.
    ''' </summary>
    Private Function Intersection2(ByVal NewPoint As Point, ByVal OldPoint As Point, ByVal SweepLine As Double) As Double

        'to make this work, just like in the other point, the user must cosider the SweepLine Y

        Dim returned As Double = 1.0 / (2.0 * (OldPoint.Y - SweepLine))
        returned = returned * (Math.Pow(NewPoint.X, 2) - (2 * OldPoint.X * NewPoint.X) + Math.Pow(OldPoint.X, 2) + Math.Pow(OldPoint.Y, 2) - Math.Pow(SweepLine, 2))

        Return returned
    End Function

    ''' <summary>
    ''' Empty input yields an empty collection, since Dim pointArray(-1) makes a zero-length array.
    ''' </summary>
    Public Function SortPoints(ByVal samplepoints As PointCollection, ByVal SortByXdirection As Boolean) As PointCollection
        'into this array store all the points.
        Dim pointArray(samplepoints.Count - 1) As Point
        ' Sorts a copy, so the input collection keeps its order.
        Dim sortedPoints As New PointCollection
        samplepoints.CopyTo(pointArray, 0)

        ' Y mode orders by Y and then X; canvas Y grows downward, so the first point is the
        ' top-most and then the left-most.
        If SortByXdirection Then Array.Sort(pointArray, New PointSort(PointSort.Mode.X)) Else Array.Sort(pointArray, New PointSort(PointSort.Mode.Y))
        For Each p In pointArray
            sortedPoints.Add(p)
        Next
        Return sortedPoints

    End Function


    ''' <summary>
    ''' Draws a blue rectangle around the clicked points, enlarged by the Boundary's default
    ''' percentage.
    ''' </summary>
    Private Sub btn_Retangle_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btn_Retangle.Click
        ' This local box is built from the clicked points and does not replace the box field that
        ' btn_Voronoi_Click sets.
        Dim box As New Boundary(points)
        ' With no points the corners stay at (0,0), giving a zero-size rectangle at the canvas
        ' origin.
        box.ReturnRectangle(Canvas1)
    End Sub

    ''' <summary>
    ''' Empties the points, segments and beach line and removes every child from the canvas,
    ''' including dots and rectangles.
    ''' </summary>
    Private Sub btnClear_Click(sender As Object, e As System.Windows.RoutedEventArgs) Handles btnClear.Click
        points.Clear()
        AllCreatedLines.Clear()
        BeachLinePoints.Clear()

        Canvas1.Children.Clear()
        stLines.Content = "Number of lines added: 0"
    End Sub

    Private Sub Canvas1_MouseMove(sender As Object, e As System.Windows.Input.MouseEventArgs)
        Dim p As Point = e.GetPosition(Canvas1)

        ' Math.Abs shows distances only, so positions left of or above the canvas also show as
        ' positive numbers.
        stPosition.Content = "(" + Math.Abs(p.X).ToString + "; " + Math.Abs(p.Y).ToString + ")"


    End Sub

    Partial Public Class Boundary

        ''' <summary>
        ''' The upper-left corner in canvas coordinates, where Y grows downward.
        ''' </summary>
        Public ReadOnly Property TopLeft As System.Windows.Point
            Get
                Return _TopLeft
            End Get
        End Property

        Public ReadOnly Property BottomRight As System.Windows.Point
            Get
                Return _BottomRight
            End Get
        End Property
        Private _TopLeft As New Point()
        Private _BottomRight As New Point()
        Private pSortedByXdirection As New PointCollection
        Private pSortedByYdirection As New PointCollection

        ''' <summary>
        ''' Total growth in percent of the point spread, applied half on each side.
        ''' </summary>
        Private _ProcentIncrease As Double = 50.0


        ''' <summary>
        ''' Corners are taken as given; the sorted collections stay empty, so changing
        ''' ProcentIncrease later leaves them unchanged.
        ''' </summary>
        Public Sub New(ByVal pTopLeft As Point, ByVal pBottomRight As Point)
            _TopLeft = pTopLeft
            _BottomRight = pBottomRight
        End Sub
        ''' <summary>
        ''' The collections must already be ascending in X and in Y, because only their first and
        ''' last entries are read.
        ''' </summary>
        Public Sub New(ByVal SortedByX_directioon As PointCollection, ByVal SortedByYdirection As PointCollection)
            CalculateBondariesFromPointCollection(SortedByX_directioon, SortedByYdirection)
            pSortedByXdirection = SortedByX_directioon
            pSortedByYdirection = SortedByYdirection
        End Sub
        ''' <summary>
        ''' Sorts the points both ways before working out the corners, so unsorted input is
        ''' accepted.
        ''' </summary>
        Public Sub New(ByVal OriginalPointcollection As PointCollection)
            pSortedByXdirection = SortPoints(OriginalPointcollection, True)
            pSortedByYdirection = SortPoints(OriginalPointcollection, False)
            CalculateBondariesFromPointCollection(pSortedByXdirection, pSortedByYdirection)
        End Sub
        ''' <summary>
        ''' Both corners stay at (0,0).
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' Sets the corners to the points' bounding box, grown by ProcentIncrease percent of its
        ''' width and height, half on each side. Example: X 200..700 and Y 100..400 at 50 give
        ''' (75, 25) and (825, 475). Empty collections leave both corners as they are.
        ''' </summary>
        Private Sub CalculateBondariesFromPointCollection(ByVal SortedByX_directioon As PointCollection, ByVal SortedByYdirection As PointCollection)
            ' Or evaluates both sides, which is harmless here since both are plain Count reads.
            If SortedByX_directioon.Count = 0 Or SortedByYdirection.Count = 0 Then
                Exit Sub
            End If

            ' The collections are ascending, so the first and last entries give the minimum and
            ' maximum.
            Dim minX As Double = SortedByX_directioon(0).X
            Dim maxX As Double = SortedByX_directioon(SortedByX_directioon.Count - 1).X
            Dim minY As Double = SortedByYdirection(0).Y
            Dim maxY As Double = SortedByYdirection(SortedByYdirection.Count - 1).Y

            Dim growX As Double = (maxX - minX) * _ProcentIncrease / 100.0 / 2.0
            Dim growY As Double = (maxY - minY) * _ProcentIncrease / 100.0 / 2.0

            _TopLeft = New Point(minX - growX, minY - growY)
            _BottomRight = New Point(maxX + growX, maxY + growY)
        End Sub

        ''' <summary>
        ''' Same as the window's SortPoints, but it uses this class's own PointSort.
        ''' </summary>
        Private Function SortPoints(ByVal samplepoints As PointCollection, ByVal SortByXdirection As Boolean) As PointCollection
            'into this array store all the points.
            Dim pointArray(samplepoints.Count - 1) As Point
            Dim sortedPoints As New PointCollection
            samplepoints.CopyTo(pointArray, 0)

            ' Y mode orders by Y, with ties broken by X.
            If SortByXdirection Then Array.Sort(pointArray, New PointSort(PointSort.Mode.X)) Else Array.Sort(pointArray, New PointSort(PointSort.Mode.Y))
            For Each p In pointArray
                sortedPoints.Add(p)
            Next
            Return sortedPoints

        End Function
        ''' <summary>
        ''' Draws the box as an unfilled blue outline on the given canvas.
        ''' </summary>
        Public Sub ReturnRectangle(can As Canvas)
            Dim rect As New Rectangle()
            rect.Fill = Nothing
            rect.StrokeThickness = 2
            rect.Stroke = Brushes.Blue
            ' Abs keeps the size positive if the corners are swapped, but the rectangle is still
            ' placed at TopLeft.
            rect.Width = Math.Abs(_BottomRight.X - _TopLeft.X)
            rect.Height = Math.Abs(_BottomRight.Y - _TopLeft.Y)

            can.Children.Add(rect)
            Canvas.SetLeft(rect, _TopLeft.X)
            Canvas.SetTop(rect, _TopLeft.Y)
        End Sub

        Public Function CutLinesToBoundaries()

        End Function

        ''' <summary>
        ''' Setting this recomputes the corners from the stored sorted points; 100 on an X range of
        ''' 200..700 moves them to -50 and 950.
        ''' </summary>
        Public Property ProcentIncrease() As Double
            Get
                Return _ProcentIncrease
            End Get
            Set(ByVal IN_ProcentIncrease As Double)
                _ProcentIncrease = IN_ProcentIncrease

                CalculateBondariesFromPointCollection(pSortedByXdirection, pSortedByYdirection)
            End Set
        End Property

        ''' <summary>
        ''' Orders points by one axis and breaks ties on the other; points equal on both compare as
        ''' 0.
        ''' </summary>
        Private Class PointSort
            Implements IComparer

            Public Enum Mode
                X
                Y
            End Enum

            Private currentMode As Mode = Mode.X

            Public Sub New(ByVal mode As Mode)
                Me.currentMode = mode
            End Sub

            ''' <summary>
            ''' The arguments arrive boxed; CType unboxes them and throws InvalidCastException for
            ''' anything but a Point.
            ''' </summary>
            Private Function Compare(ByVal a, ByVal b) As Integer Implements IComparer.Compare

                Dim p1 As Point = CType(a, Point)
                Dim p2 As Point = CType(b, Point)

                If Me.currentMode = Mode.X Then

                    If (p1.X > p2.X) Then Return 1
                    If (p1.X < p2.X) Then Return -1

                    If (p1.Y > p2.Y) Then Return 1
                    If (p1.Y < p2.Y) Then Return -1

                    Return 0
                Else

                    If (p1.Y > p2.Y) Then Return 1
                    If (p1.Y < p2.Y) Then Return -1

                    If (p1.X > p2.X) Then Return 1
                    If (p1.X < p2.X) Then Return -1

                    Return 0
                End If

            End Function
        End Class
    End Class

        ''' <summary>
        ''' Pairs a clicked point with the polygon built from the ends of its segments, styled blue
        ''' with a black outline.
        ''' </summary>
        Public Class VoronoiGraphPoint

            Public Sub New
            End Sub

            ''' <summary>
            ''' Enclosed keeps its default False with this constructor.
            ''' </summary>
            Public Sub New(p As Point, pp As Polygon)
                Me.CenterPoint = p
                Me.VoronoiPolygon = pp
                Me.VoronoiPolygon.Fill = Brushes.Blue
                Me.VoronoiPolygon.Stroke = Brushes.Black
                Me.VoronoiPolygon.StrokeThickness = 2
            End Sub

            Public Sub New(p As Point, pp As Polygon, pEnclosed As Boolean)
                Me.CenterPoint = p
                Me.VoronoiPolygon = pp
                Me.VoronoiPolygon.Fill = Brushes.Blue
                Me.VoronoiPolygon.Stroke = Brushes.Black
                Me.VoronoiPolygon.StrokeThickness = 2
                Me.Enclosed = pEnclosed
            End Sub

            Public Property Enclosed As Boolean
            Get 
                Return _Enclosed
            End Get
            Set(value As Boolean)
                _Enclosed = value
            End Set
            End Property 

            Public Property CenterPoint As Point
            Get 
                Return _CenterPoint
            End Get
            Set(value As Point)
                _CenterPoint = value
            End Set
            End Property 

            'The polygon of points around the center point.
            Public Property VoronoiPolygon As Polygon
            Get 
                Return _VoronoiPolygon
            End Get
            Set(value As Polygon)
                _VoronoiPolygon = value
            End Set
            End Property 

            Private _Enclosed As Boolean = False
            Private _CenterPoint As Point
            Private _VoronoiPolygon As Polygon
        End Class

        ''' <summary>
        ''' A straight segment between two clicked points, called its creation points. It holds its
        ''' two ends, a parent link and the circle centres that end it.
        ''' </summary>
        Public Class VoronoiLine
            Public Sub New()
            End Sub

            ''' <summary>
            ''' Set to the segment this one was split from, or to the placeholder for the first
            ''' segment.
            ''' </summary>
            Public Property VoronoiParent As VoronoiLine
            Get 
                Return _VoronoiParent
            End Get
            Set(value As VoronoiLine)
                _VoronoiParent = value
            End Set
            End Property 

            Public Property VoronoiChildren As List(Of VoronoiLine)
            Get 
                Return _VoronoiChildren
            End Get
            Set(value As List(Of VoronoiLine))
                _VoronoiChildren = value
            End Set
            End Property 

            ''' <summary>
            ''' Uses exact Point equality, so a point off by any rounding does not match.
            ''' </summary>
            Public Function Contains(P As Point) As Boolean
                If Me.CreationPointLeft = P Or Me.CreationPointRight = P Then
                    Return True
                Else
                    Return False
                End If
            End Function

            ''' <summary>
            ''' Sign of the cross product of (End - Start) and (P - Start). For Start (0,0) and End
            ''' (0,10), the point (5,5) gives -50 and returns 1, and (-5,5) gives 50 and returns -1.
            ''' </summary>
            Public Function WhichSide(PointToBeEvaluated As Point) As Integer
                Dim a As Double = (PointToBeEvaluated.Y - Me.StartPoint.Y) * (Me.EndPoint.X - Me.StartPoint.X) - (Me.EndPoint.Y - Me.StartPoint.Y) * (PointToBeEvaluated.X - Me.StartPoint.X)
                If a > 0 Then
                    'if it returns a positive value, the point is on the left
                    Return -1
                Else If a = 0 Then
                    'if the determinant is zero the point is on the line.
                    Return 0
                Else 
                    'otherwse the point must be on the right side of the line.
                    Return 1
                End If
            End Function

            Public Property CreationPointRight As System.Windows.Point
            Get 
                Return _CreationPointRight
            End Get
            Set(value As System.Windows.Point)
                _CreationPointRight = value
            End Set
            End Property 

            ''' <summary>
            ''' When True, CutLinesByBoundaries keeps the start point as a circle centre instead of
            ''' moving it to the box edge.
            ''' </summary>
            Public Property StartPointCreatedByCircle As Boolean
            Get 
                Return _StartPointCreatedByCircle
            End Get
            Set(value As Boolean)
                _StartPointCreatedByCircle = value
            End Set
            End Property 

            ''' <summary>
            ''' When True, the end point is kept the same way during clipping.
            ''' </summary>
            Public Property EndPointCreatedByCircle As Boolean
            Get 
                Return _EndPointCreatedByCircle
            End Get
            Set(value As Boolean)
                _EndPointCreatedByCircle = value
            End Set
            End Property 


            'the input points are ALWAYS the creation points
            Public Property CreationPointLeft() As Point
            Get
                Return _CreationPointLeft

            End Get
            Set(ByVal PointLeft As Point)
                _CreationPointLeft = PointLeft
            End Set
            End Property

            ''' <summary>
            ''' The creation points stay at (0,0) with this constructor.
            ''' </summary>
            Public Sub New(ByVal p1 As Point, ByVal p2 As Point)
                Me.StartPoint = p1
                Me.EndPoint = p2
            End Sub
            ''' <summary>
            ''' Clips the segment to the box as soon as the ends are set.
            ''' </summary>
            Public Sub New(ByVal p1 As Point, ByVal p2 As Point, ByVal b As Boundary)
                Me.StartPoint = p1
                Me.EndPoint = p2
                Me.CutLinesByBoundaries(b)
            End Sub

            Private _VoronoiChildren As New List(Of VoronoiLine)

            Public Property StartPoint() As Point
                Get
                    Return _StartPoint

                End Get
                Set(ByVal OuterPoint As Point)

                    _StartPoint = OuterPoint
                End Set
            End Property

            Public Property EndPoint() As Point
                Get
                    Return _EndPoint

                End Get
                Set(ByVal OuterPoint As Point)

                    _EndPoint = OuterPoint
                End Set
            End Property

            ''' <summary>
            ''' Extends the line through the current ends to the box edges. The start goes to the
            ''' top edge and the end to the bottom edge when the crossing lies strictly between the
            ''' side edges; otherwise each end goes to the right or left edge. In a box
            ''' (0,0)-(800,600), a line through (100,100) and (200,300) has A=2 and B=-100 and
            ''' becomes (50,0) to (350,600).
            ''' </summary>
            Public Function CutLinesByBoundaries(Box As Boundary) As Polyline
                Dim l As Polyline
                CalculateLineEquation(Me.StartPoint, Me.EndPoint)

                'XModified means that the x value was changed according to Y value (of boundary)
                'YModified means that the y value was changed according to X value (of boundary)
                Dim YleftModified As Double = (Box.TopLeft.X * Me.A) + Me.B
                ' A horizontal line has A = 0, so these crossings become infinities whose signs
                ' send each end to the left or right edge.
                Dim XtopModified As Double = (Box.TopLeft.Y - Me.B) / Me.A
                Dim YrightModified As Double = (Box.BottomRight.X * Me.A) + Me.B
                Dim XbottomModified As Double = (Box.BottomRight.Y - Me.B) / Me.A

                ' A vertical line (A infinite) meets the top and bottom edges at its own X.
                If Double.IsInfinity(Me.A) Then
                    XtopModified = Me.StartPoint.X
                    XbottomModified = Me.StartPoint.X
                End If

                ' The ends fixed by a circle are left where they are.
                If StartPointCreatedByCircle = False Then

                    'the start point will be created on the top of the rectangle
                    If XtopModified > Box.TopLeft.X Then
                        If XtopModified < Box.BottomRight.X Then
                            Me.StartPoint = New Point(XtopModified, Box.TopLeft.Y)
                        Else
                            Me.StartPoint = New Point(Box.BottomRight.X, YrightModified)
                        End If
                    Else
                        Me.StartPoint = New Point(Box.TopLeft.X, YleftModified)
                    End If
                End If

                ' The end point is clipped against the bottom edge in the same way.
                If EndPointCreatedByCircle = False Then
                    If XbottomModified > Box.TopLeft.X Then
                        If XbottomModified < Box.BottomRight.X Then
                            Me.EndPoint = New Point(XbottomModified, Box.BottomRight.Y)
                        Else
                            Me.EndPoint = New Point(Box.BottomRight.X, YrightModified)
                        End If
                    Else
                        Me.EndPoint = New Point(Box.TopLeft.X, YleftModified)
                    End If
                End If

                l = New Polyline
                l.Points.Add(Me.StartPoint)
                l.Points.Add(Me.EndPoint)
                ' The tooltip shows both ends rounded to whole pixels.
                l.ToolTip = Math.Round(StartPoint.X, 0) & " and  " & Math.Round(StartPoint.Y, 0) & "; " & Math.Round(EndPoint.X, 0) & " and  " & Math.Round(EndPoint.Y, 0)
                l.Stroke = Brushes.Black
                l.StrokeThickness = 2

                Return l
            End Function

            ''' <summary>
            ''' Draws the current ends as they are, with no clipping and no tooltip.
            ''' </summary>
            Public Function GetLine() As Polyline
                Dim l As New Polyline
                l.Points.Add(Me.StartPoint)
                l.Points.Add(Me.EndPoint)

                l.Stroke = Brushes.Black
                l.StrokeThickness = 2
                Return l
            End Function

            ''' <summary>
            ''' Circle centres recorded for this segment, in arrival order.
            ''' </summary>
            Private CircleEvents As New List(Of Point)


            ''' <summary>
            ''' Records the circle's centre; a left creation point still at (0,0) marks the segment
            ''' as coming from a vertex event.
            ''' </summary>
            Public Sub CircleEventAppear(CircleCenter As Circle)
                CircleEvents.Add(CircleCenter.CenterPoint)
                ' New Point is (0,0), so a click exactly at the origin also matches this test.
                If Me.CreationPointLeft = New Point Then
                    'only one point is created with the event so there was a vertex event
                    LineIsCreatedFromVertexEvent = True
                End If
            End Sub

            Private LineIsCreatedFromVertexEvent As Boolean = False

            ''' <summary>
            ''' One centre replaces the start or the end, depending on the vertex flag. With two,
            ''' the start gets the centre with the larger Y; (10,50) and (20,30) give start (10,50)
            ''' and end (20,30). Centres after the second are not used.
            ''' </summary>
            Public Sub CutLineOnCircleEvents()

                If CircleEvents.Count = 0 Then
                    Exit Sub
                Else If CircleEvents.Count = 1 Then
                    If LineIsCreatedFromVertexEvent Then
                        _StartPoint = CircleEvents(0)
                    Else
                        _EndPoint = CircleEvents(0)
                    End If
                Else If CircleEvents(0).Y > CircleEvents(1).Y Then
                    _StartPoint = CircleEvents(0)
                    _EndPoint = CircleEvents(1)
                Else
                    _StartPoint = CircleEvents(1)
                    _EndPoint = CircleEvents(0)
                End If
            End Sub

            ''' <summary>
            ''' A vertical segment makes A infinite, which CutLinesByBoundaries handles by its X, and a
            ''' zero-length one makes it NaN; the edge crossings derived from A are then NaN too.
            ''' </summary>
            Private Sub CalculateLineEquation(p1 As Point, p2 As Point)
                'to create the line, the program will need the angle o the vector 
                Me.A = (p2.Y - p1.Y) / (p2.X - p1.X)
                ' The intercept comes from p1; p1 (100,100) with A = 2 gives B = -100.
                Me.B = (-Me.A * p1.X) + p1.Y
            End Sub

            ''' <summary>
            ''' The slope and intercept of y = A·x + B, refreshed by each CutLinesByBoundaries call.
            ''' </summary>
            Private A As Double
            Private B As Double

            ''' <summary>
            ''' Works out where two parabolas cross: each has focus Point1 or point2, and both share
            ''' the directrix y = ys + 500. A crossing is as far from each focus as from the line,
            ''' so both crossings lie on the perpendicular bisector of the two points. Foci (0,0)
            ''' and (100,0) with ys = 0 give start (50,247.5) and end (50,246.5).
            ''' </summary>
            Public Sub ParabolicCut(ByVal Point1 As Point, ByVal point2 As Point, ByVal ys As Double)
                'here comes the formulas
                ys += 500
                ' With ys equal to the lower point's Y, the 500 shift keeps both y - ys terms
                ' negative and nonzero for points sorted by Y.
                Dim x1 As Double = Point1.X
                Dim y1 As Double = Point1.Y


                Dim x2 As Double = point2.X
                Dim y2 As Double = point2.Y

                ' When Point1.Y equals point2.Y, ay equals by and the factor 0.5 / (2·ay − 2·by)
                ' divides by zero; the ends are then set after Intersection2 below.
                Dim ay As Double = 1 / (2 * (y1 - ys))
                Dim by As Double = 1 / (2 * (y2 - ys))
                ' The two roots of the quadratic from setting the parabolas equal; the + square
                ' root gives newX1 and the − gives newX2, and a negative discriminant gives NaN.
                Dim newX1 As Double = (0.5 / ((2 * ay) - (2 * by))) * ((4 * ay * x1) - (4 * by * x2) + (2 * Math.Sqrt(
                    (-8 * ay * x1 * by * x2) - (2 * ay * y1) + (2 * ay * y2) + (4 * ay * by * x2 * x2) + (2 * by * y1) + (4 * by * ay * x1 * x1) - (2 * by * y2)
                    )))

                Dim newX2 As Double = (0.5 / ((2 * ay) - (2 * by))) * ((4 * ay * x1) - (4 * by * x2) - (2 * Math.Sqrt(
                    (-8 * ay * x1 * by * x2) - (2 * ay * y1) + (2 * ay * y2) + (4 * ay * by * x2 * x2) + (2 * by * y1) + (4 * by * ay * x1 * x1) - (2 * by * y2)
                    )))

                Dim nP1 As New Point
                Dim nP2 As New Point

                nP1.X = newX1
                nP2.X = newX2
                nP1.Y = 0
                nP2.Y = 0


                ' Each crossing lies on both parabolas, so Point1's parabola gives its Y.
                nP1.Y = Intersection2(nP1, Point1, ys)
                nP2.Y = Intersection2(nP2, Point1, ys)

                ' With equal Y the parabolas cross once, midway between the points; the other
                ' crossing lies infinitely far up the vertical bisector, so an end 1 above stands in.
                If ay = by Then
                    nP1 = New Point((x1 + x2) / 2, 0)
                    nP1.Y = Intersection2(nP1, Point1, ys)
                    nP2 = New Point(nP1.X, nP1.Y - 1)
                End If

                ' StartPoint gets the larger Y, which is lower on the canvas; on a
                ' tie it gets the smaller X.
                If nP1.Y > nP2.Y Then
                    Me.StartPoint = nP1
                    Me.EndPoint = nP2
                Else
                    If nP1.Y = nP2.Y Then
                        If nP1.X < nP2.X Then
                            Me.StartPoint = nP1
                            Me.EndPoint = nP2
                        Else
                            Me.StartPoint = nP2
                            Me.EndPoint = nP1
                        End If

                    Else
                        Me.StartPoint = nP2
                        Me.EndPoint = nP1

                    End If
                End If
                'create yourself the creationpoints left and right
                If (WhichSide(Point1) >= 0) Then
                    Me.CreationPointRight = Point1
                    Me.CreationPointLeft = point2
                Else

                    Me.CreationPointRight = point2
                    Me.CreationPointLeft = Point1
                End If
            End Sub

            Private _CreationPointRight As New Point
            Private _StartPointCreatedByCircle As Boolean = False

            Private _EndPointCreatedByCircle As Boolean = False

            ''' <summary>
            ''' Same formula as the window's Intersection2: the Y of the focus-directrix parabola at
            ''' NewPoint.X.
            ''' </summary>
            Private Function Intersection2(ByVal NewPoint As Point, ByVal OldPoint As Point, ByVal SweepLine As Double) As Double

                'to make this work, just like in the other point, the user must cosider the SweepLine Y

                Dim returned As Double = 1.0 / (2.0 * (OldPoint.Y - SweepLine))
                returned = returned * (Math.Pow(NewPoint.X, 2) - (2 * OldPoint.X * NewPoint.X) + Math.Pow(OldPoint.X, 2) + Math.Pow(OldPoint.Y, 2) - Math.Pow(SweepLine, 2))

                Return returned
            End Function

            ''' <summary>
            ''' Holds the parent segment set through VoronoiParent.
            ''' </summary>
            Private _VoronoiParent As VoronoiLine
            Private _CreationPointLeft As New Point()
            Private _StartPoint As New Point()
            Private _EndPoint As New Point()

        End Class

    ''' <summary>
    ''' Used by MainWindow.SortPoints; it orders the same way as Boundary's PointSort.
    ''' </summary>
    Private Class PointSort
        Implements IComparer

        Public Enum Mode
            X
            Y
        End Enum

        Private currentMode As Mode = Mode.X

        Public Sub New(ByVal mode As Mode)
            Me.currentMode = mode
        End Sub

        ''' <summary>
        ''' Sorts by the chosen axis first and the other axis second, returning 0 only for equal
        ''' points.
        ''' </summary>
        Private Function Compare(ByVal a, ByVal b) As Integer Implements IComparer.Compare

            Dim p1 As Point = CType(a, Point)
            Dim p2 As Point = CType(b, Point)

            If Me.currentMode = Mode.X Then

                If (p1.X < p2.X) Then Return -1
                If (p1.X > p2.X) Then Return 1

                If (p1.Y < p2.Y) Then Return -1
                If (p1.Y > p2.Y) Then Return 1

                Return 0
            Else

                If (p1.Y < p2.Y) Then Return -1
                If (p1.Y > p2.Y) Then Return 1

                If (p1.X < p2.X) Then Return -1
                If (p1.X > p2.X) Then Return 1

                Return 0
            End If

        End Function
    End Class

    ''' <summary>
    ''' A circle through three points, with its centre and radius. It can split the segment it was
    ''' built from.
    ''' </summary>
    Public Class Circle
        ''' <summary>
        ''' True only when both of the segment's creation points are among this circle's creation
        ''' points.
        ''' </summary>
        Public Function Contains(dia As VoronoiLine) As Boolean
            Dim foundOne As Boolean = False
            Dim foundTwo As Boolean = False

            For Each p As Point In CreationPoints
                If dia.CreationPointLeft = p Then
                    foundOne = True
                End If
                If dia.CreationPointRight = p Then
                    foundTwo = True
                End If
            Next

            If foundOne And foundTwo Then
                Return True
            Else
                Return False
            End If
        End Function

        ''' <summary>
        ''' Set by CircleEvent to mean no valid circle was found.
        ''' </summary>
        Public Property IsEmpty As Boolean
            Get 
                Return _IsEmpty
            End Get
            Set(value As Boolean)
                _IsEmpty = value
            End Set
        End Property 

        ''' <summary>
        ''' Positions 0 to 2 are filled by the Creat methods; later points on the circle are
        ''' appended by DoesCircleContainPoint.
        ''' </summary>
        Public Property CreationPoints As List(Of Point)
            Get 
                Return _CreationPoints
            End Get
            Set(value As List(Of Point))
                _CreationPoints = value
            End Set
        End Property 

        Public Property CenterPoint As Point
            Get 
                Return _CenterPoint
            End Get
            Set(value As Point)
                _CenterPoint = value
            End Set
        End Property

        Public Property Radius As Double
            Get 
                Return _radius
            End Get
            Set(value As Double)
                _radius = value
            End Set
        End Property 

        Private _IsEmpty As Boolean = False

        Private _CreationPoints As New List(Of Point)
        ''' <summary>
        ''' True when the centre lies beyond any edge; a centre on an edge counts as inside.
        ''' </summary>
        Public Function OutsideBoundary(box As Boundary) As Boolean
            If Me.CenterPoint.Y < box.TopLeft.Y Then
                Return True
            Else if Me.CenterPoint.Y > box.BottomRight.Y Then

                Return True
            Else if Me.CenterPoint.X < box.TopLeft.X Then

                Return True
            Else if Me.CenterPoint.X > box.BottomRight.X Then

                Return True
            Else 
                Return False
            End If

        End Function

        Private Function Distance(p1 As Point, p2 As Point) As Double

            Return Math.Sqrt(Math.Pow((p1.X - p2.X), 2) + Math.Pow((p1.Y - p2.Y), 2))
        End Function


        Private _CenterPoint As Point

        ''' <summary>
        ''' True only for points strictly inside. A point at exactly the radius is appended to
        ''' CreationPoints and returns False; centre (0,0) with radius 5 treats (3,4) that way.
        ''' </summary>
        Public Function DoesCircleContainPoint(p1 As Point) As Boolean
            Dim dist As Double = Distance(p1, Me.CenterPoint)
            If dist < Me.Radius Then
                'the point is contained within the circle
                Return True
            Else If dist = Me.Radius Then
                Me.CreationPoints.Add(p1)

            End If
            Return False
        End Function

        ''' <summary>
        ''' Marks the centre with a 5-pixel blue dot.
        ''' </summary>
        Public Sub ReturnCenterPoint(can As Canvas)
            Dim el As New Ellipse()
            el.Fill = Brushes.Blue
            el.StrokeThickness = 2
            el.Stroke = Brushes.Blue
            el.Width = 5
            el.Height = 5

            can.Children.Add(el)
            Canvas.SetLeft(el, (Me.CenterPoint.X - (el.Width / 2)))
            Canvas.SetTop(el, (Me.CenterPoint.Y - (el.Height / 2)))
        End Sub


        ''' <summary>
        ''' Draws the whole circle with an opaque yellow fill, placed by taking the radius off the
        ''' centre.
        ''' </summary>
        Public Sub ReturnEllipse(can As Canvas)
            Dim el As New Ellipse()
            Dim br As New SolidColorBrush()
            br.Color = Color.FromArgb(255, 255, 255, 0)
            el.Fill = br
            el.StrokeThickness = 2
            el.Stroke = Brushes.Black
            el.Width = (Me.Radius * 2)
            el.Height = (Me.Radius * 2)
            can.Children.Add(el)
            Canvas.SetLeft(el, (Me.CenterPoint.X - Me.Radius))
            Canvas.SetTop(el, (Me.CenterPoint.Y - Me.Radius))
        End Sub

        ''' <summary>
        ''' Records copies of the three points and then solves for the centre and radius.
        ''' </summary>
        Public Sub CreatCircleFromThreePoints(ByVal Point1 As Point, ByVal Point2 As Point, ByVal Point3 As Point)
            Dim cPts(3) As Point

            cPts(0) = Point1
            cPts(1) = Point2
            cPts(2) = Point3

            Me.CreationPoints.Add(New Point(cPts(0).X, cPts(0).Y))
            Me.CreationPoints.Add(New Point(cPts(1).X, cPts(1).Y))
            Me.CreationPoints.Add(New Point(cPts(2).X, cPts(2).Y))

            GetCircleRectFromPoints(cPts)

        End Sub

        ''' <summary>
        ''' The segment the circle was built from; AddVoronoiLines reads it, so
        ''' CreatCircleFromVoronoiLine must run first.
        ''' </summary>
        Private OldLine As VoronoiLine
        Public Sub CreatCircleFromVoronoiLine(VoronoiLine As VoronoiLine, Point3 As Point)
            Me.OldLine = VoronoiLine
            Dim cPts(3) As Point

            ' The order is right, left and then the new point, so CreationPoints(2) is the point
            ' AddVoronoiLines uses.
            cPts(0) = VoronoiLine.CreationPointRight
            cPts(1) = VoronoiLine.CreationPointLeft
            cPts(2) = Point3

            Me.CreationPoints.Add(New Point(cPts(0).X, cPts(0).Y))
            Me.CreationPoints.Add(New Point(cPts(1).X, cPts(1).Y))
            Me.CreationPoints.Add(New Point(cPts(2).X, cPts(2).Y))

            GetCircleRectFromPoints(cPts)

        End Sub

        ''' <summary>
        ''' Ends the old segment at the centre and adds two segments between the new point and each
        ''' old creation point. Each new segment's end nearer the old segment's matching side starts
        ''' at the centre, and the flags keep these ends through clipping.
        ''' </summary>
        Public Sub AddVoronoiLines(diagram As List(Of VoronoiLine))
            Me.OldLine.EndPointCreatedByCircle = True
            ' The flag above keeps this centre end when the segment is clipped later.
            Me.OldLine.EndPoint = Me.CenterPoint
            Dim l1 As New VoronoiLine()
            ' The sweep Y is the new point's own Y, which ParabolicCut then moves further down.
            l1.ParabolicCut(Me.OldLine.CreationPointRight, Me.CreationPoints(2), Me.CreationPoints(2).Y)
            l1.VoronoiParent = Me.OldLine

            Dim l2 As New VoronoiLine
            l2.ParabolicCut(Me.OldLine.CreationPointLeft, Me.CreationPoints(2), Me.CreationPoints(2).Y)
            l2.VoronoiParent = Me.OldLine

            ' If l1's start is on the same side of the old segment as its right creation point,
            ' the start becomes the centre; otherwise the end does.
            If OldLine.WhichSide(l1.StartPoint) = OldLine.WhichSide(OldLine.CreationPointRight) Then
                l1.StartPoint = Me.CenterPoint
                l1.StartPointCreatedByCircle = True
            Else
                l1.EndPoint = Me.CenterPoint
                l1.EndPointCreatedByCircle = True
            End If
            diagram.Add(l1)


            ' The same choice for l2, using the old segment's left creation point.
            If OldLine.WhichSide(l2.StartPoint) = OldLine.WhichSide(OldLine.CreationPointLeft) Then
                l2.StartPoint = Me.CenterPoint
                l2.StartPointCreatedByCircle = True
            Else
                l2.EndPoint = Me.CenterPoint
                l2.EndPointCreatedByCircle = True
            End If
            diagram.Add(l2)

        End Sub

        ''' <summary>
        ''' Counts creation points whose Y is at least the centre's, which on a canvas means level
        ''' with or below the centre.
        ''' </summary>
        Private Function PointsAboveCenterPointInCircle() As Integer
            Dim numberOfPoints As Integer = 0
            For Each p As Point In Me.CreationPoints
                If p.Y >= Me.CenterPoint.Y Then
                    numberOfPoints += 1
                End If
            Next
            Return numberOfPoints
        End Function

        Private _radius As Double

        ''' <summary>
        ''' Solves c0 + c1·x + c2·y = x² + y² for the points, so c1 = 2·X0, c2 = 2·Y0 and c0 = R² -
        ''' X0² - Y0². The points (0,0), (2,0) and (0,2) give c = (0,2,2), centre (1,1) and R = √2.
        ''' </summary>
        Private Sub GetCircleRectFromPoints(ByVal Pts() As Point)
            ' Point coordinates are inputs to the routine.
            ' Local circle center coordinates (X0, Y0) and Radius R are outputs.
            ' circle equation is (x - X0)^2 + (y - Y0)^2 = R^2, or
            '  x^2 + y^2 + Dx + Ey + F = 0,
            '  where D = -2*X0, E = -2*Y0, F = X0^2 + Y0^2 - R^2

            Dim A As Single
            ' A, B and R are Single, so the centre and radius keep only single precision even
            ' though the solve uses Double.
            Dim B As Single
            Dim Num As Integer
            ' Callers pass a four-slot array (Dim x(3)), so Num is 3 and the fourth row holds a
            ' default (0,0) point. Column 3 stays zero, so back substitution never lets that row
            ' reach c0..c2, unless collinear points leave it the only pivot to swap in.
            Num = Pts.Length - 1
            Dim Mat(,) As Double = Nothing
            ' Each column 3 entry keeps its default value of 0.
            ReDim Mat(Num, Num)
            Dim soln(Num) As Double
            Dim ii As Integer
            For ii = 0 To Num
                Mat(ii, 0) = 1.0
                Mat(ii, 1) = Pts(ii).X
                Mat(ii, 2) = Pts(ii).Y
                soln(ii) = Mat(ii, 1) * Mat(ii, 1) + Mat(ii, 2) * Mat(ii, 2)
            Next ii

            ' solve linear simultaneous equations by Gaussian Elimination

            Dim gsol As New Elimination
            ' soln holds the coefficients c0, c1 and c2 after this call.
            gsol.ComputeCoefficents(Mat, soln)

            ' D = (-2)*X0, E = (-2)*Y0; F = X0*X0 + Y0*Y0 - Radius * Radius;

            A = soln(1) / 2
            B = soln(2) / 2
            Dim R As Single
            ' The radius squared is c0 plus the squared centre coordinates; a negative sum gives
            ' NaN.
            R = Math.Sqrt(soln(0) + A * A + B * B)

            Me.CenterPoint = New Point(A, B)
            Me.Radius = R
        End Sub

        ''' <summary>
        ''' Gaussian elimination that works in place on the passed arrays.
        ''' </summary>
        Private Class Elimination

            ''' <summary>
            ''' Solves X·c = Y in place, swapping a zero pivot's row with the first lower row that
            ''' has a nonzero entry in its column. Y ends up holding the coefficients and X is
            ''' overwritten. Three collinear or coincident points have no circle, and the
            ''' coefficients then do not describe one.
            ''' </summary>
            Public Sub ComputeCoefficents(X As Double(,), Y As Double())
                Dim Size As Integer
                Dim i, j, k, m As Integer
                Size = Y.Length
                For k = 0 To Size - 1
                    m = k + 1
                    ' A zero pivot is swapped with the first lower row that has a nonzero entry;
                    ' if none has one, the column is left as it is.
                    If (X(k, k) = 0) Then
                        For i = m To Size - 1
                            If (X(i, k) <> 0) Then
                                For j = k To Size - 1
                                    Dim t As Double = X(k, j)
                                    X(k, j) = X(i, j)
                                    X(i, j) = t
                                Next j
                                Dim yt As Double = Y(k)
                                Y(k) = Y(i)
                                Y(i) = yt
                                Exit For
                            End If
                        Next i
                    End If
                    ' Scales every row with a nonzero entry in column k. j starts after k, so
                    ' X(i,k) still holds its old value when Y(i) is divided by it.
                    For i = k To Size - 1
                        If (X(i, k) <> 0) Then
                            For j = m To Size - 1
                                X(i, j) /= X(i, k)
                            Next j
                            Y(i) /= X(i, k)
                        End If
                    Next i

                    ' The rows were scaled to the same leading value, so subtracting the pivot row
                    ' clears column k; rows already zero there are skipped.
                    For i = m To Size - 1
                        If (X(i, k) <> 0) Then
                            For j = m To Size - 1
                                X(i, j) -= X(k, j)
                            Next j
                            Y(i) -= Y(k)
                        End If
                    Next i
                Next k

                ' back substitute

                For i = Size - 2 To 0 Step -1
                    ' The pivots act as 1 after scaling, so each unknown is its right-hand side
                    ' minus the unknowns already solved below it.
                    For j = Size - 1 To i + 1 Step -1
                        Y(i) -= (X(i, j) * Y(j))
                    Next j
                Next i
            End Sub
        End Class
    End Class
End Class
