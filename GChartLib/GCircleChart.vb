Imports System.ComponentModel
Imports System.Windows.Forms.Design
Imports System.Drawing
Imports System.Drawing.Drawing2D

''' <summary>
''' Stellt ein Kreis-Diagramm dar.
''' </summary>
<System.Drawing.ToolboxBitmap(GetType(GChartLib.GCircleChart), "GCircleChart.bmp")> _
<DesignerCategory("Code")> _
<Designer(GetType(GCircleChartDesigner))> _
Partial Public Class GCircleChart
	Inherits Control

	''' <summary>
	''' Data exposes this one instance read-only, so callers change its contents instead of
	''' replacing it.
	''' </summary>
	Private WithEvents _data As New GCircleChartDataCollection
	Private _Minimum As Integer = 0
	Private _Maximum As Integer = 100
	Private _CircleColor As Color = SystemColors.ButtonHighlight
	Private _CircleBorderColor As Color = Color.Gray
	Private _DrawCircleBorder As Boolean = False
	Private _DataCirclesPosition As GraphDataCirclesPosition = GraphDataCirclesPosition.Bottom
	Private _DrawDataNames As Boolean = False

	''' <summary>
	''' Gibt oder legt fest zu welcher Position beinhaltende Datenkreise angeordnet werden sollen.
	''' </summary>
	''' <value>Die neue Position der Datenkreise.</value>
	''' <returns>Die aktuelle Position der Datenkreise.</returns>
	<Description("Die Position der Datenkreise innerhalb des Diagrammes. Hat Einfluss auf 'ShowDataNames'.")> _
	<Browsable(True)> _
	<Category("Behavior")> _
	<DefaultValue(GraphDataCirclesPosition.Bottom)> _
	Public Property DataCirclesPosition() As GraphDataCirclesPosition
		Get
			Return _DataCirclesPosition
		End Get
		Set(ByVal value As GraphDataCirclesPosition)
			' Each chart property setter repaints only when the value actually changes.
			If Not _DataCirclesPosition = value Then
				_DataCirclesPosition = value
				Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Gibt oder legt fest, welches Value die Farbe der Umrandung des Hauptkreises hat.
	''' </summary>
	''' <value>Die neue Farbe der Umrandung des Hauptkreises.</value>
	''' <returns>Die aktuelle Farbe der Umrandung des Hauptkreises.</returns>
	<Browsable(True)> _
	<Category("Appearance")> _
	<Description("Die Farbe der Umrandung des Hauptkreises.")> _
	Public Property CircleBorderColor() As Color
		Get
			Return _CircleBorderColor
		End Get
		Set(ByVal value As Color)
			If Not _CircleBorderColor = value Then
				_CircleBorderColor = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Gibt oder legt fest, welche Farbe der Hauptkreis haben soll.
	''' </summary>
	''' <value>Die neue Farbe des Hauptkreises.</value>
	''' <returns>Die aktuelle Farbe des Hauptkreises.</returns>
	<Description("Die Farbe des Hauptkreises.")> _
	<Browsable(True)> _
	<Category("Appearance")> _
	Public Property CircleColor() As Color
		Get
			Return _CircleColor
		End Get
		Set(ByVal value As Color)
			If Not _CircleColor = value Then
				_CircleColor = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Gibt oder legt fest, welches Value das Maximum des Diagrammes hat.
	''' </summary>
	''' <value>Das neue Maximum des Diagrammes.</value>
	''' <returns>Das aktuelle Maximum des Diagrammes.</returns>
	<DefaultValue(100)> _
	<Browsable(True)> _
	<Description("Der Maximum-Wert des Diagrammes.")> _
	<Category("Behavior")> _
	Public Property Maximum() As Integer
		Get
			Return _Maximum
		End Get
		Set(ByVal value As Integer)
			If Not _Maximum = value Then
				_Maximum = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Gibt oder legt fest, welches Value das Minimum des Diagrammes hat.
	''' </summary>
	''' <value>Das neue Minimum des Diagrammes.</value>
	''' <returns>Das aktuelle Minimum des Diagrammes.</returns>
	<Browsable(True)> _
	<Category("Behavior")> _
	<DefaultValue(0)> _
	<Description("Der Minimum-Wert des Diagrammes.")> _
	Public Property Minimum() As Integer
		Get
			Return _Minimum
		End Get
		Set(ByVal value As Integer)
			If Not _Minimum = value Then
				_Minimum = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Gibt an, ob für den Hauptkreis eine Umrandung gezeichnet werden soll.
	''' </summary>
	''' <value>Der neue Wert.</value>
	''' <returns>Der aktuelle Wert.</returns>
	<Description("Gibt an, ob für den Hauptkreis eine Umrandung gezeichnet werden soll.")> _
	<DefaultValue(False)> _
	<Browsable(True)> _
	<Category("Appearance")> _
	Public Property DrawCircleBorder() As Boolean
		Get
			Return _DrawCircleBorder
		End Get
		Set(ByVal value As Boolean)
			If Not _DrawCircleBorder = value Then
				_DrawCircleBorder = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Gibt an, ob die Namen der Daten dargestellt werden sollen.
	''' </summary>
	''' <value>Der neue Wert.</value>
	''' <returns>Der aktuelle Wert.</returns>
	<Description("Gibt an, ob die Namen der Daten dargestellt werden sollen.")> _
	<DefaultValue(False)> _
	<Browsable(True)> _
	<Category("Appearance")> _
	Public Property DrawDataNames() As Boolean
		Get
			Return _DrawDataNames
		End Get
		Set(ByVal value As Boolean)
			If Not _DrawDataNames = value Then
				_DrawDataNames = value
				Me.Invalidate()
			End If
		End Set
	End Property

	''' <summary>
	''' Enthält alle Datenwerte für das Diagramm, die jeder Block repräsentiert.
	''' </summary>
	''' <value>Die neuen Datenwerte.</value>
	''' <returns>Die aktuellen Datenwerte.</returns>
	<Description("Alle Daten, die momentan diesem CircleChart zugeordnet sind.")> _
	<[ReadOnly](True)> _
	<Browsable(True)> _
	<Category("Data")> _
	Public ReadOnly Property Data() As GCircleChartDataCollection
		Get
			Return _data
		End Get
	End Property

	Public Sub New()
		MyBase.New()
		Size = New Size(250, 250)
		' UserPaint with AllPaintingInWmPaint and OptimizedDoubleBuffer lets OnPaint draw
		' everything into one buffer. ResizeRedraw repaints on every resize because all sizes
		' are derived from Width and Height.
		SetStyle(ControlStyles.UserPaint Or ControlStyles.ResizeRedraw Or ControlStyles.SupportsTransparentBackColor Or ControlStyles.AllPaintingInWmPaint Or ControlStyles.OptimizedDoubleBuffer, True)
		UpdateStyles()
	End Sub

	' The chart listens to every item while it is in the collection and repaints on each change.
	Private Sub Data_ItemAdded(ByVal sender As Object, ByVal e As GCircleChartDataCollectionEventArgs) Handles _data.ItemAdded
		AddHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
		Invalidate()
	End Sub
	Private Sub Data_ItemRemoving(ByVal sender As Object, ByVal e As GCircleChartDataCollectionEventArgs) Handles _data.ItemRemoving
		RemoveHandler e.Item.PropertyChanged, AddressOf Item_PropertyChanged
		Invalidate()
	End Sub
	Private Sub Item_PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs)
		Invalidate()
	End Sub

	''' <summary>
	''' Der Zeichenvorgang.
	''' </summary>
	Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
		With e.Graphics
			.SmoothingMode = SmoothingMode.HighQuality
			' The main circle is inset by one pixel on each side so that the border pen stays
			' inside the client area.
			Using brush As New SolidBrush(_CircleColor)
				.FillEllipse(brush, New Rectangle(1, 1, Width - 2, Height - 2))
			End Using
			If _DrawCircleBorder Then
				Using pen As New Pen(_CircleBorderColor)
					.DrawEllipse(pen, New Rectangle(1, 1, Width - 2, Height - 2))
				End Using
			End If

			'Daten in Punkte kalkulieren
			Dim FinalPositions As New Dictionary(Of GCircleChartData, Point)
			'Vor-Kalkulieren für Sortierung
			Dim CalculatedSize As New Dictionary(Of GCircleChartData, Integer)

			For Each cdata In Data
				Dim s As Integer = 0
				' The diameter scales Value linearly between Minimum and Maximum across Height
				' minus two pixels, and integer division truncates. Example: Height 250,
				' Minimum 0, Maximum 100 and Value 40 give 248 * 40 \ 100 = 99. Only the
				' height is used, so a non-square control still sizes circles by its height. When
				' Minimum equals Maximum every circle stays at 0.
				If Me._Maximum <> Me._Minimum Then s = ((Me.Height - 2) * (cdata.Value - Me._Minimum) \ (Me._Maximum - Me._Minimum))
				' Each data object may appear only once in Data, because adding the same key
				' twice makes Dictionary.Add throw.
				CalculatedSize.Add(cdata, s)
			Next

			'Liste sortieren
			Dim sortedList = From pair In CalculatedSize Order By pair.Value

			Dim sortedDict = sortedList.ToDictionary(Function(p) p.Key, Function(p) p.Value)

			'Positionen kalkulieren
			For Each item In sortedDict.Reverse
				Dim s As Integer = 0
				s = sortedDict.Item(item.Key)
			Next

			'Daten zeichnen
			For Each item In sortedDict.Reverse
				Dim s As Integer = sortedDict.Item(item.Key)

				' The point stays at 0,0 if the position matches none of the cases.
				Dim p As Point = Nothing
				Select Case _DataCirclesPosition
					Case GraphDataCirclesPosition.Bottom
						' This centres the circle horizontally and puts its bottom edge one
						' pixel above the control's bottom. Example: Width 250, Height 250 and
						' s 99 give X = 125 - 50 = 75 and Y = 250 - 100 = 150.
						p = New Point(CInt(Me.Width / 2) - CInt(s / 2), Me.Height - (s + 1))
					Case GraphDataCirclesPosition.Top
						p = New Point(CInt(Me.Width / 2) - CInt(s / 2), 1)
					Case GraphDataCirclesPosition.Left
						p = New Point(1, CInt(Me.Height / 2) - CInt(s / 2))
					Case GraphDataCirclesPosition.Right
						' The circle's right edge ends at Width - 2, while Left starts its
						' circles at X = 1.
						p = New Point(Me.Width - 2 - s, CInt(Me.Height / 2) - CInt(s / 2))
				End Select

				Using brush As New SolidBrush(item.Key.FillColor)
					.FillEllipse(brush, New Rectangle(p, New Size(s, s)))
				End Using
				If item.Key.DrawBorders Then
					Using pen As New Pen(item.Key.BorderColor)
						.DrawEllipse(pen, New Rectangle(p, New Size(s, s)))
					End Using
				End If
				' Positions are stored per data object so that the name pass below can look
				' them up by the same object.
				FinalPositions.Add(item.Key, p)
			Next

			'Namen und Linien setzen
			If _DrawDataNames Then

				' Names and lines are drawn only for Top and Bottom. For Left and Right
				' nothing is drawn, even when DrawDataNames is set.
				If _DataCirclesPosition = GraphDataCirclesPosition.Top Or _DataCirclesPosition = GraphDataCirclesPosition.Bottom Then
					' This loop walks Data in collection order, not in sorted order. Positions
					' come from FinalPositions, so the order does not affect placement.
					For index As Integer = 0 To Me.Data.Count - 1 Step 1

						Dim s As Integer = 0
						' This must stay the same formula as the sizing pass above, or the
						' rectangle would not match the drawn circle.
						If Me._Maximum <> Me._Minimum Then s = ((Me.Height - 2) * (Me.Data(index).Value - Me._Minimum) \ (Me._Maximum - Me._Minimum))

						'Punkte für die anderen Eigenschaften herrausfinden
						Dim PointMarker() As Point = Me.FindTopPoint(New Rectangle(FinalPositions(Me.Data(index)), New Size(s, s)), New Rectangle(1, 1, Me.Width - 2, Me.Height - 2), Me.Data(index), e.Graphics)

						' The line is one pixel high and starts at PointMarker(1). Its width
						' is the X distance to PointMarker(0).
						Dim LineRect As New Rectangle(PointMarker(1), New Size(PointMarker(0).X - PointMarker(1).X, 1))

						'Die Linie malen
						Using LineBrush As New LinearGradientBrush(PointMarker(0), PointMarker(1), Data(index).LineColor, Data(index).LineColor), _
						      ShadowBrush As New SolidBrush(Data(index).ShadowColor), NameBrush As New SolidBrush(Data(index).NameForeColor)

							If Data(index).DrawGradientLine Then
								LineBrush.LinearColors = New Color() {Data(index).LineColor, Data(index).GradientColor}
							ElseIf Data(index).DrawLineShadow Then
								' The shadow is shifted one pixel right and down and drawn before
								' the line, so the line covers all but its offset edge. Only
								' non-gradient lines with DrawLineShadow get this shadow.
								.FillRectangle(ShadowBrush, (New Rectangle(LineRect.X + 1, LineRect.Y + 1, LineRect.Width, LineRect.Height)))
							End If
							.FillRectangle(LineBrush, LineRect)

							'Den Namen zeichnen
							'Abmessungen des Textes speichern
							Dim sizes As SizeF = .MeasureString(Data(index).Name, Font)
							Dim f As Size = sizes.ToSize

							If Data(index).DrawTextShadow Then
								'Den Schatten des Textes zeichnen
								.DrawString(Data(index).Name, Font, ShadowBrush, New Point(PointMarker(1).X - (f.Width + 5) + 1, PointMarker(1).Y - CInt(f.Height / 2) + 1))
							End If
							'Text malen
							.DrawString(Data(index).Name, Font, NameBrush, New Point(PointMarker(1).X - (f.Width + 5), PointMarker(1).Y - CInt(f.Height / 2)))
						End Using
					Next
				End If
			End If


		End With
		MyBase.OnPaint(e)
	End Sub

	Public Enum GraphDataCirclesPosition
		Bottom = 0
		Top = 1
		Left = 2
		Right = 3
	End Enum
