Imports System.ComponentModel
Imports System.Drawing.Drawing2D

''' <summary>
''' Stellt eine Werteliste als Linien- oder Balkengraph dar und beschriftet den Wert unter der Maus.
''' </summary>
<DesignerCategory("Code")> _
Public Class GGraph
    Inherits Control

    ''' <summary>
    ''' Line joins the values and fills the area below them. Bar gives each value its own equal
    ''' slice of the width. With exactly one value, both styles draw the same horizontal line.
    ''' </summary>
    Public Enum GraphStyles
        Line
        Bar
    End Enum

    ''' <summary>
    ''' Starts as an empty array, so painting and mouse handling see zero values rather than Nothing
    ''' until Values is set.
    ''' </summary>
    Private _Values As Single() = New Single(-1) {}
    Private _GraphStyle As GraphStyles = GraphStyles.Line
    Private _OverrideMax As Boolean = False
    Private _OverrideMin As Boolean = False
    ''' <summary>
    ''' The fixed top of the scale, read only while _OverrideMax is True. The field keeps its value
    ''' when the flag is switched off.
    ''' </summary>
    Private _OverrideMaxValue As Single = 100
    Private _OverrideMinValue As Single = 0
    Private _BorderColor As Color = Color.Gray
    ''' <summary>
    ''' Alpha 35 keeps the fill under bars and below the line translucent, so grid lines drawn
    ''' earlier still show through.
    ''' </summary>
    Private _GraphFillColor As Color = Color.FromArgb(35, 152, 207, 249)
    Private _GraphLineColor As Color = Color.FromArgb(0, 122, 204)
    Private _HorizontalLineColor As Color = Color.FromArgb(238, 238, 238)
    Private _VerticalLineColor As Color = Color.FromArgb(238, 238, 238)
    Private _SingleLineGraphColor As Color = Color.FromArgb(0, 122, 204)
    ''' <summary>
    ''' Also alpha 35, so the hover line drawn over a vertical grid line blends with it instead of
    ''' hiding it.
    ''' </summary>
    Private _HoverLineColor As Color = Color.FromArgb(35, 0, 122, 204)
    Private _HoverBorderColor As Color = Color.FromArgb(0, 122, 204)
    Private _HoverFillColor As Color = Color.White
    Private _HoverLabelBorderColor As Color = Color.DarkGray
    Private _HoverLabelFillColor As Color = Color.White
    Private _HoverLabelForeColor As Color = Color.Gray
    Private _HoverLabelShadowColor As Color = Color.FromArgb(35, 0, 0, 0)
    ''' <summary>
    ''' Index of the value under the mouse, or -1 while the mouse is outside the graph.
    ''' </summary>
    Private _HoverIndex As Integer = -1

    ''' <summary>
    ''' Every position is computed from Width and Height on each paint, so ResizeRedraw is needed to
    ''' repaint after a resize. Double buffering avoids flicker while the hover mark follows the
    ''' mouse.
    ''' </summary>
    Public Sub New()
        Me.Size = New Size(250, 150)
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        ' UpdateStyles applies the flags set above to the existing window styles.
        Me.UpdateStyles()
    End Sub

    <Browsable(True), Category("Data"), Description("Alle Werte, die momentan diesem Graphen zugeordnet sind.")> _
    Public Property Values() As Single()
        Get
            Return _Values
        End Get
        Set(ByVal Value As Single())
            ' The array is stored as given, not copied, so later changes to its elements show only
            ' after the next repaint. The hover index is kept and checked against the new length
            ' in OnPaint.
            _Values = Value
            Me.Invalidate()
        End Set
    End Property

    ''' <summary>
    ''' Hängt einen Wert an das Ende des Graphen an.
    ''' </summary>
    Public Sub AddValue(ByVal value As Single)
        ' Array.Resize allocates a new array one element longer and copies the old values. Each
        ' call therefore costs time in proportion to the count, and an array fetched earlier from
        ' Values does not see the addition.
        Array.Resize(_Values, _Values.Length + 1)
        _Values(_Values.Length - 1) = value
        Me.Invalidate()
    End Sub

    <Browsable(True), Category("Appearance"), Description("Die Darstellungsart des Graphen."), DefaultValue(GraphStyles.Line)> _
    Public Property GraphStyle() As GraphStyles
        Get
            Return _GraphStyle
        End Get
        Set(ByVal Value As GraphStyles)
            ' Like every setter below, it repaints only when the value actually changes.
            If _GraphStyle <> Value Then
                _GraphStyle = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, ValuePoint uses OverrideMaxValue as the top of the scale. Values above it are
    ''' placed above the control's top edge.
    ''' </summary>
    <Browsable(True), Category("Behavior"), Description("Gibt an, ob 'OverrideMaxValue' statt des größten Wertes das Maximum ist."), DefaultValue(False)> _
    Public Property OverrideMax() As Boolean
        Get
            Return _OverrideMax
        End Get
        Set(ByVal Value As Boolean)
            If _OverrideMax <> Value Then
                _OverrideMax = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When True, the bottom of the scale is OverrideMinValue, and values below it fall beneath the
    ''' bottom edge.
    ''' </summary>
    <Browsable(True), Category("Behavior"), Description("Gibt an, ob 'OverrideMinValue' statt des kleinsten Wertes das Minimum ist."), DefaultValue(False)> _
    Public Property OverrideMin() As Boolean
        Get
            Return _OverrideMin
        End Get
        Set(ByVal Value As Boolean)
            If _OverrideMin <> Value Then
                _OverrideMin = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' The DefaultValue matches the field initializer, so the designer leaves the value out of
    ''' generated code until it is changed.
    ''' </summary>
    <Browsable(True), Category("Behavior"), Description("Das feste Maximum, wenn 'OverrideMax' gesetzt ist."), DefaultValue(100.0F)> _
    Public Property OverrideMaxValue() As Single
        Get
            Return _OverrideMaxValue
        End Get
        Set(ByVal Value As Single)
            If _OverrideMaxValue <> Value Then
                _OverrideMaxValue = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Behavior"), Description("Das feste Minimum, wenn 'OverrideMin' gesetzt ist."), DefaultValue(0.0F)> _
    Public Property OverrideMinValue() As Single
        Get
            Return _OverrideMinValue
        End Get
        Set(ByVal Value As Single)
            If _OverrideMinValue <> Value Then
                _OverrideMinValue = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Farbe der Umrandung.")> _
    Public Property BorderColor() As Color
        Get
            Return _BorderColor
        End Get
        Set(ByVal Value As Color)
            If _BorderColor <> Value Then
                _BorderColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Füllfarbe des Graphen.")> _
    Public Property GraphFillColor() As Color
        Get
            Return _GraphFillColor
        End Get
        Set(ByVal Value As Color)
            If _GraphFillColor <> Value Then
                _GraphFillColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Linienfarbe des Graphen.")> _
    Public Property GraphLineColor() As Color
        Get
            Return _GraphLineColor
        End Get
        Set(ByVal Value As Color)
            If _GraphLineColor <> Value Then
                _GraphLineColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Farbe der horizontalen Linien.")> _
    Public Property HorizontalLineColor() As Color
        Get
            Return _HorizontalLineColor
        End Get
        Set(ByVal Value As Color)
            If _HorizontalLineColor <> Value Then
                _HorizontalLineColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Farbe der vertikalen Linien.")> _
    Public Property VerticalLineColor() As Color
        Get
            Return _VerticalLineColor
        End Get
        Set(ByVal Value As Color)
            If _VerticalLineColor <> Value Then
                _VerticalLineColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Used only when Values holds exactly one value, for the line drawn across the full width.
    ''' </summary>
    <Browsable(True), Category("Appearance"), Description("Die Farbe der Linie, wenn der Graph nur einen Wert enthält.")> _
    Public Property SingleLineGraphColor() As Color
        Get
            Return _SingleLineGraphColor
        End Get
        Set(ByVal Value As Color)
            If _SingleLineGraphColor <> Value Then
                _SingleLineGraphColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Farbe der Linie durch den Wert unter der Maus.")> _
    Public Property HoverLineColor() As Color
        Get
            Return _HoverLineColor
        End Get
        Set(ByVal Value As Color)
            If _HoverLineColor <> Value Then
                _HoverLineColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Umrandungsfarbe des Punktes unter der Maus.")> _
    Public Property HoverBorderColor() As Color
        Get
            Return _HoverBorderColor
        End Get
        Set(ByVal Value As Color)
            If _HoverBorderColor <> Value Then
                _HoverBorderColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Füllfarbe des Punktes unter der Maus.")> _
    Public Property HoverFillColor() As Color
        Get
            Return _HoverFillColor
        End Get
        Set(ByVal Value As Color)
            If _HoverFillColor <> Value Then
                _HoverFillColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Umrandungsfarbe der Wertebeschriftung.")> _
    Public Property HoverLabelBorderColor() As Color
        Get
            Return _HoverLabelBorderColor
        End Get
        Set(ByVal Value As Color)
            If _HoverLabelBorderColor <> Value Then
                _HoverLabelBorderColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Hintergrundfarbe der Wertebeschriftung.")> _
    Public Property HoverLabelFillColor() As Color
        Get
            Return _HoverLabelFillColor
        End Get
        Set(ByVal Value As Color)
            If _HoverLabelFillColor <> Value Then
                _HoverLabelFillColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Schriftfarbe der Wertebeschriftung.")> _
    Public Property HoverLabelForeColor() As Color
        Get
            Return _HoverLabelForeColor
        End Get
        Set(ByVal Value As Color)
            If _HoverLabelForeColor <> Value Then
                _HoverLabelForeColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Farbe des Schattens der Wertebeschriftung.")> _
    Public Property HoverLabelShadowColor() As Color
        Get
            Return _HoverLabelShadowColor
        End Get
        Set(ByVal Value As Color)
            If _HoverLabelShadowColor <> Value Then
                _HoverLabelShadowColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Where value i stands: evenly spread from the left to the right edge for Line, in the middle
    ''' of its bar for Bar. Y runs from the scale's top at 0 to its bottom at Height - 1.
    ''' </summary>
    Private Function ValuePoint(ByVal index As Integer) As Point
        ' Mid-width is kept only in Line style with a single value, where there is no span to
        ' spread over.
        Dim x As Integer = CInt(Width / 2)
        If _GraphStyle = GraphStyles.Bar Then
            ' Bar puts the value at the centre of the index-th of n equal slices. Width 250 with 3
            ' values puts index 2 at 2.5 * 250 / 3 = 208.3, so x 208.
            x = CInt((index + 0.5) * Width / _Values.Length)
        ElseIf _Values.Length > 1 Then
            ' Line puts the first value at x 0 and the last at Width - 1. Width 250 with 5 values
            ' puts index 1 at 249 / 4 = 62.25, so x 62.
            x = CInt(index * (Width - 1) / (_Values.Length - 1))
        End If
        ' Unless both overrides are set, each call scans all values for the maximum and minimum.
        ' Callers only pass indexes of existing values, so Max and Min never see an empty array.
        Dim top As Single = If(_OverrideMax, _OverrideMaxValue, _Values.Max)
        Dim bottom As Single = If(_OverrideMin, _OverrideMinValue, _Values.Min)
        ' A scale without range puts every value at mid-height.
        If top = bottom Then Return New Point(x, CInt(Height / 2))
        ' Example: Height 150, scale 10 to 30 and value 20 give 149 * 10 / 20 = 74.5, which CInt
        ' rounds to the even 74.
        Return New Point(x, CInt((Height - 1) * (top - _Values(index)) / (top - bottom)))
    End Function

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.HighQuality
        ' The whole surface is redrawn each time, so nothing from an earlier frame remains.
        g.Clear(BackColor)

        ' Five even steps of the scale.
        Using pen As New Pen(_HorizontalLineColor)
            ' Only the four inner lines are drawn, because the top and bottom of the scale
            ' coincide with the border. Height 150 gives y 30, 60, 89 and 119.
            For i As Integer = 1 To 4
                Dim y As Integer = CInt(i * (Height - 1) / 5)
                g.DrawLine(pen, 0, y, Width, y)
            Next
        End Using
        ' Computed once per paint and shared by the grid, the graph and the hover mark, so all
        ' three agree on each value's position.
        Dim points As Point() = Enumerable.Range(0, _Values.Length).Select(Function(i) ValuePoint(i)).ToArray
        Using pen As New Pen(_VerticalLineColor)
            For Each p In points
                ' One vertical grid line per value, through the same x the value is drawn at.
                g.DrawLine(pen, p.X, 0, p.X, Height)
            Next
        End Using

        ' A single value gets a line instead of a bar or area. Without overrides its scale has no
        ' range, so the line sits at mid-height.
        If points.Length = 1 Then
            Using pen As New Pen(_SingleLineGraphColor, 2)
                g.DrawLine(pen, 0, points(0).Y, Width, points(0).Y)
            End Using
        ElseIf points.Length > 1 Then
            If _GraphStyle = GraphStyles.Bar Then
                Using brush As New SolidBrush(_GraphFillColor), pen As New Pen(_GraphLineColor)
                    For i As Integer = 0 To points.Length - 1
                        ' Each bar fills its share of the width, less a gap on either side.
                        Dim left As Integer = CInt(i * Width / points.Length)
                        Dim right As Integer = CInt((i + 1) * Width / points.Length)
                        ' The rectangle starts 1 px in and is 3 px narrower than its slice;
                        ' DrawRectangle paints one pixel past the width, so neighbouring outlines
                        ' stay apart. Width 250 with 2 values gives slice 0 to 125 and a bar from
                        ' x 1, 122 wide. A value at the scale's bottom gets a bar of zero height.
                        Dim bar As New Rectangle(left + 1, points(i).Y, right - left - 3, Height - 1 - points(i).Y)
                        g.FillRectangle(brush, bar)
                        g.DrawRectangle(pen, bar)
                    Next
                End Using
            Else
                Dim area As New List(Of Point)(points)
                ' The polygon follows the value points, drops to the bottom row at the last x and
                ' returns along the bottom to the first x, so only the area below the line is
                ' filled.
                area.Add(New Point(points(points.Length - 1).X, Height - 1))
                area.Add(New Point(points(0).X, Height - 1))
                Using brush As New SolidBrush(_GraphFillColor), pen As New Pen(_GraphLineColor, 2)
                    g.FillPolygon(brush, area.ToArray)
                    ' The line is drawn after the fill so the fill cannot cover it.
                    g.DrawLines(pen, points)
                End Using
            End If
        End If

        ' The bounds check is needed because Values can be replaced by a shorter array while the
        ' hover index still points past its end.
        If _HoverIndex >= 0 AndAlso _HoverIndex < points.Length Then
            Dim p As Point = points(_HoverIndex)
            Using linePen As New Pen(_HoverLineColor), fillBrush As New SolidBrush(_HoverFillColor), borderPen As New Pen(_HoverBorderColor)
                g.DrawLine(linePen, p.X, 0, p.X, Height)
                ' A 6 px circle centred on the point. The fill comes first so the border stays
                ' visible.
                g.FillEllipse(fillBrush, p.X - 3, p.Y - 3, 6, 6)
                g.DrawEllipse(borderPen, p.X - 3, p.Y - 3, 6, 6)
            End Using
            ' The label stands above and right of the point, moved back inside the control with
            ' room for its shadow.
            Dim text As String = _Values(_HoverIndex).ToString
            Dim size As Size = g.MeasureString(text, Font).ToSize + New Size(4, 2)
            ' The label starts 6 px right of and 6 px above the point. It is pulled left or up to
            ' leave 3 px for the 2 px shadow and the border, then held at 0 or more. Example:
            ' point (200, 10), Width 250, Height 150, label 30 by 18 give x = Min(206, 217) = 206
            ' and y = Max(0, Min(-14, 129)) = 0.
            Dim label As New Rectangle(Math.Max(0, Math.Min(p.X + 6, Width - size.Width - 3)), Math.Max(0, Math.Min(p.Y - size.Height - 6, Height - size.Height - 3)), size.Width, size.Height)
            Using shadowBrush As New SolidBrush(_HoverLabelShadowColor), fillBrush As New SolidBrush(_HoverLabelFillColor),
                  borderPen As New Pen(_HoverLabelBorderColor), textBrush As New SolidBrush(_HoverLabelForeColor)
                ' The shadow is the label's rectangle moved 2 px right and down. It is painted
                ' first so the label covers all of it but the offset edge.
                g.FillRectangle(shadowBrush, New Rectangle(label.X + 2, label.Y + 2, label.Width, label.Height))
                g.FillRectangle(fillBrush, label)
                g.DrawRectangle(borderPen, label)
                g.DrawString(text, Font, textBrush, label.X + 2, label.Y + 1)
            End Using
        End If

        ' The border is drawn after everything else, so bars, lines and the label cannot cover the
        ' frame.
        Using pen As New Pen(_BorderColor)
            g.DrawRectangle(pen, 0, 0, Width - 1, Height - 1)
        End Using
        ' Calling the base last raises the Paint event after the graph is drawn, so handlers draw
        ' on top of it.
        MyBase.OnPaint(e)
    End Sub

    ''' <summary>
    ''' Marks the value nearest to the mouse, which in Bar style is the bar under it.
    ''' </summary>
    Protected Overrides Sub OnMouseMove(ByVal e As MouseEventArgs)
        Dim index As Integer = -1
        If _Values.Length > 0 Then
            ' The value whose x is nearest the mouse wins. OrderBy is stable, so a tie goes to the
            ' lower index. In Bar style the nearest centre is the bar whose slice holds the mouse.
            index = Enumerable.Range(0, _Values.Length).OrderBy(Function(i) Math.Abs(ValuePoint(i).X - e.X)).First
        End If
        ' Repainting only on a change means mouse moves within one value do not redraw the
        ' control.
        If _HoverIndex <> index Then
            _HoverIndex = index
            Me.Invalidate()
        End If
        MyBase.OnMouseMove(e)
    End Sub

    Protected Overrides Sub OnMouseLeave(ByVal e As EventArgs)
        ' Setting -1 hides the hover line, dot and label on the next paint.
        _HoverIndex = -1
        Me.Invalidate()
        MyBase.OnMouseLeave(e)
    End Sub

End Class
