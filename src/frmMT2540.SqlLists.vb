Imports System.Data.OracleClient

Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     対象商品の店舗, 商品コード, 商品名, 品番, 品名, カラー, サイズを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    '''</remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_jan_all_name() As String

        ' Builds a parenthesised inline view with one row per store and product, carrying display
        ' names. The text ends with ")  " and no alias, so callers append their own alias right
        ' after it, as fncSQL_jan_nm and fncSQL_hin_nm do with "ja". Every value is placed into
        ' the text as a literal rather than bound as a parameter, so the result is a complete
        ' subquery that can be nested anywhere.
        Dim strSQL As String = ""
        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象商品の店舗, 商品コード, 商品名, 品番, 品名, カラー, サイズ              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   tm.KAISYA               AS  KAISYA       -- 会社コード      " & vbCrLf
        strSQL &= "                 , tm.CD                   AS  TENPO        -- 店舗コード      " & vbCrLf
        strSQL &= "                 , sm.CD                   AS  JAN          -- 商品コード      " & vbCrLf
        ' NVL with a single space means a missing name comes back as ' ' rather than NULL, so
        ' later MAX aggregates and display code never see NULL for these columns.
        strSQL &= "                 , NVL(sm.NM,' ')          AS  JAN_NM       -- 商品名          " & vbCrLf
        strSQL &= "                 , NVL(sm.HINBAN,' ')      AS  HINBAN       -- 品番            " & vbCrLf
        strSQL &= "                 , NVL(hm.NM,' ')          AS  HINBAN_NM    -- 品名            " & vbCrLf

        ' When gblnColorNameType is True the color text is read straight from SYOHN.COLOR.
        ' Otherwise it is looked up in SNAME through alias sn1. The FROM and WHERE blocks below
        ' test the same flag, so all three places must be changed together or the alias will be
        ' missing or unused.
        If gblnColorNameType = True Then
            strSQL &= "             , NVL(sm.COLOR,' ')       AS  COLOR        -- カラー          " & vbCrLf
        Else
            strSQL &= "             , NVL(sn1.NM,' ')         AS  COLOR        -- カラー          " & vbCrLf
        End If

        ' Same switch as for color, driven by gblnSizeNameType: the size comes either from
        ' SYOHN.SSIZE or from the SNAME row reached through alias sn2, which is only added to FROM
        ' and WHERE when the flag is False.
        If gblnSizeNameType = True Then
            strSQL &= "             , NVL(sm.SSIZE,' ')       AS  SSIZE        -- サイズ          " & vbCrLf
        Else
            strSQL &= "             , NVL(sn2.NM,' ')         AS  SSIZE        -- サイズ          " & vbCrLf
        End If

        strSQL &= "          FROM                                                                 " & vbCrLf
        strSQL &= "                   TENPO  tm                                                   " & vbCrLf
        strSQL &= "                 , SYOHN  sm                                                   " & vbCrLf

        ' BUMON is joined only when gblnBumonZkubnNot2 is True. The join conditions further down
        ' make it an inner join, so a product whose BUMON code has no matching BUMON row drops out
        ' entirely in that mode.
        If gblnBumonZkubnNot2 = True Then
            strSQL &= "             , BUMON  bm                                                   " & vbCrLf
        End If

        strSQL &= "                 , HINBAN hm                                                   " & vbCrLf

        ' Two separate aliases of SNAME are needed because color and size are looked up with
        ' different MAIN and SUB values in the same query.
        If gblnColorNameType = False Then
            strSQL &= "             , SNAME  sn1                                                  " & vbCrLf
        End If

        If gblnSizeNameType = False Then
            strSQL &= "             , SNAME  sn2                                                  " & vbCrLf
        End If

        strSQL &= "          WHERE                                                                " & vbCrLf
        ' The company code is concatenated as a literal, so gintIni会社 must already hold a numeric
        ' value when this runs.
        strSQL &= "                   tm.KAISYA   =  " & gintIni会社 & vbCrLf

        ' The store filter applies only when intTenpo_Sel is nonzero. strTENPO_CD is pasted inside
        ' IN ( ), so it must already be a comma-separated list of SQL literals; an empty string
        ' would produce invalid SQL.
        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL &= "        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If

        strSQL &= "            AND    sm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
        ' Product code 0 is always excluded, whatever the other filters are.
        strSQL &= "            AND    sm.CD       <> 0                                            " & vbCrLf

        ' With gintSyohnTenpoLock 0 each store is paired only with the SYOHN rows filed under that
        ' store's own code. With any other value every selected store is paired with the rows
        ' filed under TENPO 0. For example, three stores and a product under TENPO 0 give three
        ' rows for that product.
        If gintSyohnTenpoLock = 0 Then
            strSQL &= "        AND    sm.TENPO    =  tm.CD                                        " & vbCrLf
        Else
            strSQL &= "        AND    sm.TENPO    =  0                                            " & vbCrLf
        End If

        ' The stored item number is compared in upper case. The entries in strHINBAN_CD therefore
        ' need to be upper-case quoted literals to match; lower-case entries would never match.
        If gudt検索条件.intHinban_Sel <> 0 Then
            strSQL &= "        AND  UPPER(sm.HINBAN) IN (" & gudt検索条件.strHINBAN_CD & ")" & vbCrLf
        End If

        ' These three conditions complete the optional BUMON join. A product is kept only if its
        ' department row exists and that row's ZKUBN is not 2, with a NULL ZKUBN treated as 0 and
        ' so kept.
        If gblnBumonZkubnNot2 = True Then
            strSQL &= "        AND    bm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
            strSQL &= "        AND    bm.CD       =  sm.BUMON                                     " & vbCrLf
            strSQL &= "        AND    NVL(bm.ZKUBN,0) <> 2                                        " & vbCrLf
        End If

        ' Oracle (+) marks HINBAN as the optional side. A product with no matching item row still
        ' appears, and HINBAN_NM then falls back to ' ' through the NVL above.
        strSQL &= "            AND    sm.KAISYA   =  hm.KAISYA(+)                                 " & vbCrLf
        strSQL &= "            AND    sm.MAKER    =  hm.MAKER(+)                                  " & vbCrLf
        strSQL &= "            AND    sm.HINBAN   =  hm.HINBAN(+)                                 " & vbCrLf

        ' Outer join to SNAME for the color name. The row with MAIN 8 and SUB equal to the
        ' product's COLONO supplies the name. SUB <> 0 means a COLONO of 0 never matches, so such
        ' products get ' ' as their color.
        If gblnColorNameType = False Then
            strSQL &= "        AND    sn1.KAISYA(+) =   sm.KAISYA                                 " & vbCrLf
            strSQL &= "        AND    sn1.MAIN(+)   =   8                                         " & vbCrLf
            strSQL &= "        AND    sn1.SUB(+)    =   sm.COLONO                                 " & vbCrLf
            strSQL &= "        AND    sn1.SUB(+)    <>  0                                         " & vbCrLf
        End If

        ' Same lookup pattern for size, using MAIN 6 and the product's SIZENO. A SIZENO of 0
        ' yields ' '.
        If gblnSizeNameType = False Then
            strSQL &= "        AND    sn2.KAISYA(+) =   sm.KAISYA                                 " & vbCrLf
            strSQL &= "        AND    sn2.MAIN(+)   =   6                                         " & vbCrLf
            strSQL &= "        AND    sn2.SUB(+)    =   sm.SIZENO                                 " & vbCrLf
            strSQL &= "        AND    sn2.SUB(+)    <>  0                                         " & vbCrLf
        End If

        ' Closes the inline view. The two trailing spaces separate it from the alias the caller
        ' appends.
        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     商品名リストを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    '''</remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_jan_nm() As String

        ' Reduces fncSQL_jan_all_name to one row per product code, so callers can look up a
        ' product's name, color and size without duplicate rows coming from each store.
        Dim strSQL As String = ""
        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 商品名リスト                                                                " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   ja.JAN                  AS  JAN          -- 商品コード      " & vbCrLf
        ' Rows for the same JAN differ only by store. In practice the names are identical across
        ' those rows, so MAX simply picks one value. For example, two stores sharing a product
        ' give two input rows that collapse into one.
        strSQL &= "                 , MAX(ja.JAN_NM)          AS  JAN_NM       -- 商品名          " & vbCrLf
        strSQL &= "                 , MAX(ja.COLOR)           AS  COLOR        -- カラー          " & vbCrLf
        strSQL &= "                 , MAX(ja.SSIZE)           AS  SSIZE        -- サイズ          " & vbCrLf
        strSQL &= "          FROM                                                                 " & vbCrLf
        ' The nested view text is placed directly after FROM, and "ja" becomes its alias because
        ' the view ends with ")  ".
        strSQL &=                    fncSQL_jan_all_name() & "ja" & vbCrLf
        strSQL &= "          GROUP BY ja.JAN                                                      " & vbCrLf
        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     品名リストを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    '''</remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_hin_nm() As String

        ' Reduces fncSQL_jan_all_name to one row per item number, with one item name per item. It
        ' rebuilds the full per-store view, so the same store, item and BUMON filters apply here.
        Dim strSQL As String = ""
        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 品名リスト                                                                  " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   ja.HINBAN               AS  HINBAN       -- 品番            " & vbCrLf
        ' Several products (colors and sizes) and several stores share one HINBAN. MAX picks a
        ' single name from them, and a name of ' ' loses to any real name because it sorts lower.
        strSQL &= "                 , MAX(ja.HINBAN_NM)       AS  HINBAN_NM    -- 品名            " & vbCrLf
        strSQL &= "          FROM                                                                 " & vbCrLf
        strSQL &=                    fncSQL_jan_all_name() & "ja" & vbCrLf
        strSQL &= "          GROUP BY ja.HINBAN                                                   " & vbCrLf
        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     対象店舗, 対象商品リストを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_jan_list() As String

        ' Builds the base set of store and product pairs used by the date and purchase queries.
        ' Its WHERE clause uses the same store, item, TENPO-lock and BUMON rules as
        ' fncSQL_jan_all_name, so both views select the same pairs. Any change to one filter must
        ' be mirrored in the other.
        Dim strSQL As String = ""
        strSQL &= "(                                                                              " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象店舗, 対象商品                                                          " & vbCrLf
        strSQL &= "-------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "        SELECT                                                                 " & vbCrLf
        strSQL &= "                   tm.KAISYA               AS  KAISYA       -- 会社コード      " & vbCrLf
        strSQL &= "                 , tm.CD                   AS  TENPO        -- 店舗コード      " & vbCrLf
        strSQL &= "                 , sm.CD                   AS  JAN          -- 商品コード      " & vbCrLf
        ' A first-in date that is 0 or NULL is turned into NULL. MIN and MAX further up then
        ' ignore it instead of treating 0 as the earliest date. For example, SSDATE 0 becomes
        ' NULL, while a real yyyymmdd number passes through unchanged.
        strSQL &= "                 , CASE WHEN NVL(sm.SSDATE,0) = 0                              " & vbCrLf
        strSQL &= "                        THEN NULL                                              " & vbCrLf
        strSQL &= "                        ELSE sm.SSDATE                                         " & vbCrLf
        strSQL &= "                   END                     AS  SSDATE       -- 初回投入日      " & vbCrLf
        strSQL &= "                 , NVL(sm.HINBAN,' ')      AS  HINBAN       -- 品番            " & vbCrLf
        strSQL &= "          FROM                                                                 " & vbCrLf
        strSQL &= "                   TENPO  tm                                                   " & vbCrLf
        strSQL &= "                 , SYOHN  sm                                                   " & vbCrLf

        If gblnBumonZkubnNot2 = True Then
            strSQL &= "             , BUMON  bm                                                   " & vbCrLf
        End If

        strSQL &= "          WHERE                                                                " & vbCrLf
        strSQL &= "                   tm.KAISYA   =  " & gintIni会社 & vbCrLf

        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL &= "        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If

        strSQL &= "            AND    sm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
        strSQL &= "            AND    sm.CD       <> 0                                            " & vbCrLf

        If gintSyohnTenpoLock = 0 Then
            strSQL &= "        AND    sm.TENPO    =  tm.CD                                        " & vbCrLf
        Else
            strSQL &= "        AND    sm.TENPO    =  0                                            " & vbCrLf
        End If

        If gudt検索条件.intHinban_Sel <> 0 Then
            strSQL &= "        AND  UPPER(sm.HINBAN) IN (" & gudt検索条件.strHINBAN_CD & ")" & vbCrLf
        End If

        If gblnBumonZkubnNot2 = True Then
            strSQL &= "        AND    bm.KAISYA   =  tm.KAISYA                                    " & vbCrLf
            strSQL &= "        AND    bm.CD       =  sm.BUMON                                     " & vbCrLf
            strSQL &= "        AND    NVL(bm.ZKUBN,0) <> 2                                        " & vbCrLf
        End If

        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     対象商品の初回投入日, 売上期間, 値下げ日リストを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    '''</remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_jan_bhn_list() As String

        ' Builds, for every store and product pair, the sales period, the first-in date and the
        ' first markdown date. The first-in and markdown dates are computed per store and product,
        ' then pooled per item (or per item and product) and copied back onto every pair.
        Dim strSQL As String = ""
        ' The period bounds are integers in yyyymmdd form. They are written into the SQL as
        ' numeric literals and compared directly with the numeric date columns.
        Dim str売上期間F As String = CStr(gudt検索条件.int売上期間F)
        Dim str売上期間T As String = CStr(gudt検索条件.int売上期間T)

        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象店舗, 対象商品, 初回投入日, 売上期間, 値下げ日                            " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        ' The MATERIALIZE hint asks Oracle to compute this subquery once as a temporary result. It
        ' has effect only when the text is used as a named WITH query. The other builders in this
        ' class refer to a name jan_bhn_list with exactly these output columns.
        strSQL &= "SELECT     /*+ MATERIALIZE */                                                    " & vbCrLf
        strSQL &= "           jl.KAISYA               AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL &= "         , jl.TENPO                AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL &= "         , jl.JAN                  AS  JAN          -- 商品コード                " & vbCrLf
        strSQL &= "         , jl.HINBAN               AS  HINBAN       -- 品番                      " & vbCrLf
        ' FMDATE and TODATE are the same constant on every row. They are carried as columns so
        ' strSQL_sir_sum can compare against them per row without rebuilding the literals.
        strSQL &= "         , " & str売上期間F & "       AS  FMDATE       -- 売上期間開始日            " & vbCrLf
        strSQL &= "         , " & str売上期間T & "       AS  TODATE       -- 売上期間終了日            " & vbCrLf
        strSQL &= "         , tmp2.SSDATE             AS  SSDATE       -- 初回投入日                " & vbCrLf
        strSQL &= "         , tmp2.BHDATE             AS  BHDATE       -- 値下げ日                  " & vbCrLf
        strSQL &= "  FROM                                                                           " & vbCrLf
        ' First instance of the base store and product list. It supplies the output rows, and tmp2
        ' is joined onto it below.
        strSQL &=                    fncSQL_jan_list() & "jl                                                           " & vbCrLf
        strSQL &= "         ,                                                                       " & vbCrLf
        strSQL &= "           (                                                                     " & vbCrLf
        strSQL &= "            SELECT                                                               " & vbCrLf
        strSQL &= "                       tmp1.KAISYA             AS  KAISYA       -- 会社コード    " & vbCrLf
        strSQL &= "                     , tmp1.HINBAN             AS  HINBAN       -- 品番          " & vbCrLf

        ' With bln商品コード単位 True the dates are pooled per item and product code. Otherwise they are
        ' pooled per item only, so every color and size of an item shares one first-in and one
        ' markdown date. The GROUP BY and outer WHERE below test the same flag and must stay
        ' consistent with it.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL &= "                 , tmp1.JAN                AS  JAN          -- 商品コード    " & vbCrLf
        End If

        ' When no store had a first-in date for the group, SSDATE becomes 0 rather than NULL.
        ' strSQL_sir_sum then excludes such rows with its SSDATE <> 0 test.
        strSQL &= "                     , CASE WHEN MIN(tmp1.SSDATE) IS NULL                        " & vbCrLf
        strSQL &= "                            THEN 0                                               " & vbCrLf
        strSQL &= "                            ELSE MIN(tmp1.SSDATE)                                " & vbCrLf
        strSQL &= "                       END                     AS  SSDATE       -- 初回投入日    " & vbCrLf
        ' The pooled markdown date is the earliest one across all stores in the group. For
        ' example, if store A marked down on day 20 and store B had no markdown (so B carries the
        ' period end), the group's BHDATE is day 20 for both stores.
        strSQL &= "                     , MIN(tmp1.BHDATE)        AS  BHDATE       -- 値下げ日      " & vbCrLf

        strSQL &= "              FROM                                                               " & vbCrLf
        ' tmp1 holds one row per store and product, with that pair's first-in date and its own
        ' first markdown date.
        strSQL &= "                      (                                                                        " & vbCrLf
        strSQL &= "                       SELECT                                                                  " & vbCrLf
        strSQL &= "                                  jl.KAISYA               AS  KAISYA       -- 会社コード       " & vbCrLf
        strSQL &= "                                , jl.TENPO                AS  TENPO        -- 店舗コード       " & vbCrLf
        strSQL &= "                                , jl.JAN                  AS  JAN          -- 商品コード       " & vbCrLf
        ' Each store and product pair appears once in fncSQL_jan_list. The MAX calls only carry
        ' HINBAN and SSDATE through the GROUP BY, which the left join can multiply into one row
        ' per matching markdown record.
        strSQL &= "                                , MAX(jl.HINBAN)          AS  HINBAN       -- 品番             " & vbCrLf
        strSQL &= "                                , MAX(jl.SSDATE)          AS  SSDATE       -- 初回投入日       " & vbCrLf
        ' A pair with no qualifying markdown record has NULL bh columns and takes the period end
        ' date instead. That makes BHDATE default to TODATE, so pre-markdown totals later cover
        ' the whole span up to the period end.
        strSQL &= "                                , MIN(CASE WHEN bh.KAISYA IS NULL                              " & vbCrLf
        strSQL &= "                                           THEN " & str売上期間T & vbCrLf
        strSQL &= "                                           ELSE bh.S_DATE                                      " & vbCrLf
        strSQL &= "                                      END                                                      " & vbCrLf
        strSQL &= "                                  )                       AS  BHDATE       -- 値下げ日         " & vbCrLf
        strSQL &= "                         FROM                                                                  " & vbCrLf
        ' Second, independent instance of the same base list. Its rows are aggregated into tmp1
        ' and then tmp2.
        strSQL &=                                    fncSQL_jan_list() & "jl                                                                         " & vbCrLf
        strSQL &= "                                  LEFT OUTER JOIN BAIHEN_ZAIHYO bh                             " & vbCrLf
        strSQL &= "                                  ON (                                                         " & vbCrLf
        strSQL &= "                                         bh.KAISYA   =  jl.KAISYA                              " & vbCrLf
        strSQL &= "                                    AND  bh.TENPO    =  jl.TENPO                               " & vbCrLf
        strSQL &= "                                    AND  bh.JAN      =  jl.JAN                                 " & vbCrLf
        ' Markdown records count only when the pair has a first-in date and the record's date is
        ' strictly after it. A pair with a NULL first-in date never matches and falls back to the
        ' period end.
        strSQL &= "                                    AND  NVL(jl.SSDATE,0) <> 0                                 " & vbCrLf
        strSQL &= "                                    AND  NVL(jl.SSDATE,0) <  bh.S_DATE                         " & vbCrLf
        ' Only records whose old selling price is above the new one count, and only those with
        ' TEKIYO_FLAG 1. Price increases or equal prices are ignored.
        strSQL &= "                                    AND  bh.OLD_UKIN - bh.UKIN > 0                             " & vbCrLf
        strSQL &= "                                    AND  bh.TEKIYO_FLAG = 1                                    " & vbCrLf
        strSQL &= "                                  )                                                            " & vbCrLf
        strSQL &= "                         GROUP BY jl.KAISYA, jl.TENPO, jl.JAN                                  " & vbCrLf
        strSQL &= "                      )  tmp1                                                                  " & vbCrLf
        ' The grouping key must match the SELECT list chosen at the top of this subquery.
        ' Otherwise Oracle rejects tmp1.JAN as not being a GROUP BY expression.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL &= "              GROUP BY tmp1.KAISYA, tmp1.HINBAN, tmp1.JAN                                  " & vbCrLf
        Else
            strSQL &= "              GROUP BY tmp1.KAISYA, tmp1.HINBAN                                            " & vbCrLf
        End If
        strSQL &= "           ) tmp2                                                                " & vbCrLf
        ' Joins the pooled dates back to every store and product row of the first jl. Rows whose
        ' HINBAN and, when applicable, JAN match one tmp2 group all receive that group's SSDATE
        ' and BHDATE.
        strSQL &= "  WHERE                                                                          " & vbCrLf
        strSQL &= "           jl.KAISYA    =  tmp2.KAISYA                                           " & vbCrLf
        strSQL &= "    AND    jl.HINBAN    =  tmp2.HINBAN                                           " & vbCrLf
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL &= "AND    jl.JAN       =  tmp2.JAN                                              " & vbCrLf
        End If
        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     対象店舗と対象商品のFULL OUTER JOINリストを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    '''</remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_full_jan_list() As String

        ' Produces a dense grid of store, item, product and every day of the sales period, joined
        ' to the pooled dates from jan_bhn_list. Every selected store gets every selected product
        ' for each day, even where the store never carried the product.
        Dim strSQL As String = ""

        Dim dtm売上期間F As Date
        Dim dtm売上期間T As Date
        Dim int売上期間 As Integer

        ' Format with "0000/00/00" splits an eight-digit yyyymmdd integer into 4, 2 and 2 digit
        ' groups so CDate can parse it.
        dtm売上期間F = CDate(Format(gudt検索条件.int売上期間F, "0000/00/00"))
        dtm売上期間T = CDate(Format(gudt検索条件.int売上期間T, "0000/00/00"))

        ' Counts the days in the period, inclusive of both ends. For example, the first through
        ' the tenth of a month gives DateDiff 9, plus 1 = 10. The week arguments have no effect
        ' for DateInterval.Day.
        int売上期間 = CInt(DateDiff(DateInterval.Day, _
                            dtm売上期間F, _
                            dtm売上期間T, _
                            FirstDayOfWeek.Sunday, _
                            FirstWeekOfYear.Jan1)) + 1

        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象店舗と対象商品のFULL OUTER JOINリスト                                     " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "SELECT                                                                           " & vbCrLf
        strSQL &= "           tmp5.KAISYA             AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL &= "         , tmp5.TENPO              AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL &= "         , tmp5.HINBAN             AS  HINBAN       -- 品番                      " & vbCrLf
        strSQL &= "         , tmp5.JAN                AS  JAN          -- 商品コード                " & vbCrLf
        strSQL &= "         , tmp5.S_DATE             AS  S_DATE       -- 処理日                    " & vbCrLf
        strSQL &= "         , tmp6.SSDATE             AS  SSDATE       -- 初回投入日                " & vbCrLf
        strSQL &= "         , tmp6.BHDATE             AS  BHDATE       -- 値下げ日                  " & vbCrLf
        strSQL &= "  FROM                                                                           " & vbCrLf
        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "SELECT                                                                           " & vbCrLf
        strSQL &= "           tmp3.KAISYA             AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL &= "         , tmp3.TENPO              AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL &= "         , tmp3.HINBAN             AS  HINBAN       -- 品番                      " & vbCrLf
        strSQL &= "         , tmp3.JAN                AS  JAN          -- 商品コード                " & vbCrLf
        ' The generated DATE is turned back into a yyyymmdd number so it compares directly with
        ' the numeric date columns elsewhere.
        strSQL &= "         , TO_NUMBER(TO_CHAR(tmp4.S_DATE,'YYYYMMDD'))                            " & vbCrLf
        strSQL &= "                                   AS  S_DATE       -- 処理日                    " & vbCrLf
        strSQL &= "  FROM                                                                           " & vbCrLf
        strSQL &= "           (                                                                     " & vbCrLf
        ' tmp3 is a Cartesian product: there is no join condition between tmp1 and tmp2. For
        ' example, 2 stores and 3 products give 6 store and product rows before the days are
        ' added.
        strSQL &= "            SELECT                                                               " & vbCrLf
        strSQL &= "                       tmp1.KAISYA             AS  KAISYA       -- 会社コード    " & vbCrLf
        strSQL &= "                     , tmp1.CD                 AS  TENPO        -- 店舗コード    " & vbCrLf
        strSQL &= "                     , tmp2.HINBAN             AS  HINBAN       -- 品番          " & vbCrLf
        strSQL &= "                     , tmp2.JAN                AS  JAN          -- 商品コード    " & vbCrLf
        ' tmp1 lists the stores with the same company and store filters as the other builders. It
        ' is kept separate so that store membership does not depend on which products the store
        ' carries.
        strSQL &= "              FROM     (                                                         " & vbCrLf
        strSQL &= "                        SELECT     tm.KAISYA                                     " & vbCrLf
        strSQL &= "                                 , tm.CD                                         " & vbCrLf
        strSQL &= "                          FROM     TENPO tm                                      " & vbCrLf
        strSQL &= "                          WHERE    tm.KAISYA   =  " & gintIni会社 & vbCrLf

        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL &= "                        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If

        strSQL &= "                       ) tmp1                                                    " & vbCrLf
        strSQL &= "                     , (                                                         " & vbCrLf
        strSQL &= "                        SELECT     jl.HINBAN                                     " & vbCrLf
        strSQL &= "                                 , jl.JAN                                        " & vbCrLf
        strSQL &= "                          FROM                                                   " & vbCrLf
        ' The distinct item and product pairs come from fncSQL_jan_list. Every product that
        ' appears for any selected store is therefore spread across all selected stores.
        strSQL &=                                        fncSQL_jan_list() & "               jl                                            " & vbCrLf
        strSQL &= "                          GROUP BY jl.HINBAN, jl.JAN                             " & vbCrLf
        strSQL &= "                       ) tmp2                                                    " & vbCrLf
        strSQL &= "           ) tmp3                                                                " & vbCrLf
        ' A second comma join with no condition multiplies tmp3 by the day list. Six store and
        ' product rows over a 10-day period give 60 grid rows.
        strSQL &= "           ,                                                                     " & vbCrLf
        strSQL &= "           (                                                                                                 " & vbCrLf
        ' ROWNUM runs from 1 upward, so the minus 1 makes the first generated date equal the
        ' period start. The number of days produced cannot exceed the row count ALL_OBJECTS
        ' returns to the session, since it is used only as a row source.
        strSQL &= "            SELECT     TO_DATE('" & gudt検索条件.int売上期間F & "','YYYYMMDD') -1 + ROWNUM  AS  S_DATE " & vbCrLf
        strSQL &= "              FROM     ALL_OBJECTS                                                                           " & vbCrLf
        strSQL &= "              WHERE    ROWNUM  <=  " & int売上期間 & vbCrLf
        strSQL &= "           ) tmp4                                                                                            " & vbCrLf
        strSQL &= ") tmp5                                                                           " & vbCrLf
        strSQL &= ",                                                                                " & vbCrLf
        ' tmp6 needs the jan_bhn_list name to be defined in the enclosing statement. It collapses
        ' that list's per-store rows to one row per item and product with the earliest dates.
        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "SELECT     ls.KAISYA               AS  KAISYA                                    " & vbCrLf
        strSQL &= "         , ls.HINBAN               AS  HINBAN                                    " & vbCrLf
        strSQL &= "         , ls.JAN                  AS  JAN                                       " & vbCrLf
        strSQL &= "         , MIN(ls.SSDATE)          AS  SSDATE                                    " & vbCrLf
        strSQL &= "         , MIN(ls.BHDATE)          AS  BHDATE                                    " & vbCrLf
        strSQL &= "  FROM     jan_bhn_list ls                                                       " & vbCrLf
        strSQL &= "  GROUP BY ls.KAISYA, ls.HINBAN, ls.JAN                                          " & vbCrLf
        strSQL &= ") tmp6                                                                           " & vbCrLf
        ' This is an inner join. Grid rows whose item and product have no row in jan_bhn_list are
        ' dropped, and each surviving grid row gets exactly one SSDATE and BHDATE.
        strSQL &= "  WHERE    tmp5.KAISYA = tmp6.KAISYA                                             " & vbCrLf
        strSQL &= "    AND    tmp5.HINBAN = tmp6.HINBAN                                             " & vbCrLf
        strSQL &= "    AND    tmp5.JAN    = tmp6.JAN                                                " & vbCrLf
        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     対象店舗と対象品番のFULL OUTER JOINリストを返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    '''</remarks>
    '''-----------------------------------------------------------------------------
    Private Function fncSQL_full_hin_list() As String

        ' Same daily grid as fncSQL_full_jan_list, but at item level with no product code. Each
        ' store gets each item for each day of the period.
        Dim strSQL As String = ""

        Dim dtm売上期間F As Date
        Dim dtm売上期間T As Date
        Dim int売上期間 As Integer

        ' Same date parsing and inclusive day count as in fncSQL_full_jan_list. Both builders must
        ' produce the same number of days for a given period.
        dtm売上期間F = CDate(Format(gudt検索条件.int売上期間F, "0000/00/00"))
        dtm売上期間T = CDate(Format(gudt検索条件.int売上期間T, "0000/00/00"))

        int売上期間 = CInt(DateDiff(DateInterval.Day, _
                            dtm売上期間F, _
                            dtm売上期間T, _
                            FirstDayOfWeek.Sunday, _
                            FirstWeekOfYear.Jan1)) + 1

        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 対象店舗と対象品番のFULL OUTER JOINリスト                                     " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "SELECT                                                                           " & vbCrLf
        strSQL &= "           tmp5.KAISYA             AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL &= "         , tmp5.TENPO              AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL &= "         , tmp5.HINBAN             AS  HINBAN       -- 品番                      " & vbCrLf
        strSQL &= "         , tmp5.S_DATE             AS  S_DATE       -- 処理日                    " & vbCrLf
        strSQL &= "         , tmp6.SSDATE             AS  SSDATE       -- 初回投入日                " & vbCrLf
        strSQL &= "         , tmp6.BHDATE             AS  BHDATE       -- 値下げ日                  " & vbCrLf
        strSQL &= "  FROM                                                                           " & vbCrLf
        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "SELECT                                                                           " & vbCrLf
        strSQL &= "           tmp3.KAISYA             AS  KAISYA       -- 会社コード                " & vbCrLf
        strSQL &= "         , tmp3.TENPO              AS  TENPO        -- 店舗コード                " & vbCrLf
        strSQL &= "         , tmp3.HINBAN             AS  HINBAN       -- 品番                      " & vbCrLf
        strSQL &= "         , TO_NUMBER(TO_CHAR(tmp4.S_DATE,'YYYYMMDD'))                            " & vbCrLf
        strSQL &= "                                   AS  S_DATE       -- 処理日                    " & vbCrLf
        strSQL &= "  FROM                                                                           " & vbCrLf
        strSQL &= "           (                                                                     " & vbCrLf
        strSQL &= "            SELECT                                                               " & vbCrLf
        strSQL &= "                       tmp1.KAISYA             AS  KAISYA       -- 会社コード    " & vbCrLf
        strSQL &= "                     , tmp1.CD                 AS  TENPO        -- 店舗コード    " & vbCrLf
        strSQL &= "                     , tmp2.HINBAN             AS  HINBAN       -- 品番          " & vbCrLf
        strSQL &= "              FROM     (                                                         " & vbCrLf
        strSQL &= "                        SELECT     tm.KAISYA                                     " & vbCrLf
        strSQL &= "                                 , tm.CD                                         " & vbCrLf
        strSQL &= "                          FROM     TENPO tm                                      " & vbCrLf
        strSQL &= "                          WHERE    tm.KAISYA   =  " & gintIni会社 & vbCrLf

        If gudt検索条件.intTenpo_Sel <> 0 Then
            strSQL &= "                        AND    tm.CD       IN (" & gudt検索条件.strTENPO_CD & ")" & vbCrLf
        End If

        strSQL &= "                       ) tmp1                                                    " & vbCrLf
        strSQL &= "                     , (                                                         " & vbCrLf
        ' Only distinct item numbers are taken. Multiple products of one item collapse into a
        ' single grid line per store per day.
        strSQL &= "                        SELECT     jl.HINBAN                                     " & vbCrLf
        strSQL &= "                          FROM                                                   " & vbCrLf
        strSQL &=                                        fncSQL_jan_list() & "               jl                                            " & vbCrLf
        strSQL &= "                          GROUP BY jl.HINBAN                                     " & vbCrLf
        strSQL &= "                       ) tmp2                                                    " & vbCrLf
        strSQL &= "           ) tmp3                                                                " & vbCrLf
        strSQL &= ",                                                                              " & vbCrLf
        strSQL &= "           (                                                                                                 " & vbCrLf
        ' As above, ROWNUM numbering from 1 starts the generated dates on the period start. The
        ' number of days is capped by the rows ALL_OBJECTS returns.
        strSQL &= "            SELECT     TO_DATE('" & gudt検索条件.int売上期間F & "','YYYYMMDD') -1 + ROWNUM  AS  S_DATE " & vbCrLf
        strSQL &= "              FROM     ALL_OBJECTS                                                                           " & vbCrLf
        strSQL &= "              WHERE    ROWNUM  <=  " & int売上期間 & vbCrLf
        strSQL &= "           ) tmp4                                                                                            " & vbCrLf
        strSQL &= ") tmp5                                                                           " & vbCrLf
        strSQL &= ",                                                                                " & vbCrLf
        ' The pooled dates are taken per item as the earliest values across all products and
        ' stores of that item in jan_bhn_list.
        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "SELECT     ls.KAISYA               AS  KAISYA                                    " & vbCrLf
        strSQL &= "         , ls.HINBAN               AS  HINBAN                                    " & vbCrLf
        strSQL &= "         , MIN(ls.SSDATE)          AS  SSDATE                                    " & vbCrLf
        strSQL &= "         , MIN(ls.BHDATE)          AS  BHDATE                                    " & vbCrLf
        strSQL &= "  FROM     jan_bhn_list ls                                                       " & vbCrLf
        strSQL &= "  GROUP BY ls.KAISYA, ls.HINBAN                                                  " & vbCrLf
        strSQL &= ") tmp6                                                                           " & vbCrLf
        ' Inner join on company and item only, so grid rows for items with no jan_bhn_list entry
        ' are dropped.
        strSQL &= "  WHERE    tmp5.KAISYA = tmp6.KAISYA                                             " & vbCrLf
        strSQL &= "    AND    tmp5.HINBAN = tmp6.HINBAN                                             " & vbCrLf
        strSQL &= ")  "

        Return strSQL

    End Function

    '''-----------------------------------------------------------------------------
    ''' <summary>
    '''     仕入の集計を返す</summary>
    ''' <returns>SQLテキスト</returns>
    ''' <remarks>
    ''' </remarks>
    '''-----------------------------------------------------------------------------
    Private Function strSQL_sir_sum() As String

        ' Sums purchase records for each store and item (and product when bln商品コード単位 is True) in
        ' three windows: from first-in date to period end, from first-in date to markdown date,
        ' and within the sales period. Like the grid builders, it reads the name jan_bhn_list,
        ' which the enclosing statement must define.
        Dim strSQL As String = ""
        strSQL &= "(                                                                                " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "-- 仕入の集計                                                                    " & vbCrLf
        strSQL &= "---------------------------------------------------------------------------------" & vbCrLf
        strSQL &= "SELECT                                                                           " & vbCrLf
        strSQL &= "           ls.KAISYA               AS  KAISYA               -- 会社コード        " & vbCrLf
        strSQL &= "         , ls.TENPO                AS  TENPO                -- 店舗コード        " & vbCrLf
        strSQL &= "         , ls.HINBAN               AS  HINBAN               -- 品番              " & vbCrLf
        ' The optional JAN column must match the GROUP BY chosen at the end of this function,
        ' which tests the same flag.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL &= "     , ls.JAN                  AS  JAN                  -- 商品コード        " & vbCrLf
        End If
        ' NVL inside SUM makes NULL amounts count as 0. These totals cover every joined record,
        ' that is, everything from SSDATE through TODATE.
        strSQL &= "         , SUM(NVL(tr.KOSU,0))     AS  KOSU                 -- 投入数            " & vbCrLf
        strSQL &= "         , SUM(NVL(tr.DKEI,0))     AS  DKEI                 -- 投入原価          " & vbCrLf
        strSQL &= "         , SUM(NVL(tr.UKEI,0))     AS  UKEI                 -- 投入売価          " & vbCrLf

        ' The pre-markdown window runs from SSDATE through BHDATE, inclusive, so a record dated on
        ' the markdown day itself is counted here. When no markdown was found, BHDATE equals
        ' TODATE and these totals equal the overall ones.
        strSQL &= "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  BH_KOSU    -- プロパー投入数   " & vbCrLf
        strSQL &= "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  BH_DKEI    -- プロパー投入原価 " & vbCrLf
        strSQL &= "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.SSDATE AND ls.BHDATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  BH_UKEI    -- プロパー投入売価 " & vbCrLf

        ' Since the join already limits records to SSDATE through TODATE, this window effectively
        ' runs from the later of SSDATE and FMDATE through TODATE. For example, FMDATE on day 1
        ' and SSDATE on day 5 give a window of day 5 to TODATE.
        strSQL &= "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.KOSU,0) ELSE 0 END) AS  KIKAN_KOSU -- 期間投入数       " & vbCrLf
        strSQL &= "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.DKEI,0) ELSE 0 END) AS  KIKAN_DKEI -- 期間投入原価     " & vbCrLf
        strSQL &= "         , SUM(CASE WHEN tr.S_DATE BETWEEN ls.FMDATE AND ls.TODATE THEN NVL(tr.UKEI,0) ELSE 0 END) AS  KIKAN_UKEI -- 期間投入売価     " & vbCrLf

        strSQL &= "  FROM                                                                           " & vbCrLf
        ' This is an inner join. A store and product pair with no qualifying SITZM record yields
        ' no summary row at all, not a row of zeros.
        strSQL &= "           jan_bhn_list ls INNER JOIN SITZM tr                                   " & vbCrLf
        strSQL &= "           ON (                                                                  " & vbCrLf
        strSQL &= "                    ls.KAISYA   =  tr.KAISYA                                     " & vbCrLf
        strSQL &= "               AND  ls.TENPO    =  tr.TENPO                                      " & vbCrLf
        strSQL &= "               AND  ls.JAN      =  tr.JAN                                        " & vbCrLf
        ' Groups whose pooled first-in date was set to 0 are skipped. Without this, the BETWEEN
        ' below would start at 0 and take in every earlier record.
        strSQL &= "               AND  ls.SSDATE   <> 0                                             " & vbCrLf
        strSQL &= "               AND  tr.S_DATE   BETWEEN ls.SSDATE AND ls.TODATE                  " & vbCrLf
        ' Only records with one of these KUBN values are counted. Records are also limited to a
        ' DELDATE of 0.
        strSQL &= "               AND  tr.KUBN     IN (1, 2, 3, 4, 11, 12)                          " & vbCrLf
        strSQL &= "               AND  tr.DELDATE  =  0                                             " & vbCrLf
        strSQL &= "           )                                                                     " & vbCrLf
        ' Grouping by store and item without JAN adds the amounts of all products of an item
        ' within each store into one row.
        If gudt検索条件.bln商品コード単位 = True Then
            strSQL &= "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN, ls.JAN                            " & vbCrLf
        Else
            strSQL &= "  GROUP BY ls.KAISYA, ls.TENPO, ls.HINBAN                                    " & vbCrLf
        End If
        strSQL &= ")  "

        Return strSQL

    End Function

End Class
