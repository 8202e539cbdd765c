' Stand-in for Gnostice PDFOne (namespace Gnostice.PDFOne): the members modSEPA uses to write payment
' advice PDFs. Pages record what is drawn on them (positions in inches from the top left corner) and
' PDFDocument.Save draws it through PDFsharp.
Imports PdfSharp.Drawing

Namespace Gnostice.PDFOne

    Public Enum PDFAlignment
        Left
        Right
        Center
    End Enum

    Public Enum StdType1Font
        Helvetica
    End Enum

    Public Enum PDFMeasurementUnit
        Inch
    End Enum

    Public Class PDFFont
        Friend ReadOnly XFont As XFont

        Public Sub New(font As StdType1Font, size As Integer)
            PdfFonts.Install()
            XFont = New XFont(font.ToString, size)
        End Sub

        ''' <summary>Width of the text in this font, in inches (the one unit the code asks for).</summary>
        Public Function GetTextWidth(text As String, unit As PDFMeasurementUnit) As Single
            Return XGraphics.CreateMeasureContext(New XSize(1, 1), XGraphicsUnit.Point, XPageDirection.Downwards).MeasureString(text, XFont).Width / 72
        End Function
    End Class

    Public Class PDFPage
        Friend ReadOnly Draws As New List(Of Action(Of XGraphics))

        ''' <summary>Only A4 is used; Save gives every page that size.</summary>
        Public Sub New(kind As Printing.PaperKind)
        End Sub

        Friend Shared Function ToXPen(pen As Pen) As XPen
            Return New XPen(XColor.FromArgb(pen.Color.ToArgb), pen.Width)
        End Function

        ''' <summary>Writes text with its top left corner at x, y (inches).</summary>
        Public Sub WriteText(text As String, font As PDFFont, x As Double, y As Double)
            Draws.Add(Sub(g) g.DrawString(text, font.XFont, XBrushes.Black, x * 72, y * 72, XStringFormats.TopLeft))
        End Sub

        ''' <summary>Rectangle at x, y with width and height (inches), filled and/or outlined in the pen's colour.</summary>
        Public Sub DrawRectangle(pen As Pen, x As Double, y As Double, width As Double, height As Double, fill As Boolean, stroke As Boolean)
            Draws.Add(Sub(g) g.DrawRectangle(If(stroke, ToXPen(pen), Nothing), If(fill, New XSolidBrush(XColor.FromArgb(pen.Color.ToArgb)), Nothing), x * 72, y * 72, width * 72, height * 72))
        End Sub

        Public Sub DrawLine(pen As Pen, p1 As PointF, p2 As PointF)
            Draws.Add(Sub(g) g.DrawLine(ToXPen(pen), p1.X * 72, p1.Y * 72, p2.X * 72, p2.Y * 72))
        End Sub

        ''' <summary>Places the table with its top left corner at x, y (inches).</summary>
        Public Sub AddTable(x As Single, y As Single, table As PDFTable)
            Draws.Add(Sub(g) table.Draw(g, x * 72, y * 72))
        End Sub
    End Class

    ''' <summary>Cells fill rows left to right; a row ends when its column spans reach the column count.</summary>
    Public Class PDFTable
        Private ReadOnly Widths As Single()
        Private ReadOnly RowHeight As Single
        Private ReadOnly Cells As New List(Of Cell)
        Public Property CellLeftMargin As Single
        Public Property CellRightMargin As Single
        ''' <summary>When set, cell text wraps at word breaks and the row grows to hold it.</summary>
        Public Property AutoAdjustRowHeight As Boolean

        Private Class Cell
            Public Span As Integer, Back As Color, Text As String, Font As PDFFont, Fore As Color, Align As PDFAlignment
        End Class

        ''' <summary>Columns one inch wide, rows 0.2 inch high.</summary>
        Public Sub New(columns As Integer)
            Me.New(columns, Enumerable.Repeat(1.0F, columns).ToArray, 0.2F, PDFMeasurementUnit.Inch)
        End Sub

        ''' <summary>Column widths and minimum row height in inches.</summary>
        Public Sub New(columns As Integer, columnWidths As Single(), rowHeight As Single, unit As PDFMeasurementUnit)
            Widths = columnWidths
            Me.RowHeight = rowHeight
        End Sub

        ''' <summary>Adds the next cell, spanning colSpan columns (every caller passes rowSpan 1; rows are one cell high).</summary>
        Public Sub AddCell(rowSpan As Integer, colSpan As Integer, backColor As Color, text As String, font As PDFFont, foreColor As Color, align As PDFAlignment)
            Cells.Add(New Cell With {.Span = colSpan, .Back = backColor, .Text = text, .Font = font, .Fore = foreColor, .Align = align})
        End Sub

        Public Sub AddCell(rowSpan As Integer, colSpan As Integer, text As String, align As PDFAlignment)
            AddCell(rowSpan, colSpan, Color.Empty, text, New PDFFont(StdType1Font.Helvetica, 10), Color.Black, align)
        End Sub

        Friend Sub Draw(g As XGraphics, x As Double, y As Double)
            Dim row As New List(Of Cell), cols = 0
            For Each c In Cells
                row.Add(c)
                cols += c.Span
                If cols >= Widths.Length OrElse c Is Cells.Last Then
                    y = DrawRow(g, row, x, y)
                    row.Clear()
                    cols = 0
                End If
            Next
        End Sub

        ' Draws one row at y (points) and gives the y below it.
        Private Function DrawRow(g As XGraphics, row As List(Of Cell), x As Double, y As Double) As Double
            Dim ws As New List(Of Double), lines As New List(Of List(Of String)), col = 0, h = RowHeight * 72.0
            For Each c In row
                ws.Add(Widths.Skip(col).Take(c.Span).Sum() * 72.0)
                col += c.Span
                lines.Add(Wrap(g, c, ws.Last - (CellLeftMargin + CellRightMargin) * 72))
                If AutoAdjustRowHeight Then h = Math.Max(h, lines.Last.Count * c.Font.XFont.GetHeight + 4)
            Next
            For k = 0 To row.Count - 1
                Dim c = row(k), lh = c.Font.XFont.GetHeight, ty = y + (h - lines(k).Count * lh) / 2
                If c.Back <> Color.Empty Then g.DrawRectangle(New XSolidBrush(XColor.FromArgb(c.Back.ToArgb)), x, y, ws(k), h)
                g.DrawRectangle(New XPen(XColors.Black, 0.5), x, y, ws(k), h)
                For Each t In lines(k)
                    Dim tw = g.MeasureString(t, c.Font.XFont).Width
                    Dim tx = If(c.Align = PDFAlignment.Left, x + CellLeftMargin * 72, If(c.Align = PDFAlignment.Right, x + ws(k) - CellRightMargin * 72 - tw, x + (ws(k) - tw) / 2))
                    g.DrawString(t, c.Font.XFont, New XSolidBrush(XColor.FromArgb(c.Fore.ToArgb)), tx, ty, XStringFormats.TopLeft)
                    ty += lh
                Next
                x += ws(k)
            Next
            Return y + h
        End Function

        Private Function Wrap(g As XGraphics, c As Cell, width As Double) As List(Of String)
            Dim res As New List(Of String), line = ""
            If Not AutoAdjustRowHeight Then Return New List(Of String) From {c.Text}
            For Each word In c.Text.Split(" "c)
                Dim t = If(line = "", word, line & " " & word)
                If line <> "" AndAlso g.MeasureString(t, c.Font.XFont).Width > width Then
                    res.Add(line)
                    line = word
                Else
                    line = t
                End If
            Next
            res.Add(line)
            Return res
        End Function
    End Class

    Public Class PDFDocument
        Implements IDisposable
        Private ReadOnly Pages As New List(Of PDFPage)

        Public Sub AddPage(page As PDFPage)
            Pages.Add(page)
        End Sub

        Public Sub Save(fileName As String)
            PdfFonts.SaveA4(fileName, Pages.Select(Function(p) New Action(Of XGraphics)(Sub(g) p.Draws.ForEach(Sub(d) d(g)))))
        End Sub

        Public Sub Close()
            Pages.Clear()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Close()
        End Sub
    End Class
End Namespace
