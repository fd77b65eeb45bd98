' Stand-in for the report engine's preview control (DataDynamics.ActiveReports.Viewer) and its
' toolbar parts (DataDynamics.ActiveReports.Toolbar). Viewer is a UserControl: a ToolStrip built
' from Toolbar.Tools (rebuilt whenever Tools changes) above a scrolling panel showing
' Document.Pages(ReportViewer.CurrentPage) drawn at 96 dpi x ReportViewer.Zoom, shown again when the
' document's pages change. The default tools are 前頁 (Id 1), 次頁 (2), a separator, 縮小 (3), a
' separator, 拡大 (4); Insert past the end appends. Clicking a tool raises ToolClick (the default
' ones also turn the page or zoom). The panel and the page take no focus, so the viewer keeps it and
' its own KeyDown sees the keys. TableOfContents, MultiplePageCols/Rows, ViewType, ButtonStyle and
' ImageIndex are only kept: one page at a time, no table of contents, no icons.
Imports System.Drawing
Imports System.Windows.Forms
Imports Doc = DataDynamics.ActiveReports.Document
Imports TB = DataDynamics.ActiveReports.Toolbar

Namespace DataDynamics.ActiveReports.Toolbar

    Public Enum ButtonStyle
        Text
        TextAndIcon
    End Enum

    Public Class Tool
        Public Property Caption As String = ""
        Public Property ToolTip As String = ""
        Public Property Id As Integer
    End Class

    Public Class Button
        Inherits Tool
        Public Property ImageIndex As Integer = -1
        Public Property ButtonStyle As ButtonStyle
    End Class

    Public Class Separator : Inherits Tool : End Class

    Public Class ToolClickEventArgs
        Inherits EventArgs
        Public ReadOnly Tool As Tool

        Public Sub New(tool As Tool)
            Me.Tool = tool
        End Sub
    End Class

    Public Class ToolsCollection
        Private ReadOnly mlst As New List(Of Tool)
        Friend Event Changed()

        Public ReadOnly Property Count As Integer
            Get
                Return mlst.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(index As Integer) As Tool
            Get
                Return mlst(index)
            End Get
        End Property

        Public Sub Insert(index As Integer, tool As Tool)
            mlst.Insert(Math.Min(index, mlst.Count), tool)
            RaiseEvent Changed()
        End Sub

        Public Sub RemoveAt(index As Integer)
            mlst.RemoveAt(index)
            RaiseEvent Changed()
        End Sub
    End Class

End Namespace

