' Writes this form's CSV report in two parts: a four-line title block built from the header-item
' table, then per-product detail lines and a grand total built from the rows of gdtbMain.
' fncCSV_Write_Item reads the table once and groups adjacent rows by product, then by sales date,
' then by store position within a date. Each row is loaded into mudtRecData by subRecData and
' added into per-date, per-store and all-store accumulators by subSumData. Per-product
' accumulators are cleared after sub明細行出力 emits each product, while the TateKei accumulators keep
' running until sub合計行出力 writes the total line at the end.
Option Strict Off
Option Explicit On
Imports System.data.OracleClient
Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

#Region "〓 入出力項目編集"
#Region "○ 項目データ"

#End Region
#End Region

#Region "明細行の出力"
    ''' <summary>
    ''' Joins entries 1 to 4 of gudt帳票ヘッダー項目Data into four comma-separated lines and passes them to
    ''' gobjCommDB.pfcCSV_Write_Item in a single call. The result is True when that call succeeds;
    ''' otherwise the function returns False after trying to show a message.
    ''' </summary>
    Private Function fncCSV_Write_Title() As Boolean
        Dim strWk As String = ""

        Dim mintCnt As Integer

        For mintCnt = 1 To 4
            ' The line break goes before every line except the first, so the block has four lines
            ' and no trailing break.
            If mintCnt <> 1 Then strWk = strWk & vbCrLf
            Select Case mintCnt
                Case 1      '期間行
                    ' Each field is trimmed so padded names do not carry spaces into the cells;
                    ' this line has nine fields.
                    strWk = strWk & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm1.Trim          'ﾀｲﾄﾙ1
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm2.Trim          'ﾀｲﾄﾙ2
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm3.Trim          'ﾀｲﾄﾙ3
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm4.Trim          'ﾀｲﾄﾙ4
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm5.Trim          'ﾀｲﾄﾙ5
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm6.Trim          'ﾀｲﾄﾙ6
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm7.Trim          'ﾀｲﾄﾙ7
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm8.Trim          'ﾀｲﾄﾙ8
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm9.Trim          'ﾀｲﾄﾙ9

                Case 2      '日付行
                    strWk = strWk & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm1.Trim          'ﾀｲﾄﾙ1
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm2.Trim          'ﾀｲﾄﾙ2
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm3.Trim          'ﾀｲﾄﾙ3
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm4.Trim          'ﾀｲﾄﾙ4
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm5.Trim          'ﾀｲﾄﾙ5
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm6.Trim          'ﾀｲﾄﾙ6
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm7.Trim          'ﾀｲﾄﾙ7
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm8.Trim          'ﾀｲﾄﾙ8
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm9.Trim          'ﾀｲﾄﾙ9

                Case 3      '時間帯行
                    ' The third line stops at field 8, so it has one column fewer than the first
                    ' two lines.
                    strWk = strWk & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm1.Trim          'ﾀｲﾄﾙ1
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm2.Trim          'ﾀｲﾄﾙ2
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm3.Trim          'ﾀｲﾄﾙ3
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm4.Trim          'ﾀｲﾄﾙ4
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm5.Trim          'ﾀｲﾄﾙ5
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm6.Trim          'ﾀｲﾄﾙ6
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm7.Trim          'ﾀｲﾄﾙ7
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm8.Trim          'ﾀｲﾄﾙ8

                Case 4      '時間帯行
                    ' The fourth line starts with a comma and never reads mstrHeaderNm1, so its
                    ' first cell is empty and fields 2 to 6 land in columns 2 to 6, for example
                    ' ",A,B,C,D,E".
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm2.Trim          'ﾀｲﾄﾙ2
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm3.Trim          'ﾀｲﾄﾙ3
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm4.Trim          'ﾀｲﾄﾙ4
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm5.Trim          'ﾀｲﾄﾙ5
                    strWk = strWk & "," & gudt帳票ヘッダー項目Data(mintCnt).mstrHeaderNm6.Trim          'ﾀｲﾄﾙ6
            End Select
        Next mintCnt

        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strWk) = True Then
            fncCSV_Write_Title = True
        Else
            With gobjCommDB
                ' The message box appears only when FncGET_MSG returns True; either way the
                ' function returns False.
                If .FncGET_MSG(20, 20) = True Then MsgBox(.mstrMsg_1)
            End With
            fncCSV_Write_Title = False
        End If
    End Function

    ''' <summary>
    ''' Makes one pass over gdtbMain, skipping deleted rows, and detects product and date changes by
    ''' comparing each row with the keys of the previous row. Each time the product changes, the
    ''' finished product is emitted and its accumulators are cleared. The last product and the total
    ''' line are written after the loop.
    ''' </summary>
    Private Function fncCSV_Write_Item() As Boolean
        Dim strWk As String
        Dim intCntR As Integer           '行数
        Dim intCntC As Integer           '桁数
        Dim mintRowCnt As Integer          '商品数
        Dim mstrHinban As String           '品番
        Dim lngBLastJAN As Long          'JAN
        Dim intBLastSDATE As Integer            '最終売上日(前行)
        Dim blnTitle As Boolean         'タイトル未出力
        Dim mintDailyCnt As Integer    '日数
        Dim mintTenpoCnt As Integer    '店舗数


        ' Every path that reaches the end of the loop replaces this with the Return True below.
        fncCSV_Write_Item = False

        strWk = ""

        intCntC = gdtbMain.Columns.Count
        '-- 品番 JAN単位クリア
        mintRowCnt = 0
        mstrHinban = ""
        lngBLastJAN = 0
        intBLastSDATE = 0
        blnTitle = False

        mintDailyCnt = 0
        mintTenpoCnt = 0

        '----------------------------------------------+
        ' Progress Bar の値を設定                      |
        '----------------------------------------------+
        CntFP.mcntFPintPbar(0) = gdtbMain.Rows.Count
        CntFP.mcntFPintPbar(1) = mintRowCnt

        ' ReDim x(0) leaves only slot 0, which is never used; date and store slots start at 1, so
        ' Length - 1 is the highest slot in use. Assigning Nothing to a structure resets all of
        ' its fields to zero.
        ReDim mudtDaily(0)
        ReDim mudtTenpo(0)
        mudtAllTenpo = Nothing

        ' The TateKei accumulators are reset only here, not at product changes, so they collect
        ' totals over all products for sub合計行出力.
        ReDim mudtDailyTateKei(0)
        ReDim mudtTenpoTateKei(0)
        mudtAllTenpoTateKei = Nothing

        ' These hold the date and store labels by slot and are reset only here, so they persist
        ' across products.
        ReDim mdtmDailyDate(0)
        ReDim mstrTenpoNM(0)

        '----------------------------------------------+
        ' 集計＆明細を出力                             |
        '----------------------------------------------+
        With gdtbMain
            Dim drSelect As DataRow
            For intCntR = 0 To .Rows.Count - 1
                drSelect = .Rows(intCntR)
                ' A row with DELETE_FLAG 1 is not counted or summed, and it cannot start a new
                ' group.
                If CInt(drSelect("DELETE_FLAG")) = 1 Then
                    Continue For
                End If

                '２step目から 最終売上日が変わったら日付の計算を抜ける
                If mintRowCnt = 0 Then
                    ' The first processed row seeds the product key; JAN is part of the key only
                    ' in product-code mode.
                    mstrHinban = drSelect("HINBAN")
                    If gudt検索条件.bln商品コード単位 Then
                        lngBLastJAN = drSelect("JAN")
                    End If
                    intBLastSDATE = drSelect("S_DATE")
                    strWk = ""
                    mintDailyCnt = 1

                    mintTenpoCnt = 1
                Else
                    ' Grouping depends on row order: a product is a run of adjacent rows with the
                    ' same HINBAN and JAN. For rows of one product with dates d1, d1, d2, the
                    ' (mintDailyCnt, mintTenpoCnt) pairs are (1,1), (1,2) and (2,1).
                    If gudt検索条件.bln商品コード単位 Then
                        If CStr(drSelect("HINBAN")) = mstrHinban And CLng(drSelect("JAN")) = lngBLastJAN Then
                            If CInt(drSelect("S_DATE")) <> intBLastSDATE Then
                                intBLastSDATE = drSelect("S_DATE")
                                mintDailyCnt = mintDailyCnt + 1
                                mintTenpoCnt = 1
                            Else
                                mintTenpoCnt = mintTenpoCnt + 1
                            End If
                        Else
                            ' The header line is written once, just before the first product's
                            ' detail, which happens when the second product begins.
                            If blnTitle = False Then
                                Call subヘッダー行出力()    '項目
                                blnTitle = True
                            End If
                            ' Emits the product just finished while its accumulators still hold
                            ' its totals; they are cleared next, and the current row becomes date
                            ' 1, store 1 of the new product.
                            Call sub明細行出力()    '最終以外の商品
                            '-- 品番 JAN単位クリア
                            ReDim mudtDaily(0)
                            ReDim mudtTenpo(0)
                            mudtAllTenpo = Nothing
                            mstrHinban = drSelect("HINBAN")
                            lngBLastJAN = drSelect("JAN")
                            intBLastSDATE = drSelect("S_DATE")
                            mintDailyCnt = 1
                            mintTenpoCnt = 1
                        End If
                    Else
                        ' Same grouping as above, but the key is HINBAN only, so rows that differ
                        ' only in JAN fall into one product.
                        If CStr(drSelect("HINBAN")) = mstrHinban Then
                            If CInt(drSelect("S_DATE")) <> intBLastSDATE Then
                                intBLastSDATE = drSelect("S_DATE")
                                mintDailyCnt = mintDailyCnt + 1
                                mintTenpoCnt = 1
                            Else
                                mintTenpoCnt = mintTenpoCnt + 1
                            End If
                        Else
                            If blnTitle = False Then
                                Call subヘッダー行出力()    '項目
                                blnTitle = True
                            End If
                            Call sub明細行出力()    '最終以外の商品
                            '-- 品番 JAN単位クリア
                            ReDim mudtDaily(0)
                            ReDim mudtTenpo(0)
                            mudtAllTenpo = Nothing
                            mstrHinban = drSelect("HINBAN")
                            intBLastSDATE = drSelect("S_DATE")
                            mintDailyCnt = 1
                            mintTenpoCnt = 1
                        End If
                    End If
                End If
                ' This count drives both the progress value and the first-row test.
                mintRowCnt = mintRowCnt + 1

                '----------------------------------------------+
                ' Progress Bar の値を設定                      |
                '----------------------------------------------+
                CntFP.mcntFPintPbar(1) = mintRowCnt
                Call CntFP.cntsubFP_Disp(6)

                '----------------------------------------------+
                ' ヘッダー単位
                '----------------------------------------------+
                Call subRecData(drSelect)

                ' The pair (1,1) marks the first row of a product. subRecData has just loaded this
                ' row, so the date fields come from it. Clearing the structure first keeps JAN,
                ' COLOR and SSIZE from the previous product out of this one.
                If mintDailyCnt = 1 And mintTenpoCnt = 1 Then
                    mudtHeaderItems = Nothing
                    ' A null column is shown as "未登録" rather than left blank.
                    If IsDBNull(drSelect("HINBAN")) Then
                        mudtHeaderItems.strHINBAN = "未登録"
                    Else
                        mudtHeaderItems.strHINBAN = drSelect("HINBAN").ToString()
                    End If
                    If IsDBNull(drSelect("HINBAN_NM")) Then
                        mudtHeaderItems.strHINBAN_NM = "未登録"
                    Else
                        mudtHeaderItems.strHINBAN_NM = drSelect("HINBAN_NM").ToString()
                    End If

                    ' JAN_NM, COLOR and SSIZE are read only in product-code mode; otherwise they
                    ' stay at the values the reset above gave them.
                    If gudt検索条件.bln商品コード単位 Then
                        If IsDBNull(drSelect("JAN_NM")) Then
                            mudtHeaderItems.strJAN_NM = "未登録"
                        Else
                            mudtHeaderItems.strJAN_NM = drSelect("JAN_NM").ToString()
                        End If
                        If IsDBNull(drSelect("COLOR")) Then
                            mudtHeaderItems.strCOLOR = "未登録"
                        Else
                            mudtHeaderItems.strCOLOR = drSelect("COLOR").ToString()
                        End If
                        If IsDBNull(drSelect("SSIZE")) Then
                            mudtHeaderItems.strSSIZE = "未登録"
                        Else
                            mudtHeaderItems.strSSIZE = drSelect("SSIZE").ToString()
                        End If
                    End If

                    If mudtRecData.intSSDATE = 0 Then
                        mudtHeaderItems.strSSDATE = ""
                    Else
                        ' The format string inserts slashes between the digits, so 12345678
                        ' becomes "1234/56/78"; a value of 0 is written as an empty cell.
                        mudtHeaderItems.strSSDATE = Format(mudtRecData.intSSDATE, "0000/00/00")
                    End If
                    If mudtRecData.intBHDATE = 0 Then
                        mudtHeaderItems.strBHDATE = ""
                    Else
                        ' A BHDATE equal to int売上期間T is also written as an empty cell.
                        If mudtRecData.intBHDATE = gudt検索条件.int売上期間T Then
                            mudtHeaderItems.strBHDATE = ""
                        Else
                            mudtHeaderItems.strBHDATE = Format(mudtRecData.intBHDATE, "0000/00/00")
                        End If
                    End If

                End If

                ' The label for a date slot is taken from the first row that reaches that slot,
                ' meaning the first product with that many dates; later products never overwrite
                ' it.
                If (mdtmDailyDate.Length - 1) < mintDailyCnt Then
                    ReDim Preserve mdtmDailyDate(mintDailyCnt)
                    mdtmDailyDate(mintDailyCnt) = Format(CInt(drSelect("S_DATE")), "0000/00/00")
                End If

                ' Store names follow the same rule: slot n is named by the first row that reaches
                ' store position n.
                If (mstrTenpoNM.Length - 1) < mintTenpoCnt Then
                    ReDim Preserve mstrTenpoNM(mintTenpoCnt)
                    mstrTenpoNM(mintTenpoCnt) = drSelect("TENPO_NM")
                End If

                '----------------------------------------------+
                ' データ集計（横単位）
                '----------------------------------------------+
                If (mudtDaily.Length - 1) < mintDailyCnt Then
                    ' Counters rise by one at a time, so the needed slot either already exists or
                    ' is the next one to add.
                    ReDim Preserve mudtDaily(mintDailyCnt)
                End If
                ' subSumData skips the URI_D fields, so the next four lines add them explicitly.
                Call subSumData(mudtRecData, mudtDaily(mintDailyCnt))
                mudtDaily(mintDailyCnt).decURI_D_KOSU = mudtDaily(mintDailyCnt).decURI_D_KOSU + mudtRecData.decURI_D_KOSU
                mudtDaily(mintDailyCnt).decURI_D_DKEI = mudtDaily(mintDailyCnt).decURI_D_DKEI + mudtRecData.decURI_D_DKEI
                mudtDaily(mintDailyCnt).decURI_D_UKEI = mudtDaily(mintDailyCnt).decURI_D_UKEI + mudtRecData.decURI_D_UKEI
                mudtDaily(mintDailyCnt).decURI_D_URKEI = mudtDaily(mintDailyCnt).decURI_D_URKEI + mudtRecData.decURI_D_URKEI
                ' The all-store URI_D totals take in every row of the product, across all dates.
                mudtAllTenpo.decURI_D_KOSU = mudtAllTenpo.decURI_D_KOSU + mudtRecData.decURI_D_KOSU
                mudtAllTenpo.decURI_D_DKEI = mudtAllTenpo.decURI_D_DKEI + mudtRecData.decURI_D_DKEI
                mudtAllTenpo.decURI_D_UKEI = mudtAllTenpo.decURI_D_UKEI + mudtRecData.decURI_D_UKEI
                mudtAllTenpo.decURI_D_URKEI = mudtAllTenpo.decURI_D_URKEI + mudtRecData.decURI_D_URKEI

                '明細縦計用集計
                If (mudtDailyTateKei.Length - 1) < mintDailyCnt Then
                    ' This is the same per-date accumulation as above, but it runs across all
                    ' products for the grand total.
                    ReDim Preserve mudtDailyTateKei(mintDailyCnt)
                End If
                Call subSumData(mudtRecData, mudtDailyTateKei(mintDailyCnt))
                mudtDailyTateKei(mintDailyCnt).decURI_D_KOSU = mudtDailyTateKei(mintDailyCnt).decURI_D_KOSU + mudtRecData.decURI_D_KOSU
                mudtDailyTateKei(mintDailyCnt).decURI_D_DKEI = mudtDailyTateKei(mintDailyCnt).decURI_D_DKEI + mudtRecData.decURI_D_DKEI
                mudtDailyTateKei(mintDailyCnt).decURI_D_UKEI = mudtDailyTateKei(mintDailyCnt).decURI_D_UKEI + mudtRecData.decURI_D_UKEI
                mudtDailyTateKei(mintDailyCnt).decURI_D_URKEI = mudtDailyTateKei(mintDailyCnt).decURI_D_URKEI + mudtRecData.decURI_D_URKEI
                mudtAllTenpoTateKei.decURI_D_KOSU = mudtAllTenpoTateKei.decURI_D_KOSU + mudtRecData.decURI_D_KOSU
                mudtAllTenpoTateKei.decURI_D_DKEI = mudtAllTenpoTateKei.decURI_D_DKEI + mudtRecData.decURI_D_DKEI
                mudtAllTenpoTateKei.decURI_D_UKEI = mudtAllTenpoTateKei.decURI_D_UKEI + mudtRecData.decURI_D_UKEI
                mudtAllTenpoTateKei.decURI_D_URKEI = mudtAllTenpoTateKei.decURI_D_URKEI + mudtRecData.decURI_D_URKEI


                ' Per-store and all-store accumulation through subSumData happens only for rows of
                ' the product's first date. For example, with 2 dates and 3 stores, mudtTenpo(1)
                ' to mudtTenpo(3) each get one row, and mudtAllTenpo gets the subSumData fields
                ' from 3 rows but URI_D from all 6.
                If mintDailyCnt = 1 Then

                    If (mudtTenpo.Length - 1) < mintTenpoCnt Then
                        ReDim Preserve mudtTenpo(mintTenpoCnt)
                    End If
                    Call subSumData(mudtRecData, mudtTenpo(mintTenpoCnt))

                    If (mudtTenpoTateKei.Length - 1) < mintTenpoCnt Then
                        ReDim Preserve mudtTenpoTateKei(mintTenpoCnt)
                    End If
                    Call subSumData(mudtRecData, mudtTenpoTateKei(mintTenpoCnt))

                    Call subSumData(mudtRecData, mudtAllTenpo)
                    Call subSumData(mudtRecData, mudtAllTenpoTateKei)
                End If

            Next intCntR
        End With

        ' Covers a table with a single product, or with no usable rows, where no product change
        ' ever wrote the header.
        If blnTitle = False Then
            Call subヘッダー行出力()    '項目
        End If
        ' The last product has no following change, so it is emitted here.
        Call sub明細行出力()    '最終行の商品
        ' The total line is fed by the TateKei accumulators, which were never cleared per product.
        Call sub合計行出力()    '合計行

        ' Reaching this point always yields True.
        Return True

    End Function

    ''' <summary>
    ''' Reloads mudtRecData from a single row and derives two loss figures from the loaded values.
    ''' The URI_D fields are loaded but left for the caller to sum.
    ''' </summary>
    Private Sub subRecData(ByVal Row As DataRow)
        ' Clearing first ensures that no field from the previous row survives into this one.
        mudtRecData = Nothing

        '-- 日付情報
        mudtRecData.intSSDATE = fncRowValInt(Row, "SSDATE")
        mudtRecData.intBHDATE = fncRowValInt(Row, "BHDATE")

        '-- 売上(日) --
        mudtRecData.decSIR_KOSU = fncRowValDec(Row, "SIR_KOSU")
        mudtRecData.decSIR_DKEI = fncRowValDec(Row, "SIR_DKEI")
        mudtRecData.decSIR_UKEI = fncRowValDec(Row, "SIR_UKEI")
        mudtRecData.decSIR_BH_KOSU = fncRowValDec(Row, "SIR_BH_KOSU")
        mudtRecData.decSIR_BH_DKEI = fncRowValDec(Row, "SIR_BH_DKEI")
        mudtRecData.decSIR_BH_UKEI = fncRowValDec(Row, "SIR_BH_UKEI")
        mudtRecData.decSIR_KIKAN_KOSU = fncRowValDec(Row, "SIR_KIKAN_KOSU")
        mudtRecData.decSIR_KIKAN_DKEI = fncRowValDec(Row, "SIR_KIKAN_DKEI")
        mudtRecData.decSIR_KIKAN_UKEI = fncRowValDec(Row, "SIR_KIKAN_UKEI")

        '-- 移動(日) --
        mudtRecData.decIDO_KOSU = fncRowValDec(Row, "IDO_KOSU")
        mudtRecData.decIDO_DKEI = fncRowValDec(Row, "IDO_DKEI")
        mudtRecData.decIDO_UKEI = fncRowValDec(Row, "IDO_UKEI")

        mudtRecData.decIDO_BH_KOSU = fncRowValDec(Row, "IDO_BH_KOSU")
        mudtRecData.decIDO_BH_DKEI = fncRowValDec(Row, "IDO_BH_DKEI")
        mudtRecData.decIDO_BH_UKEI = fncRowValDec(Row, "IDO_BH_UKEI")

        mudtRecData.decIDO_KIKAN_KOSU = fncRowValDec(Row, "IDO_KIKAN_KOSU")

        mudtRecData.decIDO_KIKAN_DKEI = fncRowValDec(Row, "IDO_KIKAN_DKEI")

        mudtRecData.decIDO_KIKAN_UKEI = fncRowValDec(Row, "IDO_KIKAN_UKEI")

        '-- 売上(実績) --
        mudtRecData.decURI_KOSU = fncRowValDec(Row, "URI_KOSU")
        mudtRecData.decURI_DKEI = fncRowValDec(Row, "URI_DKEI")
        mudtRecData.decURI_UKEI = fncRowValDec(Row, "URI_UKEI")
        mudtRecData.decURI_URKEI = fncRowValDec(Row, "URI_URKEI")

        mudtRecData.decURI_BH_KOSU = fncRowValDec(Row, "URI_BH_KOSU")
        mudtRecData.decURI_BH_DKEI = fncRowValDec(Row, "URI_BH_DKEI")
        mudtRecData.decURI_BH_UKEI = fncRowValDec(Row, "URI_BH_UKEI")

        mudtRecData.decURI_KIKAN_KOSU = fncRowValDec(Row, "URI_KIKAN_KOSU")

        mudtRecData.decURI_KIKAN_DKEI = fncRowValDec(Row, "URI_KIKAN_DKEI")

        mudtRecData.decURI_KIKAN_UKEI = fncRowValDec(Row, "URI_KIKAN_UKEI")

        mudtRecData.decURI_KIKAN_URKEI = fncRowValDec(Row, "URI_KIKAN_URKEI")

        '-- 在庫 --
        mudtRecData.decZAI_KOSU = fncRowValDec(Row, "ZAI_KOSU")
        mudtRecData.decZAI_DKEI = fncRowValDec(Row, "ZAI_DKEI")
        mudtRecData.decZAI_UKEI = fncRowValDec(Row, "ZAI_UKEI")

        ' ロス＝在庫数　－　（前在庫＋移動入－売上数）
        mudtRecData.decLOS_KOSU = mudtRecData.decZAI_KOSU - (mudtRecData.decSIR_KOSU + mudtRecData.decIDO_KOSU - mudtRecData.decURI_KOSU)
        ' The same loss formula is used for quantity and amounts. For quantities, ZAI 8, SIR 10,
        ' IDO 2 and URI 3 give 8 - (10 + 2 - 3) = -1.
        mudtRecData.decLOS_DKEI = mudtRecData.decZAI_DKEI - (mudtRecData.decSIR_DKEI + mudtRecData.decIDO_DKEI - mudtRecData.decURI_DKEI)
        mudtRecData.decLOS_UKEI = mudtRecData.decZAI_UKEI - (mudtRecData.decSIR_UKEI + mudtRecData.decIDO_UKEI - mudtRecData.decURI_UKEI)

        '-- 日販 --
        mudtRecData.decBHZ_KOSU = fncRowValDec(Row, "BHZ_KOSU")
        mudtRecData.decBHZ_DKEI = fncRowValDec(Row, "BHZ_DKEI")
        mudtRecData.decBHZ_UKEI = fncRowValDec(Row, "BHZ_UKEI")

        ' ロス = 本部在庫 - (前日在庫 + 移動入 - 売上)
        mudtRecData.decBLS_KOSU = mudtRecData.decBHZ_KOSU - (mudtRecData.decSIR_BH_KOSU + mudtRecData.decIDO_BH_KOSU - mudtRecData.decURI_BH_KOSU)
        ' The second loss uses the BH variants. For example, BHZ 5, SIR_BH 4, IDO_BH 0 and URI_BH
        ' 1 give 5 - (4 + 0 - 1) = 2.
        mudtRecData.decBLS_DKEI = mudtRecData.decBHZ_DKEI - (mudtRecData.decSIR_BH_DKEI + mudtRecData.decIDO_BH_DKEI - mudtRecData.decURI_BH_DKEI)
        mudtRecData.decBLS_UKEI = mudtRecData.decBHZ_UKEI - (mudtRecData.decSIR_BH_UKEI + mudtRecData.decIDO_BH_UKEI - mudtRecData.decURI_BH_UKEI)


        '-- 売上(実績) サマリ --
        mudtRecData.decURI_D_KOSU = fncRowValDec(Row, "URI_D_KOSU")
        ' subSumData never touches these four fields; fncCSV_Write_Item adds them into its
        ' accumulators itself.
        mudtRecData.decURI_D_DKEI = fncRowValDec(Row, "URI_D_DKEI")
        mudtRecData.decURI_D_UKEI = fncRowValDec(Row, "URI_D_UKEI")
        mudtRecData.decURI_D_URKEI = fncRowValDec(Row, "URI_D_URKEI")

    End Sub

#End Region

    ''' <summary>
    ''' Adds each figure of udtSrcData into udtDstData in place, which is why the destination is
    ''' passed ByRef. The loss fields are recomputed from the new totals instead of being added, and
    ''' the URI_D fields and the date fields are left unchanged.
    ''' </summary>
    Private Sub subSumData(ByRef udtSrcData As udtRecData_Def, ByRef udtDstData As udtRecData_Def)
        '-- 売上(日) --
        udtDstData.decSIR_KOSU = udtDstData.decSIR_KOSU + udtSrcData.decSIR_KOSU
        udtDstData.decSIR_DKEI = udtDstData.decSIR_DKEI + udtSrcData.decSIR_DKEI
        udtDstData.decSIR_UKEI = udtDstData.decSIR_UKEI + udtSrcData.decSIR_UKEI
        udtDstData.decSIR_BH_KOSU = udtDstData.decSIR_BH_KOSU + udtSrcData.decSIR_BH_KOSU
        udtDstData.decSIR_BH_DKEI = udtDstData.decSIR_BH_DKEI + udtSrcData.decSIR_BH_DKEI
        udtDstData.decSIR_BH_UKEI = udtDstData.decSIR_BH_UKEI + udtSrcData.decSIR_BH_UKEI
        udtDstData.decSIR_KIKAN_KOSU = udtDstData.decSIR_KIKAN_KOSU + udtSrcData.decSIR_KIKAN_KOSU
        udtDstData.decSIR_KIKAN_DKEI = udtDstData.decSIR_KIKAN_DKEI + udtSrcData.decSIR_KIKAN_DKEI
        udtDstData.decSIR_KIKAN_UKEI = udtDstData.decSIR_KIKAN_UKEI + udtSrcData.decSIR_KIKAN_UKEI

        '-- 移動(日) --
        udtDstData.decIDO_KOSU = udtDstData.decIDO_KOSU + udtSrcData.decIDO_KOSU
        udtDstData.decIDO_DKEI = udtDstData.decIDO_DKEI + udtSrcData.decIDO_DKEI
        udtDstData.decIDO_UKEI = udtDstData.decIDO_UKEI + udtSrcData.decIDO_UKEI
        udtDstData.decIDO_BH_KOSU = udtDstData.decIDO_BH_KOSU + udtSrcData.decIDO_BH_KOSU
        udtDstData.decIDO_BH_DKEI = udtDstData.decIDO_BH_DKEI + udtSrcData.decIDO_BH_DKEI
        udtDstData.decIDO_BH_UKEI = udtDstData.decIDO_BH_UKEI + udtSrcData.decIDO_BH_UKEI
        udtDstData.decIDO_KIKAN_KOSU = udtDstData.decIDO_KIKAN_KOSU + udtSrcData.decIDO_KIKAN_KOSU
        udtDstData.decIDO_KIKAN_DKEI = udtDstData.decIDO_KIKAN_DKEI + udtSrcData.decIDO_KIKAN_DKEI
        udtDstData.decIDO_KIKAN_UKEI = udtDstData.decIDO_KIKAN_UKEI + udtSrcData.decIDO_KIKAN_UKEI

        '-- 売上(実績) --
        udtDstData.decURI_KOSU = udtDstData.decURI_KOSU + udtSrcData.decURI_KOSU
        udtDstData.decURI_DKEI = udtDstData.decURI_DKEI + udtSrcData.decURI_DKEI
        udtDstData.decURI_UKEI = udtDstData.decURI_UKEI + udtSrcData.decURI_UKEI
        udtDstData.decURI_URKEI = udtDstData.decURI_URKEI + udtSrcData.decURI_URKEI
        udtDstData.decURI_BH_KOSU = udtDstData.decURI_BH_KOSU + udtSrcData.decURI_BH_KOSU
        udtDstData.decURI_BH_DKEI = udtDstData.decURI_BH_DKEI + udtSrcData.decURI_BH_DKEI
        udtDstData.decURI_BH_UKEI = udtDstData.decURI_BH_UKEI + udtSrcData.decURI_BH_UKEI
        udtDstData.decURI_KIKAN_KOSU = udtDstData.decURI_KIKAN_KOSU + udtSrcData.decURI_KIKAN_KOSU
        udtDstData.decURI_KIKAN_DKEI = udtDstData.decURI_KIKAN_DKEI + udtSrcData.decURI_KIKAN_DKEI
        udtDstData.decURI_KIKAN_UKEI = udtDstData.decURI_KIKAN_UKEI + udtSrcData.decURI_KIKAN_UKEI
        udtDstData.decURI_KIKAN_URKEI = udtDstData.decURI_KIKAN_URKEI + udtSrcData.decURI_KIKAN_URKEI

        '-- 在庫 --
        udtDstData.decZAI_KOSU = udtDstData.decZAI_KOSU + udtSrcData.decZAI_KOSU
        udtDstData.decZAI_DKEI = udtDstData.decZAI_DKEI + udtSrcData.decZAI_DKEI
        udtDstData.decZAI_UKEI = udtDstData.decZAI_UKEI + udtSrcData.decZAI_UKEI

        ' The loss is recomputed from the destination's totals, so these lines must come after the
        ' ZAI, SIR, IDO and URI sums. Because the formula is linear, the result equals the sum of
        ' the per-row losses; for example, rows with losses -1 and 2 give 1.
        udtDstData.decLOS_KOSU = udtDstData.decZAI_KOSU - (udtDstData.decSIR_KOSU + udtDstData.decIDO_KOSU - udtDstData.decURI_KOSU)
        udtDstData.decLOS_DKEI = udtDstData.decZAI_DKEI - (udtDstData.decSIR_DKEI + udtDstData.decIDO_DKEI - udtDstData.decURI_DKEI)
        udtDstData.decLOS_UKEI = udtDstData.decZAI_UKEI - (udtDstData.decSIR_UKEI + udtDstData.decIDO_UKEI - udtDstData.decURI_UKEI)

        '-- 日販 --
        udtDstData.decBHZ_KOSU = udtDstData.decBHZ_KOSU + udtSrcData.decBHZ_KOSU
        udtDstData.decBHZ_DKEI = udtDstData.decBHZ_DKEI + udtSrcData.decBHZ_DKEI
        udtDstData.decBHZ_UKEI = udtDstData.decBHZ_UKEI + udtSrcData.decBHZ_UKEI

        ' The same rule applies to the second loss, which must follow the BHZ sums and the SIR_BH,
        ' IDO_BH and URI_BH sums above.
        udtDstData.decBLS_KOSU = udtDstData.decBHZ_KOSU - (udtDstData.decSIR_BH_KOSU + udtDstData.decIDO_BH_KOSU - udtDstData.decURI_BH_KOSU)
        udtDstData.decBLS_DKEI = udtDstData.decBHZ_DKEI - (udtDstData.decSIR_BH_DKEI + udtDstData.decIDO_BH_DKEI - udtDstData.decURI_BH_DKEI)
        udtDstData.decBLS_UKEI = udtDstData.decBHZ_UKEI - (udtDstData.decSIR_BH_UKEI + udtDstData.decIDO_BH_UKEI - udtDstData.decURI_BH_UKEI)
    End Sub

End Class
