Public Class Form1Tests

    Private Shared Function Field(ByVal form As WindowsApplication1.Form1, ByVal name As String) As Object
        Return GetType(WindowsApplication1.Form1).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(form)
    End Function

    Private Shared Sub Click(ByVal form As WindowsApplication1.Form1, ByVal name As String)
        CType(form.Controls(name), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Checks that list(0) to list(listn - 1), with the closing edge from the last point back to the
    ''' first, is a closed chain, and that every point lies on one side of each edge or on it.
    ''' Returns the hull's points in order.
    ''' </summary>
    Private Shared Function AssertHull(ByVal form As WindowsApplication1.Form1) As String
        Dim ver As Array = Field(form, "ver")
        Dim list As Array = Field(form, "list")
        Dim listn As Long = Field(form, "listn")
        Dim hull As String = ""
        Assert.True(listn >= 2)
        For k As Integer = 0 To listn - 1
            AssertOneSide(ver, list(k).Ver1, list(k).Ver2)
            If k < listn - 1 Then Assert.Equal($"{list(k).Ver2.X}, {list(k).Ver2.Y}", $"{list(k + 1).Ver1.X}, {list(k + 1).Ver1.Y}")
            hull &= $"({list(k).Ver1.X}, {list(k).Ver1.Y}) "
        Next
        AssertOneSide(ver, list(listn - 1).Ver2, list(0).Ver1)
        Return hull & $"({list(listn - 1).Ver2.X}, {list(listn - 1).Ver2.Y})"
    End Function

    Private Shared Sub AssertOneSide(ByVal ver As Array, ByVal a As Object, ByVal b As Object)
        Dim left As Integer = 0, right As Integer = 0
        For Each p As Object In ver
            Dim cross As Double = (CDbl(b.X) - a.X) * (CDbl(p.Y) - a.Y) - (CDbl(b.Y) - a.Y) * (CDbl(p.X) - a.X)
            If cross > 0.001 Then left += 1
            If cross < -0.001 Then right += 1
        Next
        Assert.True(left = 0 Or right = 0, $"points on both sides of ({a.X}, {a.Y})-({b.X}, {b.Y})")
    End Sub

    <Fact>
    Public Sub StartScattersPointsInsideTheMargin()
        Using form As New WindowsApplication1.Form1
            form.Show()
            Dim ver As Array = Field(form, "ver")
            Dim box As Control = form.Controls("PictureBox1")
            Assert.Equal(61, ver.Length)
            For Each p As Object In ver
                Assert.InRange(CSng(p.X), 100.0F, box.Width - 100.0F)
                Assert.InRange(CSng(p.Y), 100.0F, box.Height - 100.0F)
            Next
        End Using
    End Sub

    <Fact>
    Public Sub Button2ScattersANewSet()
        Using form As New WindowsApplication1.Form1
            form.Show()
            Dim before As Object = Field(form, "ver")(0).X
            Click(form, "Button2")
            Assert.NotEqual(before, Field(form, "ver")(0).X)
        End Using
    End Sub

    <Fact>
    Public Sub Button1WrapsTheHull()
        Using form As New WindowsApplication1.Form1
            form.Show()
            Click(form, "Button1")
            AssertHull(form)
        End Using
    End Sub

    <Fact>
    Public Sub Button1WrapsStraightEdgesAndGivesTheSameHullTwice()
        Using form As New WindowsApplication1.Form1
            form.Show()
            ' A rectangle with a vertical and two horizontal hull edges, a point to its right for
            ' the sloped ones, and a grid strictly inside. Points 0 and 2 come first and lie level
            ' with a hull point, where a vertical or horizontal line is no hull edge.
            Dim xs() As Single = {200, 300, 300, 100, 100, 400}
            Dim ys() As Single = {175, 100, 250, 100, 250, 175}
            Dim ver As Array = Field(form, "ver")
            For k As Integer = 0 To ver.Length - 1
                Dim p As Object = ver(k)
                p.X = If(k < 6, xs(k), 150 + 20 * (k Mod 8))
                p.Y = If(k < 6, ys(k), 130 + 15 * (k \ 8))
                ver(k) = p
            Next
            Click(form, "Button1")
            Dim hull As String = AssertHull(form)
            Assert.Equal(4L, Field(form, "listn"))
            Click(form, "Button1")
            Assert.Equal(hull, AssertHull(form))
        End Using
    End Sub
End Class