Namespace DataDynamics.ActiveReports.Viewer

    Public Enum ViewType
        Normal
    End Enum

    Public Class TableOfContents
        Public Property Text As String = ""
        Public Property Width As Integer
    End Class

    Public Class ViewerToolbar
        Private ReadOnly mStrip As ToolStrip
        Public ReadOnly Tools As New TB.ToolsCollection

        Friend Sub New(strip As ToolStrip)
            mStrip = strip
        End Sub

        Public Property Font As Font
            Get
                Return mStrip.Font
            End Get
            Set(value As Font)
                mStrip.Font = value
            End Set
        End Property
    End Class

    Public Class ReportViewer
        Private ReadOnly mViewer As Viewer
        Private mPage As Integer
        Private mZoom As Double = 1

        Friend Sub New(viewer As Viewer)
            mViewer = viewer
        End Sub

        Public Property CurrentPage As Integer
            Get
                Return mPage
            End Get
            Set(value As Integer)
                mPage = value
                mViewer.ShowPage()
            End Set
        End Property

        Public Property Zoom As Double
            Get
                Return mZoom
            End Get
            Set(value As Double)
                mZoom = value
                mViewer.ShowPage()
            End Set
        End Property

        Public Property MultiplePageCols As Integer
        Public Property MultiplePageRows As Integer
        Public Property ViewType As ViewType
    End Class

    Public Class Viewer
        Inherits UserControl

        Public Event ToolClick(sender As Object, e As TB.ToolClickEventArgs)
        Public ReadOnly Property ReportViewer As ReportViewer
        Public ReadOnly Property TableOfContents As New TableOfContents
        Public ReadOnly Property Toolbar As ViewerToolbar

        Private ReadOnly mStrip As New ToolStrip
        Private ReadOnly mPanel As New Panel With {.Dock = DockStyle.Fill, .AutoScroll = True, .BackColor = Color.DimGray}
        Private ReadOnly mPic As New PictureBox With {.Location = New Point(8, 8)}
        Private mDoc As Doc.Document

        Public Sub New()
            ReportViewer = New ReportViewer(Me)
            Toolbar = New ViewerToolbar(mStrip)
            mPanel.Controls.Add(mPic)
            Controls.Add(mPanel)
            Controls.Add(mStrip)
            AddHandler Toolbar.Tools.Changed, AddressOf BuildToolbar
            Toolbar.Tools.Insert(0, New TB.Button With {.Caption = "前頁", .Id = 1})
            Toolbar.Tools.Insert(1, New TB.Button With {.Caption = "次頁", .Id = 2})
            Toolbar.Tools.Insert(2, New TB.Separator)
            Toolbar.Tools.Insert(3, New TB.Button With {.Caption = "縮小", .Id = 3})
            Toolbar.Tools.Insert(4, New TB.Separator)
            Toolbar.Tools.Insert(5, New TB.Button With {.Caption = "拡大", .Id = 4})
        End Sub

        Public Property Document As Doc.Document
            Get
                Return mDoc
            End Get
            Set(value As Doc.Document)
                If mDoc IsNot Nothing Then RemoveHandler mDoc.PagesChanged, AddressOf ShowPage
                mDoc = value
                If mDoc IsNot Nothing Then AddHandler mDoc.PagesChanged, AddressOf ShowPage
                ReportViewer.CurrentPage = 0
            End Set
        End Property

        Friend Sub ShowPage()
            Dim old = mPic.Image
            mPic.Image = Nothing
            If old IsNot Nothing Then old.Dispose()
            If mDoc Is Nothing OrElse mDoc.Pages.Count = 0 Then Return
            Dim n = Math.Max(0, Math.Min(ReportViewer.CurrentPage, mDoc.Pages.Count - 1))
            If n <> ReportViewer.CurrentPage Then
                ReportViewer.CurrentPage = n
                Return
            End If
            mPic.Image = mDoc.Pages(n).Draw(CSng(96 * ReportViewer.Zoom))
            mPic.Size = mPic.Image.Size
        End Sub

        Private Sub BuildToolbar()
            mStrip.Items.Clear()
            For i = 0 To Toolbar.Tools.Count - 1
                Dim t = Toolbar.Tools(i)
                If TypeOf t Is TB.Separator Then
                    mStrip.Items.Add(New ToolStripSeparator)
                Else
                    Dim b As New ToolStripButton(t.Caption) With {.ToolTipText = t.ToolTip, .Tag = t}
                    AddHandler b.Click, AddressOf Tool_Click
                    mStrip.Items.Add(b)
                End If
            Next
        End Sub

        Private Sub Tool_Click(sender As Object, e As EventArgs)
            Dim t = CType(CType(sender, ToolStripItem).Tag, TB.Tool)
            Select Case t.Id
                Case 1 : ReportViewer.CurrentPage -= 1
                Case 2 : ReportViewer.CurrentPage += 1
                Case 3 : ReportViewer.Zoom /= 1.25
                Case 4 : ReportViewer.Zoom *= 1.25
            End Select
            RaiseEvent ToolClick(Me, New TB.ToolClickEventArgs(t))
        End Sub

        Protected Overrides Sub OnMouseWheel(e As MouseEventArgs)
            mPanel.AutoScrollPosition = New Point(-mPanel.AutoScrollPosition.X, -mPanel.AutoScrollPosition.Y - e.Delta)
            MyBase.OnMouseWheel(e)
        End Sub
    End Class

End Namespace
