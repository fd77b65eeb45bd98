' Stand-in for the report engine's document (DataDynamics.ActiveReports.Document): the pages that
' ActiveReport.Run laid out. Each Page keeps the items it shows (PageItem: control name, text,
' place in inches) and draws them on demand as a System.Drawing bitmap (white landscape page, the
' layout's font, IPAGothic). The printer is a device and is not rebuilt: Print writes each page as
' a 150 dpi PNG into the spool folder <folder of the running program>/spool/<printer>/, files
' <yyyyMMddHHmmssfff>_<page 001, 002...>.png; <printer> is Printer.PrinterName, else the print
' settings' printer name, else "default", with "_" for characters a file name can't hold. Pages
' FromPage..ToPage only when Printer.PrinterSettings.PrintRange is SomePages. showDialog True shows
' the WinForms PrintDialog on Printer first and prints nothing unless it is answered OK: under Mono
' it works with no printer installed (empty printer name, so the "default" folder). showProgress
' and usePrintingThread are taken but not used: the spool is written at once, on the caller's
' thread.
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Windows.Forms

Namespace DataDynamics.ActiveReports.Document

    Public Class PageItem
        Public Name As String = ""
        Public Text As String = ""
        Public Left, Top, Width, Height As Single
        Public FontSize As Single
        Public Alignment As StringAlignment
        Public IsLine As Boolean
        Public Fill As Color = Color.Empty
        ' 1 page number, 2 page count: set by ActiveReport.Run once all pages are laid out.
        Friend Summary As Integer
    End Class

    Public Class Page
        Public ReadOnly Width, Height As Single
        Public ReadOnly FontName As String
        Public ReadOnly Items As New List(Of PageItem)

        Public Sub New(width As Single, height As Single, fontName As String)
            Me.Width = width
            Me.Height = height
            Me.FontName = fontName
        End Sub

        ' Drawn in pixels, fonts sized in pixels: under libgdiplus no text showed with PageUnit Inch.
        Public Function Draw(dpi As Single) As Bitmap
            Dim bmp As New Bitmap(CInt(Width * dpi), CInt(Height * dpi))
            bmp.SetResolution(dpi, dpi)
            Dim fonts As New Dictionary(Of Single, Font)
            Using g = Graphics.FromImage(bmp), pen As New Pen(Color.Black, Math.Max(1, dpi / 100)), sf As New StringFormat(StringFormatFlags.NoWrap)
                g.Clear(Color.White)
                g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias
                sf.LineAlignment = StringAlignment.Center
                For Each it In Items
                    Dim r As New RectangleF(it.Left * dpi, it.Top * dpi, it.Width * dpi, it.Height * dpi)
                    If it.IsLine Then
                        g.DrawLine(pen, r.Left, r.Top, r.Right, r.Bottom)
                    ElseIf Not it.Fill.IsEmpty Then
                        Using br As New SolidBrush(it.Fill)
                            g.FillRectangle(br, r)
                        End Using
                    ElseIf it.Text <> "" Then
                        If Not fonts.ContainsKey(it.FontSize) Then fonts(it.FontSize) = New Font(FontName, it.FontSize * dpi / 72, GraphicsUnit.Pixel)
                        sf.Alignment = it.Alignment
                        r.Inflate(-0.02F * dpi, 0)
                        g.DrawString(it.Text, fonts(it.FontSize), Brushes.Black, r, sf)
                    End If
                Next
            End Using
            For Each f In fonts.Values
                f.Dispose()
            Next
            Return bmp
        End Function
    End Class

    ' The name is kept here (the settings' own name when empty): Mono's PrinterSettings.PrinterName
    ' throws for a printer that it does not know.
    Public Class Printer
        Inherits PrintDocument
        Public Property PrinterName As String = ""
    End Class

    Public Class Document
        Public Const PrintDpi As Single = 150
        Public ReadOnly Pages As New List(Of Page)
        Public ReadOnly Printer As New Printer
        Friend Event PagesChanged()

        Friend Sub OnPagesChanged()
            RaiseEvent PagesChanged()
        End Sub

        Public Sub Print(showPrintDialog As Boolean, showPrintProgressDialog As Boolean, usePrintingThread As Boolean)
            Dim ps = Printer.PrinterSettings
            If showPrintDialog Then
                If ps.ToPage = 0 Then ps.FromPage = 1 : ps.ToPage = Pages.Count
                Using dlg As New PrintDialog With {.Document = Printer, .AllowSomePages = True}
                    If dlg.ShowDialog() <> DialogResult.OK Then Return
                End Using
            End If
            Dim intFrom = 1, intTo = Pages.Count
            If ps.PrintRange = PrintRange.SomePages Then
                intFrom = Math.Max(1, ps.FromPage)
                intTo = Math.Min(Pages.Count, ps.ToPage)
            End If
            Dim strName = If(If(Printer.PrinterName <> "", Printer.PrinterName, ps.PrinterName), "").Trim
            If strName = "" Then strName = "default"
            For Each ch In IO.Path.GetInvalidFileNameChars
                strName = strName.Replace(ch, "_"c)
            Next
            Dim strDir = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "spool", strName)
            IO.Directory.CreateDirectory(strDir)
            Dim strStamp = Now.ToString("yyyyMMddHHmmssfff")
            For i = intFrom To intTo
                Using bmp = Pages(i - 1).Draw(PrintDpi)
                    bmp.Save(IO.Path.Combine(strDir, strStamp & "_" & i.ToString("000") & ".png"), Imaging.ImageFormat.Png)
                End Using
            Next
        End Sub
    End Class

End Namespace
