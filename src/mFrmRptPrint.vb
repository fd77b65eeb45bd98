' Shows, prints directly or exports to PDF the RptSK5101_Out report, with the global gintPrintType
' choosing the path: 1 preview, 2 direct print, 3 PDF. Load first gets the system date and a
' document-management sequence number, and each mode writes that number into its log line. For
' preview, the report is built on a background STA thread that calls back onto Viewer1's thread
' through Invoke, and Shown then adds print and close buttons to the toolbar. Printing from the
' preview goes through subPRINT_Go, reached by F9 or tool Id 333, while F1 or tool Id 444 closes.
Option Strict On
Option Explicit On

Imports DataDynamics.ActiveReports
Imports DataDynamics.ActiveReports.Extensibility
Imports DataDynamics.ActiveReports.Export.Pdf
Imports System.Drawing.Printing

Public Class mFrmRptPrint

    '***************************************************************
    'モジュール定数設定(プログラムID)
    Private Const mstrPGMID As String = "mFrmRptPrint"

    '---------------------------------------------------------------------
    '       起動時処理
    '
    '           mFrmRptPrintのLoad
    '---------------------------------------------------------------------
    Private Sub mFrmRptPrint_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) _
            Handles MyBase.Load

        'システム日付取得
        Call gobjCommDB.pfcGetSysdate()

        '文書管理ＳＥＱ取得
        Call gobjCommDB.pfcGetRrinrSEQ_999()


        'プリントタイプによって処理（印字前）
        Select Case gintPrintType

            ' The worker thread lets Load return and the form appear while the report is started.
            ' Thread1 hands the work back to Viewer1 at once.
            Case 1
                'プレビュー　の場合（別スレッドからレポートを生成する）
                Dim t1 As New System.Threading.Thread(AddressOf Thread1)
                ' As a background thread it does not keep the process running after the
                ' application exits.
                t1.IsBackground = True
                ' The apartment state must be set before Start.
                t1.SetApartmentState(System.Threading.ApartmentState.STA)
                t1.Start()

                ' The log line removes full-width and half-width spaces from the title and pads
                ' the sequence to eight digits, so 42 becomes 00000042.
                Call gobjCommDB.psbログ出力("mFrmRptPrint," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                            "プレビュー " & _
                                            ",文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & _
                                            ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))

            Case 2
                '即印字　の場合
                Dim prt As New RptSK5101_Out
                Dim blnChk As Boolean = False

                Viewer1.Document = prt.Document

                ' A non-blank gstrPrinterNm overwrites the global gstrIniプリンター, so the override
                ' also applies to later uses of that global.
                If gstrPrinterNm.Trim = "" Then
                Else
                    gstrIniプリンター = gstrPrinterNm
                End If

                ' An empty name or "NON" means no printer is named. The report prints with the
                ' first two Print arguments True, unlike the named-printer path.
                If gstrIniプリンター = "" Or gstrIniプリンター = "NON" Then
                    prt.Run(False)
                    prt.Document.Print(True, True, False)
                Else
                    ' The name must match an installed printer exactly. The first match is used
                    ' and the loop stops.
                    For Each objPrn As String In PrinterSettings.InstalledPrinters
                        If objPrn = gstrIniプリンター Then
                            prt.Document.Printer.PrinterName = gstrIniプリンター
                            prt.Run(False)
                            prt.Document.Print(False, False, False)
                            blnChk = True
                            Exit For
                        End If
                    Next
                    ' If no installed printer has that name, the report prints the same way as the
                    ' unnamed case.
                    If blnChk = False Then
                        '指定のプリンタが無い場合・ｼｽﾃﾑ標準のプリンタへ印字する
                        prt.Run(False)
                        prt.Document.Print(True, True, False)
                    End If
                End If

                ' The log call below still runs, because Close does not end this method.
                Me.Close()

                Call gobjCommDB.psbログ出力("mFrmRptPrint," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                            "即印字 " & _
                                            ",文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & _
                                            ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))

            Case 3
                Dim prt As New RptSK5101_Out
                'ＰＤＦ用

                Viewer1.Document = prt.Document
                Call prt.Run()

                ' Writes the generated document to the path held in
                ' gobjCommDB.mstrCSV_Write_File_Name.
                PdfExport1.Export(prt.Document, gobjCommDB.mstrCSV_Write_File_Name)

                Me.Close()

                Call gobjCommDB.psbログ出力("mFrmRptPrint," & Replace(Replace(gHeaderTitle, "　", ""), " ", "") & _
                                            "ＰＤＦ " & _
                                            ",文書管理連番 :" & Format(gobjCommDB.mintPrintSEQ_999, "00000000") & _
                                            ",担当者 : " & Format(gFrmプリント範囲.glngIni担当者, "####0"))

        End Select
    End Sub

    ''' <summary>
    ''' Matches subCreateRun's signature so that Thread1 can pass it to Invoke.
    ''' </summary>
    Delegate Sub CreatereportDelegate()

    'デリからのプレビュー処理
    Private Sub Thread1()
        ' NOTE: Invoke a delegate to create the report
        Me.Viewer1.Invoke(New CreatereportDelegate(AddressOf Me.subCreateRun))
    End Sub

    '起動時処理（SUB-1)
    '       デリからのプレビュー処理
    '-----------------------------------------------------------------
    Private Sub subCreateRun()
        Dim prt As New RptSK5101_Out

        Viewer1.Document = prt.Document
        ' A gintIniTotalPage of 1 calls Run(True); any other value calls Run() with no argument.
        If gintIniTotalPage = 1 Then
            Call prt.Run(True)
        Else
            Call prt.Run()
        End If


    End Sub


    Private Sub mFrmRptPrint_Shown(ByVal sender As Object, ByVal e As System.EventArgs) _
        Handles MyBase.Shown

        With Me

            .StartPosition = FormStartPosition.CenterScreen

            ' 最大化ボタンを無効にする
            .MaximizeBox = False
            ' 最小化ボタンを無効にする
            .MinimizeBox = False
            ' サイズ変更できないようにする
            .FormBorderStyle = Windows.Forms.FormBorderStyle.Fixed3D

            ' 最初に表示される
            'フォームを手前に表示
            .BringToFront()

            ' Starts the preview at 83% zoom.
            .Viewer1.ReportViewer.Zoom = 0.83

            ' Index 4 is removed before index 2 so the first removal does not shift the position
            ' of the second.
            .Viewer1.Toolbar.Tools.RemoveAt(4)
            .Viewer1.Toolbar.Tools.RemoveAt(2)

            '印刷ボタン追加
            Dim tool_print As DataDynamics.ActiveReports.Toolbar.Button
            tool_print = New DataDynamics.ActiveReports.Toolbar.Button
            With tool_print
                .Caption = "F9 印刷"
                .ToolTip = "印刷"
                .ImageIndex = 1
                .ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.TextAndIcon
                .Id = 333
            End With
            ' Id 333 is the value ToolClick checks to send a click to subPRINT_Go.
            Viewer1.Toolbar.Tools.Insert(20, tool_print)
            tool_print = Nothing

            '終了ボタン追加
            Dim tool_Cls As DataDynamics.ActiveReports.Toolbar.Button
            tool_Cls = New DataDynamics.ActiveReports.Toolbar.Button
            With tool_Cls
                .Caption = "F1 終了"
                .ToolTip = "終了"
                .ButtonStyle = DataDynamics.ActiveReports.Toolbar.ButtonStyle.Text
                .Id = 444
            End With
            ' This goes in at index 2 after the print button is placed, so the print button moves
            ' one position later. Id 444 closes the form.
            Viewer1.Toolbar.Tools.Insert(2, tool_Cls)
            tool_Cls = Nothing

        End With

    End Sub



    Private Sub Viewer1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) _
        Handles Viewer1.KeyDown

        ' F1 and F9 match the captions of the added toolbar buttons.
        If e.KeyCode = Keys.F1 Then
            Me.Close()

        ElseIf e.KeyCode = Keys.F9 Then
            '印刷
            Call subPRINT_Go()

        End If

    End Sub


    Private Sub Viewer1_ToolClick(ByVal sender As Object, ByVal e As DataDynamics.ActiveReports.Toolbar.ToolClickEventArgs) _
        Handles Viewer1.ToolClick


        If e.Tool.Id = 333 Then
            '印刷
            Call subPRINT_Go()

        ElseIf e.Tool.Id = 444 Then
            Me.Close()
        End If

    End Sub


    ''' <summary>
    ''' Opens a print dialog bound to the viewer's printer settings and prints the document already
    ''' generated. It closes the form only when the user confirms.
    ''' </summary>
    Private Sub subPRINT_Go()

        Me.Refresh()


        Dim PrintDialog1 As New PrintDialog
        PrintDialog1.Document = Viewer1.Document.Printer

        PrintDialog1.AllowPrintToFile = False
        ' A page range is offered only for multi-page documents and is pre-filled with every page.
        ' For example, 5 pages gives 1 to 5.
        If (1 < Viewer1.Document.Pages.Count) Then
            PrintDialog1.AllowSomePages = True
            PrintDialog1.PrinterSettings.PrintRange = PrintRange.SomePages
            PrintDialog1.PrinterSettings.FromPage = 1
            PrintDialog1.PrinterSettings.ToPage = Viewer1.Document.Pages.Count
        End If

        ' Cancel leaves the preview open; OK prints and then closes the form.
        If PrintDialog1.ShowDialog = Windows.Forms.DialogResult.OK Then

            Me.Cursor = Windows.Forms.Cursors.WaitCursor
            Me.Refresh()

            ' The dialog was given Viewer1.Document.Printer, so the printer and range chosen there
            ' apply to this call.
            Viewer1.Document.Print(False, False, False)
            Me.Cursor = Windows.Forms.Cursors.Default

            PrintDialog1 = Nothing
            Me.Close()

        End If

        PrintDialog1 = Nothing

    End Sub

    Private Sub onEndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs)
        Me.Close()
    End Sub

End Class
