' Stand-in for the report engine's PDF export (DataDynamics.ActiveReports.Export.Pdf), handing on to
' PDFsharp: one PDF page per report page, of the report page's size, with the page drawn at 150 dpi
' as a PNG image over the whole of it. Security.Permissions is kept but not applied: PDFsharp
' applies permissions only with an owner password, and the callers give none.
Imports System.Drawing
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf
Imports Doc = DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports.Export.Pdf

    Public Enum PdfPermissions
        None = 0
    End Enum

    Public Class PdfSecurity
        Public Property Permissions As PdfPermissions
    End Class

    Public Class PdfExport
        Public ReadOnly Property Security As New PdfSecurity

        Public Sub Export(document As Doc.Document, filePath As String)
            Using pdf As New PdfDocument
                For Each pg In document.Pages
                    Dim p = pdf.AddPage()
                    p.Width = XUnit.FromInch(pg.Width)
                    p.Height = XUnit.FromInch(pg.Height)
                    Using bmp = pg.Draw(Doc.Document.PrintDpi), ms As New System.IO.MemoryStream
                        bmp.Save(ms, Imaging.ImageFormat.Png)
                        ms.Position = 0
                        Using g = XGraphics.FromPdfPage(p), img = XImage.FromStream(ms)
                            g.DrawImage(img, 0, 0, p.Width.Point, p.Height.Point)
                        End Using
                    End Using
                Next
                pdf.Save(filePath)
            End Using
        End Sub
    End Class

End Namespace
