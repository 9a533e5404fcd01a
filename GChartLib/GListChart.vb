' Draws a count-style chart: a grid of Maximum elements, ElementsPerRow to a row, drawn as squares
' or circles, with Value of them covered by a fill color that can be a two-color gradient. Each
' public property writes a private field and calls Invalidate only when the value actually
' changes. OnPaint then rebuilds the whole picture from those fields on every paint, so no other
' state is cached and properties can be set in any order. The designer class hides inherited
' Control properties that the painting never uses from the design-time property grid.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.Design
<ToolboxBitmap(GetType(GListChart), "GListChart.bmp")>
<System.ComponentModel.Designer(GetType(GListChartDesigner))>
<System.ComponentModel.DesignerCategory("Code")>
Public Class GListChart
    Inherits Control
#Region "Declarations"
    ''' <summary>
    ''' _value and _Maximum are never clamped against each other: OnPaint draws _Maximum elements
    ''' and fills those its index test selects, so a value at or above the maximum fills every
    ''' element and a value of zero or less fills none.
    ''' </summary>
    Private _value As Integer = 50
    Private _Maximum As Integer = 100
    ''' <summary>
    ''' The column counter in OnPaint wraps to a new row when it reaches this count; the last row is
    ''' shorter when _Maximum is not a multiple of it.
    ''' </summary>
    Private _ElementsPerRow As Integer = 10

    ''' <summary>
    ''' Element pitch is _ElementSize + _ElementDistance in both directions, so the defaults place
    ''' elements 12 pixels apart.
    ''' </summary>
    Private _ElementDistance As Integer = 2
    Private _ElementSize As Integer = 10

    Private _DrawRectangles As Boolean = True
    Private _DrawGradientFillColor As Boolean = True
    ''' <summary>
    ''' Dim at class level makes these fields Private, like the others.
    ''' </summary>
    Dim _FillColor As Color = Color.FromArgb(54, 116, 178)
    Dim _GradientColor As Color = Color.FromArgb(14, 76, 138)
    Private _ElementBorderColor As Color = Color.Black
    Private _ElementColor As Color = Color.FromArgb(78, 101, 119)
    ''' <summary>
    ''' Chooses which end of the index range gets filled, not the drawing order, which always runs
    ''' row by row from the top left.
    ''' </summary>
    Private _FillDirection As GraphFillDirection = GraphFillDirection.BottomToTop
    Public Enum GraphFillDirection
        TopToBottom
        BottomToTop
    End Enum
#End Region
    Public Sub New()
        ' With default settings the 10 by 10 grid ends at 120 pixels wide and 118 high plus a
        ' border pixel, so it fits this size; the layout never reads the control size, and
        ' elements beyond the bounds are clipped.
        Me.Size = New Drawing.Size(185, 165)
        ' UserPaint and AllPaintingInWmPaint route all drawing through the paint path with double
        ' buffering against flicker; ResizeRedraw repaints on resize; UpdateStyles applies the
        ' flags now.
        Me.SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
        Me.UpdateStyles()
    End Sub

