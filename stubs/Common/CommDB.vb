' Stand-in for the suite's common classes: the common DB class (settings file, connection, system
' date, messages, log, print number, CSV/PDF save dialog and CSV lines), the masters, the date
' manager, the stock-count work tables, the password dialog and the master look-up form. They work
' on the stand-in database through the OracleClient stand-in.
Imports System.IO
Imports System.Xml.Serialization

Namespace clsCommDB

    ''' <summary>The settings file INI\初期設定.xml; every value is kept as text.</summary>
    Public Class XmlIniData
        Public Xml会社, Xml店舗, Xml名称, Xml端末, Xml端末名称, Xml担当者, Xml複数起動, Xmlオラクル As String
        Public XmlCSV_READ_PATH, XmlCSV_READ_PATHLast, XmlCSV_READ_Last As String
        Public XmlCSV_WRITE_PATH, XmlCSV_WRITE_PATHLast, XmlCSV_WRITE_Last As String
        Public XmlEXCEL_PATH, XmlPDF_PATH, XmlLOG_PATH, XmlLOG As String
        Public Xml端末Level, Xml担当Level, XmlメンテMode, Xml実行チェック, XmlSuperPassWord, XmlPrintNo As String
        Public Xml検索, Xml処理店舗, Xmlプリンター, Xml週開始曜日, Xml下代表示, XmlTotalPage As String
    End Class

    Public Class mclsCommDB
        Private Const mcIniFile As String = "\INI\初期設定.xml"
        Private Shared ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private ReadOnly mserializer As New XmlSerializer(GetType(XmlIniData))

        ''' <summary>The common object that read the settings; the suite's other parts take the company from it.</summary>
        Friend Shared mobjStart As mclsCommDB

        Public mstrPATH As String = ""
        Public Xml初期設定 As New XmlIniData
        Public mcnnMate As New OracleConnection
        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String = ""
        Public mintPrintSEQ_999 As Integer

        Public mstrCSV_Write_Title, mstrCSV_Write_Path, mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter, mstrCSV_Write_Filter_Chk, mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        ''' <summary>Reads the settings file; False when it is missing or broken.</summary>
        Public Function pfc共通開始(ByVal frm As Object) As Boolean
            Try
                Using sr As New StreamReader(mstrPATH & mcIniFile, Shift_JIS)
                    Xml初期設定 = CType(mserializer.Deserialize(sr), XmlIniData)
                End Using
                mobjStart = Me
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Writes the settings back to the settings file.</summary>
        Public Sub psb共通終了()
            Using sw As New StreamWriter(mstrPATH & mcIniFile, False, Shift_JIS)
                mserializer.Serialize(sw, Xml初期設定)
            End Using
        End Sub

        ''' <summary>Opens mcnnMate with the connection in the settings (Xmlオラクル).</summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New OracleConnection With {.ConnectionString = Xml初期設定.Xmlオラクル}
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                psbログ出力ERR("pfcDBOpen", ex.Message, Nothing)
                Return False
            End Try
        End Function

        ''' <summary>Rows of a query; para holds name, value pairs of its parameters.</summary>
        Friend Shared Function fncQuery(ByVal cnn As OracleConnection, ByVal strSQL As String, ParamArray para() As Object) As DataTable
            Dim dtb As New DataTable
            Using cmd As New OracleCommand(strSQL, cnn)
                For i As Integer = 0 To para.Length - 1 Step 2
                    cmd.Parameters(CStr(para(i))) = para(i + 1)
                Next
                Using rdr As OracleDataReader = cmd.ExecuteReader()
                    rdr.Fill(dtb)
                End Using
            End Using
            Return dtb
        End Function

        ''' <summary>The database's date (yyyymmdd) and time (hhmmss).</summary>
        Public Sub pfcGetSysdate()
            Dim dtb As DataTable = fncQuery(mcnnMate, "SELECT to_char(localtimestamp, 'YYYYMMDD')::int AS d, to_char(localtimestamp, 'HH24MISS')::int AS t")
            mintSYSDATE = CInt(dtb.Rows(0)("d"))
            mintSYSDATE_Time = CInt(dtb.Rows(0)("t"))
        End Sub

        ''' <summary>Message (no1, no2) into mstrMsg_1; False when there is none.</summary>
        Public Function FncGET_MSG(ByVal intNo1 As Integer, ByVal intNo2 As Integer) As Boolean
            Try
                Dim dtb As DataTable = fncQuery(mcnnMate, "SELECT text FROM msg WHERE no1 = :no1 AND no2 = :no2", "no1", intNo1, "no2", intNo2)
                If dtb.Rows.Count = 0 Then Return False
                mstrMsg_1 = CStr(dtb.Rows(0)("text"))
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Next document number from the print-number sequence.</summary>
        Public Sub pfcGetRrinrSEQ_999()
            mintPrintSEQ_999 = CInt(fncQuery(mcnnMate, "SELECT nextval('print_seq') % 100000000 AS n").Rows(0)("n"))
        End Sub

        Private Function fncPath(ByVal strFolder As String) As String
            Return Path.Combine(mstrPATH, If(strFolder, ""))
        End Function

        ''' <summary>Appends a line to the day's log file in the log folder.</summary>
        Public Sub psbログ出力(ByVal strText As String)
            Try
                Dim strDir As String = fncPath(Xml初期設定.XmlLOG_PATH)
                Directory.CreateDirectory(strDir)
                File.AppendAllText(Path.Combine(strDir, Format(Now, "yyyyMMdd") & ".log"), Format(Now, "yyyy/MM/dd HH:mm:ss") & "," & strText & vbCrLf, Shift_JIS)
            Catch ex As Exception
            End Try
        End Sub

        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strText As String, ByVal objErr As Object)
            psbログ出力("ERR," & strPGMID & "," & strText & If(objErr Is Nothing, "", "," & objErr.ToString))
        End Sub

        ''' <summary>Save dialog: status 0 chosen, 1 cancelled, 2 wrong extension, 9 failed.</summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Directory.CreateDirectory(fncPath(mstrCSV_Write_Path))
                Using dlg As New SaveFileDialog With {.Title = mstrCSV_Write_Title, .InitialDirectory = fncPath(mstrCSV_Write_Path),
                                                       .FileName = mstrCSV_Write_Name, .Filter = mstrCSV_Write_Filter, .OverwritePrompt = True}
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                    ElseIf Not dlg.FileName.ToUpperInvariant.EndsWith(mstrCSV_Write_Filter_Chk.ToUpperInvariant) Then
                        mintCSV_Write_Status = 2
                    Else
                        mstrCSV_Write_File_Name = dlg.FileName
                        mstrCSV_Write_Path = Path.GetDirectoryName(dlg.FileName)
                        mintCSV_Write_Status = 0
                    End If
                End Using
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>Writes the text as one line of the chosen file in Shift_JIS; a new file unless blnAppend.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Using sw As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    sw.Write(If(strText.EndsWith(vbCrLf), strText, strText & vbCrLf))
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR(strPGMID, ex.Message, Nothing)
                Return False
            End Try
        End Function
    End Class

End Namespace

Namespace clsMaster
    ''' <summary>A master: the connection and common object it works with, and names by code.</summary>
    Public Class mclsMaster
        Public mcnnMate As OracleConnection
        Public mobjcommDB As clsCommDB.mclsCommDB
        Public mintKAISYA As Integer
        Protected mstrTable As String

        ''' <summary>The name of code intCd in this master, "" when there is none.</summary>
        Public Function fnc名称_Get(ByVal intCd As Integer) As String
            Return fnc名称_Get(mcnnMate, mstrTable, mintKAISYA, intCd)
        End Function

        ''' <summary>The name of code lngCd in master table strTable of the company, "" when there is none.</summary>
        Friend Shared Function fnc名称_Get(ByVal cnn As OracleConnection, ByVal strTable As String, ByVal intKaisya As Integer, ByVal lngCd As Long) As String
            Dim dtb As DataTable = clsCommDB.mclsCommDB.fncQuery(cnn, "SELECT name FROM " & strTable & " WHERE kaisya = :k AND cd = :cd", "k", intKaisya, "cd", lngCd)
            Return If(dtb.Rows.Count = 0, "", CStr(dtb.Rows(0)("name")))
        End Function
    End Class
