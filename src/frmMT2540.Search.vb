' Sets up a report-condition form, turns its controls into the shared search condition gudt検索条件,
' queries Oracle for per-store purchase, movement, sales and stock totals, and then marks result
' rows by stock state. subInit_Form fills captions from the global tables gudt項目Data and
' gudtラジオボックス項目Data. fnc検索条件チェック copies the period text and radio choices into gudt検索条件, and
' fnc対象データ取得 reads that structure to pick the product-code or 品番 form of the query, so the
' screen's choices reach the query only after that copy. The result goes into the shared DataTable
' gdtbMain. When the output target is not すべて, fnc出力選択処理 walks the sorted rows in key groups and,
' through sub出力対象外削除 and the two scan routines, sets DELETE_FLAG to 1 on groups whose summed
' ZAI_KOSU does not fit the target; rows are flagged, never removed.
Option Strict On

Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

#Region " ** モジュール固有の定数定義（ﾌﾟﾗｲﾍﾞｰﾄ） ** "
#End Region

#Region " ** モジュール固有の型定義（ﾌﾟﾗｲﾍﾞｰﾄ） ** "
#End Region

#Region " ** モジュール固有の変数定義（ﾌﾟﾗｲﾍﾞｰﾄ） ** "
#End Region

    '----------------------------------------------------------------------------------------------
    ' * 機能    : フォームの初期化処理を行う
    ' * 機能解説: 
    ' * 備考    :
    '----------------------------------------------------------------------------------------------
    Private Sub subInit_Form()

        ' Turning ControlBox off removes the title-bar buttons, close included, so the form has to
        ' be closed from code. KeyPreview sends keystrokes to the form's own key handlers before
        ' the focused control gets them.
        With Me
            '---------------------------------------------
            ' Formの基本設定
            '---------------------------------------------
            ''フォームのコントロールボックスの[最小化][最大化]ボタン非表示
            .MaximizeBox = False
            .MinimizeBox = False
            .ControlBox = False
            ' The form opens centred on the screen rather than at a position chosen by Windows.
            .StartPosition = FormStartPosition.CenterScreen
            .KeyPreview = True

            '初期表示スタイル設定
            .Text = gstrPGMID & Replace(Me.CntHP.mcntHP_NAME(0), " ", "")
            ' The caption set just above is gstrPGMID followed by the first mcntHP_NAME entry,
            ' with every space removed by Replace. The two printer labels then lose their borders.
            Me.lblPrnTitle.BorderStyle = System.Windows.Forms.BorderStyle.None
            Me.lblPrinter.BorderStyle = System.Windows.Forms.BorderStyle.None
        End With

        '-----------------------------------------------------------------------
        ' コントロールの初期化
        '-----------------------------------------------------------------------
        With Me
            ' Entry 2 of gudtラジオボックス項目Data supplies the 出力単位 group caption and its two button
            ' texts. Each text is trimmed, so padding in the stored names never reaches the
            ' screen.
            .lbl出力単位.Text = gudtラジオボックス項目Data(2).mstrGbxNm.Trim
            .rbn_商品コード.Text = gudtラジオボックス項目Data(2).mstrchkNm1.Trim
            .rbn_品番.Text = gudtラジオボックス項目Data(2).mstrchkNm2.Trim

            ' Entry 1 of the same table supplies the 出力対象 group caption and all three choices. The
            ' buttons are matched to mstrchkNm1 to mstrchkNm3 by position, so reordering the
            ' stored names changes which button carries which meaning.
            .lbl出力対象.Text = gudtラジオボックス項目Data(1).mstrGbxNm.Trim
            .rbn_在庫あり.Text = gudtラジオボックス項目Data(1).mstrchkNm1.Trim
            .rbn_在庫なし.Text = gudtラジオボックス項目Data(1).mstrchkNm2.Trim
            .rbn_すべて.Text = gudtラジオボックス項目Data(1).mstrchkNm3.Trim

            ' Plain labels take their names from gudt項目Data: index 3 for the sales period, 1 for
            ' the store and 16 for 品番.
            .lbl売上期間.Text = gudt項目Data(3).mstrName.Trim
            .lbl店舗.Text = gudt項目Data(1).mstrName.Trim
            .lbl品番.Text = gudt項目Data(16).mstrName.Trim
        End With

        '条件指定欄の初期化
        With Me
            ' These Tag values are the same gudt項目Data indexes used for the labels above (3, 3, 1,
            ' 16), so a control and its label point at one item definition. Changing an index in
            ' one place and not the other separates them.
            .txt売上期間F.Tag = 3
            .txt売上期間T.Tag = 3
            .btn選択_店舗.Tag = 1
            .btn選択_品番.Tag = 16

        End With
    End Sub

    '----------------------------------------------------------------------------------------------
    ' * 機能    : 検索条件のチェック処理を行う
    ' * 機能解説: 
    ' * 備考    : 
    '----------------------------------------------------------------------------------------------
    Private Function fnc検索条件チェック() As Boolean

        '売上期間
        gudt検索条件.int売上期間F = fncCheck_CInt(txt売上期間F.Text)
        ' Both period bounds pass through fncCheck_CInt. This method does not compare them with
        ' each other or with any range, so the period reaches gudt検索条件 exactly as converted.
        gudt検索条件.int売上期間T = fncCheck_CInt(txt売上期間T.Text)

        '出力単位
        If rbn_商品コード.Checked = True Then
            ' The two unit flags are always set as opposites, so exactly one is True. Only
            ' bln商品コード単位 is read by the query builder and the filtering routines below.
            gudt検索条件.bln商品コード単位 = True
            gudt検索条件.bln品番単位 = False
        Else
            gudt検索条件.bln商品コード単位 = False
            gudt検索条件.bln品番単位 = True
        End If

        '出力対象
        If rbn_すべて.Checked = True Then
            ' The checks run in priority order: すべて, then 在庫あり, and anything else falls to 在庫なし.
            ' If neither of the first two buttons is checked, the target becomes 在庫なし.
            gudt検索条件.int出力対象 = enm出力対象.すべて
        ElseIf rbn_在庫あり.Checked = True Then
            gudt検索条件.int出力対象 = enm出力対象.在庫あり
        Else
            gudt検索条件.int出力対象 = enm出力対象.在庫なし
        End If

        ' Every path returns True, so a caller branching on this result never gets a rejection
        ' from here.
        Return True

    End Function

