' Runs the selection buttons on the form and declares the structures used for saved settings,
' headers and record totals. Master search fills the shared gFrmMs_Get dialog, shows it modally
' and reads back a code and name. Product number and store selection seed their dialogs from the
' global gudt検索条件. On OK they rebuild its comma-joined code lists, name lists and selection
' counts. gudt項目Data supplies the item flags and names, and mblnChk_Cancel is True only while the
' master dialog is open.
Option Strict Off
Option Explicit On

Partial Public Class frmMT2540
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the chosen code, or -1 when the dialog is closed without an OK (mblnOutFlag False);
    ''' in that case the label is left unchanged and focus is not moved.
    ''' </summary>
    Private Function fnc検索ByMasterGet(ByVal intMaster As Integer, Optional ByVal lblNM As Label = Nothing) As Long
        '********************************************************************************
        '機能：マスター検索ボタン処理
        '   引数：
        '      引数1：intMaster->マスター種別
        '      引数2：lblNM->表示するラベル
        '   戻値:マスタ選択コード (選択されない場合は-1)
        '********************************************************************************
        fnc検索ByMasterGet = -1

        ' gFrmMs_Get is one shared instance, so both search conditions are reset on each call so
        ' that ranges from an earlier call do not carry over.
        With gFrmMs_Get
            .mblnInCond1_Flag = False
            .mstrInCond1_Name = ""
            .mlngInCond1_From = 0
            .mlngInCond1_To = 0
            .mblnInCond2_Flag = False        '検索条件2のチェック
            .mstrInCond2_Name = ""
            .mlngInCond2_From = 0
            .mlngInCond2_To = 0
            ''マスター種別
            If intMaster < 0 Then
                ' Only the dialog gets the unsigned kind, while the signed intMaster is kept for
                ' the focus check below; for example -14 opens kind 14 but is treated differently
                ' from 14 after OK.
                .mintInMaster = intMaster * -1
            Else
                .mintInMaster = intMaster
            End If
            .mintInKaisya = gintIni会社

            '区分コード 20051013 ここから
            Select Case .mintInMaster
                ' Only kinds 3 and 5 turn on condition 1, with ranges 0 to 999 and 0 to 9999;
                ' every other kind opens with no condition.
                Case 3
                    .mblnInCond1_Flag = True
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 999       '売変部門マスの上限を999にする。
                Case 5
                    .mblnInCond1_Flag = True
                    .mlngInCond1_From = 0
                    .mlngInCond1_To = 9999      '上限桁数を拡張する 20051013
            End Select
            '区分コード 20051013 ここまで

            If .mblnInCond1_Flag = True Then
                ' The dialog is made taller only when a condition is on: 500 for condition 1, and
                ' 525 when condition 2 is also on.
                .Height = 500
                If .mblnInCond2_Flag = True Then
                    .Height = 525
                End If
            End If

        End With

        ' The flag is True only for the time the modal dialog is open and is set back to False as
        ' soon as ShowDialog returns.
        mblnChk_Cancel = True   'キャンセルボタンはＯＫ

        gFrmMs_Get.ShowDialog()

        mblnChk_Cancel = False

        With gFrmMs_Get
            If .mblnOutFlag = True Then
                'マスター　Chk
                Select Case intMaster
                    ' This matches the signed argument, so -14 and 5 leave focus where it is; any
                    ' other value, including 14, moves focus to the next tab stop, with
                    ' wrap-around.
                    Case -14, 5
                        '処理しない
                    Case Else
                        Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                End Select

                fnc検索ByMasterGet = .mlngOutCD
                ' The label is optional, and the name is written with trailing blanks removed.
                If lblNM Is Nothing = False Then
                    lblNM.Text = .mstrOutNM.TrimEnd()
                End If
            End If
        End With
    End Function

    ''' <summary>
    ''' Does nothing unless item 16's flag is 10 or 11; otherwise it opens a new dialog each time
    ''' and disposes it afterwards.
    ''' </summary>
    Public Sub Sub品番自由選択()
        '********************************************************************************
        '機能：品番自由選択ボタン処理
        '********************************************************************************
        Dim strHinban_CD As String
        Dim strHinban_NM As String
        Dim intCount As Integer

        '2009/05/14 サイズがグルーピングされる場合追加
        If gudt項目Data(16).mintFlag = 10 Or gudt項目Data(16).mintFlag = 11 Then

            Dim objFrm品番選択 As New mFrm品番選択()

            With objFrm品番選択
                ' Removes "*" and ":" from the item name for the dialog caption, so a name such as
                ' "品番*:" becomes "品番".
                .mstr名称 = Replace(Replace(gudt項目Data(16).mstrName, "*", ""), ":", "")
                .mintBumon_Max = gudt検索条件.intHinban_Max
                .mintGroup_Max = gudt検索条件.intGroup_Max

                ' The selection arrays from the last OK are passed in so that the dialog opens
                ' with the earlier choices; after a new OK they are copied back.
                .mudtBUMON_SET = gudt検索条件.udtBUMON_SET
                .mudtGROUP_SET = gudt検索条件.udtGROUP_SET
                ' Maker and department lists narrow the dialog only when their selection counts
                ' are nonzero; otherwise an empty list is passed.
                If gudt検索条件.intmaker_Sel <> 0 Then
                    .mstrMakerList = gudt検索条件.strMAKER_CD
                Else
                    .mstrMakerList = ""
                End If
                If gudt検索条件.intBumon_Sel <> 0 Then
                    .mstrBumonList = gudt検索条件.strBUMON_CD
                Else
                    .mstrBumonList = ""
                End If


                .ShowDialog()

                If .mblnOutFlag = True Then
                    'OKクリックの場合
                    strHinban_CD = ""
                    strHinban_NM = ""
                    ' The count is reset and then recounted from the flags, so it always matches
                    ' the rebuilt strings.
                    gudt検索条件.intHinban_Sel = 0

                    ' This walks the first mintBumon_Max entries; with zero entries or none
                    ' flagged, both strings stay empty and the count is 0.
                    For intCount = 0 To .mintBumon_Max - 1
                        If .mudtBUMON_SET(intCount).blnBSEL = True Then
                            If strHinban_CD <> "" Then
                                strHinban_CD = strHinban_CD & ","
                                strHinban_NM = strHinban_NM & ","
                            End If
                            ' Codes are upper-cased, wrapped in single quotes and comma-joined,
                            ' and names are trimmed; two picks give 'A1','B2' with names N1,N2.
                            strHinban_CD = strHinban_CD & "'" & .mudtBUMON_SET(intCount).strCd.ToUpper & "'"
                            strHinban_NM = strHinban_NM & .mudtBUMON_SET(intCount).strBNM.Trim
                            gudt検索条件.intHinban_Sel = gudt検索条件.intHinban_Sel + 1
                        End If
                    Next intCount

                    gudt検索条件.strHINBAN_CD = strHinban_CD
                    gudt検索条件.strHINBAN_NM = strHinban_NM
                    gudt検索条件.intHinban_Max = .mintBumon_Max
                    gudt検索条件.intGroup_Max = .mintGroup_Max
                    gudt検索条件.udtBUMON_SET = .mudtBUMON_SET
                    gudt検索条件.udtGROUP_SET = .mudtGROUP_SET

                End If


            End With
            ' Dispose runs after the With block, so the results are already copied into gudt検索条件.
            objFrm品番選択.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Uses the shared gFrm店舗選択 without disposing it, so its selection array stays in that form
    ''' between calls and is not copied into gudt検索条件.
    ''' </summary>
    Public Sub Sub店舗自由選択()
        '********************************************************************************
        '機能：店舗自由選択ボタン処理
        '********************************************************************************
        Dim strTenpo_CD As String
        Dim strTenpo_NM As String
        Dim intCount As Integer

        With gFrm店舗選択
            .gobjcommDB = gobjCommDB
            .mint店舗選択 = gudt項目Data(1).mintFlag
            .mstr名称 = Replace(Replace(gudt項目Data(1).mstrName, "*", ""), ":", "")
            ' CInt throws an OverflowException if the item's initial range lies outside the
            ' Integer range.
            .mintTenpo_S = CInt(gudt項目Data(1).mlngInitFrom)
            .mintTenpo_E = CInt(gudt項目Data(1).mlngInitTo)
            .mintTenpo_Max = gudt検索条件.intTenpo_Max
            .gobjcommDB.mbln起動終了No_Log = True

            .ShowDialog()

            If .mblnOutFlag = True Then
                'OKクリックの場合
                strTenpo_CD = ""
                strTenpo_NM = ""
                ' The count is rebuilt from the selected flags, the same way as in the product
                ' number selection.
                gudt検索条件.intTenpo_Sel = 0

                For intCount = 0 To .mintTenpo_Max - 1
                    If .mudtTENPO_SET(intCount).blnTSEL = True Then
                        If strTenpo_CD <> "" Then
                            strTenpo_CD = strTenpo_CD & ","
                            strTenpo_NM = strTenpo_NM & ","
                        End If
                        ' Store codes are unquoted numbers; "####0" drops leading zeros but keeps
                        ' one digit, so 7 gives "7" and 0 gives "0".
                        strTenpo_CD = strTenpo_CD & Format(.mudtTENPO_SET(intCount).intCd, "####0")
                        strTenpo_NM = strTenpo_NM & .mudtTENPO_SET(intCount).strTNM.Trim
                        gudt検索条件.intTenpo_Sel = gudt検索条件.intTenpo_Sel + 1
                    End If
                Next intCount

                ' Code and name strings are stored even when empty, which clears any earlier store
                ' selection after an OK with nothing picked.
                gudt検索条件.strTENPO_CD = strTenpo_CD
                gudt検索条件.strTENPO_NM = strTenpo_NM
                gudt検索条件.intTenpo_Max = .mintTenpo_Max

            End If


        End With
    End Sub

    Public Sub Sub店舗１自由選択()
        '********************************************************************************
        '機能：店舗１自由選択ボタン処理
        '********************************************************************************


    End Sub

    ''' <summary>
    ''' XML情報保存用
    ''' </summary>
    ''' <remarks></remarks>
    Structure XmlData
        ''' <summary>
        ''' Each field is held as a String, whatever kind of screen value it saves.
        ''' </summary>
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String
        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String
        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xml年月日５ As String
        Dim Xml店舗１ As String
        Dim Xmlテンダー As String
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        Dim Xmlプリンター As String
    End Structure

    'ヘッダ－設定用
    Private Structure udtHeaderItems_Def

        ''' <summary>
        ''' All header values are held as text, including the two date fields.
        ''' </summary>
        Dim strHINBAN As String
        Dim strHINBAN_NM As String
        Dim strJAN_NM As String
        Dim strCOLOR As String
        Dim strSSIZE As String
        Dim strSSDATE As String
        Dim strBHDATE As String

    End Structure

    ''' <summary>
    ''' The amounts are kept in Decimal, so sums of quantities and prices stay exact in base ten;
    ''' the two dates are Integers.
    ''' </summary>
    Private Structure udtRecData_Def
        Dim intSSDATE As Integer
        Dim intBHDATE As Integer
        Dim decSIR_KOSU As Decimal
        Dim decSIR_DKEI As Decimal
        Dim decSIR_UKEI As Decimal
        Dim decSIR_BH_KOSU As Decimal
        Dim decSIR_BH_DKEI As Decimal
        Dim decSIR_BH_UKEI As Decimal
        Dim decSIR_KIKAN_KOSU As Decimal
        Dim decSIR_KIKAN_DKEI As Decimal
        Dim decSIR_KIKAN_UKEI As Decimal
        Dim decIDO_KOSU As Decimal
        Dim decIDO_DKEI As Decimal
        Dim decIDO_UKEI As Decimal
        Dim decIDO_BH_KOSU As Decimal
        Dim decIDO_BH_DKEI As Decimal
        Dim decIDO_BH_UKEI As Decimal
        Dim decIDO_KIKAN_KOSU As Decimal
        Dim decIDO_KIKAN_DKEI As Decimal
        Dim decIDO_KIKAN_UKEI As Decimal
        Dim decURI_KOSU As Decimal
        Dim decURI_DKEI As Decimal
        Dim decURI_UKEI As Decimal
        Dim decURI_URKEI As Decimal
        Dim decURI_BH_KOSU As Decimal
        Dim decURI_BH_DKEI As Decimal
        Dim decURI_BH_UKEI As Decimal
        Dim decURI_KIKAN_KOSU As Decimal
        Dim decURI_KIKAN_DKEI As Decimal
        Dim decURI_KIKAN_UKEI As Decimal
        Dim decURI_KIKAN_URKEI As Decimal
        Dim decZAI_KOSU As Decimal
        Dim decZAI_DKEI As Decimal
        Dim decZAI_UKEI As Decimal
        Dim decBHZ_KOSU As Decimal
        Dim decBHZ_DKEI As Decimal
        Dim decBHZ_UKEI As Decimal
        Dim decBLS_KOSU As Decimal
        Dim decBLS_DKEI As Decimal
        Dim decBLS_UKEI As Decimal
        Dim decLOS_KOSU As Decimal
        Dim decLOS_DKEI As Decimal
        Dim decLOS_UKEI As Decimal

        ''' <summary>
        ''' This last group has four amounts, like the URI group above, rather than the three used
        ''' by most groups.
        ''' </summary>
        Dim decURI_D_KOSU As Decimal
        Dim decURI_D_DKEI As Decimal
        Dim decURI_D_UKEI As Decimal
        Dim decURI_D_URKEI As Decimal
    End Structure

End Class
