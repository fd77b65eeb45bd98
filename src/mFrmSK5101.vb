' This form is an invisible, disabled host window that prepares the shared environment, runs the
' print-range dialog and then tears everything down. Load starts the common DB object and opens or
' adopts one Oracle connection. It hands that connection and the common object to every shared
' class module and sub-form, copies the initial settings into globals, reads the screen definition
' and loads the company's period start and closing day. Shown wires the dialog's events, gives it
' the definition arrays, sets up its header and function keys and shows it modally. When the
' dialog returns, the form closes itself, and FormClosed writes back operator settings, closes the
' connection only if Load opened it, and releases the shared objects.
Option Strict Off
Option Explicit On

Imports System.Data
Imports System.Data.OracleClient
Imports Microsoft.VisualBasic
Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form

    '初期処理設定　共通
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path of the screen-definition file; Shown passes it unchanged to the print-range
    ''' dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\SK5101_新ｱｲﾃﾑ別ﾍﾞｽﾄ品番.xml"
    Private mstrXml画面定義_File As String
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    ''' <summary>
    ''' Filled by subXml_画面定義_Read during Load; Shown reads its printer name, so Shown expects it to
    ''' be set by then.
    ''' </summary>
    Public mXml画面定義 As XmlData = Nothing
    Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(XmlData))

    'カレントレコード位置
    Dim mdecRec_Cnt As Decimal = 0
    Dim mdecRec_Cnt_M As Decimal = 0
    Dim mdecRec_Cnt_T As Decimal = 0

    Dim mTxtBox As NnsTextBox.NnsTextBox
    Dim mintTag As Integer


    'パラメタによる制御
    Dim mstrCommand As String

    Dim mintBakGot_e As Integer

    Dim mblnBumonFree_Get As Boolean = False
    Dim mblnMakerFree_Get As Boolean = False
    Dim mblnkisetFree_Get As Boolean = False


    '---------------------------------------------------------------------------
    'db接続
    '---------------------------------------------------------------------------
    Public mcnnMate As New OracleConnection
    Public mtrnOracle As OracleTransaction
    ''' <summary>
    ''' One command object serves every FncSQL_write_Exec call, which overwrites its text and
    ''' connection each time, so calls through it must not overlap.
    ''' </summary>
    Public mcmdMate As New OracleCommand
    Public drdMate As OracleDataReader

    '---------------------------------------------------------------------------
    'SQL 参照 commit
    '---------------------------------------------------------------------------
    Public mintSyohn_Co As Integer

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        '
        'mFrmSK5101
        '
        Me.SuspendLayout()
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(115, 26)
        Me.ControlBox = False
        Me.Enabled = False
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "mFrmSK5101"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Tag = ""
        Me.TransparencyKey = System.Drawing.Color.White
        Me.ResumeLayout(False)

    End Sub

#Region "フォーム・モジュール 共通処理"
    ''' <summary>
    ''' Operator number and level are formatted back into the initial-settings object before psb共通終了
    ''' runs, e.g. operator 42 becomes "00042" and level 3 becomes "3".
    ''' </summary>
    Private Sub mFrmSK5101_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        '終了処理------------------------------------------------------------------
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()
        ' The connection is closed only when Load opened it through pfcDBOpen; a connection this
        ' form was handed already open is left to its owner.
        If mblnDBOpen = True Then
            gobjCommDB.mcnnMate.Close()
        End If
        ' The connection is closed through gobjCommDB before the reference is cleared; once
        ' cleared, the Nothing check after subXml_画面定義_Read in Load stops the start.
        gobjCommDB = Nothing

        'ClassModule UnInitialize
        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing
        gobjSname = Nothing
        gobjHinban = Nothing

        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' Load runs the start-up in a fixed order: common start, connection, hand-out to modules,
    ''' settings, screen definition, system record, then data tables.
    ''' </summary>
    Private Sub mFrmSK5101_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        '開始処理------------------------------------------------------------------

        gstrVER = "Ver " & Me.ProductVersion

        gstrAPL_PATH = Application.StartupPath
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' End stops the whole process at once, so FormClosed cleanup does not run on this path.
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' A new OracleConnection starts Closed, so normally pfcDBOpen opens one and this form owns
        ' it; otherwise the already-open connection is given to the common object and mblnDBOpen
        ' stays False so FormClosed leaves it open.
        If Me.mcnnMate.State = ConnectionState.Closed Then
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            Me.mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = Me.mcnnMate
            mblnDBOpen = False
        End If

        'ClassModule Initialize
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate
        gobjSname.mcnnMate = gobjCommDB.mcnnMate
        gobjHinban.mcnnMate = gobjCommDB.mcnnMate
        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' All modules also share one common-object reference, the one FormClosed later clears.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB
        gobjRegmf.mobjcommDB = gobjCommDB
        gobjSystm.mobjcommDB = gobjCommDB
        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB
        gobjClass.mobjcommDB = gobjCommDB
        gobjSname.mobjcommDB = gobjCommDB
        gobjHinban.mobjcommDB = gobjCommDB

        ''--ADD START 2018/09/12
        gFrmプリント範囲.gobjCommDB = gobjCommDB

        ' The start date and time come from the values pfcGetSysdate leaves on the common object.
        gobjCommDB.pfcGetSysdate()
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '初期設定
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintIni複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode

        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo

        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日
        gintIni下代表示 = gobjCommDB.Xml初期設定.Xml下代表示
        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage

        'Execute parameters
        mstrCommand = Command()

        '初期処理フォーマットデータをセット
        subXml_画面定義_Read()
        ' A broken definition closes the form, and under Mono FormClosed then runs at once and
        ' releases the shared objects, so the start goes no further.
        If gobjCommDB Is Nothing Then Exit Sub

        ''--ADD END 2018/09/12

        ''--ADD START 2018/09/13
        ' 会社、期首、締日を設定
        gobjSystm.subシステム_Clear_All()
        ' The system record is cleared first, then record 0 gets the configured company as its key
        ' before fncシステム_get, and the period start and closing day are read back from that same
        ' record 0.
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()
        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        'DataTable設定
        Call subMainDataTable_Set()
        Call subHINBANDataTable_Set()

    End Sub

    ''' <summary>
    ''' Shown runs the whole session: the dialog is modal, and when it returns this form closes,
    ''' which triggers the FormClosed cleanup.
    ''' </summary>
    Private Sub mFrmSK5101_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
        Dim i As Integer
        '表示処理------------------------------------------------------------------
        If gFrmプリント範囲 Is Nothing Then Exit Sub

        With gFrmプリント範囲
            'Event 
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg

            .mstr画面定義_File = mstr画面定義_File

            ' After each assignment the dialog and this form refer to the same arrays, so values
            ' set on the dialog's copies are seen through the globals.
            ReDim .gudtCommandData(gudtCommandData.Length)
            .gudtCommandData = gudtCommandData
            ReDim .gudtチェックボックス項目Data(gudtチェックボックス項目Data.Length)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data
            ReDim .gudtラジオボックス項目Data(gudtラジオボックス項目Data.Length)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data
            ReDim .gudt項目Data(gudt項目Data.Length)
            .gudt項目Data = gudt項目Data
            ' Element 0's first memo holds the title; the caption drops both full-width and
            ' half-width spaces, e.g. "ベスト 品番" becomes the program id followed by "ベスト品番".
            gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd

            .Text = gstrPGMID & Replace(Replace(gHeaderTitle, "　", ""), " ", "")

            ' Header slots 0 to 8 are filled here; slot 11 gets the printer only when the
            ' definition names one.
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrIni名称
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            ' A printer name of only blanks counts as none and leaves slot 11 as initialised.
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
            .CntHP.mcntHP_Disp()

            ' In the panel setup a FUNC flag marks a key enabled; each key gets its label, caption
            ' and colours.
            .CntFP.mcntFP_Init()

            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True

            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black
            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red
            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示
            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字
            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ
            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(9) = True
            .CntFP.mcntFPstrL_NAME(9) = "F9"
            .CntFP.mcntFPstrB_NAME(9) = "再表示"
            .CntFP.mcntFPcolBColor(9) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(9) = gcolFＣＳＶ
            .CntFP.mcntFPintF_FUNC(12) = True
            .CntFP.mcntFPstrL_NAME(12) = "F12"
            .CntFP.mcntFPstrB_NAME(12) = "実行"
            .CntFP.mcntFPcolBColor(12) = Color.White
            .CntFP.mcntFPcolFColor(12) = Color.Black
            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black
            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black
            ' The 24 panel flags are copied to the dialog's keys; keys not set above keep whatever
            ' mcntFP_Init gave them.
            For i = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next i
            .CntFP.cntsubFP_Disp(CntFPClass.mcDispFix)

            .mblnChk_Cancel = False

            ' The operator is shown again zero-padded, e.g. 42 shows as "00042" instead of "42"
            ' from the "####0" format above.
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            ' These overrides replace the panel flags before subFkey_Function applies them: F3,
            ' F13 and F17 become enabled although the panel marked them off, and F9 and F12 are
            ' disabled.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True     '即印字
            .Fkey(7) = True     'ＰＤＦ
            .Fkey(8) = True     'ＣＳＶ
            .Fkey(9) = False    '再表示
            .Fkey(12) = False
            .Fkey(13) = True    '担当者
            .Fkey(17) = True    '設定

            .subFkey_Function()

            ' Default selections are set before the dialog opens, so they are its starting state.
            .gudtラジオボックス項目Data(1).mblnchkNm1_Chk = True
            .gudtラジオボックス項目Data(2).mblnchkNm1_Chk = True            '日付選択 チェック
            .gudtラジオボックス項目Data(3).mblnchkNm2_Chk = True
            ' The processing type must be set before ShowDialog so the dialog's handlers see it.
            subCommand_処理()               'Add 2018/06/21

            Call subMF_Index_Get()

            mintBakGot_e = 102

            ' ShowDialog blocks here until the dialog closes.
            .ShowDialog()

        End With


        ' Closing this form raises FormClosed, which releases the shared objects.
        Me.Close()

    End Sub

    ''' <summary>
    ''' The processing type comes from command-data element 1: empty gives 0; otherwise Val reads
    ''' the leading number, so "2" gives 2, "1x" gives 1, "abc" gives 0, and CInt rounds fractions,
    ''' e.g. "2.6" gives 3.
    ''' </summary>
    Private Sub subCommand_処理()
        '	処理タイプ	
        '	0:週間	
        '	1:先月	
        '	2:前年	
        '	3, later

        If gudtCommandData(1).mstrConnand = "" Then
            gint処理タイプ = 0
        Else
            gint処理タイプ = CInt(Val(gudtCommandData(1).mstrConnand))
        End If

    End Sub