End Class

''' <summary>
''' Designer für GCircleChart
''' </summary>
Public Class GCircleChartDesigner : Inherits ControlDesigner

	Private ReadOnly Property HostControl() As GCircleChart
		Get
			Return CType(Control, GCircleChart)
		End Get
	End Property

	''' <summary>
	''' This hides these inherited properties from the designer's property grid. They remain
	''' accessible in code.
	''' </summary>
	Protected Overrides Sub PostFilterProperties(ByVal properties As System.Collections.IDictionary)
		properties.Remove("BackgroundImage")
		properties.Remove("BackgroundImageLayout")
		properties.Remove("BorderStyle")
		properties.Remove("RightToLeft")
		properties.Remove("Text")
		properties.Remove("ForeColor")

		MyBase.PostFilterProperties(properties)
	End Sub

End Class

''' <summary>
''' Stellt einen Datensatz eines <see cref="GCircleChart" />-Datensatzes dar.
''' Ein Datensatz zeichnet einen Kreiß.
''' </summary>
Public Class GCircleChartData
	Implements INotifyPropertyChanged


	Public Event PropertyChanged(ByVal sender As Object, ByVal e As System.ComponentModel.PropertyChangedEventArgs) Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

	Private _value As Integer = 10
	Private _fillColor As Color = Color.FromArgb(54, 116, 178)
	Private _LineColor As Color = Color.Gray
	Private _NameForeColor As Color = Color.Gray
	Private _GradientColor As Color = Color.Transparent
	Private _ShadowColor As Color = Color.FromArgb(50, 0, 0, 0)
	Private _BorderColor As Color = Color.FromArgb(14, 76, 138)
	Private _DrawGradientLine As Boolean = False
	Private _DrawLineShadow As Boolean = True
	Private _DrawTextShadow As Boolean = True
	Private _DrawBorders As Boolean = False


	''' <summary>
	''' Unlike Value, these properties raise no PropertyChanged and do not repaint the chart, so
	''' listeners are not told about changes to them.
	''' </summary>
	Public Property DrawBorders() As Boolean
		Get
			Return _DrawBorders
		End Get
		Set(ByVal value As Boolean)
			If Not _DrawBorders = value Then
				_DrawBorders = value
			End If
		End Set
	End Property

	Public Property BorderColor() As Color
		Get
			Return _BorderColor
		End Get
		Set(ByVal value As Color)
			If Not _BorderColor = value Then
				_BorderColor = value
			End If
		End Set
	End Property


	Public Property ShadowColor() As Color
		Get
			Return _ShadowColor
		End Get
		Set(ByVal value As Color)
			If Not _ShadowColor = value Then
				_ShadowColor = value
			End If
		End Set
	End Property

	Public Property DrawTextShadow() As Boolean
		Get
			Return _DrawTextShadow
		End Get
		Set(ByVal value As Boolean)
			If Not _DrawTextShadow = value Then
				_DrawTextShadow = value
			End If
		End Set
	End Property

	Public Property DrawLineShadow() As Boolean
		Get
			Return _DrawLineShadow
		End Get
		Set(ByVal value As Boolean)
			If Not _DrawLineShadow = value Then
				_DrawLineShadow = value
			End If
		End Set
	End Property

	Public Property DrawGradientLine() As Boolean
		Get
			Return _DrawGradientLine
		End Get
		Set(ByVal value As Boolean)
			If Not _DrawGradientLine = value Then
				_DrawGradientLine = value
			End If
		End Set
	End Property

	Public Property GradientColor() As Color
		Get
			Return _GradientColor
		End Get
		Set(ByVal value As Color)
			If Not _GradientColor = value Then
				_GradientColor = value
			End If
		End Set
	End Property

	Public Property NameForeColor() As Color
		Get
			Return _NameForeColor
		End Get
		Set(ByVal value As Color)
			If Not _NameForeColor = value Then
				_NameForeColor = value
			End If
		End Set
	End Property

	Public Property LineColor() As Color
		Get
			Return _LineColor
		End Get
		Set(ByVal value As Color)
			If Not _LineColor = value Then
				_LineColor = value
			End If
		End Set
	End Property

	Dim _name As String
	Public Property Name() As String
		Get
			Return _name
		End Get
		Set(ByVal value As String)
			If Not _name = value Then
				_name = value
			End If
		End Set
	End Property

	Public Property FillColor() As Color
		Get
			Return _fillColor
		End Get
		Set(ByVal value As Color)
			If Not _fillColor = value Then
				_fillColor = value
			End If
		End Set
	End Property

	Dim maxStored As Integer

	Public Property Value() As Integer
		Get
			Return Me._value
		End Get
		Set(ByVal value As Integer)
			' PropertyChanged is raised on every set, even when the new value equals the old
			' one.
			Me._value = value
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Value"))
		End Set
	End Property
End Class
