' Adjusts coordinates in place for drawing aids: SnapToGrid rounds a point to the nearest grid
' intersection when snapping is on, and SnapToOrtho turns a point about a base point to the
' nearest multiple of the ortho angle while keeping its distance. AddPoints grows two parallel
' arrays together so that a point and its type share an index.
Option Strict Off
Imports VB = Microsoft.VisualBasic
Module modSnaps
    Public Enum Snaps
        sEnd = 1
        sMid = 2
        sInt = 3
        sCtr = 4
        sQuad = 5
        sTan = 6
        sPoint = 7
    End Enum


    'Point Snapping
    Public Sub SnapToGrid(ByRef X As Single, ByRef Y As Single)
        Dim iAdd As Double
        If CurCFG.SnapOn = False Then Exit Sub
        iAdd = X
        ' Rounds to the nearest grid line, with exact halves going toward zero: with GridX 10, X
        ' 17 gives fraction 0.7, so 27 snaps to 20, and -17 snaps to -20.
        If Math.Abs(iAdd) / PREFS.GridX - Fix(Math.Abs(iAdd) / PREFS.GridX) > 0.5 Then
            If iAdd >= 0 Then
                iAdd += PREFS.GridX
            Else
                iAdd -= PREFS.GridX
            End If
        End If
        X = Fix(iAdd / PREFS.GridX) * PREFS.GridX
        iAdd = Y
        If Math.Abs(iAdd) / PREFS.GridY - Fix(Math.Abs(iAdd) / PREFS.GridY) > 0.5 Then
            If iAdd >= 0 Then
                iAdd += PREFS.GridY
            Else
                iAdd -= PREFS.GridY
            End If
        End If
        Y = Fix(iAdd / PREFS.GridY) * PREFS.GridY
    End Sub

    Public Sub SnapToOrtho(bX As Single, bY As Single, ByRef X As Single, ByRef Y As Single)
        Dim iA As Double
        Dim iD As Double
        Dim iM As Double
        iA = modGeometry.GetAngle(X - bX, Y - bY) / RadCnvt
        ' With OrthoAngle 45, an angle of 30 gives 0.67, which rounds up to 45.
        iM = iA / PREFS.OrthoAngle - Fix(iA / PREFS.OrthoAngle)
        If iM > 0.5 Then
            iA = Fix(iA / PREFS.OrthoAngle) * PREFS.OrthoAngle + PREFS.OrthoAngle
        Else
            iA = Fix(iA / PREFS.OrthoAngle) * PREFS.OrthoAngle
        End If
        iD = Math.Sqrt((X - bX) ^ 2 + (Y - bY) ^ 2)
        X = bX + Math.Cos(iA * RadCnvt) * iD
        Y = bY + Math.Sin(iA * RadCnvt) * iD
    End Sub


    ''' <summary>
    ''' Both arrays must already be allocated, because UBound fails on an array that is Nothing.
    ''' </summary>
    Private Sub AddPoints(ByRef oPts() As modGeometry.dPoint, ByRef oType() As Integer, cp As modGeometry.dPoint, iType As Integer)
        ReDim Preserve oPts(UBound(oPts) + 1)
        oPts(UBound(oPts)) = cp
        ReDim Preserve oType(UBound(oType) + 1)
        oType(UBound(oType)) = iType
    End Sub

End Module
