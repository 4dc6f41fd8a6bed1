''' <summary>
''' Scatters 61 random points on a picture box and draws their convex hull by gift wrapping. Button2
''' picks fresh points through ScatterPoints and plots each one with its index; Button1 clears the
''' use flags, runs WrapHull and draws the stored edges. WrapHull starts at the point with the
''' largest X and tries each unused point against the current one. MakeLine fills the shared li with
''' that line's unit normal n and offset d, and IsHullEdge accepts the line when no other point lies
''' strictly on the far side. An accepted edge is appended to list, its end point becomes current,
''' and the scan repeats until no unused point qualifies.
''' </summary>
Public Class Form1

    Const lastIndex As Short = 60
    Private Structure Vector
        Dim X As Single ' 水平轴
        Dim Y As Single ' 垂直轴
        Dim use As Boolean
    End Structure

    Private Structure Line
        '直线在图象坐标系里面的方向倒数1/k   (因为不可能出现k=-0还有K=0的情况，所以不va0、v-0的判断)
        Dim k As Single
        '直线的法线单位向量
        Dim n As Vector
        '法线单位向量与位置向量点乘
        Dim d As Single
        '构成直线的两点坐标
        Dim Ver1 As Vector, Ver2 As Vector
    End Structure

    Dim ver(lastIndex) As Vector
    Dim li As Line
    Dim list(lastIndex) As Line
    Dim listn As Long

    Dim H As Long, W As Long
    ''' <summary>
    ''' i and j are shared fields. IsHullEdge runs inside WrapHull's loop over i, so it must loop on j.
    ''' </summary>
    Dim i As Long, j As Long
    Dim outside As Long, inside As Long
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Randomize()
        H = PictureBox1.Height
        W = PictureBox1.Width
        ScatterPoints()
    End Sub
    Sub ScatterPoints()
        For i = 0 To lastIndex

            ' Coordinates fall in [100, W-100) and [100, H-100), which keeps a 100-pixel margin
            ' inside the box.
            ver(i).X = Rnd() * (W - 200) + 100
            ver(i).Y = Rnd() * (H - 200) + 100
        Next
    End Sub
    Sub WrapHull()
        listn = 0
        Dim start As Long, maxX As Double
        Dim current As Long
        For i = 0 To lastIndex
            ' maxX starts at 0 and every X is at least 100, so some point is always chosen.
            If ver(i).x > maxX Then maxX = ver(i).x : start = i
        Next
        ver(start).use = True
        current = start
        Do

            For i = 0 To lastIndex
                If ver(i).use Then Continue For
                MakeLine(current, i)
                ' On acceptance the For is abandoned and the Do repeats, so the scan restarts from
                ' index 0 with the new current point. Used points are never tried again, start
                ' included, so the closing edge back to start is never stored here.
                If IsHullEdge(current, i) Then current = i : listn = listn + 1 : list(listn - 1) = li : ver(i).use = True : GoTo NextEdge
            Next i
            ' Reached only when no unused point forms a hull edge, which ends the wrap.
            Exit Do
NextEdge:
        Loop
    End Sub
    Sub MakeLine(ByVal v1 As Long, ByVal v2 As Long)
        li.ver1 = ver(v1)
        li.ver2 = ver(v2)
        ' Side tests only compare a dot product with d, so the sign chosen for n does not matter.
        If li.ver2.x - li.ver1.x = 0 Then
            li.n.x = Math.Sign(li.ver2.y - li.ver1.y)
            li.n.y = 0
        ElseIf li.ver2.y - li.ver1.y = 0 Then
            li.n.y = Math.Sign(li.ver2.x - li.ver1.x)
            li.n.x = 0
        Else
            ' Example: from (0,0) to (1,1), k is 1, Atan(-1) is -45 degrees, n is about
            ' (0.707,-0.707) and d is 0.
            li.k = (li.ver2.y - li.ver1.y) / (li.ver2.x - li.ver1.x)

            li.n.x = Math.Cos(Math.Atan(-1 / li.k))
            li.n.y = Math.Sin(Math.Atan(-1 / li.k))


        End If
        li.d = VectorDot(li.ver1, li.n)
    End Sub

    Function IsHullEdge(ByVal v As Long, ByVal t As Long) As Boolean
        outside = 0 : inside = 0
        For j = 0 To lastIndex
            If (j <> t) And (j <> v) Then
                ' Points exactly on the line count as inside. With the example line, (2,0) gives
                ' 1.414 and is inside, while (0,2) gives -1.414 and is outside.
                If VectorDot(ver(j), li.n) >= li.d Then
                    inside = inside + 1
                Else
                    outside = outside + 1
                End If
            End If
        Next
        If outside = 0 Or inside = 0 Then
            Return True
        Else
            Return False
        End If

    End Function
    Private Function VectorDot(ByRef a As Vector, ByRef B As Vector) As Single
        Return a.x * B.x + a.y * B.y
    End Function
    Private Sub PictureBox1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PictureBox1.Click

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' WrapHull skips used points, so the flags must be cleared before each run.
        For i = 0 To lastIndex
            ver(i).use = False
        Next
        WrapHull()
        Dim Mygraph As Graphics
        Mygraph = Graphics.FromHwnd(PictureBox1.Handle)
        Mygraph.Clear(Nothing)

        For i = 0 To listn - 1
            Mygraph.DrawLine(Pens.Red, list(i).ver1.x, list(i).ver1.y, list(i).ver2.x, list(i).ver2.y)
        Next
        ' Closes the polygon from the first edge's start, the max-X point, to the last edge's end.
        Mygraph.DrawLine(Pens.Red, list(0).ver1.x, list(0).ver1.y, list(listn - 1).ver2.x, list(listn - 1).ver2.y)
        Mygraph.Dispose()

    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        ScatterPoints()
        Dim Mygraph As Graphics
        Mygraph = Graphics.FromHwnd(PictureBox1.Handle)
        Mygraph.Clear(Nothing)
        Dim f1 As Font
        For i = 0 To lastIndex
            Mygraph.DrawLine(Pens.Red, ver(i).X, ver(i).Y, ver(i).X + 1, ver(i).Y + 1)
            f1 = New Font("宋体", 8, FontStyle.Regular, GraphicsUnit.Point)
            Mygraph.DrawString(i.ToString(), f1, Brushes.Red, ver(i).X - 3, ver(i).Y)
            f1.Dispose()
        Next
        Mygraph.Dispose()
    End Sub
End Class
