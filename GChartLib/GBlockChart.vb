' Draws a stack of three-dimensional blocks, one per data item, from the bottom of the control
' upward. Each appearance property stores its value and invalidates the control. OnPaint then
' calls DrawBlockChart, which sizes each block either as its share of the summed values or against
' a fixed minimum and maximum. The data collection's add and remove events hook and unhook each
' item's PropertyChanged, so a value change also repaints. Labels are placed at anchor points
' gathered while the blocks are drawn, and each anchor is matched back to its item by index.
Imports System.Drawing.Drawing2D, System.ComponentModel, System.Drawing.Design

''' <summary>
''' The attached designer hides the background, border, right-to-left and text properties in the
''' Properties window.
''' </summary>
<ToolboxBitmap(GetType(GBlockChart), "GBlockChart.bmp"), DesignerCategory("Code"), Designer(GetType(GBlockChartDesigner))>
Public Class GBlockChart
    Inherits Control

#Region "Properties"

    ''' <summary>
    ''' Created with the control and exposed read-only, so callers change its contents but never
    ''' replace it; WithEvents lets the handlers below subscribe to its events.
    ''' </summary>
    Private WithEvents _data As GBlockChartDataCollection = New GBlockChartDataCollection
    <Category("Data"), Description("Alle Daten, die momentan diesem BlockChart zugeordnet sind. "), [ReadOnly](True), Browsable(True)>
    Public ReadOnly Property Data As GBlockChartDataCollection
        Get
            Return _data
        End Get
    End Property

    ''' <summary>
    ''' When true, block heights follow each value's share of the sum of all values; when false,
    ''' they are scaled between NotAjustedValueMinimum and NotAjustedValueMaximum.
    ''' </summary>
    Private _AdjustTotalValue As Boolean = True
    <DefaultValue(True), Description("Gibt an, ob das insgesamte Maximum an die Größe des Controls angepasst werden soll."), Browsable(True), Category("Appearance")>
    Public Property AdjustTotalValue As Boolean
        Get
            Return _AdjustTotalValue
        End Get
        Set(value As Boolean)
            ' Invalidate only runs when the value actually changes, so setting the same value does
            ' not repaint; the other setters in these regions follow the same pattern.
            If Not _AdjustTotalValue = value Then
                _AdjustTotalValue = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Vertical depth of each block's top face in pixels; half of it, rounded by CInt, shifts the
    ''' face corners up and down.
    ''' </summary>
    Private _BlockPerspectiveOffset As Integer = 15
    <DefaultValue(15), Description("Der Offset-Wert für die Perspektive."), Browsable(True), Category("Appearance")>
    Public Property BlockPerspectiveOffset As Integer
        Get
            Return _BlockPerspectiveOffset
        End Get
        Set(value As Integer)
            If Not _BlockPerspectiveOffset = value Then
                _BlockPerspectiveOffset = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each block reserves this many pixels from the available height and also adds it to the step
    ''' before the next block.
    ''' </summary>
    Private _BlockDistance As Integer = 10
    <DefaultValue(10), Description("Der Abstand zwischen den einzelnen Blöcken."), Browsable(True), Category("Appearance")>
    Public Property BlockDistance As Integer
        Get
            Return _BlockDistance
        End Get
        Set(value As Integer)
            If Not _BlockDistance = value Then
                _BlockDistance = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Together with the minimum, defines the value range that maps onto the available height when
    ''' AdjustTotalValue is false.
    ''' </summary>
    Private _NotAjustedValueMaximum As Integer = 100
    <DefaultValue(100), Description("Der Maximalwert wenn das insgesamte Maximum nicht angepasst ist."), Browsable(True), Category("Behavior")>
    Public Property NotAjustedValueMaximum As Integer
        Get
            Return _NotAjustedValueMaximum
        End Get
        Set(value As Integer)
            If Not _NotAjustedValueMaximum = value Then
                _NotAjustedValueMaximum = value
                Invalidate()
            End If
        End Set
    End Property

    Private _NotAjustedValueMinimum As Integer = 0
    <DefaultValue(0), Description("Der Minimalwert wenn das insgesamte Maximum nicht angepasst ist."), Browsable(True), Category("Behavior")>
    Public Property NotAjustedValueMinimum As Integer
        Get
            Return _NotAjustedValueMinimum
        End Get
        Set(value As Integer)
            If Not _NotAjustedValueMinimum = value Then
                _NotAjustedValueMinimum = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' When false, blocks stretch to the control width and data names are not drawn.
    ''' </summary>
    Private _UseFixedBlockWidth As Boolean = True
    <DefaultValue(True), Description("Gibt an, ob eine fixe oder variable Blockbreite verwendet werden soll."), Browsable(True), Category("Appearance")>
    Public Property UseFixedBlockWidth As Boolean
        Get
            Return _UseFixedBlockWidth
        End Get
        Set(value As Boolean)
            If Not _UseFixedBlockWidth = value Then
                _UseFixedBlockWidth = value
                Invalidate()
            End If
        End Set
    End Property

    Private _BlockWidth As Integer = 65
    <DefaultValue(65), Description("Die Breite der Blöcke. Wird nur dargestellt wenn 'UseFixedBlockWidth = True' ist."), Browsable(True), Category("Appearance")>
    Public Property BlockWidth As Integer
        Get
            Return _BlockWidth
        End Get
        Set(value As Integer)
            If Not _BlockWidth = value Then
                _BlockWidth = value
                Invalidate()
            End If
        End Set
    End Property
#End Region

#Region "Data Display"

    Private _DrawDataNames As Boolean = False
    <DefaultValue(False), Description("Gibt an, ob die Namen der Daten dargestellt werden sollen. Wird nur dargestellt wenn 'UseFixedBlockWidth = True' ist."), Browsable(True), Category("Appearance")>
    Public Property DrawDataNames As Boolean
        Get
            Return _DrawDataNames
        End Get
        Set(value As Boolean)
            If Not _DrawDataNames = value Then
                _DrawDataNames = value
                Invalidate()
            End If
        End Set
    End Property

    Private _DrawDataLines As Boolean = False
    <DefaultValue(False), Description("Gibt an, ob eine Linie zu den Namen der Daten gezeichnet werden soll."), Browsable(True), Category("Appearance")>
    Public Property DrawDataLines As Boolean
        Get
            Return _DrawDataLines
        End Get
        Set(value As Boolean)
            If Not _DrawDataLines = value Then
                _DrawDataLines = value
                Invalidate()
            End If
        End Set
    End Property

    Private _DrawDataNamesShadow As Boolean = False
    <DefaultValue(False), Description("Gibt an, ob ein Schlagschatten für die Datennamen gezeichnet werden soll."), Browsable(True), Category("Appearance")>
    Public Property DrawDataNamesShadow As Boolean
        Get
            Return _DrawDataNamesShadow
        End Get
        Set(value As Boolean)
            If Not _DrawDataNamesShadow = value Then
                _DrawDataNamesShadow = value
                Invalidate()
            End If
        End Set
    End Property

    Private _DrawDataNamesBoxes As Boolean = True
    <DefaultValue(True), Description("Gibt an, ob Boxen für die einzelnen Datennamen gezeichnet werden sollen."), Browsable(True), Category("Appearance")>
    Public Property DrawDataNamesBoxes As Boolean
        Get
            Return _DrawDataNamesBoxes
        End Get
        Set(value As Boolean)
            If Not _DrawDataNamesBoxes = value Then
                _DrawDataNamesBoxes = value
                Invalidate()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Side length in pixels of the coloured square before each data name; no property exposes it.
    ''' </summary>
    Private _DataNamesBoxLength As Integer = 5

    ''' <summary>
    ''' Alpha 50 makes the default line a faint, translucent gray.
    ''' </summary>
    Public _DataLineColor As Color = Color.FromArgb(50, Color.Gray)
    <Description("Die Farbe der Datenlinien."), Browsable(True), Category("Appearance")>
    Public Property DataLineColor As Color
        Get
            Return _DataLineColor
        End Get
        Set(value As Color)
            ' Unlike the setters above, the colour setters repaint even when the colour is
            ' unchanged.
            _DataLineColor = value
            Invalidate()
        End Set
    End Property

    Public _DataNamesBoxBorderColor As Color = Color.FromArgb(50, Color.Gray)
    <Description("Die Farbe der Umrandung der Datenboxen."), Browsable(True), Category("Appearance")>
    Public Property DataNamesBoxBorderColor As Color
        Get
            Return _DataNamesBoxBorderColor
        End Get
        Set(value As Color)
            _DataNamesBoxBorderColor = value
            Invalidate()
        End Set
    End Property

    Public _DateNamesShadowColor As Color = Color.FromArgb(50, Color.Black)
    <Description("Die Farbe des Schlagschattens der Datennamen."), Browsable(True), Category("Appearance")>
    Public Property DateNamesShadowColor As Color
        Get
            Return _DateNamesShadowColor
        End Get
        Set(value As Color)
            _DateNamesShadowColor = value
            Invalidate()
        End Set
    End Property

#End Region

#Region "Drawing"

    ''' <summary>
    ''' The default size is 185 by 165. ResizeRedraw is needed because the layout depends on Width
    ''' and Height, the double-buffering styles paint off-screen to avoid flicker, and UpdateStyles
    ''' applies the styles at once.
    ''' </summary>
    Public Sub New()
        Size = New Size(185, 165)
        SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or _
                ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer Or _
                ControlStyles.SupportsTransparentBackColor, True)
        UpdateStyles()
    End Sub

    ''' <summary>
    ''' Adds Offset to each RGB channel, turns negative results positive and caps each channel at
    ''' 255; alpha is dropped, so the result is opaque. Example: the default fill (54, 116, 178)
    ''' with -50 gives (4, 66, 128), and a red of 20 gives -30, which becomes 30.
    ''' </summary>
    Private Function SetShade(InputColor As Color, Offset As Integer) As Color
        Dim red = InputColor.R + Offset
        Dim green = InputColor.G + Offset
        Dim blue = InputColor.B + Offset
        If red < 0 Then red *= -1
        If green < 0 Then green *= -1
        If blue < 0 Then blue *= -1
        Return Color.FromArgb(Math.Min(255, red), Math.Min(255, green), Math.Min(255, blue))
    End Function

    ''' <summary>
    ''' Interpolates linearly from p1 toward p2, with perc as a percentage. The / operator divides
    ''' in floating point, and CInt rounds the result. Example: (52, 100) to (32, 140) at 50 gives
    ''' (42, 120).
    ''' </summary>
    Private Function GetPointOnLine(p1 As Point, p2 As Point, perc As Integer) As Point
        Dim swk As Single = (p2.X - p1.X) * (perc / 100) + p1.X
        Dim shk As Single = (p2.Y - p1.Y) * (perc / 100) + p1.Y
        Return New Point(CInt(swk), CInt(shk))
    End Function

    Private Sub DrawBlockChart(g As Graphics)
        ' Without a fixed block width the blocks take the control width; BlockWidth stays as set.
        Dim CurrentBlockWidth As Integer = If(_UseFixedBlockWidth, _BlockWidth, Width)
        ' Starting at 1 puts the bottom corner of the first block at Height - 1, the last pixel
        ' row inside the control.
        Dim CurrentHeight As Integer = 1
        Dim AvailableHeight As Integer = Height
        Dim PerspectiveHeight As Integer = _BlockPerspectiveOffset
        Dim Distance As Integer = _BlockDistance
        ' CInt rounds halves to even, so the default width 65 gives HalfWidth 32 and
        ' PerspectiveWidth 13. The front edge runs down the middle, and the side edges sit a fifth
        ' of the width in from each side.
        Dim HalfWidth As Integer = CInt(CurrentBlockWidth / 2)
        Dim PerspectiveWidth As Integer = CInt(CurrentBlockWidth / 5)

        Dim NewTotalValue As Single
        ' One BlockDistance is reserved per item; for example, height 165 with two items leaves
        ' 145 for the blocks themselves.
        AvailableHeight -= (_BlockDistance * Data.Count)
        ' The sum is only needed for proportional sizing.
        If _AdjustTotalValue Then
            For i As Integer = 0 To Data.Count - 1
                NewTotalValue += Data(i).Value
            Next
        End If
        ' Filled in Data order, so index i later pairs each anchor with Data(i).
        Dim DataNamesPoints As New List(Of Point)

        g.SmoothingMode = SmoothingMode.HighQuality
        For Each dat In Data
            Dim Block As Integer = 0
            If _AdjustTotalValue Then
                ' Example: AvailableHeight 145 and values 10 and 30 give blocks of 36 and 109
                ' (108.75 rounded). A total of zero leaves every block at 0.
                If NewTotalValue <> 0 Then Block = AvailableHeight * (dat.Value / NewTotalValue)
            Else
                ' The multiply happens before the integer division, which keeps precision.
                ' Example: 145 * 50 \ 100 = 72. A range of zero leaves every block at 0.
                If _NotAjustedValueMaximum <> _NotAjustedValueMinimum Then Block = AvailableHeight * (dat.Value - _NotAjustedValueMinimum) \ (_NotAjustedValueMaximum - _NotAjustedValueMinimum)
            End If
            ' The left face runs from the bottom front corner out to the left edge and up by
            ' Block.
            Dim p() As Point = {New Point(HalfWidth, Me.Height - CurrentHeight),
                                New Point(PerspectiveWidth, Me.Height - (CurrentHeight + CInt(PerspectiveHeight / 2))),
                                New Point(PerspectiveWidth, Me.Height - (CurrentHeight + Block)),
                                New Point(HalfWidth, Me.Height - (CurrentHeight + Block - CInt(PerspectiveHeight / 2)))}
            ' The left face gets the darkest shade (-50), the right face a lighter one (-30), and
            ' the top face the item's own colour.
            Dim fill As Color = SetShade(dat.FillColor, -50)
            Using pen As New Pen(fill), brush As New SolidBrush(fill)
                g.DrawPolygon(pen, p)
                g.FillPolygon(brush, p)
            End Using
            ' The right face is the left face mirrored around HalfWidth.
            p = New Point() {New Point(HalfWidth, Me.Height - CurrentHeight),
                            New Point(CurrentBlockWidth - PerspectiveWidth, Me.Height - (CurrentHeight + CInt(PerspectiveHeight / 2))),
                            New Point(CurrentBlockWidth - PerspectiveWidth, Me.Height - (CurrentHeight + Block)),
                            New Point(HalfWidth, Me.Height - (CurrentHeight + Block) - CInt(PerspectiveHeight / 2))}
            fill = SetShade(dat.FillColor, -30)
            Using pen As New Pen(fill), brush As New SolidBrush(fill)
                g.DrawPolygon(pen, p)
                g.FillPolygon(brush, p)
            End Using
            ' The top face is a diamond: its front and back corners lie half the perspective depth
            ' below and above the block top, and its side corners sit at the top of the side
            ' edges.
            p = New Point() {New Point(HalfWidth, Me.Height - (CurrentHeight + Block - CInt(PerspectiveHeight / 2))),
                            New Point(PerspectiveWidth, Me.Height - (CurrentHeight + Block)),
                            New Point(HalfWidth, Me.Height - (CurrentHeight + Block + CInt(PerspectiveHeight / 2))),
                            New Point(CurrentBlockWidth - PerspectiveWidth, Me.Height - (CurrentHeight + Block))}
            ' The label anchor is the midpoint of the right face's diagonal, from its upper outer
            ' corner to the bottom front corner.
            DataNamesPoints.Add(GetPointOnLine(New Point(CurrentBlockWidth - PerspectiveWidth, Me.Height - (CurrentHeight + Block)), New Point(HalfWidth, Me.Height - CurrentHeight), 50))
            fill = dat.FillColor
            Using pen As New Pen(fill), brush As New SolidBrush(fill)
                ' The top face is drawn last and outlined after filling, so its full edge stays
                ' over the side faces.
                g.FillPolygon(brush, p)
                g.DrawPolygon(pen, p)
            End Using
            ' With the defaults the step is Block + 2, since 10 - CInt(7.5) = 10 - 8; a 36-pixel
            ' block moves CurrentHeight from 1 to 39.
            CurrentHeight += Block + Distance - CInt(PerspectiveHeight / 2)
        Next
        If _DrawDataNames Then
            If _UseFixedBlockWidth Then
                Dim NamesPoints As Point() = DataNamesPoints.ToArray
                ' NamesPoints has one entry per drawn block, so Data(i) is the matching item.
                For i As Integer = 0 To NamesPoints.Count - 1
                    Dim nameSize As SizeF = g.MeasureString(Data(i).Name, Font)
                    If _DrawDataLines Then
                        Using pen As New Pen(_DataLineColor, 1)
                            ' A 30-pixel horizontal leader runs right from the anchor; the box or
                            ' text starts 5 pixels past its end.
                            g.DrawLine(pen, NamesPoints(i), New Point(NamesPoints(i).X + 30, NamesPoints(i).Y))
                        End Using
                    End If
                    ' The brushes and pen are created for each label and disposed at the end of
                    ' that pass.
                    Using boxBrush As New SolidBrush(Data(i).FillColor), boxPen As New Pen(_DataNamesBoxBorderColor), shadowBrush As New SolidBrush(_DateNamesShadowColor), textBrush As New SolidBrush(ForeColor)
                        If _DrawDataNamesBoxes Then
                            g.FillRectangle(boxBrush, New Rectangle(NamesPoints(i).X + 35, NamesPoints(i).Y - CInt(_DataNamesBoxLength / 2), _DataNamesBoxLength, _DataNamesBoxLength))
                            g.DrawRectangle(boxPen, New Rectangle(NamesPoints(i).X + 35, NamesPoints(i).Y - CInt(_DataNamesBoxLength / 2), _DataNamesBoxLength, _DataNamesBoxLength))
                            ' The shadow is the same text drawn one pixel right and one pixel
                            ' lower; the real text is drawn afterwards so it sits on top.
                            If _DrawDataNamesShadow Then g.DrawString(Data(i).Name, Font, shadowBrush, New Point(NamesPoints(i).X + 35 + _DataNamesBoxLength + 6, NamesPoints(i).Y - CInt(nameSize.Height / 2) + 2))
                            ' Subtracting half the measured height centres the text vertically on
                            ' the anchor.
                            g.DrawString(Data(i).Name, Font, textBrush, New Point(NamesPoints(i).X + 35 + _DataNamesBoxLength + 5, NamesPoints(i).Y - CInt(nameSize.Height / 2) + 1))
                        Else
                            If _DrawDataNamesShadow Then g.DrawString(Data(i).Name, Font, shadowBrush, New Point(NamesPoints(i).X + 35, NamesPoints(i).Y - CInt(nameSize.Height / 2) + 2))
                            g.DrawString(Data(i).Name, Font, textBrush, New Point(NamesPoints(i).X + 35, NamesPoints(i).Y - CInt(nameSize.Height / 2) + 1))
                        End If
                    End Using
                Next
            End If
        End If
    End Sub

#End Region

#Region "Control Logic"

    ' The chart listens to every item while it is in the collection and repaints on each change.
    Private Sub Data_ItemAdded(ByVal sender As Object, ByVal e As GBlockChartDataCollectionEventArgs) Handles _data.ItemAdded
        AddHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    Private Sub Data_ItemRemoving(ByVal sender As Object, ByVal e As GBlockChartDataCollectionEventArgs) Handles _data.ItemRemoving
        ' AddressOf on the same method of the same instance yields an equal delegate, so
        ' RemoveHandler detaches exactly the handler added in Data_ItemAdded.
        RemoveHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    Private Sub Item_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Invalidate()
    End Sub

    ''' <summary>
    ''' The chart is drawn before the base call, which raises Paint, so Paint handlers draw over it.
    ''' </summary>
    Protected Overrides Sub OnPaint(e As PaintEventArgs)
        DrawBlockChart(e.Graphics)
        MyBase.OnPaint(e)
    End Sub

#End Region

End Class
