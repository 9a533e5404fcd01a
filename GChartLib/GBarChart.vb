' Draws a bar chart control: groups of bars laid out left to right, optional horizontal guide
' lines at each bar top, labelled notification lines at fixed values, and a border. Data groups
' and notification lines live in two collections. Their add and remove events attach or detach a
' handler on each item, so a change to either collection or to an item invalidates the control.
' Each property setter stores its value and invalidates. OnPaint then rebuilds all geometry from
' Width, Height and the current settings, refilling the bar lists on every pass. Bar heights come
' either from each value's share of the grand total or from its place in a fixed
' minimum-to-maximum range.
Imports System.ComponentModel
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
Imports System.ComponentModel.Design
Imports GChartLib.GBarChart

''' <summary>
''' Code makes the IDE open this class in code view rather than on a design surface. The toolbox
''' bitmap is read from a resource stored beside this type, and GBarChartDesigner trims what the
''' property grid shows.
''' </summary>
<System.ComponentModel.DesignerCategory("Code")> _
<ToolboxBitmap(GetType(GBarChart), "GBarChart.bmp")> _
<Designer(GetType(GBarChartDesigner))> _
Public Class GBarChart
    Inherits Control
#Region "Properties/Events"
#Region "Privates"
    ''' <summary>
    ''' Maps each bar rectangle drawn in the last paint to its value. Add throws on a duplicate
    ''' rectangle, which cannot happen while BarSize and BarDistance are at least 0, since every bar
    ''' then starts further right than the one before.
    ''' </summary>
    Private bars As New Dictionary(Of Rectangle, Integer)
    ''' <summary>
    ''' The same rectangles in drawing order, rebuilt on every paint together with bars.
    ''' </summary>
    Private lbars As New List(Of Rectangle)
    ''' <summary>
    ''' WithEvents lets the Handles clauses below receive this collection's ItemAdded and
    ''' ItemRemoving events.
    ''' </summary>
    Private WithEvents _NotificationLines As New NotificationLineCollection
    Private _DrawGraphLines As Boolean = True
    Private WithEvents _data As New GBarChartDataCollection
    Private _BarDistance As Integer = 20
    Private _AdjustTotalValue As Boolean = False
    ''' <summary>
    ''' This range is mapped onto the full control height when AdjustTotalValue is off; notification
    ''' lines use it in every case.
    ''' </summary>
    Private _NotAdjustedMaximum As Integer = 40
    Private _NotAdjustedMinimum As Integer = 0
    Private _DrawHorizontalLines As Boolean = True
    Private _DrawLinesBehindData As Boolean = True
    Private _DrawGradientHorizontalLines As Boolean = True
    ''' <summary>
    ''' Semi-transparent gray, alpha 50 of 255.
    ''' </summary>
    Private _HorizontalLinesColor As Color = Color.FromArgb(50, Color.Gray)
    ''' <summary>
    ''' With the gradient on, guide lines fade towards this color at the right edge.
    ''' </summary>
    Private _HoritonzalGradientColor As Color = Color.Transparent
    Private _GraphLineColor As Color = Color.Gray
    Private _BorderStyle As GraphBorderStyle = GraphBorderStyle.LeftAndBottom
    Private _DrawNotificationLines As Boolean = True
    Private _NotificationLineValueFont As New Font("Segoe UI", 6)
#End Region
#Region "Enums"
    ''' <summary>
    ''' Which edges OnPaint outlines; None draws nothing even when DrawGraphLines is on.
    ''' </summary>
    Public Enum GraphBorderStyle
        None
        LeftAndBottom
        Bottom
        Full
    End Enum
