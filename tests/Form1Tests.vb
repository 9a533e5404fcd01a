Imports WindowsApplication1

Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' xUnit creates a fresh instance of this class for each test, so every test gets its own form,
    ''' which Dispose closes afterwards.
    ''' </summary>
    Private ReadOnly form As New Form1
    Private ReadOnly graph As GGraph

    Public Sub New()
        ' Showing the form creates its controls' windows, so clicks and rendering act as they do
        ' at run time.
        form.Show()
        ' Find searches all nested controls, and the first match is taken.
        graph = CType(form.Controls.Find("GGraph1", True)(0), GGraph)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
    End Sub

    Private Sub Enter(box As String, text As String)
        form.Controls.Find(box, True)(0).Text = text
    End Sub

    Private Sub Click(button As String)
        CType(form.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>
    ''' Each value is typed into tbNewValue and added with its own btnAdd click, in order.
    ''' </summary>
    Private Sub Add(ParamArray values As String())
        For Each value In values
            Enter("tbNewValue", value)
            Click("btnAdd")
        Next
    End Sub

    ''' <summary>
    ''' The graph's fill over its white background, at a share of its width and height.
    ''' </summary>
    Private Function FilledAt(bmp As Bitmap, x As Double, y As Double) As Boolean
        Dim expected = Blend(graph.GraphFillColor, Color.White)
        ' x is a share of the width shifted 10 px right. y is a share of Height - 1, the range
        ' ValuePoint spreads the scale over.
        Dim actual = bmp.GetPixel(CInt(x * graph.Width) + 10, CInt(y * (graph.Height - 1)))
        ' Plain white counts as unfilled. Any other colour must be close to the fill blended over
        ' white, or the test fails here.
        If actual.ToArgb = Color.White.ToArgb Then Return False
        AssertNear(expected, bmp, CInt(x * graph.Width) + 10, CInt(y * (graph.Height - 1)))
        Return True
    End Function

    <Fact>
    Public Sub AddedValuesAreDrawnAsBars()
        ' A box without a number adds nothing.
        Add("10", "", "ten", "30")
        ' Only the two numeric entries reached the graph.
        Assert.Equal({10.0F, 30.0F}, graph.Values)
        Using bmp = Render(graph)
            ' From 10 at the bottom to 30 at the top: the first bar has no height, the second
            ' all of it.
            Assert.False(FilledAt(bmp, 0.25, 0.5))
            Assert.True(FilledAt(bmp, 0.75, 0.1))
        End Using
    End Sub

    <Fact>
    Public Sub SetFixesTheScale()
        Add("10", "30")
        ' Nothing is set while a box holds no number.
        Enter("tbMax", "2.5")
        Enter("tbMin", "")
        Click("btnSet")
        ' tbMax held a number, but with tbMin empty neither flag nor value changed.
        Assert.False(graph.OverrideMax OrElse graph.OverrideMin)
        Assert.Equal(100.0F, graph.OverrideMaxValue)
        Enter("tbMax", "100")
        Enter("tbMin", "0.5")
        Click("btnSet")
        Assert.True(graph.OverrideMax AndAlso graph.OverrideMin)
        Assert.Equal(100.0F, graph.OverrideMaxValue)
        Assert.Equal(0.5F, graph.OverrideMinValue)
        Using bmp = Render(graph)
            ' On the scale 0.5 to 100, the value 10 lies at (100 - 10) / 99.5 = 0.90 of the height
            ' and 30 at 0.70. Each bar is therefore filled just below those shares and empty just
            ' above them.
            Assert.True(FilledAt(bmp, 0.25, 0.95))
            Assert.False(FilledAt(bmp, 0.25, 0.85))
            Assert.True(FilledAt(bmp, 0.75, 0.75))
            Assert.False(FilledAt(bmp, 0.75, 0.65))
        End Using
    End Sub

    <Fact>
    Public Sub TheStyleButtonSwitchesBetweenBarsAndLine()
        Add("10", "30")
        ' One click from the form's starting style gives Line, and the next click returns to Bar.
        Click("btnStyle")
        Assert.Equal(GGraph.GraphStyles.Line, graph.GraphStyle)
        Using bmp = Render(graph)
            ' The line rises from the bottom left to the top right, filled below.
            Assert.True(FilledAt(bmp, 0.25, 0.9))
            ' The line runs from the bottom row at x 0 to the top at the right edge, so near a
            ' quarter of the width it lies about three quarters of the way down.
            Assert.False(FilledAt(bmp, 0.25, 0.5))
        End Using
        Click("btnStyle")
        Assert.Equal(GGraph.GraphStyles.Bar, graph.GraphStyle)
        Using bmp = Render(graph)
            ' In Bar style the first value, 10, is the scale's minimum, so its bar has no height.
            Assert.False(FilledAt(bmp, 0.25, 0.9))
        End Using
    End Sub

    <Fact>
    Public Sub AHoveredValueIsMarkedAndLabelled()
        Add("10", "30", "20")
        ' The third bar's top, half way up the scale from 10 to 30.
        Dim point As New Point(CInt(2.5 * graph.Width / 3), CInt((graph.Height - 1) / 2))
        Dim label As New Rectangle(point.X + 4, point.Y - 40, 50, 38)
        ' The mouse is 20 px below the point, because only its x decides which value is hovered.
        MoveMouse(graph, point.X, point.Y + 20)
        Using bmp = Render(graph)
            AssertColor(graph.HoverFillColor, bmp, point.X, point.Y)
            Assert.True(CountColor(bmp, label, graph.HoverLabelBorderColor) > 20)
            Assert.True(Inked(bmp, label, Color.White) > 40)
            ' The hover line, at alpha 35, is drawn over the vertical grid line at the same x.
            AssertNear(Blend(graph.HoverLineColor, graph.VerticalLineColor), bmp, point.X, 5)
        End Using
        LeaveMouse(graph)
        Using bmp = Render(graph)
            ' After leaving, the label is gone and the grid line shows its own colour again.
            Assert.Equal(0, CountColor(bmp, label, graph.HoverLabelBorderColor))
            AssertColor(graph.VerticalLineColor, bmp, point.X, 5)
        End Using
    End Sub

End Class