End Namespace

Namespace clsBumon
    Public Class mclsBumon
        Inherits clsMaster.mclsMaster
        Public Sub New()
            mstrTable = "bumon"
        End Sub
    End Class
End Namespace

Namespace clsMaker
    Public Class mclsMaker
        Inherits clsMaster.mclsMaster
        Public Sub New()
            mstrTable = "maker"
        End Sub
    End Class
End Namespace

Namespace clsTenpo
    Public Class mclsTenpo
        Inherits clsMaster.mclsMaster
        Public Sub New()
            mstrTable = "tenpo"
        End Sub

        ''' <summary>Adds code (CD) and sales-floor flag (BUKACD, 0 = floor) of stores intFrom..intTo.</summary>
        Public Function FncBUKA_DataTable_Get(ByVal dtb As DataTable, ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            For Each row As DataRow In clsCommDB.mclsCommDB.fncQuery(mcnnMate, "SELECT cd, bukacd FROM tenpo WHERE kaisya = :k AND cd BETWEEN :f AND :t ORDER BY cd",
                                                           "k", mintKAISYA, "f", intFrom, "t", intTo).Rows
                dtb.Rows.Add(row("cd"), CStr(row("bukacd")))
            Next
            Return True
        End Function
    End Class
End Namespace

Namespace clsSname
    Public Class mclsSname
        Inherits clsMaster.mclsMaster

        ''' <summary>Adds the product names (MAIN, SUB, NM).</summary>
        Public Function fncSQL_DataTable_Index_Get(ByVal dtb As DataTable) As Boolean
            For Each row As DataRow In clsCommDB.mclsCommDB.fncQuery(mcnnMate, "SELECT main, sub, nm FROM sname WHERE kaisya = :k", "k", mintKAISYA).Rows
                dtb.Rows.Add(row("main"), row("sub"), row("nm"))
            Next
            Return True
        End Function
    End Class
