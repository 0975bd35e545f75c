' Evaluates a B-spline curve. SplineKnots builds a clamped knot vector, and SplineCurve samples
' the curve at evenly spaced parameters. SplinePoint sums the control points weighted by
' SplineBlend, which evaluates each basis function recursively.
Option Strict Off

Module modSpline

    Public Inp() As modGeometry.dPoint
    Public Outp() As modGeometry.dPoint

    Public Sub SplineKnots(u As Double(), n As Integer, t As Integer)
        Dim j As Integer
        ' Fills n+t+1 knots, so u needs that many elements; for example, n=3 and t=3 give
        ' 0,0,0,1,2,2,2.
        For j = 0 To n + t
            If (j < t) Then
                u(j) = 0
            ElseIf ((j <= n)) Then
                u(j) = j - (t) + 1
            ElseIf (j > n) Then
                u(j) = n - (t) + 2
            End If
        Next
    End Sub
    Public Sub SplineCurve(Inp() As modGeometry.dPoint, n As Integer, Knots() As Double, t As Integer, Outp() As modGeometry.dPoint, Res As Integer)
        Dim iNum As Integer
        Dim iLoc As Single
        Dim iInc As Single
        iLoc = 0
        ' Steps from 0 to the last knot, n-t+2. Res must exceed 1, and Outp must hold Res
        ' elements.
        iInc = (n - t + 2) / (Res - 1)
        For iNum = 0 To Res - 1
            SplinePoint(Knots, n, t, iLoc, Inp, Outp(iNum))
            iLoc = iLoc + iInc
        Next
        ' At the last knot every order-1 interval test fails, so the final sample would land at
        ' the origin; forcing Inp(n) ends the curve on the last control point.
        Outp(Res - 1) = Inp(n)
    End Sub
    Private Sub SplinePoint(u As Double(), n As Integer, t As Integer, v As Single, Control() As modGeometry.dPoint, ByRef output As modGeometry.dPoint)
        Dim k As Integer
        Dim b As Single
        output.X = 0
        output.Y = 0
        For k = 0 To n
            b = SplineBlend(k, t, u, v)
            output.X += Control(k).X * b
            output.Y += Control(k).Y * b
        Next
    End Sub
    Private Function SplineBlend(k As Integer, t As Integer, u As Double(), v As Single) As Single
        If t = 1 Then
            If (u(k) <= v And v < u(k + 1)) Then
                SplineBlend = 1
            Else
                SplineBlend = 0
            End If
        Else
            ' Terms whose knot span has zero width are dropped, which avoids dividing by zero at
            ' repeated knots.
            If (u(k + t - 1) = u(k)) And (u(k + t) = u(k + 1)) Then
                SplineBlend = 0
            ElseIf (u(k + t - 1) = u(k)) Then
                SplineBlend = (u(k + t) - v) / (u(k + t) - u(k + 1)) * SplineBlend(k + 1, t - 1, u, v)
            ElseIf (u(k + t) = u(k + 1)) Then
                SplineBlend = (v - u(k)) / (u(k + t - 1) - u(k)) * SplineBlend(k, t - 1, u, v)
            Else
                SplineBlend = (v - u(k)) / (u(k + t - 1) - u(k)) * SplineBlend(k, t - 1, u, v) + (u(k + t) - v) / (u(k + t) - u(k + 1)) * SplineBlend(k + 1, t - 1, u, v)
            End If
        End If
    End Function


End Module
