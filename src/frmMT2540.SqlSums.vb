' Builds parenthesized SQL subquery strings for the form: per-item sums from IDOTZ and URTZM,
' daily URTZM sums, each store's latest TANRI date, and stock balances rolled forward from a ZAITZ
' snapshot, either to int売上期間T or to each item's BHDATE. Each function reads the shared settings
' in gudt検索条件 and gintIni会社 at the moment it is called, so those must be filled in first. The
' item-level fragments join a row source named jan_bhn_list, and strSQL_zai_sum also joins one
' named zen_tana, so the statement that embeds them must define both names. strSQL_bhn_zai_sum
' splices strSQL_bhn_zen_tana in as a correlated subquery.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

#Region "クエリ文字列定義 - Function"

    ''' <summary>
    ''' クエリ文字列(移動の集計)
    ''' </summary>
    Private Function strSQL_ido_sum() As String
        ' Builds the IDOTZ sum as one parenthesized subquery with one row per KAISYA, TENPO and
        ' HINBAN, plus JAN when bln商品コード単位 is set. Three families of totals come from a single
        ' pass over the joined rows: the whole window from SSDATE to TODATE, the part from SSDATE
        ' to BHDATE (BH_ columns), and the part from FMDATE to TODATE (KIKAN_ columns). Each
        ' family is picked out by a CASE inside SUM rather than by a separate query.
        Dim sqlstr As String = ""
        sqlstr = ""
        ' The opening parenthesis here and the closing one appended at the end let the caller drop
        ' the returned text directly where a subquery is expected; the text carries no name or
        ' WITH keyword of its own.
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        ' The dashed lines and the trailing -- notes are SQL line comments, so every appended
        ' piece must end with vbNewLine; without the line break, a comment would swallow the SQL
        ' text that follows it.
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "-- 移動の集計                                                                    " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "SELECT                                                                           " & vbNewLine
        sqlstr = sqlstr & "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbNewLine
        sqlstr = sqlstr & "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbNewLine
        sqlstr = sqlstr & "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbNewLine
        ' The JAN column is added here and again in the GROUP BY below under the same flag.
        ' Changing one without the other makes the database reject the statement, because a
        ' selected column must be either grouped or aggregated.
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbNewLine
        End If
        ' NVL turns null quantities and amounts into 0 before summing, so a group whose values are
        ' all null reports 0 instead of null.
        sqlstr = sqlstr & "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 投入数            " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 投入原価          " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 投入売価          " & vbNewLine
        ' Worked example with SSDATE 100, BHDATE 150, FMDATE 120 and TODATE 200. A row on day 110
        ' with KOSU 4 adds to KOSU and BH_KOSU but not to KIKAN_KOSU. A row on day 130 with KOSU 5
        ' adds to all three. A row on day 170 with KOSU 3 adds to KOSU and KIKAN_KOSU only.
        ' BETWEEN includes both ends, so a row on day 150 still counts in BH_KOSU.
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  BH_KOSU    -- プロパー投入数   " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  BH_DKEI    -- プロパー投入原価 " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  BH_UKEI    -- プロパー投入売価 " & vbNewLine
        ' The KIKAN window is also limited by the join, which admits rows only from SSDATE onward.
        ' If FMDATE is earlier than SSDATE, rows between the two dates never reach these sums.
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  KIKAN_KOSU -- 期間投入数       " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  KIKAN_DKEI -- 期間投入原価     " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  KIKAN_UKEI -- 期間投入売価     " & vbNewLine
        sqlstr = sqlstr & "  FROM                                                                           " & vbNewLine
        ' Because this is an inner join, a list row with no qualifying IDOTZ row produces no
        ' output row at all; callers see a missing row rather than zeros for such items.
        sqlstr = sqlstr & "           jan_bhn_list ls INNER JOIN IDOTZ tr                                   " & vbNewLine
        sqlstr = sqlstr & "           ON (                                                                  " & vbNewLine
        sqlstr = sqlstr & "                    ls.KAISYA   =  tr.KAISYA                                     " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.TENPO    =  tr.TENPO                                      " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.JAN      =  tr.JAN                                        " & vbNewLine
        ' List rows whose SSDATE is 0 are left out of this sum entirely.
        sqlstr = sqlstr & "               AND  ls.SSDATE   <> 0                                             " & vbNewLine
        ' This range bounds every total in the select list; the BH_ and KIKAN_ conditions only
        ' narrow it further.
        sqlstr = sqlstr & "               AND  tr.S_DATE   BETWEEN ls.SSDATE AND ls.TODATE                  " & vbNewLine
        ' Only these KUBN codes are summed, and only rows whose DELDATE is 0. The IDOTZ branches
        ' of both stock roll-forward queries use the same code list.
        sqlstr = sqlstr & "               AND  tr.KUBN     IN (1, 2, 11, 12, 51)                            " & vbNewLine
        sqlstr = sqlstr & "               AND  tr.DELDATE  =  0                                             " & vbNewLine
        sqlstr = sqlstr & "           )                                                                     " & vbNewLine
        ' Without JAN in the grouping, all JAN rows of one HINBAN in a store are added together
        ' into one row.
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN                            " & vbNewLine
        Else
            sqlstr = sqlstr & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                    " & vbNewLine
        End If
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

    ''' <summary>
    ''' クエリ文字列(売上の集計)
    ''' </summary>
    Private Function strSQL_uri_sum() As String
        ' Builds the URTZM sum in the same shape as strSQL_ido_sum: one row per KAISYA, TENPO and
        ' HINBAN, plus JAN when bln商品コード単位 is set. The whole-window, BH_ and KIKAN_ totals are
        ' taken in one pass, and URKEI is added to the amounts being summed.
        Dim sqlstr As String = ""
        sqlstr = ""
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "-- 売上の集計                                                                    " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "SELECT                                                                           " & vbNewLine
        sqlstr = sqlstr & "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbNewLine
        sqlstr = sqlstr & "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbNewLine
        sqlstr = sqlstr & "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbNewLine
        End If
        sqlstr = sqlstr & "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 売上数            " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 売上原価          " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 売上売価          " & vbNewLine
        ' URKEI is summed for the whole window and for the KIKAN window (KIKAN_URKEI), but it has
        ' no BH_ counterpart, unlike KOSU, DKEI and UKEI.
        sqlstr = sqlstr & "         , SUM(NVL(tr.URKEI,0))    AS  URKEI                -- 売上金額          " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.KOSU,0)  ELSE 0 END) AS  BH_KOSU     -- プロパー売上数   " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.DKEI,0)  ELSE 0 END) AS  BH_DKEI     -- プロパー売上原価 " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.UKEI,0)  ELSE 0 END) AS  BH_UKEI     -- プロパー売上売価 " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.KOSU,0)  ELSE 0 END) AS  KIKAN_KOSU  -- 期間売上数       " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.DKEI,0)  ELSE 0 END) AS  KIKAN_DKEI  -- 期間売上原価     " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.UKEI,0)  ELSE 0 END) AS  KIKAN_UKEI  -- 期間売上売価     " & vbNewLine
        sqlstr = sqlstr & "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.URKEI,0) ELSE 0 END) AS  KIKAN_URKEI -- 期間売上金額     " & vbNewLine
        sqlstr = sqlstr & "  FROM                                                                           " & vbNewLine
        ' The join conditions mirror the IDOTZ version: the same keys, SSDATE not 0, S_DATE from
        ' SSDATE to TODATE inclusive, and DELDATE 0. Only the table and the KUBN list differ.
        sqlstr = sqlstr & "           jan_bhn_list ls INNER JOIN URTZM tr                                   " & vbNewLine
        sqlstr = sqlstr & "           ON (                                                                  " & vbNewLine
        sqlstr = sqlstr & "                    ls.KAISYA   =  tr.KAISYA                                     " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.TENPO    =  tr.TENPO                                      " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.JAN      =  tr.JAN                                        " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.SSDATE   <> 0                                             " & vbNewLine
        sqlstr = sqlstr & "               AND  tr.S_DATE   BETWEEN ls.SSDATE AND ls.TODATE                  " & vbNewLine
        ' This KUBN list (1, 2, 11, 12) is the one reused for the URTZM branches of both stock
        ' roll-forward queries, where the same rows are subtracted.
        sqlstr = sqlstr & "               AND  tr.KUBN     IN(1, 11, 2, 12)                                 " & vbNewLine
        sqlstr = sqlstr & "               AND  tr.DELDATE  =  0                                             " & vbNewLine
        sqlstr = sqlstr & "           )                                                                     " & vbNewLine
        ' The grouping must match the JAN column added above under the same flag.
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN                            " & vbNewLine
        Else
            sqlstr = sqlstr & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                    " & vbNewLine
        End If
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

    ''' <summary>
    ''' クエリ文字列(日別売上の集計)
    ''' </summary>
    Private Function strSQL_uri_day() As String
        ' Builds daily URTZM totals with one row per KAISYA, TENPO, HINBAN (plus JAN when
        ' bln商品コード単位 is set) and S_DATE. Unlike the two sum queries, it has no SSDATE or BHDATE
        ' windows and no conditional columns; it covers FMDATE to TODATE only.
        Dim sqlstr As String = ""
        sqlstr = ""
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "-- 日別売上の集計                                                                " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "SELECT                                                                           " & vbNewLine
        sqlstr = sqlstr & "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbNewLine
        sqlstr = sqlstr & "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbNewLine
        sqlstr = sqlstr & "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbNewLine
        End If
        ' S_DATE is both selected and grouped, so each day with at least one qualifying URTZM row
        ' becomes its own row. A day without such rows produces no row rather than a zero row.
        sqlstr = sqlstr & "         , tr.S_DATE               AS  S_DATE               -- 処理日            " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 売上数            " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 売上原価          " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 売上売価          " & vbNewLine
        sqlstr = sqlstr & "         , SUM(NVL(tr.URKEI,0))    AS  URKEI                -- 売上金額          " & vbNewLine
        sqlstr = sqlstr & "  FROM                                                                           " & vbNewLine
        sqlstr = sqlstr & "           jan_bhn_list ls INNER JOIN URTZM tr                                   " & vbNewLine
        sqlstr = sqlstr & "           ON (                                                                  " & vbNewLine
        sqlstr = sqlstr & "                    ls.KAISYA   =  tr.KAISYA                                     " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.TENPO    =  tr.TENPO                                      " & vbNewLine
        sqlstr = sqlstr & "               AND  ls.JAN      =  tr.JAN                                        " & vbNewLine
        ' There is no SSDATE <> 0 test here, so list rows that strSQL_uri_sum skips for a zero
        ' SSDATE still get daily rows.
        sqlstr = sqlstr & "               AND  tr.S_DATE   BETWEEN ls.FMDATE AND ls.TODATE                  " & vbNewLine
        sqlstr = sqlstr & "               AND  tr.KUBN     IN(1, 11, 2, 12)                                 " & vbNewLine
        sqlstr = sqlstr & "               AND  tr.DELDATE  =  0                                             " & vbNewLine
        sqlstr = sqlstr & "           )                                                                     " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            ' With JAN grouped, two JANs of one HINBAN sold on the same day give two rows; without
            ' it, they merge into one row for that HINBAN and day.
            sqlstr = sqlstr & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN, tr.S_DATE                 " & vbNewLine
        Else
            sqlstr = sqlstr & "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, tr.S_DATE                         " & vbNewLine
        End If
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

    ''' <summary>
    ''' クエリ文字列(前回棚卸日)
    ''' </summary>
    Private Function strSQL_zen_tana() As String
        ' Builds one row per store of company gintIni会社, holding the latest TANRI date strictly
        ' before int売上期間T, or 0 for a store with no such date. Its output columns KAISYA, TENPO
        ' and TAN_DATE are the ones strSQL_zai_sum reads from zen_tana.
        Dim sqlstr As String = ""
        sqlstr = ""
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "-- 前回棚卸日                                                                    " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        ' MATERIALIZE is an optimizer hint asking for this block to be computed once and kept as a
        ' stored result instead of being merged into the queries that refer to it.
        sqlstr = sqlstr & "        SELECT     /*+ MATERIALIZE */                                            " & vbNewLine
        sqlstr = sqlstr & "                   tm.KAISYA                      AS  KAISYA     -- 会社コード   " & vbNewLine
        sqlstr = sqlstr & "                 , tm.CD                          AS  TENPO      -- 店舗コード   " & vbNewLine
        ' Example: a store with TANRI dates 50, 90 and 130 and an int売上期間T of 120 gets 90. A store
        ' with no TANRI row, or only later or deleted ones, still appears through the outer join
        ' with a null TAN_DATE, which NVL turns into 0.
        sqlstr = sqlstr & "                 , MAX(NVL(tr.TAN_DATE,0))        AS  TAN_DATE   -- 前回棚卸日   " & vbNewLine
        sqlstr = sqlstr & "          FROM                                                                   " & vbNewLine
        sqlstr = sqlstr & "                   TENPO tm                                                      " & vbNewLine
        sqlstr = sqlstr & "                 , TANRI tr                                                      " & vbNewLine
        sqlstr = sqlstr & "          WHERE                                                                  " & vbNewLine
        ' gintIni会社 is concatenated into the text rather than bound as a parameter, so its string
        ' form is exactly what the database sees. The same is true of the store list and int売上期間T
        ' below.
        sqlstr = sqlstr & "                   tm.KAISYA       =  " & gintIni会社 & vbNewLine
        ' When intTenpo_Sel is 0, every store of the company is kept. Otherwise strTENPO_CD is
        ' inserted verbatim inside IN ( ), so it must already be a comma-separated list of values
        ' in SQL form.
        If gudt検索条件.intTenpo_Sel <> 0 Then
            sqlstr = sqlstr & "        AND    tm.CD           IN (" & gudt検索条件.strTENPO_CD & ")" & vbNewLine
        End If
        ' Each TANRI condition carries (+), which marks TANRI as the optional side of an outer
        ' join. Leaving (+) off the date or DELDATE test would turn that test into a plain filter
        ' and drop stores that have no earlier TANRI row.
        sqlstr = sqlstr & "            AND    tr.KAISYA(+)    =  tm.KAISYA                                  " & vbNewLine
        sqlstr = sqlstr & "            AND    tr.CD(+)        =  tm.CD                                      " & vbNewLine
        ' The test is strictly less than, so a TANRI entry dated on int売上期間T itself is not chosen.
        sqlstr = sqlstr & "            AND    tr.TAN_DATE(+)  <  " & gudt検索条件.int売上期間T & vbNewLine
        sqlstr = sqlstr & "            AND    tr.DELDATE(+)   =  0                                          " & vbNewLine
        ' Grouping by store collapses all of a store's qualifying TANRI rows into the single MAX
        ' date.
        sqlstr = sqlstr & "          GROUP BY tm.KAISYA, tm.CD                                              " & vbNewLine
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

    ''' <summary>
    ''' クエリ文字列(在庫の集計)
    ''' </summary>
    Private Function strSQL_zai_sum() As String
        ' Builds the stock balance at int売上期間T for each list item whose store has a row in
        ' zen_tana. Four branches, each with one row per KAISYA, TENPO and JAN, are stacked with
        ' UNION ALL and then summed by the outer query. They are the ZAITZ snapshot on the store's
        ' TAN_DATE, plus SITZM and IDOTZ rows after that date up to int売上期間T, minus URTZM rows in
        ' the same range.
        Dim sqlstr As String = ""
        ' With Option Strict Off, the integer converts to a string implicitly; the value is
        ' spliced as a literal into the conditions of three branches.
        Dim str売上期間T As String = gudt検索条件.int売上期間T
        sqlstr = ""
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "-- 在庫の集計                                                                    " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "SELECT                                                                           " & vbNewLine
        sqlstr = sqlstr & "           tmp.KAISYA              AS  KAISYA               -- 会社コード        " & vbNewLine
        sqlstr = sqlstr & "         , tmp.TENPO               AS  TENPO                -- 店舗コード        " & vbNewLine
        sqlstr = sqlstr & "         , tmp.HINBAN              AS  HINBAN               -- 品番              " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "     , tmp.JAN                 AS  JAN                  -- 商品コード        " & vbNewLine
        End If
        sqlstr = sqlstr & "         , SUM(tmp.KOSU)           AS  KOSU                 -- 数量              " & vbNewLine
        sqlstr = sqlstr & "         , SUM(tmp.DKEI)           AS  DKEI                 -- 原価              " & vbNewLine
        sqlstr = sqlstr & "         , SUM(tmp.UKEI)           AS  UKEI                 -- 売価              " & vbNewLine
        ' Example: TAN_DATE is 90 and int売上期間T is 120. ZAITZ on day 90 holds KOSU 10, SITZM rows
        ' on days 95 and 120 add 6, IDOTZ rows add 3, and URTZM rows on days 100 and 115 total 4.
        ' The branches yield 10, 6, 3 and -4, and the outer SUM gives 15. A URTZM row on day 90 or
        ' day 121 falls outside the range and is ignored.
        sqlstr = sqlstr & "  FROM (                                                                         " & vbNewLine
        sqlstr = sqlstr & "      -- ZAITZ ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        ' MAX only carries HINBAN through a grouping by JAN. If one JAN has list rows with
        ' different HINBAN values, the largest one is taken.
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.TAKOSU,0))        AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.TADKEI,0))        AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.TAUKEI,0))        AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        ' The inner join keeps only list items whose KAISYA and TENPO have a row in zen_tana;
        ' items of any other store produce nothing in any branch.
        sqlstr = sqlstr & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  zn.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        ' The outer join, with all its conditions in ON, keeps every such item even when it has no
        ' ZAITZ row; the item then gets 0 from NVL. The other three branches are built the same
        ' way, so every item yields four rows.
        sqlstr = sqlstr & "                 LEFT OUTER JOIN ZAITZ tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        ' Only ZAITZ rows dated exactly on the store's TAN_DATE form the starting balance. When
        ' TAN_DATE is 0, only ZAITZ rows with S_DATE 0 can match, and the later branches count
        ' every row with S_DATE above 0.
        sqlstr = sqlstr & "                     AND  tr.S_DATE   =  zn.TAN_DATE                             " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        sqlstr = sqlstr & "      -- SITZM ------------------------------------------------------------------" & vbNewLine
        ' UNION ALL rather than UNION is required here. Two branches can return identical rows,
        ' for example SITZM and IDOTZ both giving KOSU 5 with the same DKEI and UKEI for one item,
        ' and UNION would merge them and lose one of the two amounts.
        sqlstr = sqlstr & "      UNION ALL                                                                  " & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  zn.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN SITZM tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        ' The range excludes TAN_DATE, the day the ZAITZ snapshot is taken from, and includes
        ' int売上期間T.
        sqlstr = sqlstr & "                     AND  tr.S_DATE   >  zn.TAN_DATE                             " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.S_DATE   <= " & str売上期間T & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        ' SITZM also admits KUBN 3 and 4, which neither the IDOTZ branch nor the URTZM branch
        ' accepts.
        sqlstr = sqlstr & "                     AND  tr.KUBN       IN (1, 2, 3, 4, 11, 12)                  " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        sqlstr = sqlstr & "      -- IDOTZ ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      UNION ALL                                                                  " & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  zn.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN IDOTZ tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.S_DATE   >  zn.TAN_DATE                             " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.S_DATE   <= " & str売上期間T & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        ' This is the same KUBN list strSQL_ido_sum uses, so IDOTZ rows counted there and in this
        ' balance are selected by the same codes.
        sqlstr = sqlstr & "                     AND  tr.KUBN       IN (1, 2, 11, 12, 51)                    " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        sqlstr = sqlstr & "      -- URTZM ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      UNION ALL                                                                  " & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        ' URTZM totals are multiplied by -1 so that the outer SUM subtracts them from the balance;
        ' without the sign flip they would be added instead.
        sqlstr = sqlstr & "               , SUM(NVL(tr.KOSU,0))*-1       AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.DKEI,0))*-1       AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.UKEI,0))*-1       AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls INNER JOIN zen_tana zn                          " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  zn.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  zn.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN URTZM tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.S_DATE   >  zn.TAN_DATE                             " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.S_DATE   <= " & str売上期間T & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.KUBN       IN(1, 11, 2, 12)                         " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        ' The outer grouping adds up the four branch rows per JAN. Without bln商品コード単位 it also
        ' merges all JANs of a HINBAN, and the JAN column in the select list depends on the same
        ' flag.
        sqlstr = sqlstr & "       ) tmp                                                                     " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN, tmp.JAN                        " & vbNewLine
        Else
            sqlstr = sqlstr & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN                                 " & vbNewLine
        End If
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

    ''' <summary>
    ''' クエリ文字列(売変日前の棚卸日)
    ''' </summary>
    Private Function strSQL_bhn_zen_tana() As String
        ' Returns a correlated scalar subquery, not a standalone query. It reads ls.KAISYA,
        ' ls.TENPO and ls.BHDATE from the enclosing query, so it works only where a row source
        ' aliased ls with those columns is in scope, and it yields one date per such row.
        Dim sqlstr As String = ""
        sqlstr = ""
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        ' Here NVL wraps MAX, because MAX over no rows returns null; with NVL, an item with no
        ' earlier TANRI date gets 0. Example: TANRI dates 50 and 90 with a BHDATE of 90 give 50,
        ' because the test is strictly less than.
        sqlstr = sqlstr & "        SELECT     NVL(MAX(tnr.TAN_DATE),0)   AS  TAN_DATE                       " & vbNewLine
        sqlstr = sqlstr & "          FROM     TANRI tnr                                                     " & vbNewLine
        sqlstr = sqlstr & "          WHERE    tnr.KAISYA      =  ls.KAISYA                                  " & vbNewLine
        sqlstr = sqlstr & "            AND    tnr.CD          =  ls.TENPO                                   " & vbNewLine
        ' Comparing against BHDATE instead of a search setting makes the start date differ from
        ' row to row. Items of one store with different BHDATE values can get different start
        ' dates.
        sqlstr = sqlstr & "            AND    tnr.TAN_DATE    <  ls.BHDATE                                  " & vbNewLine
        sqlstr = sqlstr & "            AND    tnr.DELDATE     =  0                                          " & vbNewLine
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

    ''' <summary>
    ''' クエリ文字列(売変日の在庫の集計)
    ''' </summary>
    Private Function strSQL_bhn_zai_sum() As String
        ' Builds the stock balance at each list item's own BHDATE, in the same four-branch shape
        ' as strSQL_zai_sum. It takes ZAITZ on the latest TANRI date before BHDATE, plus SITZM and
        ' IDOTZ after that date up to BHDATE, minus URTZM in the same range. The start date comes
        ' from strSQL_bhn_zen_tana row by row instead of from a joined store table, so there is no
        ' zen_tana join here.
        Dim sqlstr As String = ""
        sqlstr = ""
        sqlstr = sqlstr & "(                                                                                " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "-- 売変日の在庫の集計                                                            " & vbNewLine
        sqlstr = sqlstr & "---------------------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "SELECT                                                                           " & vbNewLine
        sqlstr = sqlstr & "           tmp.KAISYA              AS  KAISYA               -- 会社コード        " & vbNewLine
        sqlstr = sqlstr & "         , tmp.TENPO               AS  TENPO                -- 店舗コード        " & vbNewLine
        sqlstr = sqlstr & "         , tmp.HINBAN              AS  HINBAN               -- 品番              " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "     , tmp.JAN                 AS  JAN                  -- 商品コード        " & vbNewLine
        End If
        sqlstr = sqlstr & "         , SUM(tmp.KOSU)           AS  KOSU                 -- 数量              " & vbNewLine
        sqlstr = sqlstr & "         , SUM(tmp.DKEI)           AS  DKEI                 -- 原価              " & vbNewLine
        sqlstr = sqlstr & "         , SUM(tmp.UKEI)           AS  UKEI                 -- 売価              " & vbNewLine
        sqlstr = sqlstr & "  FROM (                                                                         " & vbNewLine
        sqlstr = sqlstr & "      -- ZAITZ ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.TAKOSU,0))        AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.TADKEI,0))        AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.TAUKEI,0))        AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls                                                 " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN ZAITZ tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        ' The date test is in WHERE rather than in ON. A list row without a matching ZAITZ row
        ' therefore has a null S_DATE and is filtered out. In this branch and the three below, the
        ' outer join yields rows only for items that have matching records, unlike in
        ' strSQL_zai_sum.
        sqlstr = sqlstr & "        WHERE    tr.S_DATE   =                                                   " & vbNewLine
        ' The correlated subquery is inserted right after the comparison operator and is evaluated
        ' against each ls row. The same text is inserted in each later branch, so a change to
        ' strSQL_bhn_zen_tana affects all four.
        sqlstr = sqlstr & strSQL_bhn_zen_tana() & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        sqlstr = sqlstr & "      -- SITZM ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      UNION ALL                                                                  " & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls                                                 " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN SITZM tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.KUBN       IN (1, 2, 3, 4, 11, 12)                  " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        ' Example: with BHDATE 150 and a latest earlier TANRI date of 90, SITZM rows with S_DATE
        ' above 90 up to 150 are counted. When BHDATE is 0, the subquery gives 0 and the range
        ' above 0 and up to 0 is empty.
        sqlstr = sqlstr & "        WHERE    tr.S_DATE   >                                                   " & vbNewLine
        sqlstr = sqlstr & strSQL_bhn_zen_tana() & vbNewLine
        sqlstr = sqlstr & "          AND    tr.S_DATE   <= ls.BHDATE                                        " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        sqlstr = sqlstr & "      -- IDOTZ ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      UNION ALL                                                                  " & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.KOSU,0))          AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.DKEI,0))          AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.UKEI,0))          AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls                                                 " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN IDOTZ tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        ' The IDOTZ branch uses the same KUBN list as in strSQL_zai_sum, but the range is bounded
        ' by each row's BHDATE instead of int売上期間T.
        sqlstr = sqlstr & "                     AND  tr.KUBN       IN (1, 2, 11, 12, 51)                    " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "        WHERE    tr.S_DATE   >                                                   " & vbNewLine
        sqlstr = sqlstr & strSQL_bhn_zen_tana() & vbNewLine
        sqlstr = sqlstr & "          AND    tr.S_DATE   <= ls.BHDATE                                        " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        sqlstr = sqlstr & "      -- URTZM ------------------------------------------------------------------" & vbNewLine
        sqlstr = sqlstr & "      UNION ALL                                                                  " & vbNewLine
        sqlstr = sqlstr & "      SELECT                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 ls.KAISYA                    AS  KAISYA                         " & vbNewLine
        sqlstr = sqlstr & "               , ls.TENPO                     AS  TENPO                          " & vbNewLine
        sqlstr = sqlstr & "               , ls.JAN                       AS  JAN                            " & vbNewLine
        sqlstr = sqlstr & "               , MAX(ls.HINBAN)               AS  HINBAN                         " & vbNewLine
        ' As in strSQL_zai_sum, URTZM totals are negated so that the outer SUM subtracts them from
        ' the balance.
        sqlstr = sqlstr & "               , SUM(NVL(tr.KOSU,0))*-1       AS  KOSU                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.DKEI,0))*-1       AS  DKEI                           " & vbNewLine
        sqlstr = sqlstr & "               , SUM(NVL(tr.UKEI,0))*-1       AS  UKEI                           " & vbNewLine
        sqlstr = sqlstr & "        FROM                                                                     " & vbNewLine
        sqlstr = sqlstr & "                 jan_bhn_list ls                                                 " & vbNewLine
        sqlstr = sqlstr & "                 LEFT OUTER JOIN URTZM tr                                        " & vbNewLine
        sqlstr = sqlstr & "                 ON (                                                            " & vbNewLine
        sqlstr = sqlstr & "                          ls.KAISYA   =  tr.KAISYA                               " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.TENPO    =  tr.TENPO                                " & vbNewLine
        sqlstr = sqlstr & "                     AND  ls.JAN      =  tr.JAN                                  " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.DELDATE  =  0                                       " & vbNewLine
        sqlstr = sqlstr & "                     AND  tr.KUBN       IN(1, 11, 2, 12)                         " & vbNewLine
        sqlstr = sqlstr & "                 )                                                               " & vbNewLine
        sqlstr = sqlstr & "        WHERE    tr.S_DATE   >                                                   " & vbNewLine
        sqlstr = sqlstr & strSQL_bhn_zen_tana() & vbNewLine
        sqlstr = sqlstr & "          AND    tr.S_DATE   <= ls.BHDATE                                        " & vbNewLine
        sqlstr = sqlstr & "        GROUP BY ls.KAISYA, ls.TENPO, ls.JAN                                     " & vbNewLine
        ' The outer grouping works as in strSQL_zai_sum: the JANs of a HINBAN are merged unless
        ' bln商品コード単位 is set.
        sqlstr = sqlstr & "       ) tmp                                                                     " & vbNewLine
        If gudt検索条件.bln商品コード単位 Then
            sqlstr = sqlstr & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN, tmp.JAN                        " & vbNewLine
        Else
            sqlstr = sqlstr & "  GROUP BY tmp.KAISYA, tmp.TENPO, tmp.HINBAN                                 " & vbNewLine
        End If
        sqlstr = sqlstr & ")  "
        Return sqlstr
    End Function

#End Region

End Class