End Namespace

Namespace clsSystm
    Public Structure udtSYSTM
        Public mintKAISYA As Integer
        Public mintHAJIME As Integer    '期首
        Public mintSIME As Integer      '締日
    End Structure

    Public Class mclsSystm
        Inherits clsMaster.mclsMaster
        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>期首 and 締日 of the company in mudtSYSTM(0); False when it is not in the master.</summary>
        Public Function fncシステム_get() As Boolean
            Dim dtb As DataTable = clsCommDB.mclsCommDB.fncQuery(mcnnMate, "SELECT hajime, sime FROM systm WHERE kaisya = :k", "k", mudtSYSTM(0).mintKAISYA)
            If dtb.Rows.Count = 0 Then Return False
            mudtSYSTM(0).mintHAJIME = CInt(dtb.Rows(0)("hajime"))
            mudtSYSTM(0).mintSIME = CInt(dtb.Rows(0)("sime"))
            Return True
        End Function
    End Class
End Namespace

' The masters the program only hands the connection and the common object.
Namespace clsDbnri
    Public Class mclsDbnri
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsBunri
    Public Class mclsBunri
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsTanto
    Public Class mclsTanto
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsSiire
    Public Class mclsSiire
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsSyohn
    Public Class mclsSyohn
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsKmf
    Public Class mclsKmf
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsClass
    Public Class mclsClass
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsHinban
    Public Class mclsHinban
        Inherits clsMaster.mclsMaster
    End Class
End Namespace
Namespace clsRegmf
    Public Class mclsRegmf
        Inherits clsMaster.mclsMaster
    End Class
End Namespace

