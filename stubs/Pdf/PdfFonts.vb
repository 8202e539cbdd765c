' Shared by the DevExpress XtraPrinting and Gnostice PDFOne stand-ins (linked into both): a PDFsharp
' font resolver that maps every family the code asks for to Liberation Sans (Debian fonts-liberation),
' and the writing of A4 pages to a PDF file.
Imports PdfSharp.Fonts

Friend Class PdfFonts
    Implements IFontResolver

    Private Const Folder As String = "/usr/share/fonts/truetype/liberation/LiberationSans-"

    ''' <summary>Installs the resolver unless one is set already (PDFsharp takes it only once per process).</summary>
    Public Shared Sub Install()
        SyncLock GetType(GlobalFontSettings)
            If GlobalFontSettings.FontResolver Is Nothing Then GlobalFontSettings.FontResolver = New PdfFonts
        End SyncLock
    End Sub

    ''' <summary>Writes one A4 page for each drawing action.</summary>
    Public Shared Sub SaveA4(fileName As String, pages As IEnumerable(Of Action(Of PdfSharp.Drawing.XGraphics)))
        Install()
        Using doc As New PdfSharp.Pdf.PdfDocument
            For Each draw In pages
                Dim pg = doc.AddPage()
                pg.Size = PdfSharp.PageSize.A4
                Using g = PdfSharp.Drawing.XGraphics.FromPdfPage(pg)
                    draw(g)
                End Using
            Next
            doc.Save(fileName)
        End Using
    End Sub

    Public Function ResolveTypeface(familyName As String, bold As Boolean, italic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
        Return New FontResolverInfo(If(bold, If(italic, "BoldItalic", "Bold"), If(italic, "Italic", "Regular")))
    End Function

    Public Function GetFont(faceName As String) As Byte() Implements IFontResolver.GetFont
        Return IO.File.ReadAllBytes(Folder & faceName & ".ttf")
    End Function
End Class
