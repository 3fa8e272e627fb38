' Form event logic for a screen that takes a sales period, a store selection and a product-number
' selection and writes the matching data to a CSV file through the shared gobjCommDB object. Load
' starts common processing, opens or reuses the database connection, reads the screen definitions
' and builds the header and function-key panels; Shown then resets the controls and puts focus on
' the From date. Function keys arrive through CntFP events: F1 closes, F3 resets, F12 checks
' conditions, fetches data and runs the CSV export, and F17 opens a settings dialog.
' mblnChk_Cancel is raised around programmatic changes so other handlers can skip their event
' work. On close, user settings go back into the XML initial settings and the shared instances are
' released.
Option Explicit On

Imports System.Data.OracleClient
Imports clsCommDB

Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

    Public WithEvents btn選択_品番 As System.Windows.Forms.Button
    Public WithEvents btn選択_店舗 As System.Windows.Forms.Button

#Region " 画面定義XMLファイル "

#Region " XMLデータ定義クラス定義 "
    Private mstr画面定義_File As String = "\INI\LP2544_日別商品消化率CSV出力.xml"
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Public mXml画面定義 As New XmlData
    Private serializer As System.Xml.Serialization.XmlSerializer = New System.Xml.Serialization.XmlSerializer(GetType(XmlData))
#End Region

#End Region