Namespace FrmMs_Get
    ''' <summary>The master look-up screen; the program only hands it the connection.</summary>
    Public Class mFrmMs_Get
        Inherits Form
        Public mcnnMate As OracleConnection
    End Class
End Namespace

Namespace cls日付管理
    ''' <summary>Periods of a date (yyyymmdd): the week from the week start day (1 = Sunday .. 7 =
    ''' Saturday) and the closing month from 締日 (0 or 31 and over = month end).</summary>
    Public Class mcls日付管理
        Public mintStartDate, mintEndDate As Integer
        Public mint週開始, mint期首, mint締日 As Integer
        Public mintStart週日付, mintEnd週日付 As Integer
        Public mintStart月日付, mintEnd月日付 As Integer

        Private Shared Function fncDate(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, intDate \ 100 Mod 100, intDate Mod 100)
        End Function

        Private Shared Function fncInt(ByVal datDate As Date) As Integer
            Return CInt(Format(datDate, "yyyyMMdd"))
        End Function

        ''' <summary>The week holding mintStartDate.</summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim datWork As Date = fncDate(mintStartDate)
            Dim intStart As Integer = If(mint週開始 < 1 Or mint週開始 > 7, 1, mint週開始)
            datWork = datWork.AddDays(-((Weekday(datWork) - intStart + 7) Mod 7))
            mintStart週日付 = fncInt(datWork)
            mintEnd週日付 = fncInt(datWork.AddDays(6))
            Return True
        End Function

        ''' <summary>The closing month holding mintEndDate.</summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim datWork As Date = fncDate(mintEndDate)
            Dim datMonth As New Date(datWork.Year, datWork.Month, 1)
            If mint締日 <= 0 Or mint締日 >= 31 Then
                mintStart月日付 = fncInt(datMonth)
                mintEnd月日付 = fncInt(datMonth.AddMonths(1).AddDays(-1))
            Else
                If datWork.Day > mint締日 Then datMonth = datMonth.AddMonths(1)
                mintStart月日付 = fncInt(fnc締日(datMonth.AddMonths(-1)).AddDays(1))
                mintEnd月日付 = fncInt(fnc締日(datMonth))
            End If
            Return True
        End Function

        Private Function fnc締日(ByVal datMonth As Date) As Date
            Return New Date(datMonth.Year, datMonth.Month, Math.Min(mint締日, Date.DaysInMonth(datMonth.Year, datMonth.Month)))
        End Function
    End Class
End Namespace

Namespace clsTANAKAN_SUB
    ''' <summary>The stock-count work rows (products) of a company, store and terminal.</summary>
    Public Class mclsTANAKAN_SUB
        Public mintKAISYA, mintTENPO, mintTNMTNO As Integer

        Private Function fncExec(ByVal strSQL As String, ParamArray para() As Object) As Boolean
            Try
                Using cmd As New OracleCommand(strSQL, clsCommDB.mclsCommDB.mobjStart.mcnnMate)
                    cmd.Parameters("k") = mintKAISYA
                    cmd.Parameters("t") = mintTENPO
                    cmd.Parameters("n") = mintTNMTNO
                    For i As Integer = 0 To para.Length - 1 Step 2
                        cmd.Parameters(CStr(para(i))) = para(i + 1)
                    Next
                    cmd.ExecuteNonQuery()
                End Using
                Return True
            Catch ex As Exception
                clsCommDB.mclsCommDB.mobjStart.psbログ出力ERR("clsTANAKAN_SUB", ex.Message, Nothing)
                Return False
            End Try
        End Function

        ''' <summary>Writes the products that the aggregation's last product condition (strSQL_Where, with its
        ''' parameters) selects as this terminal's work rows; blnClear first empties them.</summary>
        Public Function fncTANAKAN_集計明細_SET(ByVal strSQL_Where As String, ByVal blnClear As Boolean) As Boolean
            If blnClear AndAlso Not fncExec("DELETE FROM tanakan_wk WHERE kaisya = :k AND tenpo = :t AND tnmtno = :n") Then Return False
            Dim para As New List(Of Object)
            For Each p As KeyValuePair(Of String, Object) In Frm集計明細.mFrm集計明細.mdicSQL_Para
                para.AddRange({"w" & p.Key, p.Value})
            Next
            Return fncExec("INSERT INTO tanakan_wk SELECT :k, :t, :n, s.bumon, s.maker, s.hinban, s.name, s.jodai, s.gedai, s.sdate FROM syohn s WHERE " &
                           strSQL_Where.Replace(":", ":w"), para.ToArray)
        End Function

        ''' <summary>Writes the products of the product list (TENPOJAN_...) as this terminal's work rows.</summary>
        Public Function fncTANAKAN_SK5998_SET(ByVal dtb As DataTable) As Boolean
            If Not fncExec("DELETE FROM tanakan_wk WHERE kaisya = :k AND tenpo = :t AND tnmtno = :n") Then Return False
            For Each row As DataRow In dtb.Rows
                If Not fncExec("INSERT INTO tanakan_wk VALUES (:k, :t, :n, :b, :m, :h, :nm, :j, :g, :s)",
                               "b", row("TENPOJAN_KOSU"), "m", row("TENPOJAN_COUNT"), "h", row("TENPOJAN_HINBAN"), "nm", row("TENPOJAN_NAME"),
                               "j", row("TENPOJAN_DKEI"), "g", row("TENPOJAN_URKEI"), "s", row("TENPOJAN_UKEI_S")) Then Return False
            Next
            Return True
        End Function
    End Class
End Namespace

Namespace FrmPassWord
    ''' <summary>Asks for a password; mintPassWord holds the number entered, -1 when cancelled.</summary>
    Public Class mFrmPassWord
        Inherits Form
        Public mintPassWord As Integer = -1
        Friend mtxtPass As New TextBox With {.Location = New Point(20, 40), .Width = 200, .PasswordChar = "*"c}

        Public Sub New()
            Text = "パスワード"
            ClientSize = New Size(240, 110)
            FormBorderStyle = FormBorderStyle.FixedDialog
            StartPosition = FormStartPosition.CenterScreen
            Dim btnOK As New Button With {.Text = "OK", .Location = New Point(60, 75), .DialogResult = DialogResult.OK}
            Dim btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(145, 75), .DialogResult = DialogResult.Cancel}
            Controls.AddRange(New Control() {New Label With {.Text = "パスワードを入力してください。", .Location = New Point(20, 15), .AutoSize = True}, mtxtPass, btnOK, btnCancel})
            AcceptButton = btnOK
            CancelButton = btnCancel
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            mtxtPass.Text = ""
            mtxtPass.Focus()
            MyBase.OnShown(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            mintPassWord = If(DialogResult = DialogResult.OK AndAlso IsNumeric(mtxtPass.Text), CInt(Val(mtxtPass.Text)), -1)
            MyBase.OnFormClosed(e)
        End Sub
    End Class
End Namespace
