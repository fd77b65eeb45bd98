' Stand-in for the report engine's report class and its layout parts (DataDynamics.ActiveReports),
' written from the program's calls in RptSK5101_Out.vb. It is no renderer: LoadLayout reads the
' plain XML layout (.rpx, format below) into Sections and their Controls in file order; Run raises
' DataInitialize, then FetchData until EOF, copies each record's Fields into the controls bound by
' DataField, raises the sections' Format and lays page header, group header (once per page) and
' detail rows out on pages, a new page when one is full; the group footer follows the last row and
' the page footer closes each page. Document.Page keeps what it drew and draws it as a bitmap.
'
' .rpx: <Report PageWidth PageHeight Margin FontName> holding the sections in order as elements
' PageHeader / GroupHeader / Detail / GroupFooter / PageFooter (Name, Height, inches), each holding
' its controls as Label / TextBox / Line elements with Name, Left, Top, Width, Height (inches, from
' the section's top left inside the margin; a Line runs from Left,Top to Left+Width,Top+Height),
' Text, DataField, Visible="False", Size (points, 7 when missing), Align (Left, Center, Right) and,
' on a TextBox, SummaryType="PageCount" with SummaryRunning: None gives the page count, Group or
' All the running page number.
Imports System.Drawing
Imports System.Xml
Imports Doc = DataDynamics.ActiveReports.Document