#Region " 共有メンバー定義 "

    ''' <summary>
    ''' Indices 0 to 24; only 1 to 24 are copied to the function panel, so each index matches its
    ''' F-key number and index 0 is never read here.
    ''' </summary>
    Private mblnFkeyUse(24) As Boolean

    Private mctrlKey(99) As Control  ' Principal Control[KeyPress/KeyDown event] ... earlier setting is prior to

    ''' <summary>
    ''' F12 exits at once while this is True; F12 clears it when it finishes.
    ''' </summary>
    Private mblnDoubleAction As Boolean = False

    ''' <summary>
    ''' True only when clsCommDB.dll is new enough and the system type is 1; it hides the printer
    ''' labels and keeps F17 off.
    ''' </summary>
    Private mblnModeASP As Boolean = False

    ' ホームパネル表示フラグ
    Dim mintHomeFlag As Integer = 0

#End Region

    Public Sub New()
        InitializeComponent()
    End Sub

#Region " ファンクション・サブルーチン "
    Private Sub subCommand_処理()

    End Sub

    Private Sub frmMT2540_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        'XMLの初期設定データ（MateConst.xml）にユーザー情報を書き出す
        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        ' The staff code is written zero-padded to five digits, so 42 becomes "00042"; the level
        ' uses format "0".
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")
        ' This is the folder remembered after the last successful CSV write, so the next session
        ' can start there.
        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        '共通処理の終了処理
        gobjCommDB.psb共通終了()

        'データベースのクローズ
        If mblnDBOpen Then gobjCommDB.mcnnMate.Close()

        'サブメインで設定した共有インスタンス開放
        gobjCommDB = Nothing
        ' gobjCommDB was cleared just above, only after its end processing and the connection
        ' close had used it; the remaining shared forms and helpers are cleared the same way.
        gobjTenpo = Nothing
        gobjBumon = Nothing
        gobjHinban = Nothing
        gobjSyohn = Nothing
        gobjSNAME = Nothing
        gobjSystm = Nothing
        gobjTanto = Nothing
        gobjTaxmf = Nothing
        gFrmMs_Get = Nothing
        gFrmプリント範囲 = Nothing
        gFrm店舗選択 = Nothing
        gFrmMT2_Syohn_Get = Nothing
        gobjPassWord = Nothing
        gobj日付管理 = Nothing
        gobj共通TAX = Nothing
        gobj共通JAN = Nothing
        gobj共通4Out5in = Nothing

    End Sub

    Private Sub frmMT2540_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim VerInfo As System.Diagnostics.FileVersionInfo
        ' Compared against the dll's product version with the dots removed.
        Const CONST_CommDBVer = 2050.0      'クラスモジュールのVerを設定

        ' バージョン情報の取得
        gstrVER = "Ver " & Me.ProductVersion
        gstrAPL_PATH = Application.StartupPath

        ' プロパティ設定
        gobjCommDB.mstrPATH = gstrAPL_PATH

        ' 共通処理クラス実行開始
        If gobjCommDB.pfc共通開始(Nothing) = False Then
            ' End stops the whole process at once, so no later Load step or FormClosed cleanup
            ' runs.
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        ' 各クラスに接続処理
        If mcnnMate.State = ConnectionState.Closed Then ' Mateの初期データをセットする

            ' 共通処理クラスの初期設定に従ってオープンする
            If gobjCommDB.pfcDBOpen = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            ' This form opened the connection, so mblnDBOpen is True and FormClosed will close it.
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True

        Else
            ' An already open connection is handed to the common class and marked as not owned, so
            ' FormClosed leaves it open.
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If

        ' # for ASP #
        If fncStartMain = False Then
            End
        End If

        ' Keeps the command-line argument string of the process.
        mstrCommand = Command()

        '=====================================================
        '  各画面初期処理
        '=====================================================

        '   各画面項目定義データ読込（項目値・項目属性・ガイドメッセージ）
        subXml_画面定義_Read()

        'ヘッダータイトルの設定
        gHeaderTitle = gudt項目Data(0).mstrMemo1.TrimEnd()

        'ヘッダー情報セット
        subInit_HeadPanel()

        '   ファンクションキーの初期化
        subInit_FuncPanel(mblnFkeyUse)

        '   画面の初期化
        ' ローディング終了後処理にて、画面の初期表示処理
        Call subInit_Form()
        mblnModeASP = False
        VerInfo = System.Diagnostics.FileVersionInfo.GetVersionInfo(gstrAPL_PATH & "\clsCommDB.dll")
        If Val(VerInfo.ProductVersion.Replace(".", "")) >= CONST_CommDBVer AndAlso gobjCommDB.gintSYS_TYPE = 1 Then mblnModeASP = True

        ' ローカル環境チェック
        If mblnModeASP = False Then
            ' The printer check runs only outside ASP mode; in ASP mode both printer labels are
            ' hidden instead.
            lblPrinter.Text = fncCheckPrinter(mXml画面定義.Xmlプリンター.Trim)
        Else
            lblPrinter.Visible = False
            lblPrnTitle.Visible = False
        End If

    End Sub

    ''' <summary>
    ''' Runs after Load, once the form is visible, so the header, the function keys and the initial
    ''' focus are drawn on a shown window.
    ''' </summary>
    Private Sub frmMT2540_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown

        'ヘッダー情報セット
        CntHP.mcntHP_Disp()

        '初期表示時のファンクションキー項目
        Call subFkey_Function()

        ' Form 初期化
        Call sub画面初期化()

        mblnChk_Cancel = False

        ' Repaints before focus is set, so the reset values are visible at once.
        Me.Refresh()

        ' 初期フォーカスセット
        Call subSetFocus_KeyControl()

    End Sub

    ''' <summary>
    ''' Pushes every flag from 1 to 24 into the panel and redraws it; callers must set mblnFkeyUse
    ''' first or the old state is shown.
    ''' </summary>
    Private Sub subFkey_Function()
        Dim intCNT As Integer
        For intCNT = 1 To 24
            CntFP.mcntFPintF_FUNC(intCNT) = mblnFkeyUse(intCNT)
        Next intCNT
        ' Display mode 1 is the same state that KeyUp restores when Shift is released.
        CntFP.cntsubFP_Disp(1)
    End Sub

    '/// <summary>
    '/// 画面初期化
    '/// </summary>
    '/// <remarks></remarks>
    Private Sub sub画面初期化()

        ' -- Form上の初期化 -- 
        mblnChk_Cancel = True

        ' Controls are reset before the key flags, and the whole block runs with mblnChk_Cancel
        ' raised.
        Call subInit_Control()

        ' ファンクションキーの印字処理
        mblnFkeyUse(1) = True
        ' F1 back, F3 clear and F12 run are on; F5 to F8 and F13 are off; F17 only outside ASP
        ' mode. Flags not set here keep their earlier value.
        mblnFkeyUse(3) = True

        mblnFkeyUse(5) = False
        mblnFkeyUse(6) = False
        mblnFkeyUse(7) = False
        mblnFkeyUse(8) = False

        mblnFkeyUse(12) = True

        mblnFkeyUse(13) = False
        mblnFkeyUse(17) = (mblnModeASP = False)   ' ASPモードの時には設定メニューを表示しない

        Call subFkey_Function()

        mblnChk_Cancel = False

    End Sub

    ''' <summary>
    ''' Indexes 1, 3 and 16 match the control Tags used elsewhere (store button 1, product button
    ''' 16); other loop values do nothing.
    ''' </summary>
    Private Sub subInit_Control()

        ' -- 全てのコントロールを初期化する --
        gudt検索条件 = Nothing

        Dim Index_c As Integer
        For Index_c = 1 To 99

            'モジュール変数 指定ラベルのTagと一致したコントロールの配列No
            With Me

                mblnChk_Cancel = True  ' Windows Event の実行を止める

                Select Case Index_c
                    Case 3 ' 売上期間
                        ' The yyyyMMdd number divided by 100 and truncated drops the two day
                        ' digits; times 100 plus 1 sets the day to 01, and format "0000/00/00"
                        ' adds slashes so CDate can parse it, giving the first day of the current
                        ' month.
                        .txt売上期間F.Text = Format(CDate(Format(Int(CInt(Format(Today, "yyyyMMdd")) / 100) * 100 + 1, "0000/00/00")), "yyyy/MM/dd") '売上期間Fromは、当月の１日
                        .txt売上期間T.Text = .txt売上期間F.Text                  '売上期間Toは、売上期間Fromと同じ日付を初期表示
                    Case 1 ' 店舗
                        gudt検索条件.strTENPO_CD = ""                                 '店舗コード　初期化
                        gudt検索条件.strTENPO_NM = ""                                 '店舗名　初期化                           
                        .lbl選択件数_店舗.Text = "0件"                              '選択件数　初期化
                    Case 16 ' 品番
                        gudt検索条件.strHINBAN_CD = ""                                '品番コード　初期化
                        gudt検索条件.strHINBAN_NM = ""                                '品番名　初期化
                        .lbl選択件数_品番.Text = "0件"                              '選択件数　初期化
                End Select

            End With

        Next

        ' Default radio choices are set after the loop, still inside the suppressed-event window.
        rbn_商品コード.Checked = True '商品コードラジオボタンON
        rbn_在庫あり.Checked = True '在庫ありラジオボタンON

        mblnChk_Cancel = False

    End Sub

    '/// <summary>
    '/// 初期フォーカスセット（初期表示時）
    '/// </summary>
    '/// <remarks></remarks>
    Private Sub subSetFocus_KeyControl()

        ' The flag is raised only around the focus change so GotFocus-related checks in other
        ' handlers can skip.
        mblnChk_Cancel = True ' Windows Event の実行を止める

        Me.txt売上期間F.Focus()

        mblnChk_Cancel = False ' Windows Event の実行を再開する

    End Sub

    '/// <summary>
    '/// 特殊キー制御用[KeyDown]
    '/// </summary>
    '/// <param name="sender"></param>
    '/// <param name="e"></param>
    '/// <remarks></remarks>
    Private Sub frmMT2540_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        Select Case e.KeyCode

            Case Keys.ShiftKey
                CntFP.cntsubFP_Disp(2)

            Case Keys.F1 To Keys.F24
                ' F keys are consecutive in the Keys enum, so F12 gives Keys.F12 - Keys.F1 + 1 =
                ' 12, the panel's key number.
                Call CntFP.cntFkey_Down_Chk(e.KeyCode - Keys.F1 + 1)

            Case Keys.Up '↑キー
                ' Up moves backward except on the store button; mblnFlgUpKey is True only during
                ' the move so handlers can tell an upward move.
                If Me.ActiveControl IsNot btn選択_店舗 Then
                    mblnFlgUpKey = True
                    Call SelectNextControl(ActiveControl, False, True, True, True)
                End If
                mblnFlgUpKey = False

            Case Keys.Down '↓キー
                ' Down moves forward except on the product button.
                If Me.ActiveControl IsNot btn選択_品番 Then
                    Call SelectNextControl(ActiveControl, True, True, True, True)
                End If

            ' PageUp and PageDown are left to the controls themselves.
            Case Keys.PageUp
                ' 対応なし　ListBox が自動で、先頭に移動するため

            Case Keys.PageDown
                ' 対応なし　ListBox が自動で、最終行に移動するため

        End Select

    End Sub

    Private Sub frmMT2540_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp

        If e.KeyCode = Keys.ShiftKey Then
            CntFP.cntsubFP_Disp(1)
        End If

    End Sub

    ''' <summary>
    ''' e is False when the pointer leaves a key: the exit check and events are enabled again.
    ''' Hovering F1, F3 or F13 turns them off so pressing those keys shows no check message.
    ''' </summary>
    Private Sub CntFP_cntFkey_Mouse(ByVal e As Boolean, ByVal intI As Integer) Handles CntFP.cntFkey_Mouse

        If e = False Then
            'フォーカス外れる時
            mblnChk_Cancel = False
            NnsTextBox.NnsTextBox.NnsExitCheckSh = True
        Else
            If intI = 1 Or intI = 3 Or intI = 13 Then
                NnsTextBox.NnsTextBox.NnsExitCheckSh = False
                mblnChk_Cancel = True  '「戻る、クリア、削除キー」は押されたらメッセージ無し
            End If
        End If

    End Sub
    Private Sub CntFP_cntFkey_Down(ByVal e As Integer) Handles CntFP.cntFkey_Down

        Select Case e

            Case 1
                ' F01:戻る
                Me.Close()

            Case 3
                '全項目初期化
                Call sub画面初期化()
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
                Call subSetFocus_KeyControl()

            Case 12
                'F12:実行
                If mblnDoubleAction Then Exit Sub
                If fnc検索条件チェック() = False Then Exit Sub
                Me.Cursor = Cursors.WaitCursor
                CntFP.mcntFPstrMsg = "実行中です。"
                CntFP.cntsubFP_Disp(5)
                '必要項目のセット
                Me.Refresh()
                ' The CSV dialog opens only when data was fetched, and its result message stays.
                ' Otherwise the message is cleared. Either way the cursor and focus are restored.
                If fnc対象データ取得() = True Then

                    subＣＳＶ書出処理()

                Else
                    CntFP.mcntFPstrMsg = ""
                    CntFP.cntsubFP_Disp(5)
                End If
                Me.Cursor = Cursors.Default
                Call subSetFocus_KeyControl()
                ' Cleared last, after the cursor and focus are restored.
                mblnDoubleAction = False

            Case 17
                ' F17：設定     20120322

                Dim fn設定 As New frmMT2540_設定
                ' Modal, so the panel and focus are reset only after the dialog closes; Dispose
                ' frees it at once.
                fn設定.ShowDialog()
                fn設定.Dispose()
                fn設定 = Nothing

                ' ファンクションキー初期化
                CntFP.cntsubFP_Disp(1)
                ' Focus returns to the From date after the settings dialog.
                Call subSetFocus_KeyControl()

        End Select

    End Sub

    Private Sub HeaderControl_GotFocus(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
        txt売上期間T.GotFocus, txt売上期間F.GotFocus, btn選択_品番.GotFocus, btn選択_店舗.GotFocus

        ' The flag keeps the current message once: it is cleared and this focus event shows
        ' nothing new.
        If gblnFlgGuidMsg残す = True Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If

        ' The control's Tag is the index into gudt項目Data, whose Memo1 is the guide message.
        CntFP.mcntFPstrMsg = gudt項目Data(CInt(sender.Tag)).mstrMemo1
        CntFP.cntsubFP_Disp(5)

    End Sub

    Private Sub HeaderControl_GotFocus_3(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
    rbn_商品コード.GotFocus, rbn_品番.GotFocus

        If gblnFlgGuidMsg残す = True Then
            gblnFlgGuidMsg残す = False
            Exit Sub
        End If

        ' Colons are removed from the group box name, so "Name:" gives "Nameを選択してください。".
        CntFP.mcntFPstrMsg = Replace(gudtラジオボックス項目Data(2).mstrGbxNm.Trim, ":", "") & "を選択してください。"

        CntFP.cntsubFP_Disp(5)

    End Sub

    Private Sub rbn_商品コード_KeyDown(sender As Object, e As KeyEventArgs) Handles rbn_商品コード.KeyDown
        ' [Enter]Keyイベントで、次コントロールにフォーカスを移動
        If e.KeyCode = Keys.Enter Then
            Call SelectNextControl(ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub rbn_品番_KeyDown(sender As Object, e As KeyEventArgs) Handles rbn_品番.KeyDown
        ' [Enter]Keyイベントで、次コントロールにフォーカスを移動
        If e.KeyCode = Keys.Enter Then
            Call SelectNextControl(ActiveControl, True, True, True, True)
        End If
    End Sub

    Private Sub lbl売上期間_Click(sender As Object, e As EventArgs) Handles lbl売上期間.Click
        ' Clicking the label always opens the calendar for the From date.
        Call subShowCalendar(txt売上期間F)

    End Sub

    Private Sub txt売上期間_KeyDown(sender As Object, e As KeyEventArgs) Handles txt売上期間T.KeyDown, txt売上期間F.KeyDown
        If e.KeyCode = Keys.Home Then
            ' Home opens the calendar for whichever date box got the key.
            Call subShowCalendar(sender)
        End If
    End Sub

    ''' <summary>
    ''' クリックイベント
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub btn選択_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles _
                        btn選択_品番.Click, btn選択_店舗.Click

        ' sender に応じて、店舗選択、品番選択を呼び出す
        Select Case CInt(sender.Tag)

            ' Cases follow the button Tag; after a store choice focus moves on, after a product
            ' choice it goes straight to the F12 button.
            Case 1 ' 店舗
                Call Sub店舗自由選択()
                lbl選択件数_店舗.Text = gudt検索条件.intTenpo_Sel.ToString & "件"
                Call SelectNextControl(ActiveControl, True, True, True, True)

            Case 16 ' 品番
                Call Sub品番自由選択()
                lbl選択件数_品番.Text = gudt検索条件.intHinban_Sel.ToString & "件"
                CntFP.btn12.Focus()

        End Select
    End Sub

    ''' <summary>
    ''' Sets the dialog title, folder, file name and filter on gobjCommDB before pfcCSV_Write_Main,
    ''' then reads back the status and shows a message for it.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim strCSVファイル名 As String
        Dim intCSV作成ステータス As Integer

        With gobjCommDB
            ' Message 26 is shown before the save dialog opens.
            If .FncGET_MSG(26, 26) = True Then
                CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With
        CntFP.cntsubFP_Disp(5)

        'ダイアログのタイトル
        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"

        'フォルダパス
        If gintIniCSV_WRITE_Last = 1 Then
            ' Setting 1 starts in the last-used folder; any other value uses the default folder.
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If

        'ファイル名
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") _
                                            & "_" & gstrPGMID & ".csv"

        ' The filter and check use upper-case ".CSV".
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"

        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"

        gobjCommDB.pfcCSV_Write_Main()

        '戻り値取得
        strCSVファイル名 = gobjCommDB.mstrCSV_Write_File_Name
        intCSV作成ステータス = gobjCommDB.mintCSV_Write_Status

        'ステータスによってメッセージを変える
        Select Case intCSV作成ステータス
            Case 0 'CSV出力OK
                ' AndAlso writes items only if the header line succeeded.
                If (fncCSV_Write_Head() = True) AndAlso _
                   (fncCSV_Write_Item() = True) Then
                    'CSV書き出し終了メッセージ
                    With gobjCommDB
                        If .FncGET_MSG(27, 27) = True Then
                            CntFP.mcntFPstrMsg = .mstrMsg_1
                        End If
                    End With
                    CntFP.cntsubFP_Disp(5)
                    ' The folder is remembered only after a full success; FormClosed stores it in
                    ' the initial settings.
                    gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path  '前回のフォルダを記憶
                End If

            Case 1 'CSV出力対象データなし
                With gobjCommDB
                    If .FncGET_MSG(21, 21) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1

                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            Case 2 'CSVファイル作成キャンセル
                With gobjCommDB
                    If .FncGET_MSG(22, 22) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1

                    End If
                End With
                CntFP.cntsubFP_Disp(5)

            ' Any status other than 0, 1 or 2 is treated as a failure.
            Case Else 'CSV出力失敗
                With gobjCommDB
                    If .FncGET_MSG(20, 20) = True Then
                        CntFP.mcntFPstrMsg = .mstrMsg_1

                    End If
                End With
                CntFP.cntsubFP_Disp(5)

        End Select


    End Sub

    ''' <summary>
    ''' Writes one title line, such as the title with full-width and half-width spaces removed plus
    ''' "(" and the program ID and ")", then CRLF; on failure message 20 is shown in a message box
    ''' and False is returned.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        'CSV出力_ヘッダー作成
        Dim strHeader As String = ""
        strHeader = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbCrLf

        If _
         gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strHeader) = True Then
            fncCSV_Write_Head = True
        Else
            With gobjCommDB
                If .FncGET_MSG(20, 20) = True Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Head = False
        End If
    End Function

#End Region

End Class