#End Region
#Region "Public"
#Region "Appearance"
<Browsable(True), Category("Appearance"), Description("Gibt an, ob die Informationslinien gezeichnet werden sollen."), DefaultValue(True)> _
Public Property DrawNotificationLines As Boolean
        Get
            Return _DrawNotificationLines
        End Get
        Set(value As Boolean)
            ' Like every setter here except NotificationLineValueFont, this one invalidates only
            ' when the value really changes, which avoids needless repaints.
            If value <> _DrawNotificationLines Then
                _DrawNotificationLines = value
                Me.Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Category("Appearance"), Description("Gibt an, ob die Graphlinien gezeignet werden sollen."), DefaultValue(True)> _
    Public Property DrawGraphLines As Boolean
        Get
            Return _DrawGraphLines
        End Get
        Set(ByVal value As Boolean)
            If value <> _DrawGraphLines Then
                _DrawGraphLines = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Category("Appearance"), Description("Die Schriftart der Werte der Informationslinien.")> _
    Public Property NotificationLineValueFont As Font
        Get
            Return _NotificationLineValueFont
        End Get
        Set(ByVal value As Font)
            ' No comparison here, so every assignment repaints.
            _NotificationLineValueFont = value
            Invalidate()
        End Set
    End Property
#End Region
#Region "Data"
    ''' <summary>
    ''' The collection object itself cannot be replaced; items are added and removed through it, and
    ''' those changes raise the events handled further down.
    ''' </summary>
    <Browsable(True), Category("Data"), [ReadOnly](True), Description("Alle Informationslinien, die derzeit dem Diagramm zugeordnet sind.")> _
    Public ReadOnly Property NotificationLines As NotificationLineCollection
        Get
            Return _NotificationLines
        End Get
    End Property
    <Browsable(True), Category("Data"), [ReadOnly](True), Description("Alle Werte, die momentan dem Diagramm zugeordnet sind.")> _
    Public ReadOnly Property Data As GBarChartDataCollection
        Get
            Return _data
        End Get
    End Property
