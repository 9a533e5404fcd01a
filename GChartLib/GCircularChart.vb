' Draws a ring chart: a filled inner circle with one concentric ring per data item, each ring
' filled clockwise from the top in proportion to its Value, plus optional labels led out to the
' right. Collection events attach and detach a PropertyChanged handler on each item, and those
' handlers and the appearance setters call Invalidate so that OnPaint redraws from the current
' state. The geometry depends only on ChartGap, InnerCircleSize and the item count, not on the
' control's size.
Imports System.Drawing
Imports System.ComponentModel
Imports System.ComponentModel.Design
Imports System.Windows.Forms
Imports System.Windows.Forms.Design

<Designer(GetType(GCircularChartDesigner)), ToolboxBitmap(GetType(GCircularChart), "GCircularChart.bmp")> _
<DesignerCategory("Code")> _
Public Class GCircularChart
    Inherits Control

    ''' <summary>
    ''' WithEvents lets the Handles clauses wire the collection's events, and because Data is
    ''' read-only this one instance lives as long as the control.
    ''' </summary>
    Private WithEvents _data As GCircularChartDataCollection = New GCircularChartDataCollection
    Private _InnerCircleSize As Integer = 80
    ''' <summary>
    ''' Offset of the inner circle from the top-left corner; the rings share this distance, so it is
    ''' also roughly their total thickness.
    ''' </summary>
    Private _ChartGap As Integer = 40
    Private _InnerCircleColor As Color = Color.Transparent
    Private _CircleColor As Color = Color.WhiteSmoke
    Private _DrawDataNames As Boolean = True

    Public Sub New()

        Me.Size = New Size(250, 250)

        ' OnPaint draws everything into a double buffer in a single pass; ResizeRedraw repaints on
        ' resize even though the drawing ignores the control's size.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.OptimizedDoubleBuffer Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor, True)
        Me.UpdateStyles()
    End Sub

    <Browsable(True), Category("Data"), Description("Alle Daten, die momentan diesem Circularchart zugeordnet sind."), [ReadOnly](True)> _
    Public ReadOnly Property Data() As GCircularChartDataCollection
        Get
            Return _data
        End Get
    End Property

    <Browsable(True), Category("Appearance"), Description("Die Größe des inneren Kreises."), DefaultValue(80)> _
    Public Property InnerCircleSize() As Integer
        Get
            Return _InnerCircleSize
        End Get
        Set(ByVal Value As Integer)
            ' Stores and repaints only on a real change, as the other appearance setters do.
            If _InnerCircleSize <> Value Then
                _InnerCircleSize = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Behavior"), Description("Der Abstand des Diagramms."), DefaultValue(40)> _
    Public Property ChartGap() As Integer
        Get
            Return _ChartGap
        End Get
        Set(ByVal Value As Integer)
            If _ChartGap <> Value Then
                _ChartGap = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Behavior"), Description("Gibt an, ob die Datennamen dargestellt werden sollen."), DefaultValue(True)> _
    Public Property DrawDataNames() As Boolean
        Get
            Return _DrawDataNames
        End Get
        Set(ByVal Value As Boolean)
            If _DrawDataNames <> Value Then
                _DrawDataNames = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Behavior"), Description("Die Farbe des inneren Kreises.")> _
    Public Property InnerCircleColor() As Color
        Get
            Return _InnerCircleColor
        End Get
        Set(ByVal Value As Color)
            If _InnerCircleColor <> Value Then
                _InnerCircleColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    <Browsable(True), Category("Behavior"), Description("Die Farbe der Kreise.")> _
    Public Property CircleColor() As Color
        Get
            Return _CircleColor
        End Get
        Set(ByVal Value As Color)
            If _CircleColor <> Value Then
                _CircleColor = Value
                Me.Invalidate()
            End If
        End Set
    End Property

    ' The chart listens to every item while it is in the collection and repaints on each change.
    Private Sub Data_ItemAdded(ByVal sender As Object, ByVal e As GCircularChartDataCollectionEventArgs) Handles _data.ItemAdded
        AddHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    Private Sub Data_ItemRemoving(ByVal sender As Object, ByVal e As GCircularChartDataCollectionEventArgs) Handles _data.ItemRemoving
        RemoveHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    Private Sub Item_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Invalidate()
    End Sub

    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' Example: ChartGap 40 and InnerCircleSize 80 give an 80 by 80 inner square at (40,40).
        Dim innerLocation As New Point(_ChartGap, _ChartGap)
        Dim innerSize As New Size(_InnerCircleSize, _InnerCircleSize)
        Dim rect As New Rectangle(innerLocation, innerSize)
        Using brush As New SolidBrush(_InnerCircleColor)
            g.FillEllipse(brush, rect)
        End Using

        Dim PointsList As New List(Of Point)
        If Data.Count > 0 Then
            ' The rings split the gap equally, so 4 items in 40 pixels get 10 each; CInt rounds
            ' half to even, so at least twice as many items as gap pixels gives 0.
            Dim lineWidth As Integer = CInt(rect.Y / Data.Count)
            Dim lineHalfWidth As Integer = CInt(lineWidth / 2)
            For i = 0 To Data.Count - 1
                ' Each ring's square grows by lineWidth on every side: in the example, ring 3 is
                ' the square at (10,10) sized 140, and ring 0 traces the inner circle's rim.
                Dim locationLine As New Point(rect.X - lineWidth * i, rect.Y - lineWidth * i)
                Dim sizeAdd As New Size(rect.Width + lineWidth * i + lineWidth * i, rect.Height + lineWidth * i + lineWidth * i)
                ' The label anchor is the top of ring i's path, one pixel right of centre: x = 40
                ' + 40 + 1 = 81 and y = 40 - 10i.
                PointsList.Add(New Point(rect.X + CInt(rect.Width / 2) + 1, rect.Y - lineWidth * i))
                ' Value is read as a percentage of a full turn, so 25 gives 90 degrees and leaves
                ' 270 for the background arc.
                Dim Degree As Single = 3.6 * Data.Item(i).Value
                Dim DegreeInverse As Single = 360 - Degree

                ' The pens are one pixel wider than the ring spacing, so neighbouring rings
                ' overlap by a pixel.
                Using p1 As New Pen(Data.Item(i).FillColor, lineWidth + 1), _
                      p2 As New Pen(_CircleColor, lineWidth + 1)
                    g.SmoothingMode = Drawing2D.SmoothingMode.AntiAlias
                    ' GDI+ sweeps clockwise from three o'clock, so -90 starts the arc at the top;
                    ' the background arc resumes where the value arc stops.
                    g.DrawArc(p1, New Rectangle(locationLine, sizeAdd), -90, Degree)
                    g.DrawArc(p2, New Rectangle(locationLine, sizeAdd), Degree - 90, DegreeInverse)
                End Using
            Next
            If _DrawDataNames = True Then
                Dim Points() As Point = PointsList.ToArray
                For i = 0 To Points.Count - 1
                    Dim size1 As SizeF = g.MeasureString(Data.Item(i).Name, Font)
                    ' All leader lines end at one x just past the outer ring: 81 + 10 * 4 + 40 =
                    ' 161.
                    Dim pointX As Integer = Points(i).X + lineWidth * Data.Count + CInt(_InnerCircleSize / 2)
                    ' Both gradient ends start as LineColor, which gives a solid line unless the
                    ' item asks for a gradient.
                    Using lineGradient As New Drawing2D.LinearGradientBrush(Points(i), New Point(pointX, Points(i).Y), Data.Item(i).LineColor, Data.Item(i).LineColor), _
                          shadowBrush As New SolidBrush(Data.Item(i).ShadowColor), boxBrush As New SolidBrush(Data.Item(i).FillColor), _
                          boxPen As New Pen(Data.Item(i).BoxBorderColor), nameBrush As New SolidBrush(Data.Item(i).NameForeColor)
                        If Data.Item(i).DrawGradientLine = True Then lineGradient.LinearColors = {Data.Item(i).LineColor, Data.Item(i).GradientColor}
                        ' The shadow row sits at the anchor's y, shifted one pixel right, while
                        ' the line is drawn one row above it.
                        If Data.Item(i).DrawLineShadow = True Then g.FillRectangle(shadowBrush, New Rectangle(New Point(Points(i).X + 1, Points(i).Y), New Size(pointX - Points(i).X, 1)))
                        g.FillRectangle(lineGradient, New Rectangle(New Point(Points(i).X, Points(i).Y - 1), New Size(pointX - Points(i).X, 1)))

                        If Data.Item(i).DrawColorBox = True Then
                            ' The box starts 5 pixels past the line end; with BoxSize 5 its top is
                            ' y - 3, because CInt(2.5) gives 2.
                            g.FillRectangle(boxBrush, New Rectangle(pointX + 5, Points(i).Y - CInt(Data.Item(i).BoxSize / 2) - 1, Data.Item(i).BoxSize, Data.Item(i).BoxSize))
                            g.DrawRectangle(boxPen, New Rectangle(pointX + 5, Points(i).Y - CInt(Data.Item(i).BoxSize / 2) - 1, Data.Item(i).BoxSize, Data.Item(i).BoxSize))
                            ' Shadow text is drawn first, one pixel right and down, so the name
                            ' covers it; both are centred on the anchor by half the measured
                            ' height.
                            If Data.Item(i).DrawTextShadow = True Then g.DrawString(Data.Item(i).Name, Font, shadowBrush, New Point(pointX + 5 + Data.Item(i).BoxSize + 5, Points(i).Y - CInt(size1.Height / 2) + 1))
                            g.DrawString(Data.Item(i).Name, Font, nameBrush, New Point(pointX + 5 + Data.Item(i).BoxSize + 4, Points(i).Y - CInt(size1.Height / 2)))

                        Else
                            If Data.Item(i).DrawTextShadow = True Then g.DrawString(Data.Item(i).Name, Font, shadowBrush, New Point(pointX + 5, Points(i).Y - CInt(size1.Height / 2) + 1))
                            g.DrawString(Data.Item(i).Name, Font, nameBrush, New Point(pointX + 4, Points(i).Y - CInt(size1.Height / 2)))
                        End If
                    End Using
                Next
            End If
        End If

        MyBase.OnPaint(e)
    End Sub

End Class
