' Draws a flat hexagon chart with six corners around a middle point, optional spokes and two inner
' rings, dots beyond each corner, one polygon per data set whose six values are percentages along
' the spokes, and a name legend below. OnPaint works out the geometry from HexagonSideLength and
' HexagonGap. Through DrawInnerStructure it also refills _DescriptionRects and _DataRects with the
' hit boxes of the outer dots and the legend lines. OnMouseMove uses those boxes from the last
' paint to show HexagonDescriptions or a data set's Description in one shared tooltip. Setters and
' collection events only call Invalidate, and the actual drawing is done in OnPaint.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' A UI-Control, which allows you to draw a given data array in a hexagon.
''' </summary>
<DefaultEvent("Click"), Designer(GetType(GHexaChartDesigner)), _
    ToolboxBitmap(GetType(GHexaChart), "GHexaChart.bmp"), _
    Description("Eine GHexaChart-Komponente, welche eine Datenmenge in einem Hexagon darstellen kann."), _
    DesignerCategory("Code")> _
Public Class GHexaChart
    Inherits Control


    Sub New()
        ' User painting with optimized double buffering, all of it in WM_PAINT, keeps the control
        ' from flickering. This matters because OnMouseMove invalidates on every move, and
        ' ResizeRedraw repaints the whole control after a resize.
        SetStyle(ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                 ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or _
                 ControlStyles.UserPaint, True)
        DoubleBuffered = True
        ' Applies the styles set above to the window that already exists.
        UpdateStyles()
        'Default Values
        Font = New Font("Segoe UI", 9)
        ForeColor = Color.Black
        ' 125 x 160 leaves room for the default hexagon (X 10 to 110, Y 10 to 96), the outer dots
        ' up to about X 123, and a few legend lines starting at Y 106.
        Size = New Size(125, 160)

        ' Empty strings, not Nothing, so the HexagonDescriptions getter and the tooltip in
        ' OnMouseMove get six real strings even if no descriptions are ever set.
        _HexagonDescriptions(0) = ""
        _HexagonDescriptions(1) = ""
        _HexagonDescriptions(2) = ""
        _HexagonDescriptions(3) = ""
        _HexagonDescriptions(4) = ""
        _HexagonDescriptions(5) = ""

        Invalidate()
    End Sub
    'DrawingProperties
    Private _HexagonColor As Color = Color.FromArgb(200, 200, 200)
    Private _OuterPointsColor As Color = Color.Gray
    Private _InnerStructureColor As Color = Color.FromArgb(240, 240, 240)
    ''' <summary>
    ''' An alpha of 30 makes the shadow a faint translucent black over whatever lies below it.
    ''' </summary>
    Private _ShadowColor As Color = Color.FromArgb(30, 0, 0, 0)

    '----------------------------
    Private _DrawInnerStructure As Boolean = True
    Private _DrawOuterPoints As Boolean = True
    Private _DrawDataPoints As Boolean = True
    Private _DrawDataBorders As Boolean = True
    Private _DrawFilledData As Boolean = True
    Private _DrawDataShadow As Boolean = True
    Private _DrawDataNames As Boolean = True
    Private _DrawHexagonShadow As Boolean = True
    '----------------------------
    Private _HexagonSideLength As Integer = 50
    Private _HexagonLineWidth As Integer = 5
    ''' <summary>
    ''' This field is overwritten with HexagonLineWidth + 3 whenever that property is set, so the
    ''' default 4 only holds until then.
    ''' </summary>
    Private _HexagonShadowWidth As Integer = 4
    Private _HexagonGap As Integer = 10
    Private _DataLineWidth As Integer = 2
    '----------------------------
    'Other
    ' Six empty boxes until the first paint, so that a mouse move before it hits none.
    Private _DescriptionRects As New List(Of Rectangle)(New Rectangle(5) {})
    ''' <summary>
    ''' One tooltip is shared by the outer dots and the legend lines. _ToolTipIsActive records
    ''' whether it is currently shown, so it is not shown again on every mouse move.
    ''' </summary>
    Private tt As New ToolTip
    Private _HexagonDescriptions(5) As String 'The descriptions of the outer points or of the whole hexagon.
    Private _ToolTipIsActive As Boolean = False
    Private _ShowPointDescriptions As Boolean = True
    '----------------------------
    Private WithEvents _data As New GHexaChartDataCollection
    ''' <summary>
    ''' Index into _DataRects and Data of the legend line under the mouse, or -1 for none. While it
    ''' is not -1, OnMouseMove skips the outer dot check.
    ''' </summary>
    Private _MouseIsOverDataDesc As Integer = -1
    ''' <summary>
    ''' Legend hit boxes from the last paint, in Data order. It is empty when DrawDataNames is off.
    ''' </summary>
    Private _DataRects As New List(Of Rectangle)
    '----------------------------

    <Description("Die Farbe der Punkte außerhalb des Hexagons."), _
        Browsable(True), _
        Category("Appearance")> _
    Public Property OuterPointsColor() As Color
        Get
            Return _OuterPointsColor
        End Get
        Set(value As Color)
            _OuterPointsColor = value
            ' Unlike the setters below, this one invalidates even when the value is unchanged.
            Invalidate()
        End Set
    End Property
    <Description("Die Farbe des Haupthexagons."), _
             Browsable(True), _
             Category("Appearance")> _
    Public Property HexagonColor() As Color
        Get
            Return _HexagonColor
        End Get
        Set(value As Color)
            _HexagonColor = value
            Invalidate()
        End Set
    End Property
    <Description("Die Farbe der inneren Struktur."), _
        Browsable(True), _
        Category("Appearance")> _
    Public Property InnerStructureColor() As Color
        Get
            Return _InnerStructureColor
        End Get
        Set(value As Color)
            If Not value = _InnerStructureColor Then
                _InnerStructureColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Die Farbe des Schatten."), _
     Browsable(True), _
     Category("Appearance")> _
    Public Property ShadowColor() As Color
        Get
            Return _ShadowColor
        End Get
        Set(value As Color)
            If Not value = _ShadowColor Then
                _ShadowColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob ein Tooltip mit der Beschreibung für die äußeren Punkte gezeigt werden soll. " & _
                 "Dafür sollte die Eigenschaft 'HexagonDescriptions' gesetzt sein."), _
        DefaultValue(True), _
        Browsable(True), _
        Category("Behavior")> _
    Public Property ShowPointDescriptions() As Boolean
        Get
            Return _ShowPointDescriptions
        End Get
        Set(value As Boolean)
            If Not value = _ShowPointDescriptions Then
                _ShowPointDescriptions = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Definiert die Beschreibungen für die äußeren Punkte."), _
     Browsable(True), _
     Category("Behavior")> _
    Public Property HexagonDescriptions() As String()
        Get
            Return _HexagonDescriptions
        End Get
        Set(value As String())
            ' Arrays of any other length are ignored, so the array always has six slots, one per
            ' corner. There is no Invalidate here because the texts are only read by OnMouseMove.
            If value.Length = 6 Then
                _HexagonDescriptions = value
            End If
        End Set
    End Property

    <Description("Die Dicke der Daten-Linien."), _
        DefaultValue(2), _
    Browsable(True), Category("Appearance")> _
    Public Property DataLineWidth() As Integer
        Get
            Return _DataLineWidth
        End Get
        Set(value As Integer)
            If Not value = _DataLineWidth Then
                _DataLineWidth = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Die Verschiebung des Hexagons."), _
        DefaultValue(10), _
    Browsable(True), Category("Appearance")> _
    Public Property HexagonGap() As Integer
        Get
            Return _HexagonGap
        End Get
        Set(value As Integer)
            If Not value = _HexagonGap Then
                _HexagonGap = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Die Seitenlängen des Hexagons."), _
        Browsable(True), Category("Appearance"), _
        DefaultValue(50)> _
    Public Property HexagonSideLength() As Integer
        Get
            Return _HexagonSideLength
        End Get
        Set(value As Integer)
            If Not value = _HexagonSideLength Then
                _HexagonSideLength = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Die Dicke des Haupthexagons."), _
     DefaultValue(5), _
     Browsable(True), Category("Appearance")> _
    Public Property HexagonLineWidth() As Integer
        Get
            Return _HexagonLineWidth
        End Get
        Set(value As Integer)
            If Not value = _HexagonLineWidth Then
                ' Values of 2 or less are ignored. This keeps the spoke and ring pen width,
                ' HexagonLineWidth - 2, at least 1. Setting 5 also sets the shadow width to 8.
                If value > 2 Then
                    _HexagonLineWidth = value
                    _HexagonShadowWidth = value + 3
                    Invalidate()
                End If
            End If
        End Set
    End Property
    <Description("Die Dicke des Hexagonschattens."), _
        DefaultValue(4), _
        Browsable(True), Category("Appearance")> _
    Public Property HexagonShadowWidth() As Integer
        Get
            Return _HexagonShadowWidth
        End Get
        Set(value As Integer)
            If Not value = _HexagonShadowWidth Then
                ' Zero and negative widths are ignored.
                If value > 0 Then
                    _HexagonShadowWidth = value
                    Invalidate()
                End If
            End If
        End Set
    End Property
    <Description("Gibt an, ob die innere Struktur des Hexagons gezeichnet werden soll."), _
     DefaultValue(True), _
     Browsable(True), Category("Appearance")> _
    Public Property DrawStructure() As Boolean
        Get
            Return _DrawInnerStructure
        End Get
        Set(value As Boolean)
            If Not value = _DrawInnerStructure Then
                _DrawInnerStructure = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob die äußeren Punkte gezeichnet werden sollen. Betrifft dabei nicht die 'ShowPointDescriptions'-Eigenschaft."), _
        DefaultValue(True), _
        Browsable(True), Category("Appearance")> _
    Public Property DrawOuterPoints() As Boolean
        Get
            Return _DrawOuterPoints
        End Get
        Set(value As Boolean)
            If Not value = _DrawOuterPoints Then
                _DrawOuterPoints = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob der Hexagonschatten gezeichnet werden soll."), _
    DefaultValue(True), _
    Browsable(True), Category("Appearance")> _
    Public Property DrawHexagonShadow() As Boolean
        Get
            Return _DrawHexagonShadow
        End Get
        Set(value As Boolean)
            If Not value = _DrawHexagonShadow Then
                _DrawHexagonShadow = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob die Punkte der Daten gezeichnet werden sollen."), _
        DefaultValue(True), _
        Browsable(True), Category("Appearance")> _
    Public Property DrawDataPoints() As Boolean
        Get
            Return _DrawDataPoints
        End Get
        Set(value As Boolean)
            If Not value = _DrawDataPoints Then
                _DrawDataPoints = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob der Schatten der Daten-Linien gezeichnet werden soll."), _
        DefaultValue(True), _
        Browsable(True), Category("Appearance")> _
    Public Property DrawDataShadow() As Boolean
        Get
            Return _DrawDataShadow
        End Get
        Set(value As Boolean)
            If Not value = _DrawDataShadow Then
                _DrawDataShadow = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob die Daten-Punkte verbunden werden sollen."), _
       DefaultValue(True), _
       Browsable(True), Category("Appearance")> _
    Public Property DrawDataBorders() As Boolean
        Get
            Return _DrawDataBorders
        End Get
        Set(value As Boolean)
            If Not value = _DrawDataBorders Then
                _DrawDataBorders = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob das Daten-Polygon gefüllt werden soll."), _
          DefaultValue(True), _
        Browsable(True), Category("Appearance")> _
    Public Property DrawFilledData() As Boolean
        Get
            Return _DrawFilledData
        End Get
        Set(value As Boolean)
            If Not value = _DrawFilledData Then
                _DrawFilledData = value
                Invalidate()
            End If
        End Set
    End Property
    <Description("Gibt an, ob eine Daten-Legende unterhalb der Komponente dargestellt werden soll."), _
        DefaultValue(True), _
        Browsable(True), Category("Appearance")> _
    Public Property DrawDataNames() As Boolean
        Get
            Return _DrawDataNames
        End Get
        Set(value As Boolean)
            If Not value = _DrawDataNames Then
                _DrawDataNames = value
                Invalidate()
            End If
        End Set
    End Property

    <Description("Alle Pfade, die momentan diesem GTracker zugeordnet sind."), _
         Browsable(True), Category("Data")> _
    Public ReadOnly Property Data() As GHexaChartDataCollection
        Get
            ' The collection instance never changes, so the WithEvents handlers below stay
            ' attached. Callers add and remove data sets through it.
            Return _data
        End Get
    End Property

    ''' <summary>
    ''' Linear interpolation from p1 towards p2. perc is a percentage, where 0 gives p1, 100 gives
    ''' p2 and 115 goes beyond p2. For example, from (60,53) towards (35,10) at 33: X = -25 * 0.33 +
    ''' 60 = 51.75, which rounds to 52, and Y = -43 * 0.33 + 53 = 38.81, which rounds to 39, giving
    ''' (52,39).
    ''' </summary>
    Private Function GetPointOnLine(p1 As Point, p2 As Point, perc As Integer) As Point

        'x value
        Dim px1 As Single = (p2.X - p1.X) * (perc / 100) + p1.X
        Dim py1 As Single = (p2.Y - p1.Y) * (perc / 100) + p1.Y

        ' CInt rounds to the nearest integer, and exact halves go to the even one, so 117.5
        ' becomes 118.
        Return New Point(CInt(px1), CInt(py1))

    End Function
    ''' <summary>
    ''' Draws the spokes and the rings at 33% and 66%, and rebuilds the six 10 x 10 hit boxes around
    ''' points 15% beyond each corner. The hit boxes are rebuilt even when nothing is drawn, so dot
    ''' tooltips keep working with DrawOuterPoints or DrawStructure turned off.
    ''' </summary>
    Private Sub DrawInnerStructure(g As Graphics, mid As Point, points As Point())
        Dim innerRing As New List(Of Point) 'First 33% Points
        Dim outerRing As New List(Of Point) 'Second 66% Points
        Dim outerPoints As New List(Of Point)

        ' Clearing and adding six boxes on each paint keeps exactly six entries in index order,
        ' which OnMouseMove relies on when it reads rects(0) to rects(5).
        _DescriptionRects.Clear()

        For i As Integer = 0 To 5
            innerRing.Add(GetPointOnLine(mid, points(i), 33))
            outerRing.Add(GetPointOnLine(mid, points(i), 66))
            If _DrawInnerStructure Then
                Using pen As New Pen(_InnerStructureColor, _HexagonLineWidth - 2)
                    ' Spokes go in the loop and the rings after it. OnPaint draws the outer
                    ' hexagon after this call, so the outline covers the spoke ends.
                    g.DrawLine(pen, mid, points(i))
                End Using
            End If
            ' With the defaults, corner 2 at (110,53) gives (50 * 1.15 + 60, 53), that is (117.5,
            ' 53), which rounds to (118,53). Its hit box is (113,48,10,10).
            outerPoints.Add(GetPointOnLine(mid, points(i), 100 + 15))
        Next

        For Each Point As Point In outerPoints
            _DescriptionRects.Add(New Rectangle(Point.X - 5, Point.Y - 5, 10, 10))
            If _DrawOuterPoints Then
                Using pen As New Pen(_OuterPointsColor, 2)
                    ' A 1 x 1 ellipse with a 2 px pen gives a dot about 3 px wide, centred on the
                    ' point.
                    g.DrawEllipse(pen, New Rectangle(Point.X - 1, Point.Y - 1, 1, 1))
                End Using
            End If
        Next


        If _DrawInnerStructure Then
            Using pen As New Pen(_InnerStructureColor, _HexagonLineWidth - 2)
                g.DrawPolygon(pen, innerRing.ToArray)
                g.DrawPolygon(pen, outerRing.ToArray)
            End Using
        End If
    End Sub


    ' Repaints when a data set is added or removed. GHexaChartData itself raises no events.
    Private Sub Data_ItemAdded(ByVal sender As Object, ByVal e As GHexaChartDataCollectionEventArgs) Handles _data.ItemAdded
        Invalidate()
    End Sub
    ''' <summary>
    ''' This is raised before the item leaves the collection. Invalidate only queues a paint, and
    ''' that paint runs after the removal has finished.
    ''' </summary>
    Private Sub Data_ItemRemoving(ByVal sender As Object, ByVal e As GHexaChartDataCollectionEventArgs) Handles _data.ItemRemoving
        Invalidate()
    End Sub

    '-----------------------Drawing---------------------------------

    ''' <summary>
    ''' Draws the hexagon with corner 0 at the top left and the others clockwise, its inner
    ''' structure, every data set whose Values is set, and the legend below the hexagon.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = SmoothingMode.HighQuality

        ' The hexagon lies flat: 2 * HexagonSideLength wide, its bounding box HexagonGap from the
        ' top left. With the defaults it spans X 10 to 110 and Y 10 to 96.
        Dim halfHeight As Integer = CInt(_HexagonSideLength * Math.Sqrt(3) / 2)
        Dim mid As New Point(_HexagonGap + _HexagonSideLength, _HexagonGap + halfHeight)
        Dim points(5) As Point
        For i As Integer = 0 To 5
            ' Corner i sits at angle 60i - 120 degrees, and screen Y grows downwards. So i = 0
            ' (-120 degrees) is (35,10) at the top left, i = 2 (0 degrees) is (110,53) at the
            ' right, and i = 5 (180 degrees) is (10,53) at the left.
            Dim angle As Double = (i * 60 - 120) * Math.PI / 180
            points(i) = New Point(mid.X + CInt(_HexagonSideLength * Math.Cos(angle)), mid.Y + CInt(_HexagonSideLength * Math.Sin(angle)))
        Next

        ' Shadows are offset 2 px right and down and drawn before what casts them.
        If _DrawHexagonShadow Then
            Using pen As New Pen(_ShadowColor, _HexagonShadowWidth)
                g.DrawPolygon(pen, points.Select(Function(p) New Point(p.X + 2, p.Y + 2)).ToArray)
            End Using
        End If
        ' Drawn after the shadow and before the outline, so the outline sits on top of both.
        DrawInnerStructure(g, mid, points)
        Using pen As New Pen(_HexagonColor, _HexagonLineWidth)
            g.DrawPolygon(pen, points)
        End Using

        ' Data sets are drawn in collection order, so a later set covers an earlier one. The
        ' translucent default fill keeps the earlier ones visible beneath.
        For Each dat As GHexaChartData In _data
            ' A data set without Values gets no polygon, but it still gets a legend line below.
            If dat.Values Is Nothing Then Continue For
            ' Values(i) is the percentage of the way from the middle to corner i.
            Dim dataPoints(5) As Point
            For i As Integer = 0 To 5
                ' Value 100 reaches corner i, 50 lies halfway along the spoke, values above 100 go
                ' beyond the corner and negative values cross past the middle.
                dataPoints(i) = GetPointOnLine(mid, points(i), dat.Values(i))
            Next
            If _DrawDataShadow Then
                Using pen As New Pen(_ShadowColor, _DataLineWidth)
                    g.DrawPolygon(pen, dataPoints.Select(Function(p) New Point(p.X + 2, p.Y + 2)).ToArray)
                End Using
            End If
            If _DrawFilledData Then
                Dim fill As Brush
                ' Gradient is checked before hatch. The GHexaChartData setters keep the two flags
                ' from both being true, and with neither set the fill is solid.
                If dat.UseGradient Then
                    ' The gradient spans the whole hexagon bounding box, top to bottom. A small
                    ' polygon therefore shows only the colours of its own band, not the full
                    ' range.
                    fill = New LinearGradientBrush(New Rectangle(_HexagonGap, _HexagonGap, 2 * _HexagonSideLength, 2 * halfHeight), dat.FillColor, dat.GradientColor, LinearGradientMode.Vertical)
                ElseIf dat.UseFillStyle Then
                    ' The hatch background is transparent, so only the hatch lines in FillColor
                    ' are painted.
                    fill = New HatchBrush(dat.FillStyle, dat.FillColor, Color.Transparent)
                Else
                    fill = New SolidBrush(dat.FillColor)
                End If
                ' Disposes whichever of the three brushes was chosen.
                Using fill
                    g.FillPolygon(fill, dataPoints)
                End Using
            End If
            If _DrawDataBorders Then
                Using pen As New Pen(dat.BorderColor, _DataLineWidth)
                    g.DrawPolygon(pen, dataPoints)
                End Using
            End If
            If _DrawDataPoints Then
                Using brush As New SolidBrush(dat.PointColor)
                    For Each p As Point In dataPoints
                        ' A 4 x 4 dot centred on the data point.
                        g.FillEllipse(brush, New Rectangle(p.X - 2, p.Y - 2, 4, 4))
                    Next
                End Using
            End If
        Next

        ' One legend line per data set, in Data order, so that OnMouseMove finds Data(i) under
        ' _DataRects(i).
        _DataRects.Clear()
        If _DrawDataNames Then
            ' The legend starts HexagonGap below the hexagon's bottom edge, which is Y 106 with
            ' the defaults. Each line is Font.Height tall.
            Dim entryTop As Integer = mid.Y + halfHeight + _HexagonGap
            For Each dat As GHexaChartData In _data
                ' The extra 12 px holds the 8 x 8 colour box and a 4 px gap before the name. This
                ' rectangle is also the line's hit box.
                Dim entry As New Rectangle(_HexagonGap, entryTop, 12 + g.MeasureString(dat.Name, Font).ToSize.Width, Font.Height)
                ' Centres the 8 px box vertically within the text line.
                Dim box As New Rectangle(entry.X, entry.Y + CInt((entry.Height - 8) / 2), 8, 8)
                Using boxBrush As New SolidBrush(dat.FillColor), boxPen As New Pen(dat.BorderColor), nameBrush As New SolidBrush(ForeColor)
                    g.FillRectangle(boxBrush, box)
                    g.DrawRectangle(boxPen, box)
                    g.DrawString(dat.Name, Font, nameBrush, entry.X + 12, entry.Y)
                End Using
                _DataRects.Add(entry)
                entryTop += entry.Height
            Next
        End If
        ' Raises the Paint event after the chart is drawn, so Paint handlers draw on top of it.
        MyBase.OnPaint(e)
    End Sub


    '-----------------------Mouse Events---------------------------------

    Protected Overrides Sub OnMouseMove(e As MouseEventArgs)
        ' The legend tooltips are inside this block too, so turning ShowPointDescriptions off
        ' disables them as well.
        If _ShowPointDescriptions Then
            ' Uses the boxes from the last paint, so hit testing follows the geometry as it was
            ' last drawn.
            Dim rects As Rectangle() = _DescriptionRects.ToArray
            Dim r As Integer = -1
            ' Dots are only checked while no legend line is hovered, so a legend tooltip is not
            ' hidden by the else branch below.
            If _MouseIsOverDataDesc = -1 Then
                If rects(0).Contains(e.Location) Then
                    r = 0
                ElseIf rects(1).Contains(e.Location) Then
                    r = 1
                ElseIf rects(2).Contains(e.Location) Then
                    r = 2
                ElseIf rects(3).Contains(e.Location) Then
                    r = 3
                ElseIf rects(4).Contains(e.Location) Then
                    r = 4
                ElseIf rects(5).Contains(e.Location) Then
                    r = 5
                Else
                    r = -1
                End If
                If r = -1 Then
                    ' Hide runs on every move that is outside all six boxes.
                    tt.Hide(Me)
                    _ToolTipIsActive = False
                Else
                    ' Shows the text only once on entering a box. Later moves inside the box leave
                    ' the tooltip as it is.
                    If Not _ToolTipIsActive Then 'We show a Point-Description
                        _ToolTipIsActive = True
                        tt.Show(Me._HexagonDescriptions(r), Me)
                    End If
                End If
            End If

            Try
                If _DrawDataNames Then
                    Dim vRects As Rectangle() = _DataRects.ToArray
                    If _MouseIsOverDataDesc = -1 Then
                        'Suchen, ob eine Maus über den Daten-Rects ist.
                        For s As Integer = 0 To vRects.Length - 1
                            If vRects(s).Contains(e.Location) Then
                                _MouseIsOverDataDesc = s
                                If Not _ToolTipIsActive Then
                                    _ToolTipIsActive = True
                                    ' Index s works for Data because OnPaint adds one legend box
                                    ' per data set in Data order.
                                    tt.Show(Me.Data.Item(s).Description, Me)
                                End If
                                Exit For
                            End If
                        Next
                    End If

                    'Verlassen, ob eine Maus NICHT über den Daten-Rects ist.
                    If Not _MouseIsOverDataDesc = -1 Then
                        ' Once the mouse leaves the remembered line, clearing the index lets the
                        ' next move check dots and lines again.
                        If Not vRects(_MouseIsOverDataDesc).Contains(e.Location) Then
                            _MouseIsOverDataDesc = -1
                            tt.Hide(Me)
                            _ToolTipIsActive = False
                        End If
                    End If
                End If
                ' Repaints on every mouse move while ShowPointDescriptions is on.
                Invalidate()
            Catch ex As Exception
            End Try
        End If
        MyBase.OnMouseMove(e)
    End Sub

End Class