#Region "Public Properties"
    <System.ComponentModel.Description("Die Richtung in welche die Elemente gefüllt werden sollen.")>
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.DefaultValue(GraphFillDirection.BottomToTop)>
    Property FillDirection As GraphFillDirection
        Get
            Return Me._FillDirection
        End Get
        Set(value As GraphFillDirection)
            ' Not binds looser than =, so this reads Not (value = _FillDirection); every setter
            ' below uses the same change-only test before invalidating.
            If Not value = Me._FillDirection Then
                Me._FillDirection = value
                Me.Invalidate()
            End If
        End Set
    End Property
    
    <System.ComponentModel.Description("Die Farbe der Elemente.")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    Public Property ElementColor As Color
        Get
            Return _ElementColor
        End Get
        Set(value As Color)
            ' Color equality also compares the name, so a named color and the same ARGB built with
            ' FromArgb count as different and cause a repaint.
            If Not value = Me._ElementColor Then
                Me._ElementColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Die Verlaufsfarbe der gefüllten Elemente.")>
    <System.ComponentModel.Browsable(True)>
    <System.ComponentModel.Category("Appearance")>
    Public Property GradientColor As Color
        Get
            Return Me._GradientColor
        End Get
        Set(value As Color)
            If Not value = Me._GradientColor Then
                Me._GradientColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Die Umrandungsfarbe der Elemente.")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    Public Property ElementBorderColor As Color
        Get
            Return Me._ElementBorderColor
        End Get
        Set(value As Color)
            If Not value = Me._ElementBorderColor Then
                Me._ElementBorderColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Die Füllfarbe der Elemente.")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    Public Property FillColor As Color
        Get
            Return Me._FillColor
        End Get
        Set(value As Color)
            If Not value = Me._FillColor Then
                Me._FillColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Gibt an, ob für die gefüllten Elemente ein linearer Verlauf gezeichnet werden soll.")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(True)>
    Public Property DrawGradientFillColor As Boolean
        Get
            Return Me._DrawGradientFillColor
        End Get
        Set(value As Boolean)
            If Not value = Me._DrawGradientFillColor Then
                Me._DrawGradientFillColor = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Gibt an, ob die Elemente als Quadrate dargestellt werden sollen.")>
    <System.ComponentModel.Category("Appearance")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(True)>
    Public Property DrawRectangles As Boolean
        Get
            Return Me._DrawRectangles
        End Get
        Set(value As Boolean)
            If Not value = Me._DrawRectangles Then
                Me._DrawRectangles = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Der Wert des Charts.")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(50)>
    Public Property Value As Integer
        Get
            Return Me._value
        End Get
        Set(value As Integer)
            ' Any integer is accepted, including negatives or values above Maximum; see the index
            ' tests in OnPaint for how they render.
            If Not value = Me._value Then
                Me._value = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Der maximale Wert des Charts.")>
    <System.ComponentModel.Category("Data")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(100)>
    Public Property Maximum As Integer
        Get
            Return Me._Maximum
        End Get
        Set(value As Integer)
            If Not value = Me._Maximum Then
                Me._Maximum = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Die Anzahl der Elemente pro Reihe.")>
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(10)>
    Public Property ElementsPerRow As Integer
        Get
            Return Me._ElementsPerRow
        End Get
        Set(value As Integer)
            If Not value = Me._ElementsPerRow Then
                Me._ElementsPerRow = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Die Größe der Elemente.")>
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(10)>
    Public Property ElementSize As Integer
        Get
            Return Me._ElementSize
        End Get
        Set(value As Integer)
            If Not value = Me._ElementSize Then
                Me._ElementSize = value
                Me.Invalidate()
            End If
        End Set
    End Property

    <System.ComponentModel.Description("Der Abstand zwischen den Elementen.")>
    <System.ComponentModel.Category("Behavior")>
    <System.ComponentModel.Browsable(True)>
    <ComponentModel.DefaultValue(2)>
    Public Property ElementDistance As Integer
        Get
            Return Me._ElementDistance
        End Get
        Set(value As Integer)
            If Not value = Me._ElementDistance Then
                Me._ElementDistance = value
                Me.Invalidate()
            End If
        End Set
    End Property
#End Region