#End Region

#Region "オラクル特殊制御"

    ''' <summary>
    ''' Four indexes are rebuilt in a fixed order; the first failure stops the run, later indexes
    ''' are not attempted, and the result is True only when all four succeed.
    ''' </summary>
    Private Function FncTable_Index_Rebuild() As Boolean
        Dim strSQL As String

        ' Success is assumed up front; each failed step sets False and jumps to the exit label.
        FncTable_Index_Rebuild = True

        strSQL = " ALTER INDEX ZAITZ_IDX_4 REBUILD "
        If FncSQL_write_Exec(strSQL) = False Then
            FncTable_Index_Rebuild = False
            GoTo SUB_EXIT
        End If

        strSQL = " ALTER INDEX SITZM_IDX_4 REBUILD "
        If FncSQL_write_Exec(strSQL) = False Then
            FncTable_Index_Rebuild = False
            GoTo SUB_EXIT
        End If

        strSQL = " ALTER INDEX IDOTZ_IDX_4 REBUILD "
        If FncSQL_write_Exec(strSQL) = False Then
            FncTable_Index_Rebuild = False
            GoTo SUB_EXIT
        End If

        strSQL = " ALTER INDEX URTZM_IDX_4 REBUILD "
        If FncSQL_write_Exec(strSQL) = False Then
            FncTable_Index_Rebuild = False
            GoTo SUB_EXIT
        End If

SUB_EXIT:

    End Function

    ''' <summary>
    ''' Any exception is logged with the program id and the SQL text and turned into a False result
    ''' instead of being rethrown, so callers must check the return value.
    ''' </summary>
    Private Function FncSQL_write_Exec(ByVal strSQL As String) As Boolean
        '---------------------------------------------------------------------------
        '機能      : SQL処理
        '
        '返送値    : True:OK,False:Fail
        '
        'Parameter : strSQL 実行SQL
        '   
        '機能説明  : SQL処理の実行
        '
        '---------------------------------------------------------------------------
        Try
            '--------------------------------------------------------------
            With mcmdMate
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = mcnnMate
            End With

            ' The command runs under whatever transaction mtrnOracle holds at the time of the
            ' call.
            mcmdMate.Transaction = mtrnOracle
            mcmdMate.ExecuteNonQuery()

            FncSQL_write_Exec = True

        Catch ex As Exception
            gobjCommDB.psbログ出力ERR(gstrPGMID, strSQL, ex)
            FncSQL_write_Exec = False
        End Try

    End Function

#End Region
End Class
