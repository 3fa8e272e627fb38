' 共通モジュール: the globals that the screen shares, the initial settings it reads at start, and
' the helpers it calls (date, printer, calendar, user name, result table).
Module modLP2544

#Region " 型定義 "

    ''' <summary>One field row of the screen definition.</summary>
    Public Structure udt項目Data_Def
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>One check box or radio button group of the screen definition.</summary>
    Public Structure udtチェックボックス項目Data_Def
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mstrchkNm1 As String
        Dim mblnchkNm2Flag As Boolean
        Dim mintchkNm2_X As Integer
        Dim mintchkNm2_Y As Integer
        Dim mstrchkNm2 As String
        Dim mblnchkNm3Flag As Boolean
        Dim mintchkNm3_X As Integer
        Dim mintchkNm3_Y As Integer
        Dim mstrchkNm3 As String
        Dim mblnchkNm4Flag As Boolean
        Dim mintchkNm4_X As Integer
        Dim mintchkNm4_Y As Integer
        Dim mstrchkNm4 As String
        Dim mblnchkNm5Flag As Boolean
        Dim mintchkNm5_X As Integer
        Dim mintchkNm5_Y As Integer
        Dim mstrchkNm5 As String
        Dim mblnchkNm6Flag As Boolean
        Dim mintchkNm6_X As Integer
        Dim mintchkNm6_Y As Integer
        Dim mstrchkNm6 As String
        Dim mblnchkNm7Flag As Boolean
        Dim mintchkNm7_X As Integer
        Dim mintchkNm7_Y As Integer
        Dim mstrchkNm7 As String
        Dim mblnchkNm8Flag As Boolean
        Dim mintchkNm8_X As Integer
        Dim mintchkNm8_Y As Integer
        Dim mstrchkNm8 As String
    End Structure

    ''' <summary>One row of CSV column names.</summary>
    Public Structure udt帳票ヘッダー項目Data_Def
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    Public Structure udtCommandData_Def
        Dim mstrCommand As String
    End Structure

    ''' <summary>The search conditions of the screen.</summary>
    Public Structure udt検索条件_Def
        Dim int売上期間F As Integer
        Dim int売上期間T As Integer
        Dim bln商品コード単位 As Boolean
        Dim bln品番単位 As Boolean
        Dim int出力対象 As Integer
        Dim strTENPO_CD As String
        Dim strTENPO_NM As String
        Dim intTenpo_Sel As Integer
        Dim intTenpo_Max As Integer
        Dim strHINBAN_CD As String
        Dim strHINBAN_NM As String
        Dim intHinban_Sel As Integer
        Dim intHinban_Max As Integer
        Dim intGroup_Max As Integer
        Dim udtBUMON_SET() As mFrm品番選択.udtBUMON_SET_Def
        Dim udtGROUP_SET() As mFrm品番選択.udtGROUP_SET_Def
        Dim intmaker_Sel As Integer
        Dim strMAKER_CD As String
        Dim intBumon_Sel As Integer
        Dim strBUMON_CD As String
    End Structure

    Public Enum enm出力対象
        在庫あり
        在庫なし
        すべて
    End Enum

#End Region

#Region " 共有変数 "

    ''' <summary>
    ''' Used as the prefix of the log line fncStartMain writes and as the start of the settings
    ''' form's title, giving "LP2544 設定".
    ''' </summary>
    Public gstrPGMID As String = "LP2544"
    Public gHeaderTitle As String
    Public gstrAPL_PATH As String
    Public gstrVER As String
    Public gstrName As String
    Public gstrPrinterNm As String
    Public gblnFlgGuidMsg残す As Boolean

    ''' <summary>
    ''' VB array declarations give upper bounds, so these hold 29 field rows (0 to 28), 3 check box
    ''' groups, 4 radio groups, 5 header rows of 30 names each and 6 commands.
    ''' </summary>
    Public gudt項目Data(28) As udt項目Data_Def
    Public gudtチェックボックス項目Data(2) As udtチェックボックス項目Data_Def
    Public gudtラジオボックス項目Data(3) As udtチェックボックス項目Data_Def
    Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data_Def
    Public gudtCommandData(5) As udtCommandData_Def
    ''' <summary>
    ''' A Structure, so assigning it to another variable copies its plain fields, while udtBUMON_SET
    ''' and udtGROUP_SET stay shared arrays; both arrays are Nothing until assigned.
    ''' </summary>
    Public gudt検索条件 As udt検索条件_Def
    Public gdtbMain As DataTable

    ' 初期設定
    Public gintIni会社 As Integer
    Public gintIni店舗 As Integer
    Public gintIni端末 As Integer
    Public glngIni担当者 As Long
    Public gintIni担当Level As Integer
    ''' <summary>
    ''' fncStartMain fills these; the settings form overwrites gstrIniCSV_WRITE_PATH and
    ''' gintIniCSV_WRITE_Last, where 1 ticks its box and 0 clears it.
    ''' </summary>
    Public gstrIniCSV_WRITE_PATH As String
    Public gstrIniCSV_WRITE_PATHLast As String
    Public gintIniCSV_WRITE_Last As Integer
    Public gblnColorNameType As Boolean
    Public gblnSizeNameType As Boolean
    Public gblnBumonZkubnNot2 As Boolean
    Public gintSyohnTenpoLock As Integer

    ' ファンクションキーの色
    Public gcolB表示 As Color = Color.LightSkyBlue
    Public gcolF表示 As Color = Color.Black
    Public gcolB即印字 As Color = Color.LightGreen
    Public gcolF即印字 As Color = Color.Black
    Public gcolBＰＤＦ As Color = Color.LightSalmon
    Public gcolFＰＤＦ As Color = Color.Black
    Public gcolBＣＳＶ As Color = Color.LightYellow
    Public gcolFＣＳＶ As Color = Color.Black

    Public mcnnMate As New OracleClient.OracleConnection
    Public gobjCommDB As New clsCommDB.clsCommDB
    Public gFrm店舗選択 As New frm店舗選択
    Public gobj共通4Out5in As New cls共通処理
    Public gFrmMs_Get As frmMASTER_GET.mfrmMASTER_GET
    Public gobjTenpo, gobjBumon, gobjHinban, gobjSyohn, gobjSNAME, gobjSystm, gobjTanto, gobjTaxmf As Object
    Public gFrmプリント範囲, gFrmMT2_Syohn_Get, gobjPassWord, gobj日付管理, gobj共通TAX, gobj共通JAN As Object

#End Region

    ''' <summary>Fills the initial-setting values from the initial settings file.</summary>
    Public Function fncStartMain() As Boolean
        ' Reads whatever gobjCommDB.Xml初期設定 holds when called and converts each value here.
        Try
            With gobjCommDB.Xml初期設定
                ' gFnc担当名称取得 binds this value as KAISYA, so a name looked up before this function
                ' runs uses 0; text such as "" or "abc" makes CInt throw.
                gintIni会社 = CInt(.Xml会社)
                gstrName = .Xml会社名
                gintIni店舗 = CInt(.Xml店舗)
                gintIni端末 = CInt(.Xml端末)
                glngIni担当者 = CLng(.Xml担当者)
                gintIni担当Level = CInt(.Xml担当Level)
                gstrIniCSV_WRITE_PATH = .XmlCSV_WRITE_PATH
                gstrIniCSV_WRITE_PATHLast = .XmlCSV_WRITE_PATHLast
                gintIniCSV_WRITE_Last = CInt(.XmlCSV_WRITE_Last)
                ' Only the exact text "1" gives True; "0", "" or " 1" give False.
                gblnColorNameType = (.XmlColorNameType = "1")
                gblnSizeNameType = (.XmlSizeNameType = "1")
                gblnBumonZkubnNot2 = (.XmlBumonZkubnNot2 = "1")
                gintSyohnTenpoLock = CInt(.XmlSyohnTenpoLock)
            End With
            Return True
        Catch ex As Exception
            ' A conversion failure ends here: it is logged and False returned, and the globals
            ' assigned before the failing line keep their new values while the rest keep their old
            ' ones.
            gobjCommDB.psbログ出力ERR(gstrPGMID, ",初期設定 異常終了", ex)
            Return False
        End Try
    End Function

    ''' <summary>"2026/12/01" gives 20261201.</summary>
    Public Function fncCheck_CInt(ByVal strDate As String) As Integer
        ' Every slash is removed without checking the format: "2026/1/5" gives 202615, so only
        ' zero-padded yyyy/MM/dd text keeps date order; empty or non-numeric text throws
        ' InvalidCastException, and values above 2147483647 throw OverflowException.
        Return CInt(Replace(strDate, "/", ""))
    End Function

    ''' <summary>The printer line: the named printer, else the default one.</summary>
    Public Function fncCheckPrinter(ByVal strPrinter As String) As String
        ' A new PrinterSettings starts on the default printer, so an empty name checks that one.
        Dim objPS As New Printing.PrinterSettings
        If strPrinter <> "" Then objPS.PrinterName = strPrinter
        ' IsValid is False for a name that is not installed, or when there is no default printer;
        ' both give "(なし)", and a wrong name does not fall back to the default.
        If objPS.IsValid Then Return objPS.PrinterName
        Return "(なし)"
    End Function

    ''' <summary>
    ''' A month of day buttons (Mono's MonthCalendar draws no day numbers under the Japanese
    ''' locale); the day picked goes into the box as yyyy/MM/dd.
    ''' </summary>
    Public Sub subShowCalendar(ByVal txtDate As TextBox)
        Dim frmCal As New Form
        ' The day of the month is kept: "2026/12/17" opens December 2026 with the 17th focused,
        ' and text that is not a date opens the current month.
        Dim dtmMonth As Date = If(IsDate(txtDate.Text), CDate(txtDate.Text), Today)
        Dim lblMonth As New Label
        Dim btnMove() As Button = {New Button, New Button}
        Dim btnDay(41) As Button
        Dim subShowMonth As Action = Sub()
                                         ' AddDays(1 - Day) goes back to the 1st, and button i
                                         ' shows 1st + i - DayOfWeek (Sunday = 0): December 2026
                                         ' starts on a Tuesday, so button 0 is 2026/11/29 and
                                         ' button 2 is 2026/12/01. Six weeks always cover an
                                         ' offset of at most 6 plus 31 days, and days of other
                                         ' months show gray but can still be picked.
                                         Dim dtmFirst As Date = dtmMonth.AddDays(1 - dtmMonth.Day)
                                         lblMonth.Text = Format(dtmMonth, "yyyy年MM月")
                                         For i As Integer = 0 To 41
                                             btnDay(i).Tag = dtmFirst.AddDays(i - dtmFirst.DayOfWeek)
                                             btnDay(i).Text = CDate(btnDay(i).Tag).Day.ToString
                                             btnDay(i).ForeColor = If(CDate(btnDay(i).Tag).Month = dtmMonth.Month, Color.Black, Color.Gray)
                                         Next
                                     End Sub
        frmCal.Text = "カレンダー"
        frmCal.FormBorderStyle = FormBorderStyle.FixedDialog
        frmCal.StartPosition = FormStartPosition.CenterScreen
        frmCal.ShowInTaskbar = False
        ' Seven 40-pixel columns across; down, a header row and six 32-pixel day rows from y = 36
        ' that end at 228, plus a 4-pixel margin.
        frmCal.ClientSize = New Size(7 * 40 + 8, 7 * 32 + 8)
        ' KeyPreview lets the form see Esc even while a day button has the focus.
        frmCal.KeyPreview = True
        lblMonth.SetBounds(44, 4, 200, 28)
        lblMonth.TextAlign = ContentAlignment.MiddleCenter
        frmCal.Controls.Add(lblMonth)
        For i As Integer = 0 To 1
            ' Declared inside the loop, so each lambda keeps its own step: -1 for "<" at x = 4 and
            ' +1 for ">" at x = 244; both change the captured dtmMonth that subShowMonth redraws.
            Dim intStep As Integer = i * 2 - 1
            btnMove(i).SetBounds(4 + i * 240, 4, 40, 28)
            btnMove(i).Text = If(i = 0, "<", ">")
            AddHandler btnMove(i).Click, Sub()
                                             dtmMonth = dtmMonth.AddMonths(intStep)
                                             subShowMonth()
                                         End Sub
            frmCal.Controls.Add(btnMove(i))
        Next
        For i As Integer = 0 To 41
            btnDay(i) = New Button
            ' i Mod 7 gives the weekday column and i \ 7 the week row, so button 9 sits in column
            ' 2 of row 1.
            btnDay(i).SetBounds(4 + (i Mod 7) * 40, 36 + (i \ 7) * 32, 40, 32)
            AddHandler btnDay(i).Click, Sub(sender As Object, e As EventArgs)
                                            ' The date comes back from Tag, and setting
                                            ' DialogResult closes the modal form.
                                            txtDate.Text = Format(CDate(CType(sender, Button).Tag), "yyyy/MM/dd")
                                            frmCal.DialogResult = DialogResult.OK
                                        End Sub
            frmCal.Controls.Add(btnDay(i))
        Next
        AddHandler frmCal.KeyDown, Sub(sender As Object, e As KeyEventArgs)
                                       ' Esc, like closing the window, leaves the box as it was.
                                       If e.KeyCode = Keys.Escape Then frmCal.DialogResult = DialogResult.Cancel
                                   End Sub
        subShowMonth()
        ' Runs before any month move, so the date from the box (or today) always lies in the grid;
        ' .Date drops any time of day so the match holds.
        frmCal.ActiveControl = btnDay(Array.FindIndex(btnDay, Function(b) CDate(b.Tag) = dtmMonth.Date))
        frmCal.ShowDialog()
        ' ShowDialog does not dispose the form on closing, so it is disposed here; focus then
        ' returns to the box however the calendar closed.
        frmCal.Dispose()
        txtDate.Focus()
    End Sub

    ''' <summary>The user's name from TANTO, or "" when there is none.</summary>
    Public Function gFnc担当名称取得(ByVal lng担当者 As Long) As String
        Dim cmd As New OracleClient.OracleCommand
        Dim dr As OracleClient.OracleDataReader
        gFnc担当名称取得 = ""
        cmd.CommandText = "SELECT NM FROM TANTO WHERE KAISYA = :KAISYA AND CD = :CD"
        ' Runs on gobjCommDB's connection, which has to be open already; there is no Try, so a
        ' database error reaches the caller.
        cmd.Connection = gobjCommDB.mcnnMate
        cmd.Parameters.AddWithValue("KAISYA", gintIni会社)
        cmd.Parameters.AddWithValue("CD", lng担当者)
        dr = cmd.ExecuteReader
        ' Only the first row is read, and a null NM becomes "" through ToString.
        If dr.Read Then gFnc担当名称取得 = dr(0).ToString
        dr.Close()
    End Function

    ''' <summary>A new result table; DELETE_FLAG marks the rows the stock filter leaves out.</summary>
    Public Sub subMainDataTable_Set()
        ' Each call replaces the table, so gdtbMain no longer holds the previous rows.
        gdtbMain = New DataTable
        ' DefaultValue makes each new row start at 0, so a row stays in until its DELETE_FLAG is
        ' set.
        gdtbMain.Columns.Add("DELETE_FLAG", GetType(Integer)).DefaultValue = 0
    End Sub

End Module
