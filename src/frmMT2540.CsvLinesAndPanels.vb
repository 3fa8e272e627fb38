' Builds the CSV rows for a report that crosses items, days and stores, and also holds the form's
' DataRow readers, its Home-key master lookup and its header and function-key panel setup. A
' header pair, one detail row per item and four total rows are each assembled as a comma-joined
' string and passed to gobjCommDB.pfcCSV_Write_Item under gstrPGMID. The detail rows read
' mudtHeaderItems, mudtAllTenpo, mudtDaily and mudtTenpo, and the total rows read the matching
' TateKei structures. Every day and store array is read from index 1, and the three row builders
' keep the same column positions, so a column added to one must be added to the others.
Option Strict Off
Option Explicit On
Imports System.Data.OracleClient
Imports cntHaedPanel86.CntHead
Imports cls共通処理
Imports frm店舗選択

Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

#Region " Windows フォーム デザイナで生成されたコード "



#End Region

#Region " ローカル関数 "

    ''' <summary>
    ''' Writes the two header lines; the dates start in column 7 on both, because five empty cells
    ''' plus 曜日 take up the same six columns as the six header names on the second line.
    ''' </summary>
    Private Sub subヘッダー行出力()
        Dim strOUT As String
        Dim intLp日付 As Integer
        Dim intLp店 As Integer


        strOUT = ""
        ' ダミー行
        strOUT &= ",,,,,"
        ' 日付行
        strOUT &= "曜日"
        ' Index 0 of the date array is skipped, so each day column holds the weekday of entries 1
        ' to Length-1.
        For intLp日付 = 1 To mdtmDailyDate.Length - 1
            strOUT &= ","
            strOUT &= Format(mdtmDailyDate(intLp日付), "ddd")
        Next
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

        ' These six names sit over the detail row's 品番, the three item-description columns, 開始日
        ' and 仕入数.
        strOUT = gudt帳票ヘッダー項目Data(1).mstrHeaderNm1.Trim & "," & _
                 gudt帳票ヘッダー項目Data(1).mstrHeaderNm2.Trim & "," & _
                 gudt帳票ヘッダー項目Data(1).mstrHeaderNm3.Trim & "," & _
                 gudt帳票ヘッダー項目Data(1).mstrHeaderNm4.Trim & "," & _
                 gudt帳票ヘッダー項目Data(1).mstrHeaderNm5.Trim & "," & _
                 gudt帳票ヘッダー項目Data(1).mstrHeaderNm6.Trim
        For intLp日付 = 1 To mdtmDailyDate.Length - 1
            strOUT &= ","
            strOUT &= Format(mdtmDailyDate(intLp日付), "MM月dd日")
        Next
        ' The eight names from entry 2 are written in the order 1,7,2,3,4,8,5,6 so they line up
        ' with the eight detail columns that follow the days: sales total, sales, 値引日, markdown
        ' rate, sell-through rate, daily average, the stock-days figure and total stock.
        strOUT &= "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm1.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm7.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm2.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm3.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm4.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm8.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm5.Trim & "," & _
                  gudt帳票ヘッダー項目Data(2).mstrHeaderNm6.Trim
        ' One column per store name, over the per-store stock cells at the end of each detail row.
        For intLp店 = 1 To mstrTenpoNM.Length - 1
            strOUT &= ","
            strOUT &= mstrTenpoNM(intLp店)
        Next
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

    End Sub

    ''' <summary>
    ''' Writes one item's detail row from the values already loaded into mudtHeaderItems,
    ''' mudtAllTenpo, mudtDaily and mudtTenpo; cells with no value are left empty rather than set to
    ''' zero, so the column count stays fixed.
    ''' </summary>
    Private Sub sub明細行出力()
        Dim strOUT As String
        Dim intLp日付 As Integer
        Dim intLp店 As Integer
        Dim decWork As Decimal
        Dim dtmDATE_F As Date
        Dim dtmDATE_T As Date
        Dim intKikan As Integer

        strOUT = ""
        decWork = 0
        intKikan = 0
        strOUT &= mudtHeaderItems.strHINBAN '品番
        ' Both branches add exactly three cells, with 品名 plus two empty cells in the product-name
        ' case, so 開始日 always stays in column 5.
        If gudt検索条件.bln商品コード単位 = True Then
            strOUT &= "," & mudtHeaderItems.strJAN_NM '規格
            strOUT &= "," & mudtHeaderItems.strCOLOR '色
            strOUT &= "," & mudtHeaderItems.strSSIZE 'サイズ
        Else
            strOUT &= "," & mudtHeaderItems.strHINBAN_NM '品名
            strOUT &= ",,"
        End If
        strOUT &= "," & mudtHeaderItems.strSSDATE  ' 開始日

        strOUT &= ","
        ' 仕入数 is the sum of received, transferred and loss quantities, and it is written only when
        ' the item has a start date; otherwise the cell is empty.
        If mudtHeaderItems.strSSDATE <> "" Then
            strOUT &= mudtAllTenpo.decSIR_KOSU + mudtAllTenpo.decIDO_KOSU + mudtAllTenpo.decLOS_KOSU '仕入数
        End If

        ' The day cells line up under the header only when mudtDaily has the same length as
        ' mdtmDailyDate, since each loop starts at 1 and ends at Length-1.
        For intLp日付 = 1 To mudtDaily.Length - 1
            strOUT &= ","
            strOUT &= mudtDaily(intLp日付).decURI_D_KOSU
        Next

        strOUT &= ","
        strOUT &= mudtAllTenpo.decURI_D_KOSU
        strOUT &= ","
        If mudtHeaderItems.strSSDATE <> "" Then
            strOUT &= mudtAllTenpo.decURI_KOSU
        End If

        strOUT &= "," & mudtHeaderItems.strBHDATE ' 値引日

        strOUT &= ","
        ' The markdown rate needs both a markdown date and a nonzero denominator; for example, 30
        ' sold at markdown against 20+5+5 received gives 30*100/30 = 100, written as 100.0000%.
        If (mudtHeaderItems.strBHDATE <> "") AndAlso ((mudtAllTenpo.decSIR_BH_KOSU + mudtAllTenpo.decIDO_BH_KOSU + mudtAllTenpo.decBLS_KOSU) <> 0) Then
            decWork = mudtAllTenpo.decURI_BH_KOSU * 100 / (mudtAllTenpo.decSIR_BH_KOSU + mudtAllTenpo.decIDO_BH_KOSU + mudtAllTenpo.decBLS_KOSU)
            With gobj共通4Out5in
                .mdecInData = decWork
                .mintInType = 1
                .mintInKETA = 4
                .sub4Out5In()
                strOUT = strOUT & Format(.mdecOutData, "0.0000") & "%" ' 値引きコス率
            End With
        End If

        strOUT &= ","
        ' The sell-through rate uses the same denominator as 仕入数; 45 sold from 60 received gives
        ' 75, written as 75.0000% after passing through the shared rounding object with four
        ' digits.
        If mudtHeaderItems.strSSDATE <> "" AndAlso ((mudtAllTenpo.decSIR_KOSU + mudtAllTenpo.decIDO_KOSU + mudtAllTenpo.decLOS_KOSU) <> 0) Then
            decWork = mudtAllTenpo.decURI_KOSU * 100 / (mudtAllTenpo.decSIR_KOSU + mudtAllTenpo.decIDO_KOSU + mudtAllTenpo.decLOS_KOSU)
            With gobj共通4Out5in
                .mdecInData = decWork
                .mintInType = 1
                .mintInKETA = 4
                .sub4Out5In()
                strOUT = strOUT & Format(.mdecOutData, "0.0000") & "%" ' 売上消化率
            End With
        End If

        dtmDATE_F = CDate(Format(gudt検索条件.int売上期間F, "0000/00/00"))
        dtmDATE_T = CDate(Format(gudt検索条件.int売上期間T, "0000/00/00"))
        ' The sales period is held as integers that are formatted as yyyy/mm/dd text and parsed
        ' back into dates; DateDiff counts the days between them and adding 1 makes the count
        ' inclusive, so a period of seven calendar days gives 7.
        intKikan = DateDiff(DateInterval.Day, dtmDATE_F, dtmDATE_T, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1

        strOUT &= ","
        If intKikan <> 0 Then
            ' Daily average sales over the inclusive period, for example 21 sold over 7 days gives
            ' 3, written as 3.00000.
            decWork = mudtAllTenpo.decURI_D_KOSU / intKikan ' 日平均売上
            With gobj共通4Out5in
                .mdecInData = decWork
                .mintInType = 1
                .mintInKETA = 5
                .sub4Out5In()
                strOUT = strOUT & Format(.mdecOutData, "0.00000")
            End With
        End If

        ' The same inclusive day count as above is computed again for the stock-days figure.
        dtmDATE_F = CDate(Format(gudt検索条件.int売上期間F, "0000/00/00"))
        dtmDATE_T = CDate(Format(gudt検索条件.int売上期間T, "0000/00/00"))
        intKikan = DateDiff(DateInterval.Day, dtmDATE_F, dtmDATE_T, Microsoft.VisualBasic.FirstDayOfWeek.Sunday, Microsoft.VisualBasic.FirstWeekOfYear.Jan1) + 1

        strOUT &= ","
        ' For a Decimal, Nothing is the zero default, so either test leaves the cell empty when
        ' nothing was sold and the division is skipped.
        If mudtAllTenpo.decURI_D_KOSU = Nothing Then
            ' 何もしない
        ElseIf mudtAllTenpo.decURI_D_KOSU = 0 Then
            ' 何もしない
        Else
            ' Stock divided by sales and multiplied by the period length gives how many days the
            ' stock would last at the period's sales pace; for example, 30 in stock with 21 sold
            ' over 7 days gives 10, written as 10.0.
            decWork = mudtAllTenpo.decZAI_KOSU / mudtAllTenpo.decURI_D_KOSU * intKikan  'WオーバJ
            With gobj共通4Out5in
                .mdecInData = decWork
                .mintInType = 1
                .mintInKETA = 1
                .sub4Out5In()
                strOUT = strOUT & Format(.mdecOutData, "0.0")
            End With
        End If

        ' The total stock cell always gets a value, even when it is zero, and the per-store stock
        ' cells follow in the same order as the store names in the header.
        strOUT &= "," & mudtAllTenpo.decZAI_KOSU

        For intLp店 = 1 To mudtTenpo.Length - 1
            strOUT &= ","
            With mudtTenpo(intLp店)
                strOUT &= .decZAI_KOSU  '在庫数
            End With
        Next
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

    End Sub

    ''' <summary>
    ''' Writes four total lines in a fixed order: quantities, リアル amounts, ダイレクト amounts and the
    ''' difference between the two channels, each labelled from entry 3 of the header data.
    ''' </summary>
    Private Sub sub合計行出力()
        Dim strOUT As String
        Dim intLp日付 As Integer
        Dim intLp店 As Integer

        strOUT = ""
        ' ダミー行
        strOUT &= ",,,,"
        ' 実績
        strOUT &= gudt帳票ヘッダー項目Data(3).mstrHeaderNm1.Trim
        ' Four empty cells put the label in column 5, under 開始日, so this sum falls in the 仕入数
        ' column just like on the detail rows.
        strOUT &= "," & mudtAllTenpoTateKei.decSIR_KOSU + mudtAllTenpoTateKei.decIDO_KOSU + mudtAllTenpoTateKei.decLOS_KOSU '仕入数
        For intLp日付 = 1 To mudtDailyTateKei.Length - 1
            strOUT &= ","
            strOUT &= mudtDailyTateKei(intLp日付).decURI_D_KOSU
        Next
        strOUT &= "," & mudtAllTenpoTateKei.decURI_D_KOSU
        strOUT &= "," & mudtAllTenpoTateKei.decURI_KOSU
        ' The six commas leave the five rate and average columns empty and put the stock total in
        ' the eighth column after the days, the same place as on the detail rows.
        strOUT &= ",,,,,,"
        strOUT &= mudtAllTenpoTateKei.decZAI_KOSU

        For intLp店 = 1 To mudtTenpoTateKei.Length - 1
            strOUT &= ","
            With mudtTenpoTateKei(intLp店)
                strOUT &= .decZAI_KOSU  '在庫数
            End With
        Next
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

        ' リアル
        strOUT = ",,,,"
        ' The リアル line repeats the layout of the quantity line but reads the UKEI fields.
        strOUT &= gudt帳票ヘッダー項目Data(3).mstrHeaderNm2.Trim
        strOUT &= "," & mudtAllTenpoTateKei.decSIR_UKEI + mudtAllTenpoTateKei.decIDO_UKEI + mudtAllTenpoTateKei.decLOS_UKEI '仕入数
        For intLp日付 = 1 To mudtDailyTateKei.Length - 1
            strOUT &= ","
            strOUT &= mudtDailyTateKei(intLp日付).decURI_D_UKEI
        Next
        strOUT &= "," & mudtAllTenpoTateKei.decURI_D_UKEI
        strOUT &= "," & mudtAllTenpoTateKei.decURI_UKEI
        strOUT &= ",,,,,,"
        strOUT &= mudtAllTenpoTateKei.decZAI_UKEI

        For intLp店 = 1 To mudtTenpoTateKei.Length - 1
            strOUT &= ","
            With mudtTenpoTateKei(intLp店)
                strOUT &= .decZAI_UKEI  '在庫数
            End With
        Next
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

        ' ダイレクト
        strOUT = ",,,,"
        ' The ダイレクト line uses the DKEI fields in the same positions.
        strOUT &= gudt帳票ヘッダー項目Data(3).mstrHeaderNm3.Trim
        strOUT &= "," & mudtAllTenpoTateKei.decSIR_DKEI + mudtAllTenpoTateKei.decIDO_DKEI + mudtAllTenpoTateKei.decLOS_DKEI '仕入数
        For intLp日付 = 1 To mudtDailyTateKei.Length - 1
            strOUT &= ","
            strOUT &= mudtDailyTateKei(intLp日付).decURI_D_DKEI
        Next
        strOUT &= "," & mudtAllTenpoTateKei.decURI_D_DKEI
        strOUT &= "," & mudtAllTenpoTateKei.decURI_DKEI
        strOUT &= ",,,,,,"
        strOUT &= mudtAllTenpoTateKei.decZAI_DKEI
        For intLp店 = 1 To mudtTenpoTateKei.Length - 1
            strOUT &= ","
            With mudtTenpoTateKei(intLp店)
                strOUT &= .decZAI_DKEI  '在庫数
            End With
        Next
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

        ' ﾘｱﾙ-ﾀﾞｲﾚｸﾄ
        strOUT = ",,,,"
        strOUT &= gudt帳票ヘッダー項目Data(3).mstrHeaderNm4.Trim
        ' This extra comma leaves the 仕入数 cell empty on the difference line.
        strOUT &= ","
        ' The difference line ends after its sales totals and has no stock or store cells, so it
        ' is shorter than the other total lines.
        For intLp日付 = 1 To mudtDailyTateKei.Length - 1
            strOUT &= ","
            With mudtDailyTateKei(intLp日付)
                strOUT &= .decURI_D_URKEI - .decURI_D_DKEI
            End With
        Next
        ' Arithmetic binds tighter than &, so the difference is computed as a number before it is
        ' joined to the comma; the same holds for the 仕入数 sums of the rows above.
        strOUT &= "," & mudtAllTenpoTateKei.decURI_D_URKEI - mudtAllTenpoTateKei.decURI_D_DKEI
        strOUT &= "," & mudtAllTenpoTateKei.decURI_URKEI - mudtAllTenpoTateKei.decURI_DKEI
        gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strOUT)

    End Sub

    ''' <summary>
    ''' Reads a named column as text, returning an empty string for a database null; an unknown
    ''' column name raises an error from the DataRow indexer.
    ''' </summary>
    Private Function fncRowValStr(ByVal rowData As DataRow, ByVal strName As String) As String
        If IsDBNull(rowData(strName)) = True Then
            Return ("")
        Else
            Return (rowData(strName))
        End If
    End Function

    ''' <summary>
    ''' A database null gives 0; any other value goes through the implicit conversion that Option
    ''' Strict Off allows, which throws when the value cannot be converted to the target type.
    ''' </summary>
    Private Function fncRowValInt(ByVal rowData As DataRow, ByVal strName As String) As Integer
        If IsDBNull(rowData(strName)) = True Then
            Return (0)
        Else
            Return (rowData(strName))
        End If
    End Function

    Private Function fncRowValLng(ByVal rowData As DataRow, ByVal strName As String) As Long
        If IsDBNull(rowData(strName)) = True Then
            Return (0)
        Else
            Return (rowData(strName))
        End If
    End Function

    Private Function fncRowValDec(ByVal rowData As DataRow, ByVal strName As String) As Decimal
        If IsDBNull(rowData(strName)) = True Then
            Return (0)
        Else
            Return (rowData(strName))
        End If
    End Function
#End Region


#Region " 発生イベント "

    ''' <summary>
    ''' Homeキー押下時のマスタ検索
    ''' </summary>
    Private Sub subHome_Key_Down(ByVal intTag As Integer)
        Dim intFunc As Integer      '呼出機能
        Dim intChk As Integer       'Chk End
        Dim frmTo As frmMASTER_GET.mfrmMASTER_GET


        ' The lookup type comes from the field's Home setting, and the code, name and success flag
        ' are cleared first so that a cancelled lookup leaves them empty.
        intFunc = gudt項目Data(intTag).mintHome
        mstrCd = ""
        mstrNm = ""
        mintHomeFlag = 0
        intChk = 0

        ' frmTo refers to the shared gFrmMs_Get instance, so any input condition that is not reset
        ' here carries over from the last lookup.
        frmTo = gFrmMs_Get
        '   個別項目設定
        Select Case intFunc
            ' For these lookup types the condition-1 settings are left as they are, so a condition
            ' set earlier on the shared form still applies.
            Case 4, 10, 18, 20, 28
                If gudt項目Data(1).mintFlag = 1 Then
                End If
                intChk = 1
            Case Else
                With frmTo
                    .mblnInCond1_Flag = False
                    .mstrInCond1_Name = ""
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 0
                End With
                intChk = 1
        End Select

        ' Both branches set intChk, so every function code opens the lookup dialog.
        If intChk = 1 Then
            With frmTo
                .mblnInCond2_Flag = False
                .mstrInCond2_Name = ""
                .mlngInCond2_From = 0
                .mlngInCond2_To = 0
                .mintInMaster = intFunc
                .mintInKaisya = gintIni会社
            End With
            ' This flag is set before the dialog opens, whatever the outcome of the lookup turns
            ' out to be.
            mblnChk_Cancel = True    ' Cancelにより後処理ON

            ' The dialog is made taller when condition 1 is active, to give room for the condition
            ' fields.
            If frmTo.mblnInCond1_Flag = True Then
                frmTo.Height = 500
                If frmTo.mblnInCond2_Flag = True Then
                    frmTo.Height = 525
                End If
            End If

            frmTo.ShowDialog()
            ' On a successful selection the code is formatted by master type, the name is taken
            ' from the shared form, and focus moves to the next control; a selection for a type
            ' not listed here sets the flag but leaves the code and name empty.
            If frmTo.mblnOutFlag = True Then
                mintHomeFlag = 1
                Select Case frmTo.mintInMaster
                    Case 3  '   倉庫マスタ
                        ' These patterns print at least one digit and add no padding, so 0 becomes
                        ' "0" and 123 becomes "123".
                        mstrCd = Format(frmTo.mlngOutCD, "####0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 4  '   部門マスタ
                        mstrCd = Format(frmTo.mlngOutCD, "###0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 5  '   取引先マスタ
                        mstrCd = Format(frmTo.mlngOutCD, "###0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 6    '   地区マスタ
                        mstrCd = Format(frmTo.mlngOutCD, "###0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 7  '   メーカーマスタ
                        mstrCd = Format(frmTo.mlngOutCD, "###0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 8  '   商品マスタ
                        mstrCd = Format(frmTo.mlngOutCD, "#####0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 9  '   品番マスタ
                        mstrCd = Format(frmTo.mlngOutCD, "########0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 10 '   売上伝票
                        mstrCd = Format(frmTo.mlngOutCD, "############0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 14 '   倉庫
                        mstrCd = Format(frmTo.mlngOutCD, "####0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                    Case 23 '   運送会社
                        mstrCd = Format(frmTo.mlngOutCD, "###0")
                        mstrNm = gFrmMs_Get.mstrOutNM
                        SelectNextControl(ActiveControl, True, True, True, True)
                End Select
            Else
                ' If the dialog is cancelled from the field with tag 0, control passes to the
                ' function-key handler.
                If intTag = 0 Then
                    Call subFkey_Function()
                End If
            End If
        End If

        ' Only the local reference is released; the shared form is still held in gFrmMs_Get for
        ' the next lookup.
        frmTo = Nothing

    End Sub

#End Region

#Region " 初期処理 "

    ''' <summary>
    ''' Resets the header panel and then fills slots 0 to 9 with the title, name, version and the
    ''' store, terminal and staff labels and numbers; slot 11 gets the printer only when one is
    ''' configured, and slot 10 is not set here.
    ''' </summary>
    Private Sub subInit_HeadPanel()

        With CntHP
            .mcntHP_Init()
            .mcntHP_NAME(0) = gHeaderTitle
            .mcntHP_NAME(1) = gstrName
            .mcntHP_NAME(2) = gstrVER
            .mcntHP_NAME(3) = "店舗番号:"
            .mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .mcntHP_NAME(5) = "端末番号:"
            .mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .mcntHP_NAME(7) = "担当者:"
            .mcntHP_NAME(8) = Format(glngIni担当者, "####0")
            .mcntHP_NAME(9) = gFnc担当名称取得(glngIni担当者)
            If Len(mXml画面定義.Xmlプリンター.Trim) > 0 Then
                .mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If
        End With

    End Sub

    ''' <summary>
    ''' Sets up the function-key panel and copies each key's enabled state into blnFkeyUse, which
    ''' therefore needs an upper bound of at least 24.
    ''' </summary>
    Private Sub subInit_FuncPanel(ByRef blnFkeyUse() As Boolean)
        Dim intCNT As Integer

        With CntFP
            .mcntFP_Init()

            ' Slots 13 and above are the left-side keys at 12 plus the key number, so 左F5 is slot
            ' 17; of the slots set here, only 0, 1 and 17 are enabled.
            .mcntFPintF_FUNC(0) = True
            .mcntFPintF_FUNC(1) = True
            ' F1 終了
            .mcntFPstrL_NAME(1) = "F1"
            .mcntFPstrB_NAME(1) = "終了"
            .mcntFPcolBColor(1) = Color.LightCoral
            .mcntFPcolFColor(1) = Color.Black

            ' F3 中止(赤)
            .mcntFPintF_FUNC(3) = False
            .mcntFPstrL_NAME(3) = "F3"
            .mcntFPstrB_NAME(3) = "中止"
            .mcntFPcolBColor(3) = Color.LightPink
            .mcntFPcolFColor(3) = Color.Red

            ' F5 表示
            .mcntFPintF_FUNC(5) = False
            .mcntFPstrL_NAME(5) = "F5"
            .mcntFPstrB_NAME(5) = "表示"
            .mcntFPcolBColor(5) = gcolB表示
            .mcntFPcolFColor(5) = gcolF表示

            ' F6 印刷
            .mcntFPintF_FUNC(6) = False
            .mcntFPstrL_NAME(6) = "F6"
            .mcntFPstrB_NAME(6) = "即印字"
            .mcntFPcolBColor(6) = gcolB即印字
            .mcntFPcolFColor(6) = gcolF即印字

            ' F7 PDF
            .mcntFPintF_FUNC(7) = False
            .mcntFPstrL_NAME(7) = "F7"
            .mcntFPstrB_NAME(7) = "ＰＤＦ"
            .mcntFPcolBColor(7) = gcolBＰＤＦ
            .mcntFPcolFColor(7) = gcolFＰＤＦ

            ' F8 CSV
            .mcntFPintF_FUNC(8) = False
            .mcntFPstrL_NAME(8) = "F8"
            .mcntFPstrB_NAME(8) = "ＣＳＶ"
            .mcntFPcolBColor(8) = gcolBＣＳＶ
            .mcntFPcolFColor(8) = gcolFＣＳＶ

            ' F11 検索
            .mcntFPintF_FUNC(11) = False
            .mcntFPstrL_NAME(11) = "F11"
            .mcntFPstrB_NAME(11) = "検索"
            .mcntFPcolBColor(11) = Color.LightGray
            .mcntFPcolFColor(11) = Color.Black

            ' F12 実行
            .mcntFPintF_FUNC(12) = False
            .mcntFPstrL_NAME(12) = "F12"
            .mcntFPstrB_NAME(12) = "実行"
            .mcntFPcolBColor(12) = Color.White
            .mcntFPcolFColor(12) = Color.Black

            ' 左F1
            .mcntFPintF_FUNC(13) = False
            .mcntFPstrL_NAME(13) = "F1 "
            .mcntFPstrB_NAME(13) = "担当者"
            .mcntFPcolBColor(13) = Color.LightGray
            .mcntFPcolFColor(13) = Color.Black

            ' 左F3
            .mcntFPintF_FUNC(15) = False
            .mcntFPstrL_NAME(15) = "F3 "
            .mcntFPstrB_NAME(15) = "印刷ｸﾘｱ"
            .mcntFPcolBColor(15) = Color.LightPink
            .mcntFPcolFColor(15) = Color.Red

            ' 左F5
            .mcntFPintF_FUNC(17) = True
            .mcntFPstrL_NAME(17) = "F5 "
            .mcntFPstrB_NAME(17) = "設定"
            .mcntFPcolBColor(17) = Color.LightGray
            .mcntFPcolFColor(17) = Color.Black

            ' Slot 0 is not copied, and slots that are not set above keep whatever state
            ' mcntFP_Init gave them.
            For intCNT = 1 To 24
                blnFkeyUse(intCNT) = .mcntFPintF_FUNC(intCNT)
            Next

        End With

    End Sub

#End Region

End Class
