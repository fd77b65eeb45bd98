' Validates the print-range selections, dispatches the print-range form's button actions, and
' copies the chosen ranges into filter parameters on the aggregation-detail form. It also sums a
' fixed set of numeric columns from a detail row into a subtotal row. gFrmプリント範囲_Out receives a
' button code and resets the status display. For every output action it runs fnc実行条件チェック (store,
' then department, then rank checks), then Fncデータ取得実行, and only then the output step. All state is
' shared through globals: gFrmプリント範囲 and its selection sub-forms, gFrm集計明細 and its gPara基本 slots
' 3, 6, 29 and 35, the gudt項目Data flags, gintPrintType and gintBUMON_Co.
Option Strict Off
Option Explicit On

Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form

    '****************************************************************************************************************
    'サブトータル計算処理。
    '****************************************************************************************************************
    Private Sub subTotal_UpDate(ByRef RowTotal As System.Data.DataRow, ByVal RowMain As System.Data.DataRow)
        ' Adds each listed column of RowMain into the same column of RowTotal in place, one
        ' addition per column. DataRow is a reference type, so the edits land on the caller's row
        ' whether it is passed ByRef or ByVal. Every listed column in both rows must hold a value
        ' CDec can convert. Columns that are not listed keep their RowTotal values.
        RowTotal.Item("S_KOSU") = CDec(RowTotal.Item("S_KOSU")) + CDec(RowMain.Item("S_KOSU"))
        RowTotal.Item("SH_KOSU") = CDec(RowTotal.Item("SH_KOSU")) + CDec(RowMain.Item("SH_KOSU"))      '値引
        RowTotal.Item("S_DKEI") = CDec(RowTotal.Item("S_DKEI")) + CDec(RowMain.Item("S_DKEI"))
        RowTotal.Item("S_UKEI") = CDec(RowTotal.Item("S_UKEI")) + CDec(RowMain.Item("S_UKEI"))

        RowTotal.Item("U_KOSU") = CDec(RowTotal.Item("U_KOSU")) + CDec(RowMain.Item("U_KOSU"))
        RowTotal.Item("U_DKEI") = CDec(RowTotal.Item("U_DKEI")) + CDec(RowMain.Item("U_DKEI"))
        RowTotal.Item("U_UKEI") = CDec(RowTotal.Item("U_UKEI")) + CDec(RowMain.Item("U_UKEI"))
        RowTotal.Item("U_URKEI") = CDec(RowTotal.Item("U_URKEI")) + CDec(RowMain.Item("U_URKEI"))
        ' U_UNEBIK is the only column that is subtracted. With a total of 100 and a row value of
        ' 30, the total becomes 100 + (-30) = 70.
        RowTotal.Item("U_UNEBIK") = CDec(RowTotal.Item("U_UNEBIK")) + (CDec(RowMain.Item("U_UNEBIK")) * -1)    'マイナス符号付
        RowTotal.Item("Z_KOSU") = CDec(RowTotal.Item("Z_KOSU")) + CDec(RowMain.Item("Z_KOSU"))
        RowTotal.Item("Z_UKEI") = CDec(RowTotal.Item("Z_UKEI")) + CDec(RowMain.Item("Z_UKEI"))

        RowTotal.Item("Z0_KOSU") = CDec(RowTotal.Item("Z0_KOSU")) + CDec(RowMain.Item("Z0_KOSU"))
        RowTotal.Item("Z0_UKEI") = CDec(RowTotal.Item("Z0_UKEI")) + CDec(RowMain.Item("Z0_UKEI"))
        RowTotal.Item("Z1_KOSU") = CDec(RowTotal.Item("Z1_KOSU")) + CDec(RowMain.Item("Z1_KOSU"))
        RowTotal.Item("Z1_UKEI") = CDec(RowTotal.Item("Z1_UKEI")) + CDec(RowMain.Item("Z1_UKEI"))

        RowTotal.Item("3W_KOSU") = CDec(RowTotal.Item("3W_KOSU")) + CDec(RowMain.Item("3W_KOSU"))
        RowTotal.Item("3W_URKEI") = CDec(RowTotal.Item("3W_URKEI")) + CDec(RowMain.Item("3W_URKEI"))
        RowTotal.Item("2W_KOSU") = CDec(RowTotal.Item("2W_KOSU")) + CDec(RowMain.Item("2W_KOSU"))
        RowTotal.Item("2W_URKEI") = CDec(RowTotal.Item("2W_URKEI")) + CDec(RowMain.Item("2W_URKEI"))
        RowTotal.Item("1W_KOSU") = CDec(RowTotal.Item("1W_KOSU")) + CDec(RowMain.Item("1W_KOSU"))
        RowTotal.Item("1W_URKEI") = CDec(RowTotal.Item("1W_URKEI")) + CDec(RowMain.Item("1W_URKEI"))
        RowTotal.Item("0W_KOSU") = CDec(RowTotal.Item("0W_KOSU")) + CDec(RowMain.Item("0W_KOSU"))
        RowTotal.Item("0W_URKEI") = CDec(RowTotal.Item("0W_URKEI")) + CDec(RowMain.Item("0W_URKEI"))
        RowTotal.Item("HW_KOSU") = CDec(RowTotal.Item("HW_KOSU")) + CDec(RowMain.Item("HW_KOSU"))
        RowTotal.Item("HW_URKEI") = CDec(RowTotal.Item("HW_URKEI")) + CDec(RowMain.Item("HW_URKEI"))


        RowTotal.Item("AU_KOSU") = CDec(RowTotal.Item("AU_KOSU")) + CDec(RowMain.Item("AU_KOSU"))
        RowTotal.Item("AU_UKEI") = CDec(RowTotal.Item("AU_UKEI")) + CDec(RowMain.Item("AU_UKEI"))
        RowTotal.Item("AS_KOSU") = CDec(RowTotal.Item("AS_KOSU")) + CDec(RowMain.Item("AS_KOSU"))
        RowTotal.Item("AS_UKEI") = CDec(RowTotal.Item("AS_UKEI")) + CDec(RowMain.Item("AS_UKEI"))

    End Sub

    '********************************************************************************************
    'プリント範囲画面を表示し、選択項目によって処理分岐
    '********************************************************************************************
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)

        ' One preview form per call. Only one branch runs, and it shows the form at most once and
        ' then disposes of it.
        Dim RptThisFrm As mFrmRptPrint = New mFrmRptPrint       'プレビュー表示画面
        Dim intPdfFlag As Integer
        '---------- *** 設定ボタン押下時処理 *** ------------------------------
        Dim frm設定 As FrmSK5101_設定

        ' The progress indicator and message line are reset on every call, before any branch runs,
        ' so a message left by an earlier action is cleared. A code that matches no Case does only
        ' this reset.
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(0) = 20
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(CntFPClass.mcUnfixing)
            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

            Select Case e
                Case CntFPClass.mcFPshoki
                    ' The settings dialog is modal, so the controls are fixed again only after the
                    ' user closes it.
                    frm設定 = New FrmSK5101_設定
                    frm設定.ShowDialog()
                    frm設定 = Nothing

                    .CntFP.cntsubFP_Disp(CntFPClass.mcDispFix)      'コントロールを再表示

                    '---------- *** 取り込みボタン押下時処理 *** ------------------------------
                Case CntFPClass.mcFPincap
                    ' Copies the staff value from the print-range form into the global before
                    ' closing that form and this one. After .Close() the value can no longer be
                    ' read from the form.
                    glngIni担当者 = .glngIni担当者
                    .Close()
                    Me.Close()

                    '---------- *** 印刷 *** ------------------------------
                Case CntFPClass.mcFPxls書式印刷
                    ' Both gates run in this order. If either returns False the branch exits with
                    ' no preview and keeps whatever message the failing function displayed.
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    If Fncデータ取得実行() = False Then
                        Exit Sub
                    End If

                    ' gintPrintType is a shared global set immediately before the preview opens: 1
                    ' here, 2 in the compressed branch and 3 in the PDF branch.
                    gintPrintType = 1
                    RptThisFrm.ShowDialog()
                    RptThisFrm.Dispose()
                    RptThisFrm = Nothing

                Case CntFPClass.mcFPlzh圧縮
                    If fnc実行条件チェック() = False Then
                        Exit Sub
                    End If
                    If Fncデータ取得実行() = False Then
                        Exit Sub
                    End If

                    gintPrintType = 2

                    With gobjCommDB
                        ' Message 24 is shown before the modal preview and message 25 after it.
                        ' Refresh repaints the control at once, so message 24 is visible while the
                        ' preview is open.
                        If .FncGET_MSG(24, 24) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                        gFrmプリント範囲.CntFP.Refresh()
                    End With

                    RptThisFrm.ShowDialog()
                    RptThisFrm.Dispose()
                    RptThisFrm = Nothing

                    With gobjCommDB
                        If .FncGET_MSG(25, 25) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                    End With

                Case CntFPClass.mcFPexpo資料な印刷
                    '---------- *** PDF印刷ボタン押下時処理 *** ------------------------------
                    If fnc実行条件チェック() = False Then Exit Sub
                    ' Unlike the other output branches, a failed data fetch here does not exit: it
                    ' blanks the message line and falls through to the end of the Select.
                    If Fncデータ取得実行() = False Then
                        With gobjCommDB
                            gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                        End With
                        .CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                    Else
                        With gobjCommDB
                            If .FncGET_MSG(28, 28) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                        End With
                        .CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)

                        ' The preview opens only when subPDFFile_Out returns 0. Any other value
                        ' skips it, leaving message 28 on screen and the preview form undisposed.
                        intPdfFlag = subPDFFile_Out()
                        If intPdfFlag = 0 Then
                            gintPrintType = 3
                            RptThisFrm.ShowDialog()
                            RptThisFrm.Dispose()
                            RptThisFrm = Nothing
                        End If
                    End If

                Case CntFPClass.mcFPcsv書式印刷
                    '---------- *** CSVボタン押下処理 *** ------------------------------
                    If fnc実行条件チェック() = False Then Exit Sub
                    If Fncデータ取得実行() = False Then Exit Sub
                    ' The CSV path opens no preview and leaves gintPrintType unchanged.
                    subＣＳＶ書出処理()
            End Select
        End With
        e = 0
    End Sub

    Private Function fnc実行条件チェック() As Boolean

        ' Starts as True and turns False at the first failing check. Each check runs only if the
        ' earlier one passed, so the user sees at most one error dialog per attempt.
        fnc実行条件チェック = True

        With gFrmプリント範囲
            ' When the print-range form has raised its error flag, message 17 is shown and no
            ' selection check runs.
            If .mblnERR_On = True Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) = True Then gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End With
                .CntFP.cntsubFP_Disp(CntFPClass.mcDispMsg)
                fnc実行条件チェック = False
                Exit Function
            End If


            ' The order is store, then department, then rank. Because the checks are nested,
            ' gintBUMON_Co is refreshed only when the store check passes.
            If FncTENPO_選択_Check() = True Then
                If FncBUMON_選択_Check() = True Then
                    If Fnc順位_input_Check() = True Then
                    Else
                        fnc実行条件チェック = False
                    End If
                Else
                    fnc実行条件チェック = False
                End If
            Else
                fnc実行条件チェック = False
            End If
        End With
    End Function

    '****************************************************************************************************************
    '店舗選択チェック
    '****************************************************************************************************************
    Private Function FncTENPO_選択_Check() As Boolean

        Dim i As Integer
        Dim intCKSEL As Integer       '選択チェック用
        Dim intG_SEL As Integer
        Dim intTenpoMax As Integer

        ' Returns True without checking anything when item 1's flag is 1. Only the first
        ' mintTenpo_Max entries of the store list are examined.
        FncTENPO_選択_Check = True
        intTenpoMax = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        '------------------ *** 店舗 *** --------------------------
        If gudt項目Data(1).mintFlag <> 1 Then          '店舗が単位発生なら除く
            intCKSEL = 0
            intG_SEL = 0

            '店舗数分
            For i = 0 To intTenpoMax - 1

                '店舗が選択されていたら
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then
                    ' Only the count matters here. The loop does not stop at the first selected
                    ' store.
                    intCKSEL += 1
                End If
            Next

            ' With no store selected, the message is shown and the free-selection screen is
            ' reopened before False is returned, so the user can fix the choice at once.
            If intCKSEL = 0 Then        '１つも店舗が選択されていない場合
                MsgBox("店舗が選択されていません。")
                gFrmプリント範囲.Sub店舗自由選択()
                FncTENPO_選択_Check = False
            Else
                'グループチェック
                For i = 0 To gFrmプリント範囲.gFrm店舗選択.mudtGROUP_SET.Length - 1
                    ' The group count walks the whole mudtGROUP_SET array, not a range bounded by
                    ' mintTenpo_Max.
                    If gFrmプリント範囲.gFrm店舗選択.mudtGROUP_SET(i).blnGSEL = True Then
                        intG_SEL += 1
                    End If
                Next

                ' Zero or one selected group passes. For example, 3 stores with 2 groups gives
                ' intG_SEL = 2, so the check fails even though stores were selected.
                If intG_SEL > 1 Then
                    MsgBox("店舗グループは一つだけです。")
                    gFrmプリント範囲.Sub店舗自由選択()
                    FncTENPO_選択_Check = False
                End If
            End If
        End If
    End Function

    '****************************************************************************************************************
    '部門チェック
    '****************************************************************************************************************
    Private Function FncBUMON_選択_Check() As Boolean

        Dim i As Integer
        Dim j As Integer = 0
        Dim intbumCNT As Integer       '選択チェック用

        FncBUMON_選択_Check = True

        ' The upper bound comes from the department-selection form, and entries at or beyond
        ' mintBumon_Max are ignored.
        j = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        '------------------ *** 部門 *** --------------------------
        If gudt項目Data(6).mintFlag <> 1 Then          '部門が単位発生なら除く
            ' The whole check is skipped when item 6's flag is 1. In that case True is returned
            ' and gintBUMON_Co keeps its previous value.
            intbumCNT = 0

            For i = 0 To j - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True Then
                    intbumCNT += 1
                End If
            Next

            If intbumCNT = 0 Then       '１つも部門が選択されていない場合
                MsgBox("部門が選択されていません。")
                gFrmプリント範囲.Sub部門自由選択()
                FncBUMON_選択_Check = False
            Else
                ' Records the number of selected departments for later use. For example, 4 ticked
                ' entries set gintBUMON_Co to 4.
                gintBUMON_Co = intbumCNT
            End If
        End If

    End Function

    '****************************************************************************************************************
    '順位InputCheck
    '****************************************************************************************************************
    Private Function Fnc順位_input_Check() As Boolean

        Fnc順位_input_Check = True
        With gFrmプリント範囲
            ' Empty or non-numeric text counts as 0 through Val. Only a value that converts to 0
            ' is rejected, so "0.4" fails and negative ranks pass.
            If CLng(Val(.txtレポートFrom.Text)) = 0 Then
                MsgBox("順位が入力されていません。")
                ' Selecting the text and focusing the box lets the user retype the rank straight
                ' away. CLng rounds half to even, so "0.5" also becomes 0 and is rejected, while
                ' "1.5" becomes 2.
                .txtレポートFrom.SelectAll()
                .txtレポートFrom.Focus()
                Fnc順位_input_Check = False
            End If
        End With
    End Function

    '****************************************************************************************************************
    '集計パラメタ作成処理
    '　プリント範囲で指定された条件を　集計明細に渡す
    '****************************************************************************************************************
    Private Sub sub集計明細_共通項目作成_1()
        ' Fills gPara基本 slots 3 (store), 6 (department), 29 (season) and 35 (arrival date) from
        ' the print-range boxes. An item whose flag is 0 is skipped, and its slot keeps its
        ' previous contents. Box text must be numeric for CLng to convert it.
        With gFrm集計明細

            '----------- *** 店舗 *** ---------------------------------------
            If gudt項目Data(1).mintFlag <> 0 Then
                ' When gintIni処理店舗 equals 99999, the store filter comes from the form. Any other
                ' value pins the filter to that single store code at both ends.
                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or _
                       gudt項目Data(1).mintFlag = 11 Then
                        ' Flags 10 and 11 switch to list mode, which copies the individually
                        ' ticked stores instead of a From/To range.
                        sub店舗_範囲_To_集計()
                    ElseIf CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        ' From 0 with To at or above 99999 counts as the full range and clears the
                        ' store filter.
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        ' For example, From 5 and To 20 set the filter to 5..20. No check is made
                        ' here that From is not greater than To.
                        .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '----------- *** 部門 *** ----------------------------------------
            If gudt項目Data(6).mintFlag <> 0 Then
                If gudt項目Data(6).mintFlag = 10 Or _
                   gudt項目Data(6).mintFlag = 11 Then
                    sub部門_範囲_To_集計()
                Else
                    ' Unlike the store branch, the full-range case (From 0, To at or above 9999)
                    ' writes nothing. blnWhereFlag keeps whatever it already held.
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then

                    Else
                        .gPara基本(6).blnWhereFlag = True
                        ' mintToTxtFlag = 1 uses the To box. Any other value makes a single-value
                        ' filter from the From box. For example, From 12 and To 30 with the flag
                        ' unset gives 12..12.
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If
            End If

            '----------- *** 季節 *** ---------------------------------------
            If gudt項目Data(19).mintFlag <> 0 Then
                If gudt項目Data(19).mintFlag = 10 Or _
                   gudt項目Data(19).mintFlag = 11 Then
                    sub季節_範囲_To_集計()
                Else
                    ' Same rule as for departments, but the season filter goes to slot 29 and the
                    ' full-range threshold for To is 999.
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then

                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If

            '---------- *** 入荷年月日 *** ------------------------------
            If gudt項目Data(20).mintFlag = 1 Then
                ' Only a flag of exactly 1 enables the date filter, and flags 10 or 11 have no
                ' list mode here. Slashes are removed before conversion, so "1/2/3" is read as
                ' 123.
                If CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", "")) = 0 And _
                 CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", "")) >= 999 Then
                Else
                    .gPara基本(35).blnWhereFlag = True
                    ' The full-range test uses a To threshold of 999. There is no mintToTxtFlag
                    ' choice, so both ends always come from their own boxes.
                    .gPara基本(35).lngFrom = CLng(Replace(gFrmプリント範囲.txt年月日From.Text, "/", ""))
                    .gPara基本(35).lngTo = CLng(Replace(gFrmプリント範囲.txt年月日To.Text, "/", ""))
                End If
            End If
        End With
    End Sub

    Private Sub sub集計明細_共通項目作成_2()
        ' Applies the same store, department and season rules as sub集計明細_共通項目作成_1 but never
        ' touches slot 35. After this call the date filter holds whatever an earlier call left
        ' there.
        With gFrm集計明細

            '----------- *** 店舗 *** ---------------------------------------
            If gudt項目Data(1).mintFlag <> 0 Then

                If gintIni処理店舗 = 99999 Then
                    If gudt項目Data(1).mintFlag = 10 Or _
                       gudt項目Data(1).mintFlag = 11 Then
                        sub店舗_範囲_To_集計()
                    ElseIf CLng(gFrmプリント範囲.txt店舗From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt店舗To.Text) >= 99999 Then
                        .gPara基本(3).blnWhereFlag = False
                    Else
                        .gPara基本(3).blnWhereFlag = True
                        .gPara基本(3).lngFrom = CLng(gFrmプリント範囲.txt店舗From.Text)
                        .gPara基本(3).lngTo = CLng(gFrmプリント範囲.txt店舗To.Text)
                    End If
                Else
                    .gPara基本(3).blnWhereFlag = True
                    .gPara基本(3).lngFrom = gintIni処理店舗
                    .gPara基本(3).lngTo = gintIni処理店舗
                End If
            End If

            '----------- *** 部門 *** ---------------------------------------
            If gudt項目Data(6).mintFlag <> 0 Then
                If gudt項目Data(6).mintFlag = 10 Or _
                   gudt項目Data(6).mintFlag = 11 Then
                    sub部門_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then

                    Else
                        .gPara基本(6).blnWhereFlag = True
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門To.Text)
                        Else
                            .gPara基本(6).lngFrom = CLng(gFrmプリント範囲.txt部門From.Text)
                            .gPara基本(6).lngTo = CLng(gFrmプリント範囲.txt部門From.Text)
                        End If
                    End If
                End If
            End If

            '----------- *** 季節 *** ---------------------------------------
            If gudt項目Data(19).mintFlag <> 0 Then
                If gudt項目Data(19).mintFlag = 10 Or _
                   gudt項目Data(19).mintFlag = 11 Then
                    sub季節_範囲_To_集計()
                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And _
                       CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then

                    Else
                        .gPara基本(29).blnWhereFlag = True
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節To.Text)
                        Else
                            .gPara基本(29).lngFrom = CLng(gFrmプリント範囲.txt季節From.Text)
                            .gPara基本(29).lngTo = CLng(gFrmプリント範囲.txt季節From.Text)
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    '*********************************************************************************
    ' *  店舗範囲データの作成
    ' *
    '*********************************************************************************
    Private Sub sub店舗_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer

        ' Rebuilds the store code list on gFrm集計明細 from the ticked stores and sets the store
        ' filter and free-selection flags. This happens even when nothing is ticked, which leaves
        ' an empty list with mintTENPO_Free_MAX = 0.
        With gFrm集計明細
            j = -1

            .gPara基本(3).blnWhereFlag = True
            ' ReDim to -1 produces a zero-length array, so codes from a previous build are
            ' discarded before the new ones are appended.
            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0
            .mblnTenpoFree = True

            For i = 0 To gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max - 1

                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).blnTSEL = True Then

                    j = j + 1
                    ' j is the index of the last copied code, so j + 1 is the count. For example,
                    ' with entries 0 and 2 ticked, the list ends as two codes and
                    ' mintTENPO_Free_MAX = 2.
                    .mintTENPO_Free_MAX = j + 1
                    ' ReDim Preserve grows the array by one slot per selected store and keeps the
                    ' codes already copied. Source order is kept.
                    ReDim Preserve .mudtTENPO_SET(j)
                    .mudtTENPO_SET(j) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(i).intCd
                End If
            Next
        End With

    End Sub

    '*********************************************************************************
    ' *  部門範囲データの作成
    ' *
    '*********************************************************************************
    Private Sub sub部門_範囲_To_集計()
        Dim i As Integer
        Dim j As Integer

        ' Rebuilds the department code list the same way as the store version: slot 6's filter is
        ' set, the free-selection flag is raised, and every ticked department's code is appended
        ' in list order.
        With gFrm集計明細
            j = -1

            .gPara基本(6).blnWhereFlag = True
            ' The list is emptied first, so an unticked department never survives from an earlier
            ' build.
            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0
            .mblnBumonFree = True

            For i = 0 To gFrmプリント範囲.gFrm部門選択.mintBumon_Max - 1

                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).blnBSEL = True Then

                    j = j + 1
                    ' mintBUMON_Free_MAX always equals the number of codes copied so far, which
                    ' keeps it in step with the array length.
                    .mintBUMON_Free_MAX = j + 1
                    ReDim Preserve .mudtBUMON_SET(j)
                    .mudtBUMON_SET(j) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(i).intCd
                End If
            Next
        End With

    End Sub
End Class