#Region " 帳票データ取得処理 "

    '----------------------------------------------------------------------------------------------
    ' * 機能    : 対象データ取得処理
    ' * 機能解説: 
    ' * 備考    : 
    '----------------------------------------------------------------------------------------------
    Private Function fnc対象データ取得() As Boolean

        ' The command runs on the shared connection gobjCommDB.mcnnMate. The reader it returns
        ' stays open until gdtbMain.Load has read it.
        Dim cmdMaster As New OracleClient.OracleCommand
        Dim drMaster As OracleClient.OracleDataReader
        Dim strSQL As String = ""

        Dim ex As Exception
        strSQL = ""

        '****************************************************************************************
        strSQL &= "WITH              " & vbCrLf
        ' The statement starts with two common table expressions, jan_bhn_list and zen_tana, built
        ' by helper functions. Oracle's WITH syntax requires each fragment to be a parenthesized
        ' subquery. The final SELECT appended below follows the second one directly, with no
        ' separating comma.
        strSQL &= "    jan_bhn_list AS " & vbCrLf
        strSQL &= fncSQL_jan_bhn_list() & vbCrLf
        strSQL &= "  , zen_tana AS " & vbCrLf
        strSQL &= strSQL_zen_tana() & vbCrLf

        ' Product-code mode reads its driving rows from fncSQL_full_jan_list and joins every
        ' aggregate on KAISYA, TENPO, HINBAN and JAN. 品番 mode in the Else branch uses
        ' fncSQL_full_hin_list, drops JAN from the joins and the select list, and leaves out the
        ' product-name join.
        If gudt検索条件.bln商品コード単位 Then
            '****************************************************************************************
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            strSQL &= "-- 最終結果 (商品コード別)                                                " & vbCrLf
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            strSQL &= "SELECT                                                                    " & vbCrLf
            strSQL &= "           lst.HINBAN            AS  HINBAN           -- 品番             " & vbCrLf
            strSQL &= "         , hm.HINBAN_NM          AS  HINBAN_NM        -- 品名             " & vbCrLf
            strSQL &= "         , lst.JAN               AS  JAN              -- 商品コード       " & vbCrLf
            strSQL &= "         , jm.JAN_NM             AS  JAN_NM           -- 商品名           " & vbCrLf
            strSQL &= "         , jm.COLOR              AS  COLOR            -- カラー           " & vbCrLf
            strSQL &= "         , jm.SSIZE              AS  SSIZE            -- サイズ           " & vbCrLf
            strSQL &= "         , lst.S_DATE            AS  S_DATE           -- 処理日           " & vbCrLf
            strSQL &= "         , lst.TENPO             AS  TENPO            -- 店舗コード       " & vbCrLf
            ' NVL turns a store code missing from the TENPO master into a single space instead of
            ' NULL.
            strSQL &= "         , NVL(tm.NM,' ')        AS  TENPO_NM         -- 店舗名           " & vbCrLf
            strSQL &= "         , lst.SSDATE            AS  SSDATE           -- 初回投入日       " & vbCrLf
            strSQL &= "         , lst.BHDATE            AS  BHDATE           -- 値下げ日         " & vbCrLf
            strSQL &= "         , sir.KOSU              AS  SIR_KOSU         -- 仕入枚数         " & vbCrLf
            strSQL &= "         , sir.DKEI              AS  SIR_DKEI         -- 仕入原価         " & vbCrLf
            strSQL &= "         , sir.UKEI              AS  SIR_UKEI         -- 仕入売価         " & vbCrLf
            strSQL &= "         , sir.BH_KOSU           AS  SIR_BH_KOSU      -- 仕入売変枚数     " & vbCrLf
            strSQL &= "         , sir.BH_DKEI           AS  SIR_BH_DKEI      -- 仕入売変原価     " & vbCrLf
            strSQL &= "         , sir.BH_UKEI           AS  SIR_BH_UKEI      -- 仕入売変売価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_KOSU        AS  SIR_KIKAN_KOSU   -- 仕入期間枚数     " & vbCrLf
            strSQL &= "         , sir.KIKAN_DKEI        AS  SIR_KIKAN_DKEI   -- 仕入期間原価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_UKEI        AS  SIR_KIKAN_UKEI   -- 仕入期間売価     " & vbCrLf
            strSQL &= "         , ido.KOSU              AS  IDO_KOSU         -- 移動枚数         " & vbCrLf
            strSQL &= "         , ido.DKEI              AS  IDO_DKEI         -- 移動原価         " & vbCrLf
            strSQL &= "         , ido.UKEI              AS  IDO_UKEI         -- 移動売価         " & vbCrLf
            strSQL &= "         , ido.BH_KOSU           AS  IDO_BH_KOSU      -- 移動売変枚数     " & vbCrLf
            strSQL &= "         , ido.BH_DKEI           AS  IDO_BH_DKEI      -- 移動売変原価     " & vbCrLf
            strSQL &= "         , ido.BH_UKEI           AS  IDO_BH_UKEI      -- 移動売変売価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_KOSU        AS  IDO_KIKAN_KOSU   -- 移動期間枚数     " & vbCrLf
            strSQL &= "         , ido.KIKAN_DKEI        AS  IDO_KIKAN_DKEI   -- 移動期間原価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_UKEI        AS  IDO_KIKAN_UKEI   -- 移動期間売価     " & vbCrLf
            strSQL &= "         , uri.KOSU              AS  URI_KOSU         -- 売上枚数         " & vbCrLf
            strSQL &= "         , uri.DKEI              AS  URI_DKEI         -- 売上原価         " & vbCrLf
            strSQL &= "         , uri.UKEI              AS  URI_UKEI         -- 売上売価         " & vbCrLf
            strSQL &= "         , uri.URKEI             AS  URI_URKEI        -- 売上金額         " & vbCrLf
            strSQL &= "         , uri.BH_KOSU           AS  URI_BH_KOSU      -- 売上売変枚数     " & vbCrLf
            strSQL &= "         , uri.BH_DKEI           AS  URI_BH_DKEI      -- 売上売変原価     " & vbCrLf
            strSQL &= "         , uri.BH_UKEI           AS  URI_BH_UKEI      -- 売上売変売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_KOSU        AS  URI_KIKAN_KOSU   -- 売上期間枚数     " & vbCrLf
            strSQL &= "         , uri.KIKAN_DKEI        AS  URI_KIKAN_DKEI   -- 売上期間原価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_UKEI        AS  URI_KIKAN_UKEI   -- 売上期間売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_URKEI       AS  URI_KIKAN_URKEI  -- 売上期間売上     " & vbCrLf
            strSQL &= "         , zai.KOSU              AS  ZAI_KOSU         -- 在庫枚数         " & vbCrLf
            strSQL &= "         , zai.DKEI              AS  ZAI_DKEI         -- 在庫原価         " & vbCrLf
            strSQL &= "         , zai.UKEI              AS  ZAI_UKEI         -- 在庫売価         " & vbCrLf
            strSQL &= "         , bhz.KOSU              AS  BHZ_KOSU         -- 売変在庫枚数     " & vbCrLf
            strSQL &= "         , bhz.DKEI              AS  BHZ_DKEI         -- 売変在庫原価     " & vbCrLf
            strSQL &= "         , bhz.UKEI              AS  BHZ_UKEI         -- 売変在庫売価     " & vbCrLf
            strSQL &= "         , uri_day.KOSU          AS  URI_D_KOSU       -- 日別売上枚数     " & vbCrLf
            strSQL &= "         , uri_day.DKEI          AS  URI_D_DKEI       -- 日別売上原価     " & vbCrLf
            strSQL &= "         , uri_day.UKEI          AS  URI_D_UKEI       -- 日別売上売価     " & vbCrLf
            strSQL &= "         , uri_day.URKEI         AS  URI_D_URKEI      -- 日別売上金額     " & vbCrLf
            strSQL &= "  FROM                                                                    " & vbCrLf
            ' lst drives the query, and every other source is a LEFT OUTER JOIN, so each lst row
            ' survives even with no purchase, movement, sales or stock match. Its aggregate
            ' columns are then NULL, which is why the stock sum later skips DBNull values.
            strSQL &= "           " & fncSQL_full_jan_list() & " lst    -- 対象商品リスト        " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_sir_sum() & " sir          -- 仕入集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      sir.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  sir.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  sir.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  sir.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_ido_sum() & " ido          -- 移動集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      ido.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  ido.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  ido.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  ido.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_uri_sum() & " uri          -- 売上集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      uri.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  uri.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  uri.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  uri.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' zai supplies ZAI_KOSU, the only column the stock filter in fnc出力選択処理 looks at.
            strSQL &= "           " & strSQL_zai_sum() & " zai          -- 在庫集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      zai.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  zai.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  zai.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  zai.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_bhn_zai_sum() & " bhz      -- 売変在庫集計          " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      bhz.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  bhz.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  bhz.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "                 AND  bhz.JAN      = lst.JAN                              " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' Only uri_day also joins on S_DATE. Suppose a JAN has lst rows for two processing
            ' dates at one store: both rows carry the same SIR_, IDO_, URI_, ZAI_ and BHZ_ values,
            ' and only the URI_D_ columns differ by date.
            strSQL &= "           " & strSQL_uri_day() & " uri_day      -- 日別売上集計          " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      uri_day.KAISYA   = lst.KAISYA                       " & vbCrLf
            strSQL &= "                 AND  uri_day.TENPO    = lst.TENPO                        " & vbCrLf
            strSQL &= "                 AND  uri_day.HINBAN   = lst.HINBAN                       " & vbCrLf
            strSQL &= "                 AND  uri_day.JAN      = lst.JAN                          " & vbCrLf
            strSQL &= "                 AND  uri_day.S_DATE   = lst.S_DATE                       " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' hm joins on HINBAN alone and jm on JAN alone. If a name fragment returned more than
            ' one row for a key, every matching lst row would be repeated.
            strSQL &= "           " & fncSQL_hin_nm() & "  hm           -- 品名リスト            " & vbCrLf
            strSQL &= "               ON ( hm.HINBAN = lst.HINBAN )                              " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & fncSQL_jan_nm() & "  jm           -- 商品名リスト          " & vbCrLf
            strSQL &= "               ON ( jm.JAN = lst.JAN )                                    " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' The store master is the table TENPO itself, matched on company and CD, rather than a
            ' helper fragment.
            strSQL &= "           TENPO    tm                           -- 店舗マスタ            " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      tm.KAISYA    = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  tm.CD        = lst.TENPO                            " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            ' This sort puts all rows of one HINBAN and JAN pair next to each other. The
            ' control-break walk in fnc出力選択処理 depends on that to see each pair as one unbroken
            ' group.
            strSQL &= "  ORDER BY HINBAN, JAN, S_DATE, TENPO                                     " & vbCrLf
        Else
            '****************************************************************************************
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            strSQL &= "-- 最終結果 (品番別)                                                      " & vbCrLf
            strSQL &= "--------------------------------------------------------------------------" & vbCrLf
            strSQL &= "SELECT                                                                    " & vbCrLf
            ' No JAN column is selected in this branch, so code handling 品番-mode rows must not
            ' read JAN. fnc出力選択処理 reads it only in product-code mode.
            strSQL &= "           lst.HINBAN            AS  HINBAN           -- 品番             " & vbCrLf
            strSQL &= "         , hm.HINBAN_NM          AS  HINBAN_NM        -- 品名             " & vbCrLf
            strSQL &= "         , lst.S_DATE            AS  S_DATE           -- 処理日           " & vbCrLf
            strSQL &= "         , lst.TENPO             AS  TENPO            -- 店舗コード       " & vbCrLf
            strSQL &= "         , NVL(tm.NM,' ')        AS  TENPO_NM         -- 店舗名           " & vbCrLf
            strSQL &= "         , lst.SSDATE            AS  SSDATE           -- 初回投入日       " & vbCrLf
            strSQL &= "         , lst.BHDATE            AS  BHDATE           -- 値下げ日         " & vbCrLf
            strSQL &= "         , sir.KOSU              AS  SIR_KOSU         -- 仕入枚数         " & vbCrLf
            strSQL &= "         , sir.DKEI              AS  SIR_DKEI         -- 仕入原価         " & vbCrLf
            strSQL &= "         , sir.UKEI              AS  SIR_UKEI         -- 仕入売価         " & vbCrLf
            strSQL &= "         , sir.BH_KOSU           AS  SIR_BH_KOSU      -- 仕入売変枚数     " & vbCrLf
            strSQL &= "         , sir.BH_DKEI           AS  SIR_BH_DKEI      -- 仕入売変原価     " & vbCrLf
            strSQL &= "         , sir.BH_UKEI           AS  SIR_BH_UKEI      -- 仕入売変売価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_KOSU        AS  SIR_KIKAN_KOSU   -- 仕入期間枚数     " & vbCrLf
            strSQL &= "         , sir.KIKAN_DKEI        AS  SIR_KIKAN_DKEI   -- 仕入期間原価     " & vbCrLf
            strSQL &= "         , sir.KIKAN_UKEI        AS  SIR_KIKAN_UKEI   -- 仕入期間売価     " & vbCrLf
            strSQL &= "         , ido.KOSU              AS  IDO_KOSU         -- 移動枚数         " & vbCrLf
            strSQL &= "         , ido.DKEI              AS  IDO_DKEI         -- 移動原価         " & vbCrLf
            strSQL &= "         , ido.UKEI              AS  IDO_UKEI         -- 移動売価         " & vbCrLf
            strSQL &= "         , ido.BH_KOSU           AS  IDO_BH_KOSU      -- 移動売変枚数     " & vbCrLf
            strSQL &= "         , ido.BH_DKEI           AS  IDO_BH_DKEI      -- 移動売変原価     " & vbCrLf
            strSQL &= "         , ido.BH_UKEI           AS  IDO_BH_UKEI      -- 移動売変売価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_KOSU        AS  IDO_KIKAN_KOSU   -- 移動期間枚数     " & vbCrLf
            strSQL &= "         , ido.KIKAN_DKEI        AS  IDO_KIKAN_DKEI   -- 移動期間原価     " & vbCrLf
            strSQL &= "         , ido.KIKAN_UKEI        AS  IDO_KIKAN_UKEI   -- 移動期間売価     " & vbCrLf
            strSQL &= "         , uri.KOSU              AS  URI_KOSU         -- 売上枚数         " & vbCrLf
            strSQL &= "         , uri.DKEI              AS  URI_DKEI         -- 売上原価         " & vbCrLf
            strSQL &= "         , uri.UKEI              AS  URI_UKEI         -- 売上売価         " & vbCrLf
            strSQL &= "         , uri.URKEI             AS  URI_URKEI        -- 売上金額         " & vbCrLf
            strSQL &= "         , uri.BH_KOSU           AS  URI_BH_KOSU      -- 売上売変枚数     " & vbCrLf
            strSQL &= "         , uri.BH_DKEI           AS  URI_BH_DKEI      -- 売上売変原価     " & vbCrLf
            strSQL &= "         , uri.BH_UKEI           AS  URI_BH_UKEI      -- 売上売変売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_KOSU        AS  URI_KIKAN_KOSU   -- 売上期間枚数     " & vbCrLf
            strSQL &= "         , uri.KIKAN_DKEI        AS  URI_KIKAN_DKEI   -- 売上期間原価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_UKEI        AS  URI_KIKAN_UKEI   -- 売上期間売価     " & vbCrLf
            strSQL &= "         , uri.KIKAN_URKEI       AS  URI_KIKAN_URKEI  -- 売上期間売上     " & vbCrLf
            strSQL &= "         , zai.KOSU              AS  ZAI_KOSU         -- 在庫枚数         " & vbCrLf
            strSQL &= "         , zai.DKEI              AS  ZAI_DKEI         -- 在庫原価         " & vbCrLf
            strSQL &= "         , zai.UKEI              AS  ZAI_UKEI         -- 在庫売価         " & vbCrLf
            strSQL &= "         , bhz.KOSU              AS  BHZ_KOSU         -- 売変在庫枚数     " & vbCrLf
            strSQL &= "         , bhz.DKEI              AS  BHZ_DKEI         -- 売変在庫原価     " & vbCrLf
            strSQL &= "         , bhz.UKEI              AS  BHZ_UKEI         -- 売変在庫売価     " & vbCrLf
            strSQL &= "         , uri_day.KOSU          AS  URI_D_KOSU       -- 日別売上枚数     " & vbCrLf
            strSQL &= "         , uri_day.DKEI          AS  URI_D_DKEI       -- 日別売上原価     " & vbCrLf
            strSQL &= "         , uri_day.UKEI          AS  URI_D_UKEI       -- 日別売上売価     " & vbCrLf
            strSQL &= "         , uri_day.URKEI         AS  URI_D_URKEI      -- 日別売上金額     " & vbCrLf
            strSQL &= "  FROM                                                                    " & vbCrLf
            ' The same aggregate fragments as in product-code mode are joined here without JAN.
            ' Any fragment yielding more than one row per KAISYA, TENPO and HINBAN would duplicate
            ' lst rows in this mode.
            strSQL &= "           " & fncSQL_full_hin_list() & " lst    -- 対象商品リスト        " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_sir_sum() & " sir          -- 仕入集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      sir.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  sir.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  sir.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_ido_sum() & " ido          -- 移動集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      ido.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  ido.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  ido.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_uri_sum() & " uri          -- 売上集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      uri.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  uri.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  uri.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_zai_sum() & " zai          -- 在庫集計              " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      zai.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  zai.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  zai.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & strSQL_bhn_zai_sum() & " bhz      -- 売変在庫集計          " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      bhz.KAISYA   = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  bhz.TENPO    = lst.TENPO                            " & vbCrLf
            strSQL &= "                 AND  bhz.HINBAN   = lst.HINBAN                           " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' As in the other branch, daily sales match on S_DATE too, while the other totals
            ' repeat on every date row of the same key.
            strSQL &= "           " & strSQL_uri_day() & " uri_day      -- 日別売上集計          " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      uri_day.KAISYA   = lst.KAISYA                       " & vbCrLf
            strSQL &= "                 AND  uri_day.TENPO    = lst.TENPO                        " & vbCrLf
            strSQL &= "                 AND  uri_day.HINBAN   = lst.HINBAN                       " & vbCrLf
            strSQL &= "                 AND  uri_day.S_DATE   = lst.S_DATE                       " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            strSQL &= "           " & fncSQL_hin_nm() & "  hm           -- 品名リスト            " & vbCrLf
            strSQL &= "               ON ( hm.HINBAN = lst.HINBAN )                              " & vbCrLf
            strSQL &= "           LEFT OUTER JOIN                                                " & vbCrLf
            ' The store master join matches the product-code branch, so store names behave the
            ' same in both modes.
            strSQL &= "           TENPO    tm                           -- 店舗マスタ            " & vbCrLf
            strSQL &= "               ON (                                                       " & vbCrLf
            strSQL &= "                      tm.KAISYA    = lst.KAISYA                           " & vbCrLf
            strSQL &= "                 AND  tm.CD        = lst.TENPO                            " & vbCrLf
            strSQL &= "               )                                                          " & vbCrLf
            ' Sorting by HINBAN first keeps each 品番 group contiguous, which is the only grouping
            ' the filter walk uses in this mode.
            strSQL &= "  ORDER BY HINBAN, S_DATE, TENPO                                          " & vbCrLf
        End If

        '****************************************************************************************
        gobjCommDB.psbログ出力("SQL, " & strSQL)
        ' A failed execute is logged with its reason, shown in a message box and returns False.
        Try
            ' Only building the command and ExecuteReader sit inside the Try. Load and the row
            ' checks below run outside it, so exceptions there go to the caller rather than to
            ' this message box.
            With cmdMaster
                .CommandType = CommandType.Text
                .CommandText = strSQL
                .Connection = gobjCommDB.mcnnMate
            End With
            drMaster = cmdMaster.ExecuteReader
        Catch ex
            gobjCommDB.psbログ出力ERR(gstrPGMID, ",データ検索SQL 異常終了", ex)
            MessageBox.Show("データ検索SQL 異常終了" & vbCrLf & ex.Message, "エラー", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Return False
        End Try

        'DataTable設定
        subMainDataTable_Set()
        ' subMainDataTable_Set runs just before Load. DELETE_FLAG, which the filtering code reads
        ' as an Integer, is not among the selected columns, so gdtbMain must already hold that
        ' column, with 0 meaning kept, before rows arrive. With OverwriteChanges, a loaded row
        ' that matches an existing primary key replaces both its current and original values;
        ' without a key, rows are appended.
        gdtbMain.Load(drMaster, LoadOption.OverwriteChanges)
        ' Load has read the reader to the end by this point, so it can be closed.
        drMaster.Close()

        If Not drMaster Is Nothing Then
            drMaster.Close()
        End If

        ' An empty result shows the no-data message and returns False before any filtering.
        If gdtbMain.Rows.Count = 0 Then
            MessageBox.Show("対象データが存在しません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            Return False
        Else
            ' For すべて no row is flagged, and True is returned as long as the query found anything.
            ' For the other two targets, True also requires that at least one row stays unflagged.
            If Not gudt検索条件.int出力対象 = enm出力対象.すべて Then
                If Not fnc出力選択処理() Then
                    MessageBox.Show("対象データが存在しません。", "確認", MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
                    Return False
                End If
            End If

        End If

        Return True

    End Function

    ''' <summary>
    ''' Walks gdtbMain in its sorted order and treats each run of equal keys as one group, summing
    ''' ZAI_KOSU over the group. When the key changes, the finished group's total goes to
    ''' sub出力対象外削除. Example, product-code mode with 在庫あり: rows (A,1,ZAI 0), (A,1,NULL), (A,2,3). At
    ''' row 2 the key moves from (A,1) to (A,2), so (A,1) is passed with total 0 and flagged. The
    ''' final call passes (A,2) with 3 and keeps it, and the result is True.
    ''' </summary>
    Private Function fnc出力選択処理() As Boolean

        Dim drwHINBAN As DataRow = Nothing

        Dim strKey_HINBAN As String = ""
        Dim lngKey_JAN As Long = 0

        Dim decZAIKO As Decimal = 0

        Dim i As Integer = 0

        ' The caller runs this only when gdtbMain has rows, so the first group always has at least
        ' one row.
        For i = 0 To gdtbMain.Rows.Count - 1

            '現在行を取得
            drwHINBAN = gdtbMain.Rows(i)

            '初回以外ブレイク(品番・商品コード)した場合
            If i <> 0 Then
                ' The current row's key is compared with the previous row's. In product-code mode
                ' a change in either HINBAN or JAN ends the group. Or evaluates both sides, so JAN
                ' must be a non-null value convertible to Long on every row, and JAN keys are
                ' compared as numbers rather than text.
                If gudt検索条件.bln商品コード単位 Then
                    If strKey_HINBAN <> CType(drwHINBAN("HINBAN"), String) Or lngKey_JAN <> CType(drwHINBAN("JAN"), Long) Then
                        '出力対象外行を削除
                        sub出力対象外削除(strKey_HINBAN, lngKey_JAN, decZAIKO)
                        ' The total is cleared after the finished group is handed off and before
                        ' the current row adds its stock, so the current row opens the new group.
                        decZAIKO = 0
                    End If
                Else
                    ' In 品番 mode only HINBAN ends a group. lngKey_JAN stays 0 here and has no
                    ' effect on 品番 deletion.
                    If strKey_HINBAN <> CType(drwHINBAN("HINBAN"), String) Then
                        '出力対象外行を削除
                        sub出力対象外削除(strKey_HINBAN, lngKey_JAN, decZAIKO)
                        decZAIKO = 0
                    End If
                End If
            End If

            '在庫枚数を加算
            If Not IsDBNull(drwHINBAN("ZAI_KOSU")) Then
                ' A NULL ZAI_KOSU, meaning the row had no stock match, adds nothing, so it counts
                ' as zero stock.
                decZAIKO += CType(drwHINBAN("ZAI_KOSU"), Decimal)
            End If

            'キー項目設定
            If gudt検索条件.bln商品コード単位 Then
                ' Keys are stored after the break test, so when the next row is checked they hold
                ' this row's key.
                strKey_HINBAN = CType(drwHINBAN("HINBAN"), String)
                lngKey_JAN = CType(drwHINBAN("JAN"), Long)
            Else
                strKey_HINBAN = CType(drwHINBAN("HINBAN"), String)
            End If

        Next

        '最終行の出力対象外行を削除
        sub出力対象外削除(strKey_HINBAN, lngKey_JAN, decZAIKO)

        ' The result starts False and becomes True only when some row still has DELETE_FLAG 0.
        ' Flagged rows stay in gdtbMain, so Rows.Count is unchanged and later code has to skip
        ' rows by the flag.
        fnc出力選択処理 = False

        For Each drwHINBAN In gdtbMain.Rows
            ' DELETE_FLAG must be non-null on every row, since CType to Integer fails on DBNull.
            If CType(drwHINBAN("DELETE_FLAG"), Integer) = 0 Then
                fnc出力選択処理 = True
                Exit Function
            End If
        Next
    End Function


    ''' <summary>
    ''' Decides one finished group from its summed stock. A total of 0 is flagged under 在庫あり; any
    ''' non-zero total is flagged under 在庫なし; every other case leaves the rows alone. Example: a
    ''' group totalling -2 counts as non-zero, so 在庫なし flags it and 在庫あり keeps it. すべて never gets
    ''' here, since the caller skips filtering for it.
    ''' </summary>
    Private Sub sub出力対象外削除(ByVal strKey_HINBAN As String, ByVal lngKey_JAN As Long, _
                              ByVal decZAIKO As Decimal)
        If gudt検索条件.bln商品コード単位 Then
            ' Product-code mode flags by the HINBAN and JAN pair.
            If decZAIKO = 0 Then
                If gudt検索条件.int出力対象 = enm出力対象.在庫あり Then
                    sub商品コード単位削除(strKey_HINBAN, lngKey_JAN)
                End If
            Else
                If gudt検索条件.int出力対象 = enm出力対象.在庫なし Then
                    sub商品コード単位削除(strKey_HINBAN, lngKey_JAN)
                End If
            End If
        Else
            ' 品番 mode flags every row of the HINBAN and ignores the JAN key.
            If decZAIKO = 0 Then
                If gudt検索条件.int出力対象 = enm出力対象.在庫あり Then
                    sub品番単位削除(strKey_HINBAN)
                End If
            Else
                If gudt検索条件.int出力対象 = enm出力対象.在庫なし Then
                    sub品番単位削除(strKey_HINBAN)
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Scans every row of gdtbMain, not just the finished group, and flags each row whose HINBAN
    ''' and JAN both match, so one filter pass reads the whole table once per flagged group. And
    ''' evaluates both conditions, so JAN is converted on every row even when HINBAN already
    ''' differs.
    ''' </summary>
    Private Sub sub商品コード単位削除(ByVal strKey_HINBAN As String, ByVal lngKey_JAN As Long)

        Dim drwHINBAN As DataRow = Nothing
        For i As Integer = 0 To gdtbMain.Rows.Count - 1
            drwHINBAN = gdtbMain.Rows(i)
            If strKey_HINBAN = CType(drwHINBAN("HINBAN"), String) And _
               lngKey_JAN = CType(drwHINBAN("JAN"), Long) Then
                ' Setting the flag to 1 marks the row as excluded. Rows never go back to 0 here,
                ' so a row flagged once stays flagged.
                drwHINBAN("DELETE_FLAG") = 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Same full-table scan as the product-code version, but it matches on HINBAN only, because
    ''' 品番-mode rows carry no JAN column.
    ''' </summary>
    Private Sub sub品番単位削除(ByVal strKey_HINBAN As String)
        Dim drwHINBAN As DataRow = Nothing
        For i As Integer = 0 To gdtbMain.Rows.Count - 1
            drwHINBAN = gdtbMain.Rows(i)
            If strKey_HINBAN = CType(drwHINBAN("HINBAN"), String) Then
                drwHINBAN("DELETE_FLAG") = 1
            End If
        Next
    End Sub

#End Region

End Class
