Partial Public Class GCircleChart

	''' <summary>
	''' Berechnet die beiden Endpunkte der Namenslinie eines Datenkreises. Punkt 0 liegt am
	''' Datenkreis, Punkt 1 auf gleicher Höhe links davon am Umriss des Hauptkreises.
	''' </summary>
	Private Function FindTopPoint(ByVal dataCircleRect As Rectangle, ByVal mainCircleRect As Rectangle, ByVal data As GCircleChartData, ByVal g As Graphics) As Point()
		' With Top every data circle's top touches the main circle's top, so the line starts at
		' the data circle's bottom edge instead.
		Dim y As Integer = dataCircleRect.Top
		If _DataCirclesPosition = GraphDataCirclesPosition.Top Then y = dataCircleRect.Bottom

		' Left crossing of the height y with the main circle's outline.
		Dim radiusX As Double = mainCircleRect.Width / 2
		Dim radiusY As Double = mainCircleRect.Height / 2
		Dim dy As Double = (y - (mainCircleRect.Top + radiusY)) / radiusY
		Dim outlineX As Integer = CInt(mainCircleRect.Left + radiusX - radiusX * Math.Sqrt(Math.Max(0, 1 - dy * dy)))

		' OnPaint draws the name left of point 1 with a 5 px gap, so point 1 moves right until the
		' name still starts inside the control.
		Dim nameWidth As Integer = g.MeasureString(data.Name, Font).ToSize.Width + 5

		' The line's gradient needs two different points, e.g. for a circle at the Minimum, which
		' has no size and touches the outline, so point 1 then moves one pixel left.
		Dim middle As Integer = dataCircleRect.Left + CInt(dataCircleRect.Width / 2)
		Dim lineStart As Integer = Math.Max(outlineX, nameWidth)
		If lineStart = middle Then lineStart -= 1

		Return New Point() {New Point(middle, y), New Point(lineStart, y)}
	End Function

End Class
