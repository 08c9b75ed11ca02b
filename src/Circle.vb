' Models a circle by its center and radius, tests whether a point lies inside it, and draws it or
' its center onto a WPF Canvas. CreatCircleFromThreePoints fits the circle by setting up the
' linear system x²+y² = a + b·x + c·y. The nested Elimination class solves that system in place,
' and the fitted CenterPoint and Radius are then used by the other members.
Imports System
Imports System.Windows
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports System.Windows.Controls

Public Class Circle
    Public Property CenterPoint As Point

    Public Property Radius As Double


#Region "Circle Options "

    Private Function Distance(p1 As Point, p2 As Point) As Double
        Return Math.Sqrt((Math.Pow((p1.X - p2.X), 2) + Math.Pow((p1.Y - p2.Y), 2)))
    End Function


    Public Function DoesCircleContainPoint(p1 As Point) As Boolean
        Dim dis As Double = Distance(p1, Me.CenterPoint)
        ' Uses <= so points exactly on the boundary count as inside.
        If dis <= Me.Radius Then
            Return True
        Else
            Return False
        End If
    End Function

    Public Sub ReturnCenterPoint(can As Canvas)

        Dim myEllipse As New Ellipse()

        myEllipse.Fill = Brushes.Blue
        myEllipse.StrokeThickness = 2
        myEllipse.Stroke = Brushes.Blue

        myEllipse.Width = 5
        myEllipse.Height = 5

        can.Children.Add(myEllipse)

        ' Subtracting half the size centers the 5-unit dot on CenterPoint instead of putting its
        ' top-left corner there.
        Canvas.SetLeft(myEllipse, Me.CenterPoint.X - myEllipse.Width / 2)
        Canvas.SetTop(myEllipse, Me.CenterPoint.Y - myEllipse.Height / 2)
    End Sub

    Public Sub ReturnEllipse(can As Canvas)

        Dim myEllipse As New Ellipse()

        Dim myBrush As New SolidColorBrush()
        myBrush.Color = Color.FromArgb(255, 255, 255, 0)

        myEllipse.Fill = myBrush
        myEllipse.StrokeThickness = 2
        myEllipse.Stroke = Brushes.Black

        ' Width and height equal the diameter, and the Radius offsets below center the bounding
        ' box on CenterPoint.
        myEllipse.Width = Me.Radius * 2
        myEllipse.Height = Me.Radius * 2

        can.Children.Add(myEllipse)

        Canvas.SetLeft(myEllipse, Me.CenterPoint.X - Me.Radius)
        Canvas.SetTop(myEllipse, Me.CenterPoint.Y - Me.Radius)
    End Sub

#End Region

    Public Sub CreatCircleFromThreePoints(Point1 As Point, _
                                      Point2 As Point, _
                                      Point3 As Point)

        ' Point(3) allocates four elements (indices 0 to 3), so the fourth stays at the default
        ' Point and still becomes a row of the system.
        Dim myArray As Point() = New Point(3) {}
        myArray(0) = Point1
        myArray(1) = Point2
        myArray(2) = Point3
        GetCircleRectFromPoints(myArray)
    End Sub

    Private Sub GetCircleRectFromPoints(Pts As Point())


        Dim n As Integer
        n = Pts.Length - 1
        Dim rad, cx, cy As Single

        ' Each row i holds 1, x and y for point i, with x²+y² on the right, so that solving leaves
        ' a, b and c in Y(0..2).
        Dim X(n, n) As Double
        Dim Y(n) As Double
        For i As Integer = 0 To n Step 1
            X(i, 0) = 1
            X(i, 1) = Pts(i).X
            X(i, 2) = Pts(i).Y
            Y(i) = X(i, 1) * X(i, 1) + X(i, 2) * X(i, 2)
        Next

        Dim sl As New Elimination

        sl.ComputeCoefficents(X, Y)


        ' The center is (b/2, c/2) and r² = a + cx² + cy². For example, points (0,0), (2,0) and
        ' (0,2) give a=0, b=2, c=2, which yields center (1,1) and radius √2.
        cx = CSng(Y(1) / 2.0)
        cy = CSng(Y(2) / 2.0)
        rad = CSng(Math.Sqrt(Y(0) + cx * cx + cy * cy))

        Me.CenterPoint = New Point(cx, cy)
        Me.Radius = rad

    End Sub


    Public Class Elimination
        ''' <summary>
        ''' Gaussian elimination overwrites X and Y and leaves the solution in Y. Column k's entry
        ''' is treated as 1 after scaling but is never rewritten, so later loops start at ip1.
        ''' </summary>
        Public Sub ComputeCoefficents(X As Double(,), Y As Double())
            Dim i As Integer
            Dim j As Integer
            Dim k As Integer
            Dim ip1 As Integer
            Dim n As Integer

            n = Y.Length

            For k = 0 To n - 1
                ip1 = k + 1
                ' A zero pivot's row is swapped with the first lower row that has a nonzero entry
                ' in column k.
                If X(k, k) = 0 Then
                    For i = ip1 To n - 1
                        If X(i, k) <> 0 Then
                            For j = k To n - 1
                                Dim t As Double = X(k, j)
                                X(k, j) = X(i, j)
                                X(i, j) = t
                            Next
                            Dim yt As Double = Y(k)
                            Y(k) = Y(i)
                            Y(i) = yt
                            Exit For
                        End If
                    Next
                End If
                ' Rows whose column-k entry is zero are neither scaled nor subtracted.
                For i = k To n - 1
                    If X(i, k) <> 0 Then
                        For j = ip1 To n - 1
                            X(i, j) /= X(i, k)
                        Next
                        Y(i) /= X(i, k)
                    End If
                Next

                For i = ip1 To n - 1
                    If X(i, k) <> 0 Then
                        For j = ip1 To n - 1
                            X(i, j) -= X(k, j)
                        Next
                        Y(i) -= Y(k)
                    End If
                Next
            Next
            ' Back-substitution relies on the implied unit diagonal.
            For i = n - 2 To 0 Step -1
                For j = n - 1 To i + 1 Step -1
                    Y(i) -= X(i, j) * Y(j)
                Next
            Next
        End Sub
    End Class

End Class