#End Region
#Region "Behavoir"
    <Browsable(True), Category("Appearance"), Description("Der Abstand zwischen den einzelnen Wertegruppen."), DefaultValue(20)> _
    Public Property BarDistance As Integer
        Get
            Return _BarDistance
        End Get
        Set(ByVal value As Integer)
            If value <> _BarDistance Then
                _BarDistance = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Category("Behavoir"), Description("Gibt das Maximum an, wenn der totale Wert nicht angepasst ist."), DefaultValue(40)> _
    Public Property NotAdjustedMaximum As Integer
        Get
            Return _NotAdjustedMaximum
        End Get
        Set(ByVal value As Integer)
            If value <> _NotAdjustedMaximum Then
                _NotAdjustedMaximum = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Category("Behavoir"), Description("Gibt das Minimum an, wenn der totale Wert nicht angepasst ist."), DefaultValue(0)> _
    Public Property NotAdjustedMinimum As Integer
        Get
            Return _NotAdjustedMinimum
        End Get
        Set(ByVal value As Integer)
            If value <> _NotAdjustedMinimum Then
                _NotAdjustedMinimum = value
                Invalidate()
            End If
        End Set
    End Property
    ''' <summary>
    ''' ReadOnly(True) only greys the property out in the property grid; code can still switch it.
    ''' </summary>
    <Browsable(True), Category("Behavoir"), Description("Gibt an, ob die Größe der Balken angepasst werden soll."), DefaultValue(False), [ReadOnly](True)> _
    Public Property AdjustTotalValue As Boolean
        Get
            Return _AdjustTotalValue
        End Get
        Set(ByVal value As Boolean)
            If value <> _AdjustTotalValue Then
                _AdjustTotalValue = value
                Invalidate()
            End If
        End Set
    End Property
#End Region
#End Region
#Region "Overloads"
    Sub New()
        MyBase.Size = New Size(185, 165)
        Font = New Font("Segoe UI", 8)
        ' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer makes OnPaint draw
        ' everything into a buffer without flicker. ResizeRedraw repaints on resize, because all
        ' positions depend on Width and Height. SupportsTransparentBackColor allows a BackColor
        ' with alpha.
        Me.SetStyle(ControlStyles.UserPaint Or _
                    ControlStyles.OptimizedDoubleBuffer Or _
                    ControlStyles.AllPaintingInWmPaint Or _
                    ControlStyles.ResizeRedraw Or _
                    ControlStyles.SupportsTransparentBackColor, True)
        ' Applies the style bits set just above.
        UpdateStyles()
    End Sub
#End Region
#End Region
#Region "Drawing"
    <Browsable(True), Description("Gibt an, ob die Graphlinien hinter den Wertegruppen gezeichnet werden sollen."), Category("Appearance"), DefaultValue(True)> _
    Public Property DrawLinesBehindData As Boolean
        Get
            Return _DrawLinesBehindData
        End Get
        Set(value As Boolean)
            If value <> _DrawLinesBehindData Then
                _DrawLinesBehindData = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Description("Gibt an, ob für die horizontalen Linien ein Verlauf verwendet werden soll."), Category("Appearance"), DefaultValue(True)> _
    Public Property DrawGradientHorizontalLines As Boolean
        Get
            Return _DrawGradientHorizontalLines
        End Get
        Set(value As Boolean)
            If value <> _DrawGradientHorizontalLines Then
                _DrawGradientHorizontalLines = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Description("Gibt an, ob horizontale Linien gezeichnet werden sollen."), Category("Appearance"), DefaultValue(True)> _
    Public Property DrawHorizontalLines As Boolean
        Get
            Return _DrawHorizontalLines
        End Get
        Set(value As Boolean)
            If value <> _DrawHorizontalLines Then
                _DrawHorizontalLines = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Description("Die Farbe der horizontalen Linien."), Category("Appearance")> _
    Public Property HorizontalLinesColor As Color
        Get
            Return _HorizontalLinesColor
        End Get
        Set(value As Color)
            If value <> _HorizontalLinesColor Then
                _HorizontalLinesColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Description("Die Farbe der Graphumrandung."), Category("Appearance")> _
    Public Property GraphLineColor As Color
        Get
            Return _GraphLineColor
        End Get
        Set(value As Color)
            If value <> _GraphLineColor Then
                _GraphLineColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Description("Die Verlaufsfarbe für die horizontalen Linien."), Category("Appearance")> _
    Public Property HoritonzalGradientColor As Color
        Get
            Return _HoritonzalGradientColor
        End Get
        Set(value As Color)
            If value <> _HoritonzalGradientColor Then
                _HoritonzalGradientColor = value
                Invalidate()
            End If
        End Set
    End Property
    <Browsable(True), Description("Die Umrandungsart des Graphen."), Category("Appearance"), DefaultValue(GraphBorderStyle.LeftAndBottom)> _
    Public Property BorderStyle As GraphBorderStyle
        Get
            Return _BorderStyle
        End Get
        Set(value As GraphBorderStyle)
            If value <> _BorderStyle Then
                _BorderStyle = value
                Invalidate()
            End If
        End Set
    End Property
    ' The chart listens to every item while it is in the collection and repaints on each change.
    Private Sub Data_ItemAdded(ByVal sender As Object, ByVal e As GBarChartDataCollectionEventArgs) Handles _data.ItemAdded
        AddHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    ''' <summary>
    ''' The handler is detached as the item leaves, so a removed item no longer triggers repaints.
    ''' </summary>
    Private Sub Data_ItemRemoving(ByVal sender As Object, ByVal e As GBarChartDataCollectionEventArgs) Handles _data.ItemRemoving
        RemoveHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    Private Sub NotificationLines_ItemAdded(ByVal sender As Object, ByVal e As NotificationLineCollectionEventArgs) Handles _NotificationLines.ItemAdded
        AddHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    Private Sub NotificationLines_ItemRemoving(ByVal sender As Object, ByVal e As NotificationLineCollectionEventArgs) Handles _NotificationLines.ItemRemoving
        RemoveHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
        Invalidate()
    End Sub
    ''' <summary>
    ''' Shared by data groups and notification lines. The property name is ignored and the whole
    ''' control repaints. An item added twice gets two handlers, and one removal detaches only one
    ''' of them.
    ''' </summary>
    Private Sub Item_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
        Invalidate()
    End Sub

    ''' <summary>
    ''' Paints in a fixed order so later layers cover earlier ones: guide lines behind the bars,
    ''' then the bars, guide lines in front, notification lines, the border, and last the base call,
    ''' which raises Paint so user handlers draw on top. Every group's Values must be set, because
    ''' Count is read on it for each group.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        Dim g = e.Graphics
        g.SmoothingMode = SmoothingMode.HighQuality

        ' Bottom-left origin, one pixel in from the left on the last pixel row. Bars grow upward
        ' from this row and the border lines start here.
        Dim ll = New Point(1, Me.Height - 1), startpoint As Point = ll
        Dim verticletot As Single = 0

        Dim hlinestoadd As New List(Of Integer)

        ' Cleared so both lists describe only this paint.
        bars.Clear()
        lbars.Clear()

        ' Sum of every value in every group. With AdjustTotalValue each bar's height is its share
        ' of this total; a total of zero leaves every bar at 0.
        If _AdjustTotalValue Then
            For a As Integer = 0 To Data.Count - 1
                For b As Integer = 0 To Data(a).Values.Count - 1
                    verticletot += Data(a).Values(b)
                Next
            Next
        End If
        hlinestoadd.Clear()

        startpoint = ll

        ' This pass computes the same heights as the bar pass below, only to place lines before
        ' any bar is drawn. The two height formulas must stay identical or the lines drift away
        ' from the bar tops. X is not advanced per bar here because only Y is used.
        If _DrawLinesBehindData Then
            If _DrawHorizontalLines Then
                For Each Item In Data
                    Dim v As Integer = 0
                    startpoint = New Point(startpoint.X + _BarDistance, startpoint.Y)
                    For i As Integer = 0 To Item.Values.Count - 1


                        If _AdjustTotalValue Then
                            ' Single division, rounded to Integer on assignment. Example: values
                            ' 10, 20 and 10 total 40; with Height 165 the value 10 gets 10 / 40 *
                            ' 165 = 41.25, stored as 41.
                            If verticletot <> 0 Then v = Item.Values(i) / verticletot * Height
                        Else
                            ' Integer division; a range of zero leaves every bar at 0. Example:
                            ' Height 165, range 0 to 40, value 10 gives 1650 \ 40 = 41. Values
                            ' outside the range give bars taller than the control or with a
                            ' negative height.
                            If _NotAdjustedMaximum <> _NotAdjustedMinimum Then v = Height * (Item.Values(i) - _NotAdjustedMinimum) \ (_NotAdjustedMaximum - _NotAdjustedMinimum)
                        End If

                        ' Y of the bar top. Height - 1 is the bottom row, so a value of 0 puts the
                        ' top on the baseline.
                        Dim newstartpoint As New Point(startpoint.X, Me.Height - 1 - v)

                        If _DrawLinesBehindData Then
                            ' The brush spans the full width. With the gradient it runs from
                            ' HorizontalLinesColor on the left to HoritonzalGradientColor on the
                            ' right; otherwise both ends share one color.
                            Using HLineBrush As New LinearGradientBrush(New Point(0, newstartpoint.Y), New Point(Width, newstartpoint.Y), _HorizontalLinesColor, _HorizontalLinesColor)
                                If _DrawGradientHorizontalLines Then
                                    HLineBrush.LinearColors = {_HorizontalLinesColor, _HoritonzalGradientColor}
                                End If
                                ' A fill one pixel high serves as the line.
                                g.FillRectangle(HLineBrush, New Rectangle(New Point(0, newstartpoint.Y), New Size(Width, 1)))
                            End Using
                        End If

                    Next
                Next
            End If
        End If

        ' Reset so the bars start at the same X the pass above assumed.
        startpoint = ll

        For Each Item In Data
            Dim v As Integer = 0
            ' Each group first skips BarDistance. Example: BarDistance 20 and BarSize 5 with two
            ' values put the bars at X 21 and 27, and the next group starts at 33 + 20 = 53.
            startpoint = New Point(startpoint.X + _BarDistance, startpoint.Y)
            For i As Integer = 0 To Item.Values.Count - 1


                If _AdjustTotalValue Then
                    If verticletot <> 0 Then v = Item.Values(i) / verticletot * Height
                Else
                    If _NotAdjustedMaximum <> _NotAdjustedMinimum Then v = Height * (Item.Values(i) - _NotAdjustedMinimum) \ (_NotAdjustedMaximum - _NotAdjustedMinimum)
                End If

                Dim newstartpoint As New Point(startpoint.X, Me.Height - 1 - v)

                ' Kept so the in-front guide lines, drawn after all bars, match the bar tops
                ' exactly.
                hlinestoadd.Add(newstartpoint.Y)

                ' Width is the group's BarSize and height is v, so the rectangle reaches down to
                ' the baseline.
                Dim newSize As New Size(Item.BarSize, v)

                ' FillColors is indexed like Values, so it needs at least as many entries. The
                ' outline pen uses the fill color, so the outline only adds one pixel at the right
                ' and bottom.
                Using brush As New SolidBrush(Item.FillColors(i)), pen As New Pen(Item.FillColors(i))
                    g.FillRectangle(brush, New Rectangle(newstartpoint, newSize))
                    g.DrawRectangle(pen, New Rectangle(newstartpoint, newSize))
                End Using
                bars.Add(New Rectangle(newstartpoint, newSize), Item.Values(i))
                lbars.Add(New Rectangle(newstartpoint, newSize))
                ' Bars within a group are one pixel apart.
                startpoint = New Point(startpoint.X + Item.BarSize + 1, startpoint.Y)

            Next
        Next

        ' Lines drawn here lie over the bars instead of behind them.
        If Not _DrawLinesBehindData Then
            If _DrawHorizontalLines Then
                For Each x In hlinestoadd
                    Using MyHorizontalLineBrush As New LinearGradientBrush(New Point(0, x), New Point(Width, x), _HorizontalLinesColor, _HorizontalLinesColor)
                        If _DrawGradientHorizontalLines Then
                            MyHorizontalLineBrush.LinearColors = {_HorizontalLinesColor, _HoritonzalGradientColor}
                        End If
                        g.FillRectangle(MyHorizontalLineBrush, New Rectangle(New Point(0, x), New Size(Width, 1)))
                    End Using
                Next
            End If
        End If

        If _DrawNotificationLines Then
            For Each Item In _NotificationLines
                Dim lvalue As Integer = 0
                ' The same integer formula as the bars, but always over the NotAdjustedMinimum to
                ' NotAdjustedMaximum range, even when AdjustTotalValue is on.
                If _NotAdjustedMaximum <> _NotAdjustedMinimum Then lvalue = Height * (Item.Value - _NotAdjustedMinimum) \ (_NotAdjustedMaximum - _NotAdjustedMinimum)

                ' Height - (lvalue + 1) equals the bar top formula, so a line and a bar with the
                ' same value meet on one row.
                Dim l = New Point(1, Height - (lvalue + 1))

                Dim shadowstart As Integer = 0
                ' Width reserved for the label at the right edge. Example: a name 40 wide gives
                ' 50, or 55 with a color box; on a control 185 wide the line then ends at X 130.
                Dim lenth As Integer = 10 + g.MeasureString(Item.Name, Font).Width
                Dim lshadow As Integer = 0
                If Item.DrawColorBox Then
                    lenth += 5
                    lshadow = 10
                End If
                ' The line runs from X 1 up to here; the box and name fill the rest.
                shadowstart = Width - lenth
                ' The box sits 5 pixels into the label area and is centred vertically on the line.
                Dim lin1ap As New Point(shadowstart + 5, Height - (lvalue + 1) - CInt(Item.BoxSize / 2))

                Dim r As New Rectangle(lin1ap, New Size(Item.BoxSize, Item.BoxSize))
                ' Without a color box the name starts BoxSize past shadowstart; with one, 10 more.
                ' It is centred on the line and shifted one pixel down.
                Dim lpo As New Point(shadowstart + Item.BoxSize + lshadow, Height - (lvalue + 1) - CInt(g.MeasureString(Item.Name, Font).Height / 2) + 1)
                ' The value text sits at the left above the line, its bottom edge two pixels below
                ' the line row.
                Dim v As New Point(2, Height + 1 - (lvalue + CInt(g.MeasureString(CStr(Item.Value), _NotificationLineValueFont).Height)))

                ' The gradient ends at shadowstart + 2, just past the end of the line.
                Using GrBr As New LinearGradientBrush(New Point(l.X, l.Y), New Point(CInt(New Rectangle(New Point(l.X, l.Y), New Size(shadowstart, 1)).Width + 2), l.Y), Item.LineColor, Item.LineColor), _
                      BoxBrush As New SolidBrush(Item.LineColor), BoxPen As New Pen(Item.BoxColor), ShadowBrush As New SolidBrush(Item.NameShadowColor), _
                      NameBrush As New SolidBrush(Item.NameForeColor), ValueBrush As New SolidBrush(Item.ValueForeColor)
                    If Item.DrawGradient Then
                        GrBr.LinearColors = {Item.LineColor, Item.GradientColor}
                    End If
                    g.FillRectangle(GrBr, New Rectangle(New Point(l.X, l.Y), New Size(shadowstart, 1)))

                    If Item.DrawColorBox Then
                        g.FillRectangle(BoxBrush, r)
                        g.DrawRectangle(BoxPen, r)
                    End If

                    If Item.DrawNameShadow Then
                        ' The shadow is the name shifted one pixel right and down, drawn first so
                        ' the name covers it.
                        g.DrawString(Item.Name, Font, ShadowBrush, New Point(lpo.X + 1, lpo.Y + 1))
                    End If
                    g.DrawString(Item.Name, Font, NameBrush, lpo)

                    If Item.DrawValue Then g.DrawString(Item.Value.ToString, _NotificationLineValueFont, ValueBrush, v)
                End Using

            Next
        End If

        ' Drawn after everything else so the border stays visible over bars and lines.
        If _DrawGraphLines Then
            Using GraphLinePen As New Pen(_GraphLineColor)
                Select Case _BorderStyle
                    Case GraphBorderStyle.LeftAndBottom
                        ' Left edge from the top down to the origin, then the bottom row out to
                        ' the right edge.
                        g.DrawLine(GraphLinePen, New Point(1, 1), ll) '_Left
                        g.DrawLine(GraphLinePen, ll, New Point(Me.Width, Me.Height - 1)) '_Deckel
                    Case GraphBorderStyle.Bottom
                        g.DrawLine(GraphLinePen, ll, New Point(Me.Width, Me.Height - 1)) '_Deckel
                    Case GraphBorderStyle.Full
                        ' Width - 1 and Height - 1 keep the pen's right and bottom edges inside
                        ' the client area.
                        g.DrawRectangle(GraphLinePen, New Rectangle(New Point(0, 0), New Size(Width - 1, Height - 1)))
                    Case GraphBorderStyle.None
                End Select
            End Using
        End If
        ' Raises the Paint event after the chart is drawn.
        MyBase.OnPaint(e)

    End Sub
#End Region
End Class