Namespace DataDynamics.ActiveReports

    Public Enum SummaryRunning
        None
        Group
        All
    End Enum

    Public Enum SummaryType
        None
        PageCount
    End Enum

    Public MustInherit Class ARControl
        Public Name As String = ""
        Public Left, Top, Width, Height As Single
        Public Visible As Boolean = True
        Public Text As String = ""
        Public DataField As String = ""
        Public FontSize As Single = 7
        Public Alignment As StringAlignment = StringAlignment.Near
    End Class

    Public Class Label : Inherits ARControl : End Class
    Public Class Line : Inherits ARControl : End Class

    Public Class TextBox
        Inherits ARControl
        Public SummaryType As SummaryType
        Public SummaryRunning As SummaryRunning
    End Class

    Public Class Section
        Public Name As String = ""
        Public Height As Single
        Public BackColor As Color = Color.Empty
        Public ReadOnly Controls As New List(Of ARControl)
        Public Event Format As EventHandler

        Friend Sub DoFormat()
            RaiseEvent Format(Me, EventArgs.Empty)
        End Sub
    End Class

    Public Class PageHeader : Inherits Section : End Class
    Public Class GroupHeader : Inherits Section : End Class
    Public Class Detail : Inherits Section : End Class
    Public Class GroupFooter : Inherits Section : End Class
    Public Class PageFooter : Inherits Section : End Class

    Public Class SectionCollection
        Inherits List(Of Section)
        Default Public Overloads ReadOnly Property Item(name As String) As Section
            Get
                Return Find(Function(s) s.Name = name)
            End Get
        End Property
    End Class

    Public Class Field
        Public Name As String
        Public Value As Object
    End Class

    Public Class FieldCollection
        Private ReadOnly mdic As New Dictionary(Of String, Field)

        Public Sub Add(name As String)
            mdic(name) = New Field With {.Name = name}
        End Sub

        Default Public ReadOnly Property Item(name As String) As Field
            Get
                Return mdic(name)
            End Get
        End Property

        Friend Function Find(name As String) As Field
            Dim f As Field = Nothing
            mdic.TryGetValue(name, f)
            Return f
        End Function
    End Class

    Public Class ActiveReport
        Public Class FetchEventArgs
            Inherits EventArgs
            Public EOF As Boolean = True
        End Class

        Public Event DataInitialize As EventHandler
        Public Event FetchData(sender As Object, eArgs As FetchEventArgs)

        Public ReadOnly Sections As New SectionCollection
        Public ReadOnly Fields As New FieldCollection
        Public ReadOnly Document As New Doc.Document

        Private mPageW As Single = 11.69F, mPageH As Single = 8.27F, mMargin As Single = 0.3F
        Private mFontName As String = "IPAGothic"
        Private mBottom As Single

        Public Sub LoadLayout(type As Type, resourceName As String)
            Dim xml As New XmlDocument
            Using st = type.Assembly.GetManifestResourceStream(resourceName)
                xml.Load(st)
            End Using
            Dim root = xml.DocumentElement
            mPageW = Val(Attr(root, "PageWidth", "11.69"))
            mPageH = Val(Attr(root, "PageHeight", "8.27"))
            mMargin = Val(Attr(root, "Margin", "0.3"))
            mFontName = Attr(root, "FontName", "IPAGothic")
            Sections.Clear()
            For Each xs As XmlElement In root.SelectNodes("*")
                Dim sec As Section
                Select Case xs.Name
                    Case "PageHeader" : sec = New PageHeader
                    Case "GroupHeader" : sec = New GroupHeader
                    Case "Detail" : sec = New Detail
                    Case "GroupFooter" : sec = New GroupFooter
                    Case "PageFooter" : sec = New PageFooter
                    Case Else : Throw New XmlException("unknown section " & xs.Name)
                End Select
                sec.Name = xs.GetAttribute("Name")
                sec.Height = Val(Attr(xs, "Height", "0"))
                For Each xc As XmlElement In xs.SelectNodes("*")
                    Dim c As ARControl
                    Select Case xc.Name
                        Case "Label" : c = New Label
                        Case "TextBox" : c = New TextBox
                        Case "Line" : c = New Line
                        Case Else : Throw New XmlException("unknown control " & xc.Name)
                    End Select
                    c.Name = xc.GetAttribute("Name")
                    c.Left = Val(Attr(xc, "Left", "0"))
                    c.Top = Val(Attr(xc, "Top", "0"))
                    c.Width = Val(Attr(xc, "Width", "0"))
                    c.Height = Val(Attr(xc, "Height", "0"))
                    c.Text = xc.GetAttribute("Text")
                    c.DataField = xc.GetAttribute("DataField")
                    c.Visible = xc.GetAttribute("Visible") <> "False"
                    c.FontSize = Val(Attr(xc, "Size", "7"))
                    Select Case xc.GetAttribute("Align")
                        Case "Right" : c.Alignment = StringAlignment.Far
                        Case "Center" : c.Alignment = StringAlignment.Center
                    End Select
                    If TypeOf c Is TextBox Then
                        CType(c, TextBox).SummaryType = [Enum].Parse(GetType(SummaryType), Attr(xc, "SummaryType", "None"))
                        CType(c, TextBox).SummaryRunning = [Enum].Parse(GetType(SummaryRunning), Attr(xc, "SummaryRunning", "None"))
                    End If
                    sec.Controls.Add(c)
                Next
                Sections.Add(sec)
            Next
        End Sub

        Private Shared Function Attr(e As XmlElement, name As String, def As String) As String
            Return If(e.HasAttribute(name), e.GetAttribute(name), def)
        End Function

        Public Sub Run()
            Run(False)
        End Sub

        ' The Boolean is taken as the callers give it; the stand-in always lays the whole report out
        ' before it returns.
        Public Sub Run(syncDocument As Boolean)
            Document.Pages.Clear()
            mBottom = mPageH - mMargin
            For Each s In Sections
                If TypeOf s Is PageFooter Then mBottom -= s.Height
            Next
            RaiseEvent DataInitialize(Me, EventArgs.Empty)
            BindFields()
            Dim page As Doc.Page = Nothing
            Dim y As Single
            Do
                Dim e As New FetchEventArgs
                RaiseEvent FetchData(Me, e)
                If e.EOF Then Exit Do
                BindFields()
                For Each s In Sections
                    If TypeOf s Is Detail Then PutSection(s, page, y)
                Next
            Loop
            If page Is Nothing Then NewPage(page, y)
            For Each s In Sections
                If TypeOf s Is GroupFooter Then PutSection(s, page, y)
            Next
            ' Page numbers are known only now.
            For i = 0 To Document.Pages.Count - 1
                For Each it In Document.Pages(i).Items
                    If it.Summary = 1 Then it.Text = CStr(i + 1)
                    If it.Summary = 2 Then it.Text = CStr(Document.Pages.Count)
                Next
            Next
            Document.OnPagesChanged()
        End Sub

        Private Sub BindFields()
            For Each s In Sections
                For Each c In s.Controls
                    Dim f = If(c.DataField = "", Nothing, Fields.Find(c.DataField))
                    If f IsNot Nothing Then c.Text = Convert.ToString(f.Value)
                Next
            Next
        End Sub

        Private Sub PutSection(sec As Section, ByRef page As Doc.Page, ByRef y As Single)
            sec.DoFormat()
            If page Is Nothing OrElse y + sec.Height > mBottom Then NewPage(page, y)
            Draw(sec, page, y)
            y += sec.Height
        End Sub

        Private Sub NewPage(ByRef page As Doc.Page, ByRef y As Single)
            page = New Doc.Page(mPageW, mPageH, mFontName)
            Document.Pages.Add(page)
            y = mMargin
            For Each s In Sections
                If TypeOf s Is PageHeader OrElse TypeOf s Is GroupHeader Then
                    s.DoFormat()
                    Draw(s, page, y)
                    y += s.Height
                ElseIf TypeOf s Is PageFooter Then
                    s.DoFormat()
                    Draw(s, page, mBottom)
                End If
            Next
        End Sub

        Private Sub Draw(sec As Section, page As Doc.Page, y As Single)
            If Not sec.BackColor.IsEmpty Then
                page.Items.Add(New Doc.PageItem With {.Name = sec.Name, .Left = mMargin, .Top = y,
                               .Width = mPageW - 2 * mMargin, .Height = sec.Height, .Fill = sec.BackColor})
            End If
            For Each c In sec.Controls
                If Not c.Visible Then Continue For
                Dim it As New Doc.PageItem With {.Name = c.Name, .Left = mMargin + c.Left, .Top = y + c.Top,
                    .Width = c.Width, .Height = c.Height, .FontSize = c.FontSize, .Alignment = c.Alignment,
                    .IsLine = TypeOf c Is Line, .Text = If(TypeOf c Is Line, "", c.Text)}
                Dim tb = TryCast(c, TextBox)
                If tb IsNot Nothing AndAlso tb.SummaryType = SummaryType.PageCount Then
                    it.Summary = If(tb.SummaryRunning = SummaryRunning.None, 2, 1)
                End If
                page.Items.Add(it)
            Next
        End Sub
    End Class

End Namespace
