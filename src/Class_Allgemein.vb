''' <summary>
''' Clips a form to a rounded outline and paints edge strips on it during a Paint event, and reads a
''' grid column's name without throwing. The outline is a closed GraphicsPath of four straight edges
''' joined by four quarter arcs, and it becomes the form's Region. WhiteSmoke becomes the
''' transparency key, so WhiteSmoke fills vanish while DarkGray fills stay visible.
''' </summary>
Public Class Class_Allgemein
    Sub form_rounded_corners(f As Form, r As Integer, e As System.Windows.Forms.PaintEventArgs)

        Dim bounds As Rectangle 'for gradient colors of blue part
        bounds = New Rectangle(0, 0, f.Width, f.Height - 70)

        Dim roundedRect As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        Dim bottom As Integer = f.Height, right As Integer = f.Width
        ' AddArc takes the bounding box of the full ellipse, so each corner box is 2r wide; with r
        ' = 10 on a 300 x 200 form, the top-right arc sits in a 20 x 20 box at (280, 0) and sweeps
        ' from 270° to 360°.
        Dim widthRadius As Integer = (r * 2)
        Dim heightRadius As Integer = (r * 2)
        roundedRect.AddLine(r, 0, right - r, 0)
        roundedRect.AddArc(right - widthRadius, 0, widthRadius, heightRadius, 270, 90)
        roundedRect.AddLine(right, r, right, bottom - r)
        roundedRect.AddArc(right - widthRadius, bottom - heightRadius, widthRadius, heightRadius, 0, 90)
        roundedRect.AddLine(right - r, bottom, r, bottom)
        roundedRect.AddArc(0, bottom - heightRadius, widthRadius, heightRadius, 90, 90)
        roundedRect.AddLine(0, bottom - r, 0, r)
        roundedRect.AddArc(0, 0, widthRadius, heightRadius, 180, 90)
        f.Region = New System.Drawing.Region(roundedRect)
        f.TransparencyKey = System.Drawing.Color.WhiteSmoke

        ' Rectangle takes a width and height, not a right and bottom, so this is a strip
        ' voffset_schatten wide at the bottom-left corner in the transparent key colour; the next
        ' fill does the same at the top-right.
        bounds = New Rectangle(0, f.Height - voffset_schatten, voffset_schatten, f.Height)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, bounds)

        bounds = New Rectangle(f.Width - voffset_schatten, 0, f.Width, voffset_schatten)
        e.Graphics.FillRectangle(Brushes.WhiteSmoke, bounds)

        bounds = New Rectangle(voffset_schatten, f.Height - voffset_schatten, f.Width, f.Height)
        Dim linearGradientBrush As System.Drawing.Drawing2D.LinearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(bounds, Color.DarkGray, Color.WhiteSmoke, Drawing.Drawing2D.LinearGradientMode.Vertical)
        e.Graphics.FillRectangle(Brushes.DarkGray, bounds)
        linearGradientBrush.Dispose()


        bounds = New Rectangle(f.Width - voffset_schatten, voffset_schatten, f.Width, f.Height)
        linearGradientBrush = New System.Drawing.Drawing2D.LinearGradientBrush(bounds, Color.DarkGray, Color.WhiteSmoke, Drawing.Drawing2D.LinearGradientMode.Horizontal)
        e.Graphics.FillRectangle(Brushes.DarkGray, bounds)
        linearGradientBrush.Dispose()

    End Sub
    ''' <summary>
    ''' Returns the column's Name, or an empty string when the index is out of range or the lookup
    ''' throws.
    ''' </summary>
    Function gridview_get_columname(xdatagridview As DataGridView, xcolumn As Integer) As String
        Dim val As String = ""
        Try
            val = xdatagridview.Columns(xcolumn).Name
        Catch ex As Exception
        End Try
        gridview_get_columname = val
    End Function


End Class
