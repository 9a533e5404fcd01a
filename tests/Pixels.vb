Imports System.Reflection

''' <summary>
''' Paints a control as the screen would and reads the picture.
''' </summary>
Public Module Pixels

    Public Function Render(control As Control) As Bitmap
        Dim bmp As New Bitmap(control.Width, control.Height)
        control.DrawToBitmap(bmp, New Rectangle(0, 0, control.Width, control.Height))
        Return bmp
    End Function

    Public Sub AssertColor(expected As Color, bmp As Bitmap, x As Integer, y As Integer)
        Dim actual As Color = bmp.GetPixel(x, y)
        Assert.True(expected.ToArgb = actual.ToArgb, String.Format("({0}, {1}) is {2}, not {3}", x, y, actual, expected))
    End Sub

    ''' <summary>
    ''' How many pixels inside area have the colour.
    ''' </summary>
    Public Function CountColor(bmp As Bitmap, area As Rectangle, color As Color) As Integer
        Dim count As Integer = 0
        For x As Integer = Math.Max(0, area.Left) To Math.Min(bmp.Width, area.Right) - 1
            For y As Integer = Math.Max(0, area.Top) To Math.Min(bmp.Height, area.Bottom) - 1
                If bmp.GetPixel(x, y).ToArgb = color.ToArgb Then count += 1
            Next
        Next
        Return count
    End Function

    ''' <summary>
    ''' How many pixels inside area differ from the background.
    ''' </summary>
    Public Function Inked(bmp As Bitmap, area As Rectangle, background As Color) As Integer
        Return area.Width * area.Height - CountColor(bmp, area, background)
    End Function

    ''' <summary>
    ''' The colour that a translucent colour gives over an opaque one.
    ''' </summary>
    Public Function Blend(over As Color, under As Color) As Color
        Dim mix = Function(a As Integer, b As Integer) CInt(b + (a - b) * over.A / 255)
        Return Color.FromArgb(mix(over.R, under.R), mix(over.G, under.G), mix(over.B, under.B))
    End Function

    Public Sub AssertNear(expected As Color, bmp As Bitmap, x As Integer, y As Integer)
        Dim actual As Color = bmp.GetPixel(x, y)
        Assert.True(Math.Abs(CInt(expected.R) - actual.R) <= 2 AndAlso Math.Abs(CInt(expected.G) - actual.G) <= 2 AndAlso Math.Abs(CInt(expected.B) - actual.B) <= 2,
                    String.Format("({0}, {1}) is {2}, not about {3}", x, y, actual, expected))
    End Sub

    ''' <summary>
    ''' Moves the mouse over a control, as Windows Forms reports it to the control.
    ''' </summary>
    Public Sub MoveMouse(control As Control, x As Integer, y As Integer)
        GetType(Control).GetMethod("OnMouseMove", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {New MouseEventArgs(MouseButtons.None, 0, x, y, 0)})
    End Sub

    Public Sub LeaveMouse(control As Control)
        GetType(Control).GetMethod("OnMouseLeave", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(control, {EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Puts the control on a form and shows it, so that it has a window as in a program.
    ''' </summary>
    Public Function Shown(control As Control) As Form
        Dim form As New Form With {.ClientSize = New Size(control.Width + 20, control.Height + 20)}
        form.Controls.Add(control)
        form.Show()
        Application.DoEvents()
        Return form
    End Function

End Module