#Region "Rendering"
    ''' <summary>
    ''' Walks the indices 0 to _Maximum - 1 once, computing each element's cell from its row and
    ''' column, drawing a base shape in the element color, overlaying the fill when the index is
    ''' selected, and then the outline.
    ''' </summary>
    Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
        Dim g As Graphics = e.Graphics
        g.SmoothingMode = Drawing2D.SmoothingMode.HighQuality

        ' X starts one element size to the left, so the first step adds size + distance and lands
        ' at X = _ElementDistance; the Y of 1 is never read because each cell's Y comes from the
        ' row.
        Dim LastRectangleLocation As Point = New Point(0 - Me._ElementSize, 1)
        Dim CurrentRow As Integer
        Dim CurrentColumn As Integer = 0
        For currentIndex As Integer = 0 To Me._Maximum - 1
            ' On wrap the X resets to the same start offset and the next column begins again at
            ' _ElementDistance.
            If CurrentColumn = Me._ElementsPerRow Then
                CurrentRow += 1
                CurrentColumn = 0
                LastRectangleLocation = New Point(0 - Me._ElementSize, CurrentRow * (Me._ElementSize + Me._ElementDistance))
            End If
            ' With defaults, column 3 of row 2 gets X = 2 + 3 * 12 = 38 and Y = 2 * 12 = 24.
            Dim CurrentRectangleLocation As Point = New Point(LastRectangleLocation.X + Me._ElementSize + Me._ElementDistance, CurrentRow * (Me._ElementSize + Me._ElementDistance))
            Dim UpperLeft As New Point(0 - Me._ElementSize, 1)
            ' With defaults the gradient runs from (-10, 1) to (10 * 12 + 5, CInt(100 / 10) - 5) =
            ' (125, 5), a nearly horizontal line in control coordinates, so each filled element
            ' shows the gradient color at its own position.
            Dim lowerRight As New Point((Me._ElementsPerRow * (Me._ElementSize + Me._ElementDistance)) + 5, CInt(Me._Maximum / Me._ElementsPerRow) - 5)
            ' Both brush colors start as _FillColor, which paints a uniform color; all three GDI
            ' objects are created and disposed for each element.
            Using FillColorBrush As New LinearGradientBrush(UpperLeft, lowerRight, Me._FillColor, Me._FillColor), _
                  ElementBrush As New SolidBrush(Me._ElementColor), ElementBorderPen As New Pen(Me._ElementBorderColor)
                If Me._DrawGradientFillColor Then
                    ' Replacing LinearColors turns the uniform brush into a _FillColor to
                    ' _GradientColor blend along the same line.
                    FillColorBrush.LinearColors = {Me._FillColor, Me._GradientColor}
                End If

                ' Order matters: base shape first, then the fill over it, then the outline last so
                ' the border stays visible above the fill.
                If Me._DrawRectangles Then
                    g.FillRectangle(ElementBrush, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                    Select Case Me._FillDirection
                        Case GraphFillDirection.TopToBottom
                            ' Fills indices 0 to _value - 1; with defaults Value 50 covers indices
                            ' 0 to 49, the top five rows.
                            If currentIndex < Me._value Then
                                g.FillRectangle(FillColorBrush, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                            End If
                        Case GraphFillDirection.BottomToTop
                            ' Fills indices at or above _Maximum - _value; with Maximum 100 and
                            ' Value 30 that is indices 70 to 99, the bottom three rows.
                            If Me._Maximum - currentIndex <= Me._value Then
                                g.FillRectangle(FillColorBrush, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                            End If
                    End Select
                
                    g.DrawRectangle(ElementBorderPen, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                Else
                    ' The ellipse branch mirrors the rectangle branch, using the same cell as the
                    ' ellipse bounds.
                    g.FillEllipse(ElementBrush, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                    Select Case Me._FillDirection
                        Case GraphFillDirection.TopToBottom
                            If currentIndex < Me._value Then
                                g.FillEllipse(FillColorBrush, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                            End If
                        Case GraphFillDirection.BottomToTop
                            If Me._Maximum - currentIndex <= Me._value Then
                                g.FillEllipse(FillColorBrush, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                            End If
                    End Select
                
                    g.DrawEllipse(ElementBorderPen, New Rectangle(CurrentRectangleLocation.X, CurrentRectangleLocation.Y, Me._ElementSize, Me._ElementSize))
                End If
            End Using
            ' Only X carries over to the next element; Y is always recomputed from the row.
            LastRectangleLocation = CurrentRectangleLocation
            CurrentColumn += 1
        Next
        ' Called after the chart is drawn, so handlers of the Paint event draw on top of the
        ' elements.
        MyBase.OnPaint(e)
    End Sub
#End Region
End Class
''' <summary>
''' Linked to GListChart through its Designer attribute and used only at design time.
''' </summary>
Public Class GListChartDesigner
    Inherits System.Windows.Forms.Design.ControlDesigner

    Private ReadOnly Property HostControl() As GListChart
        Get
            Return CType(Control, GListChart)
        End Get
    End Property

    ''' <summary>
    ''' Removing entries from the dictionary hides these inherited properties from the property
    ''' grid; none of them is read by OnPaint.
    ''' </summary>
    Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)

        properties.Remove("BorderStyle")
        properties.Remove("RightToLeft")
        properties.Remove("Text")
        properties.Remove("BackgroundImage")
        properties.Remove("BackgroundImageLayout")
        properties.Remove("Font")
        properties.Remove("ForeColor")
        ' The base call runs after the removals, so it receives the already reduced set.
        MyBase.PostFilterProperties(properties)
    End Sub

    
End Class
