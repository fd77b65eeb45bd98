' Loads this form's screen settings from an XML file in the application folder. If the file is
' missing, it first writes one with built-in defaults. subXml_画面定義_Read is the entry point. It
' either deserializes the file into mXml画面定義 or has subXML_NoFile fill that object and save it,
' and in both cases it then calls subXml_to_項目Data. Each setting is one comma-separated string,
' which subXml_to_項目Data splits and passes with a fixed slot number to a converter for its kind.
' The serializer, the file name, mstrCommand and the target arrays must already exist before the
' read is called, since nothing here creates them.
Imports System.Xml.Serialization
Imports System.IO

Partial Public Class mFrmSK5101
    Inherits System.Windows.Forms.Form

    '画面定義ファイル
    '--- XML定義 --- Start
    '--- XML定義 --- End

    'XmlSerializer オブジェクトの生成

    Private Sub subXml_画面定義_Read()

        ' The path is plain string concatenation, so gstrAPL_PATH must already end with a path
        ' separator for the file to land inside that folder.
        mstrXml画面定義_File = ModSK5101_Main.gstrAPL_PATH & mstr画面定義_File

        Dim sr As StreamReader

        'ファイルが存在しない
        If Not File.Exists(mstrXml画面定義_File) = True Then

            ' With no file, the defaults are saved to disk before conversion, so the next run
            ' reads them back from the file. This branch has no Try, so a write or conversion
            ' failure here goes to the caller instead of the message box.
            Call subXML_NoFile()
            Call subXml_to_項目Data()

        Else
            ' The reader uses the same Shift_JIS encoding that subXML_NoFile writes with, so a
            ' default file reads back unchanged. The reader is opened outside the Try, so a
            ' failure to open it also reaches the caller.
            sr = New StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' The Try covers both deserializing and converting. A non-numeric value in any record
            ' fails in CInt or CBool inside a converter and gets the same data-structure message
            ' as a malformed XML file, and then the form closes.
            Try
                'シリアル化されたオブジェクトの逆シリアル化
                mXml画面定義 = CType(serializer.Deserialize(sr), mFrmSK5101.XmlData)

                'ファイルを閉じる
                sr.Close()

                ' sr is already closed here. If conversion throws, the Catch closes it a second
                ' time, which StreamReader allows.
                Call subXml_to_項目Data()

            Catch ex As Exception

                ' The message text is fetched by number from the common DB object and shown only
                ' when FncGET_MSG returns True. The form closes whether or not the message is
                ' shown.
                With gobjCommDB

                    'XMLファイルのデータ構造が違います。
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If

                End With

                'ファイルを閉じる
                sr.Close()

                ' After this the form is closing, so the shared definition arrays may be only
                ' partly filled and should not be relied on.
                Me.Close()

            End Try

        End If

    End Sub
    ''' <summary>
    ''' Fills every setting in mXml画面定義 with a default record and serializes the whole object to the
    ''' definition file. The fields are padded to fixed widths so the columns line up in the file.
    ''' The check and radio converters trim only their caption fields.
    ''' </summary>
    Private Sub subXML_NoFile()

        ' This header row names the columns of the item records below it. Field 0 is a
        ' placeholder, followed by Name, Flag, Key, PosX, PosY and so on, ending with two memo
        ' fields and an empty field left by the final comma. subXml_to_項目Data does not split this
        ' row.
        mXml画面定義.Xml名称 = "Dummy,Name                     ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents         ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                    ,Meno2             ,"
        mXml画面定義.Xmlタイトル = "Dummy,                     ,0000,000,0000,0000,0000,0000,0999,00000,0000,                     ,000000000,0000000000000,0000000000000,0000000000,00000000,新アイテム別ベスト品番                                     ,                  ,"
        ' Example: splitting the shop record gives "Dummy", the padded label, then Flag "0010",
        ' Key "001", PosX "0220", PosY "0100", and later InitFrom "0000000000000", InitTo
        ' "0000000099999" and NnsMaxByte "0000000005". These values keep their leading zeros and
        ' reach sub各項目定義変換処理 as text.
        mXml画面定義.Xml店舗 = "Dummy,店舗コード*:             ,0010,001,0220,0100,0001,0001,0003,00001,0000,店舗                 ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                 ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:               ,0000,002,0000,0000,0000,0001,0900,00000,0002,年月                 ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                 ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,基準年月日*:             ,0001,003,0220,0495,0009,0001,0900,00000,0002,日付                 ,000000000,0000000000000,0000099999999,0000000007,00000000,基準年月日を設定してください。                           ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:               ,0000,004,0270,0234,0000,0001,0007,00000,0000,大分類               ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                 ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:                   ,0000,005,0270,0286,0000,0001,0006,00000,0000,分類                 ,000000000,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,アイテム*:               ,0010,006,0220,0155,0003,0001,0005,00001,0000,部門                 ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先*:               ,0000,007,0270,0386,0000,0001,0008,00001,0000,仕入先               ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９             ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*:           ,0000,008,0270,0386,0000,0001,0009,00001,0000,メーカー             ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９     ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:                   ,0000,009,0270,0498,0000,0001,0101,00001,0000,商品　　             ,000000001,0000000000000,0999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:               ,0000,010,0270,0554,0000,0001,0022,00001,0000,得意先　             ,000000001,0000000000000,0999999999999,0000000013,00000001,得意先を設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:         　    ,0000,011,0270,0234,0000,0001,0014,00001,0000,担当者　　           ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス*:             　,0000,012,0270,0498,0000,0001,0023,00001,0000,クラス　　           ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                 ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託:     　             ,0000,013,0270,0554,0000,0001,0999,00001,0000,委託　　　           ,000000001,0000000000000,0000000000009,0000000001,00000001,委託を設定してください。　０－９  　　               　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,順位:                ,0001,014,0220,0395,0007,0001,0999,00001,0000,レポート　           ,000000000,0000000000999,0000000000999,0000000003,00000001,順位を設定してください。　                      　　     ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号:                ,0000,015,0270,0430,0000,0001,0999,00001,0000,レジ番号　           ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　 ,                  ,"
        ' Unlike the other item records, this one has a blank InitFrom and a letter-based InitTo
        ' with a 15-byte limit, so its range fields are not digit strings.
        mXml画面定義.Xml品番 = "Dummy,品番*:    　　 　　      ,0000,016,0270,0436,0000,0001,0030,00001,0000,品番番号　           ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　   　　  ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*:             　,0000,017,0270,0286,0000,0001,0999,00001,0000,カラー　　           ,000000000,0000000000000,0000000000999,0000000003,00000001,カラーを設定してください。　　　　　　　　　　　　       ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　 　         ,0000,018,0270,0486,0000,0001,1306,00001,0000,サイズ               ,000000001,0000000000000,0000000000099,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　   ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン*: 　    　      ,0001,019,0220,0210,0005,0001,1303,00001,0000,シーズン             ,000000001,0000000000000,0000000009999,0000000004,00000001,シーズン番号を設定してください。　　　　　　　　　　　　 ,                  ,"
        mXml画面定義.Xml年月日 = "Dummy,最初仕入日*:           ,0001,020,0220,0535,0011,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,最初仕入日を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,投入期間２*:         ,0000,021,0270,0332,0005,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間２を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,投入期間３*:         ,0000,022,0270,0384,0006,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間３を設定してください。                           ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,投入期間４*:         ,0000,023,0270,0436,0007,0001,0900,00000,0002,年月日               ,000000001,0000000000000,0000099999999,0000000008,00000000,投入期間４を設定してください。                           ,                  ,"

        ' Check and radio records share one layout. Field 0 is a label the converters do not read,
        ' 1 is a flag, 2 is the group-box name, 3–4 are position and 5–6 are size. Fields 7–30
        ' hold six blocks of enabled, X, Y and caption. The trailing ",,," makes these defaults
        ' split into 34 elements, so reading up to index 30 stays in bounds.
        mXml画面定義.Xmlチェック1 = "使用禁止,0,NotUse  ,000,000,000,000,0,000,000,NotUse           ,0,000,000,NotUse       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        mXml画面定義.Xmlチェック2 = "使用禁止,0,NotUse  ,000,000,000,000,0,000,000,NotUse           ,0,000,000,NotUse       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NoyUse  ,,,"

        ' Example: ラジオ2 gives group "売上期間" at (220,430), sized 590 by 55. It has three enabled
        ' buttons at X 130, 280 and 430, all at Y 20, captioned 日次, 週 and 月次. The last three
        ' blocks are switched off with flag 0.
        mXml画面定義.Xmlラジオ1 = "　Use     ,1,表示順１,220,265,590,055,1,130,020,ベスト           ,1,280,020,ワースト     ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        mXml画面定義.Xmlラジオ2 = "　Use     ,1,売上期間,220,430,590,055,1,130,020,日次             ,1,280,020,週           ,1,430,020,月次      ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"
        mXml画面定義.Xmlラジオ3 = "　Use     ,1,表示順２,220,330,590,055,1,130,020,売上額           ,1,280,020,売上数       ,0,000,000,NotUse    ,0,000,000,NotUse      ,0,000,000,NotUse    ,0,000,000,NotUse  ,,,"

        ' Each report header row lists column captions after a leading "Dummy". Rows A–D are
        ' handed to the header converter as slots 1–4 in that order.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,総順,ｱｲﾃﾑ順,アイテム,メーカー,品番,名前,上代,下代率,仕入個数,仕入金額,仕入返品,売上個数,売上金額,売上粗利,ロス率,粗利率,店頭在庫数,在庫日数,店頭回転数,店頭回転金,消化率,-3W数量,-3W金額,-2W数量,-2W金額,-1W数量,-1W金額,当週数量,当週金額,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,倉庫在庫数,土日数量,土日金額,週順,店頭投入日,総在庫数,店頭在庫金,倉庫在庫金,総在庫金,仕入総数,仕入総金,売上総数,売上総金,構成比,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          ,          "
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,ＤＩＶ　    ,ブランド　　,シーズン　　,前週順位　　,期間順位　　,アイテム　　,ブランド　　,品番　　　　,商品名　　　,パート名　　,在庫日数　　,店頭投入日　,上代　　　　,現売価　　　,ＭＤ予定日　,販売終了　　,前４週売数　,前３週売数　,前週売数　　,当週売数　　,土日売数　　,総売数　　　,店頭回転期間,店頭在庫数　,倉庫残数　　,総在庫数　　,総回転期間　,前４週売金　,前３週売金　,前週売金　　,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "Dummy,当週売金　　,構成比    　,期間粗利高　,店頭在庫金額,倉庫残高  　,下代率　　　,ロス率    　,粗利率      ,期間仕入数　,期間仕入上代,総仕入数    ,総仕入上代  ,消化率      ,          　,  　        ,　          ,          　,          　,  　        ,         　 ,          ,       　　　 ,    　      ,　          ,      　    ,      　    ,　　　　　　,  　        ,          　,         　 ,,,,"

        mXml画面定義.Xmlプリンター = ""

        ' Append is False, so an existing file is overwritten. The serialized object is exactly
        ' what later runs deserialize.
        Dim sw As StreamWriter = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(sw, mXml画面定義)
        'ファイルを閉じる
        sw.Close()

    End Sub

    ''' <summary>
    ''' Splits each record in mXml画面定義 on commas and fills the shared arrays. Slot numbers follow
    ''' call order: item records go to gudt項目Data 0–23 (title at 0), checkboxes to 1–2, radios to
    ''' 1–3 and report headers to 1–4. Moving a call therefore moves its data to another slot. Split
    ''' keeps empty fields, so field indexes match comma positions exactly.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim aryData As String()


        '店舗行の位置設定
        gudt項目Data(0).mintHome = 14

        'タイトル定義
        aryData = Split(mXml画面定義.Xmlタイトル, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 0)

        '店舗定義
        aryData = Split(mXml画面定義.Xml店舗, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 1)

        '年月定義
        aryData = Split(mXml画面定義.Xml年月, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 2)

        '日付定義
        aryData = Split(mXml画面定義.Xml日付, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 3)

        '大分類定義
        aryData = Split(mXml画面定義.Xml大分類, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 4)

        '分類定義
        aryData = Split(mXml画面定義.Xml分類, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 5)

        '部門定義
        aryData = Split(mXml画面定義.Xml部門, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 6)

        '仕入先定義
        aryData = Split(mXml画面定義.Xml仕入先, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 7)

        'メーカー定義
        aryData = Split(mXml画面定義.Xmlメーカー, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 8)

        '商品定義
        aryData = Split(mXml画面定義.Xml商品, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 9)

        '得意先定義
        aryData = Split(mXml画面定義.Xml得意先, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 10)

        '担当者定義
        aryData = Split(mXml画面定義.Xml担当者, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 11)

        'クラス定義
        aryData = Split(mXml画面定義.Xmlクラス, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 12)

        '委託定義
        aryData = Split(mXml画面定義.Xml委託, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 13)

        'レポート定義
        aryData = Split(mXml画面定義.Xmlレポート, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 14)

        'ﾚｼﾞ定義
        aryData = Split(mXml画面定義.Xmlレジ, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 15)


        '品番定義
        aryData = Split(mXml画面定義.Xml品番, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 16)

        'カラー定義
        aryData = Split(mXml画面定義.Xmlカラー, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 17)

        'サイズ定義
        aryData = Split(mXml画面定義.Xmlサイズ, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 18)

        '季節定義
        aryData = Split(mXml画面定義.Xml季節, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 19)

        '年月日定義
        aryData = Split(mXml画面定義.Xml年月日, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 20)

        '年月日定義
        aryData = Split(mXml画面定義.Xml年月日２, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 21)

        '年月日定義
        aryData = Split(mXml画面定義.Xml年月日３, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 22)

        '年月日定義
        aryData = Split(mXml画面定義.Xml年月日４, ",")

        '各項目定義
        Call sub各項目定義変換処理(aryData, 23)

        '----------------------------------------------------------------------------------------

        'チェックボックス定義
        aryData = Split(mXml画面定義.Xmlチェック1, ",")
        ' Checkbox slots start at 1. Element 0 of gudtチェックボックス項目Data is not written here.
        Call subチェックボックス定義変換処理(aryData, 1)

        'チェックボックス定義
        aryData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(aryData, 2)

        '----------------------------------------------------------------------------------------

        'ラジオボックス定義
        aryData = Split(mXml画面定義.Xmlラジオ1, ",")
        ' Radio slots also start at 1, and this file fills only slots 1 to 3.
        Call subラジオボックス定義変換処理(aryData, 1)

        'ラジオボックス定義
        aryData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(aryData, 2)

        'ラジオボックス定義
        aryData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(aryData, 3)

        '----------------------------------------------------------------------------------------


        '帳票定義

        '帳票定義ヘッダー
        aryData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        ' Header slot numbers must match what the report code expects for rows A to D.
        Call sub帳票ヘッダー項目定義変換処理(aryData, 1)

        '帳票定義ヘッダー
        aryData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(aryData, 2)

        '帳票定義ヘッダー
        aryData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(aryData, 3)

        '帳票定義ヘッダー
        aryData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(aryData, 4)


        'プリンター定義
        gstrPrinterNm = mXml画面定義.Xmlプリンター


        ' mstrCommand is not part of the XML file. It must already hold its comma-separated value
        ' when this runs, or the command converter receives whatever it currently contains.
        aryData = Split(mstrCommand, ",")
        'コマンド書式定義
        Call subＣｏｍｍａｎｄ項目定義変換処理(aryData)


    End Sub

    ''' <summary>
    ''' Copies one check-box group definition into gudtチェックボックス項目Data(intI). strData needs at least
    ''' 31 elements. Numbers go through CInt, and flags go through CBool, so "0" and "1" become
    ''' False and True. A non-numeric value throws, and on the file-read path the caller's Try
    ''' reports it.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        '選択デフォルト
        With gudtチェックボックス項目Data(intI)

            ' CInt drops leading zeros, so a fixed-width field such as "055" becomes 55.
            .mintFlag = CInt(strData(1))
            ' The group name is not trimmed, so padding such as "NotUse  " is kept, unlike the six
            ' captions below.
            .mstrGbxNm = strData(2)

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))

            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            ' CBool accepts numeric strings, so "1" enables this item and "0" disables it. Any
            ' other non-numeric text throws.
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim

        End With

    End Sub

    ''' <summary>
    ''' Reads the same 31 fields into gudtラジオボックス項目Data, using the same member names and the same
    ''' parsing as the checkbox converter. A record therefore keeps the same layout whichever array
    ''' it is loaded into.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        '選択デフォルト
        With gudtラジオボックス項目Data(intI)

            ' The flag here comes from field 1 of the record. Field 0 (the leading label) is
            ' skipped.
            .mintFlag = CInt(strData(1))
            .mstrGbxNm = strData(2)

            .mintLocationX = CInt(strData(3))
            .mintLocationY = CInt(strData(4))

            .mintSizeWidth = CInt(strData(5))
            .mintSizeHeight = CInt(strData(6))

            ' Example: for ラジオ1, block 1 gives True, (130,20), "ベスト", and block 2 gives True,
            ' (280,20), "ワースト". Blocks 3 to 6 have flag 0 and caption "NotUse".
            .mblnchkNm1Flag = CBool(strData(7))
            .mintchkNm1_X = CInt(strData(8))
            .mintchkNm1_Y = CInt(strData(9))
            .mstrchkNm1 = strData(10).Trim

            .mblnchkNm2Flag = CBool(strData(11))
            .mintchkNm2_X = CInt(strData(12))
            .mintchkNm2_Y = CInt(strData(13))
            .mstrchkNm2 = strData(14).Trim

            .mblnchkNm3Flag = CBool(strData(15))
            .mintchkNm3_X = CInt(strData(16))
            .mintchkNm3_Y = CInt(strData(17))
            .mstrchkNm3 = strData(18).Trim

            .mblnchkNm4Flag = CBool(strData(19))
            .mintchkNm4_X = CInt(strData(20))
            .mintchkNm4_Y = CInt(strData(21))
            .mstrchkNm4 = strData(22).Trim

            .mblnchkNm5Flag = CBool(strData(23))
            .mintchkNm5_X = CInt(strData(24))
            .mintchkNm5_Y = CInt(strData(25))
            .mstrchkNm5 = strData(26).Trim

            .mblnchkNm6Flag = CBool(strData(27))
            .mintchkNm6_X = CInt(strData(28))
            .mintchkNm6_Y = CInt(strData(29))
            .mstrchkNm6 = strData(30).Trim

        End With

    End Sub
End Class
