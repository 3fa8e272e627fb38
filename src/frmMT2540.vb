' Loads this form's screen definition from an XML file. If the file is missing, it first writes a
' default definition, then unpacks it. Each definition field is one comma-delimited string. It is
' split and handed to a converter that fills a fixed slot in the shared arrays gudt項目Data,
' gudtCommandData and gudt帳票ヘッダー項目Data, and the printer name goes to gstrPrinterNm. The steps must
' run in order: subXml_画面定義_Read sets the file path and fills mXml画面定義, and only then does
' subXml_to_項目Data unpack it.
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic
Imports System.Xml.Serialization
Imports System.Text
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.Marshal
Imports System.IO
Imports System.Data.OracleClient

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmMT2540
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Designer container for components that need disposal along with the form.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    Friend WithEvents txt売上期間F As NnsTextBox.NnsTextBox
    Friend WithEvents lbl売上期間 As System.Windows.Forms.Label
    Friend WithEvents lbl選択件数_品番 As System.Windows.Forms.Label
    Friend WithEvents lbl品番 As System.Windows.Forms.Label
    Friend WithEvents lbl選択件数_店舗 As System.Windows.Forms.Label
    Friend WithEvents lbl店舗 As System.Windows.Forms.Label
    Friend WithEvents txt売上期間T As NnsTextBox.NnsTextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents rbn_在庫なし As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_在庫あり As System.Windows.Forms.RadioButton
    Friend WithEvents rbn_すべて As System.Windows.Forms.RadioButton
    Friend WithEvents lbl出力対象 As System.Windows.Forms.Label

    Private mblnDBOpen As Boolean 'データベースオープンフラグ


    ''' <summary>
    ''' Full path of the screen-definition file, set at the start of subXml_画面定義_Read. subXML_NoFile
    ''' writes to this same path, so it must not run before the path is assigned.
    ''' </summary>
    Private mstrXml画面定義_File As String



#Region " クラス内変数宣言"

    '***********************************************************
    ' 共通初期項目


    Private mblnChk_Cancel As Boolean       'キャンセルボタンフラグ  
    Private mblnERR_On As Boolean
    Private mblnFlgUpKey As Boolean         'アップキーフラグ。ダウンキー＝真

    '***********************************************************
    ' 独自項目

    Private mstrCommand As String

    Private mstrCd As String
    Private mstrNm As String
    Private mintHeaderBackColor As System.Drawing.Color

    '***********************************************************


    Private mudtRecData As udtRecData_Def                               '初回投入日 NO1
    ''' <summary>
    ''' Declared without bounds, so this array and the other dynamic arrays here must be ReDim'd
    ''' before any element is indexed.
    ''' </summary>
    Private mudtDaily() As udtRecData_Def                               '初回投入日 NO2
    Private mudtTenpo() As udtRecData_Def                               '初回投入日 NO3
    Private mudtAllTenpo As udtRecData_Def                              '初回投入日 NO4
    Private mudtDailyTateKei() As udtRecData_Def                        '投入枚数 NO2
    Private mudtTenpoTateKei() As udtRecData_Def                        '投入枚数 NO3
    Private mudtAllTenpoTateKei As udtRecData_Def                       '投入枚数 NO4

    Private mdtmDailyDate() As Date                                     '初回投入日 NO2
    Private mstrTenpoNM() As String                                     '初回投入日 NO3
    Private mudtHeaderItems As udtHeaderItems_Def

#End Region

    ''' <summary>
    ''' Process entry point. Application.Run shows a new instance of this form and blocks until that
    ''' form closes.
    ''' </summary>
    Shared Sub Main()
        Application.Run(New frmMT2540)
    End Sub


    '*********************************************************************************
    '機能：XMLファイルの読込処理（項目定義）
    '　　　XMLファイルがない場合は、ダミーのXMLファイルを作成
    '　　　XMLファイルをデシリアライズしてXmlData型の変数に格納

    '返り：なし

    '機能説明：本処理では項目設定ファイルのXMLファイルを読込みメンバ (mXml画面定義) に格納する。
    '　　　　　操作履歴等は更新しない。

    '備考：
    '
    '*********************************************************************************
    Private Sub subXml_画面定義_Read()
        ' Declared outside the Try so the Catch block can still reach the reader and close it.
        Dim objR As System.IO.StreamReader
        Dim expErr As Exception

        ' The two parts are joined with no separator added. gstrAPL_PATH must therefore end with a
        ' path separator, or the file name must start with one, or the path will run together.
        mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File

        ' This existence check picks the branch. An existing file is deserialized; a missing one
        ' is replaced by a freshly written default, so the next run takes the read branch.
        If System.IO.File.Exists(mstrXml画面定義_File) = True Then

            ' XMLファイルが存在する場合
            objR = New System.IO.StreamReader(mstrXml画面定義_File, Shift_JIS)

            ' The Try covers both deserialization and the transfer into the item arrays. A
            ' malformed file or a conversion failure ends in the same Catch path.
            Try

                ' XMLファイルをデシリアライズ
                mXml画面定義 = CType(serializer.Deserialize(objR), XmlData)

                ' デシリアライズが終わったらファイルを閉じる
                objR.Close()

                ' Xmlの内容を項目定義変数へ移送
                Call subXml_to_項目Data()
            Catch expErr
                ' The message text is shown only when the lookup for message 90/90 reports
                ' success. Otherwise the failure is silent apart from the form closing.
                With gobjCommDB
                    If .FncGET_MSG(90, 90) = True Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                ' Releases the file handle whether the exception came from Deserialize, before the
                ' Close in the Try ran, or from the transfer that follows it.
                objR.Close()
                ' Closing the form does not leave this routine early. Control returns to the
                ' caller normally after this point.
                Me.Close()

            End Try
        Else
            ' XMLファイルが存在しない場合
            Call subXML_NoFile()
            ' mXml画面定義 now holds the defaults just written, so the transfer runs exactly as it
            ' would after a successful read.
            Call subXml_to_項目Data()
        End If
    End Sub
    '*********************************************************************************
    '機能：項目定義のXMLファイルが存在しない場合にダミーのXMLを作成するための処理
    '
    '返り：なし
    '
    '機能説明：
    '
    '備考：
    '
    '*********************************************************************************

    Private Sub subXML_NoFile()

        ' A column legend: Name, Flag, Key, PosX, PosY and so on, down to Memo fields. Every item
        ' record below follows this order. subXml_to_項目Data never converts this legend itself.
        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"

        ' Each item record is padded to fixed widths with spaces. Split keeps that padding inside
        ' each element, and element 0 is the leading tag. Element positions match the legend
        ' above, e.g. element 4 (PosX) is 0000 here.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,日別商品消化率ＣＳＶ出力                                   ,                  ,"
        mXml画面定義.Xml店舗 = "Dummy,店舗:          ,0010,001,0220,0124,0001,0001,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,002,0220,0174,0000,0000,0900,00000,0002,年月                  ,000000000,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,売上期間*:     ,0001,003,0220,0174,0002,0001,0900,00000,0002,日付                  ,000000000,0000000000000,0000099999999,0000000010,00000000,売上期間を設定してください。                               ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0204,0003,0001,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0204,0004,0001,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml部門 = "Dummy,部門:          ,0010,006,0220,0254,0005,0001,0005,00000,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        mXml画面定義.Xml仕入先 = "Dummy,仕入先:      ,0010,007,0220,0304,0006,0001,0008,00000,0000,仕入先                ,000000001,0000000000000,0000000999999,0000000006,00000001,仕入先を設定してください。　０－９９９９９９               ,                  ,"
        mXml画面定義.Xmlメーカー = "Dummy,メーカー:  ,0010,008,0220,0354,0007,0001,0009,00000,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,メーカーを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,009,0220,0210,0000,0000,0101,00000,0000,商品                  ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,顧客*:       ,0000,010,0220,0210,0000,0000,0022,00000,0000,得意先                ,000000001,0000000000001,9999999999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,バイヤー*:   ,0001,011,0220,0300,0000,0000,0014,00000,0000,担当者                ,000000001,0000000000000,9999999999999,0000000013,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,クラス:      ,0010,012,0220,0410,0000,0000,0023,00000,0000,クラス                ,000000001,0000000000000,0000000009999,0000000004,00000001,クラスを設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,委託 :         ,0000,013,0220,0350,0000,0000,0999,00000,0000,委託                  ,000000001,0000000000000,0000099999999,0000000008,00000000,委託区分を設定してください。　０ｏｒ１                     ,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,ﾚﾎﾟｰﾄｺｰﾄﾞ: ,0010,014,0220,0380,0000,0000,0999,00000,0000,レポート              ,000000001,0000000000000,0000000009999,0000000004,00000000,レポート番号を設定してください。　０－９９９９             ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,開始週:        ,0001,015,0220,0410,0000,0000,0999,00000,0001,レジ番号              ,000000001,0000000000000,0000000000001,0000000001,00000001,開始週を設定してください。　１－９９９                     ,                  ,"
        mXml画面定義.Xml品番 = "Dummy,品番:          ,0010,016,0220,0404,0008,0001,0030,00000,0000,品番番号              ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。                                   ,                  ,"
        mXml画面定義.Xmlカラー = "Dummy,カラー*:     ,0000,017,0220,0220,0000,0000,1391,00000,0000,カラー                ,000000001,0000000000000,0000000009999,0000000003,00000001,カラー番号を設定してください。                             ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*:     ,0000,018,0220,0270,0000,0000,1392,00000,0000,サイズ                ,000000001,0000000000000,0000000009999,0000000003,00000001,サイズ番号を設定してください。                             ,                  ,"
        mXml画面定義.Xml季節 = "Dummy,シーズン:      ,0010,019,0220,0320,0000,0000,1393,00000,0000,シーズン              ,000000001,0000000000000,0000000009999,0000000001,00000001,シーズン番号を設定してください。                           ,                  ,"

        mXml画面定義.Xml年月日 = "Dummy,初回投入日*: ,0001,020,0220,0410,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000010,00000001,投入期間を設定してください。                               ,                  ,"

        mXml画面定義.Xml年月日２ = "Dummy,年月日２*: ,0000,021,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,022,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,023,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,024,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"

        ' Slots 25 and 26 have no default record; this and the next record go to slots 27 and 28.
        mXml画面定義.Xml店舗１ = "Dummy,店舗１*:     ,0000,027,0220,0210,0000,0000,0003,00001,0000,店舗                  ,000000001,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"
        mXml画面定義.Xmlテンダー = "Dummy,テンダー*: ,0000,028,0220,0450,0000,0000,1307,00001,0000,テンダー              ,000000001,0000000000000,0000000000999,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"


        ' Check-box records use their own layout. After the tag come a flag, a caption and four
        ' numbers, then eight groups of four elements, one group per box, each ending in the box's
        ' caption.
        mXml画面定義.Xmlチェック1 = "Dummy,0,ChkBox1     ,220,480,590,062    ,0,152,024,box1    ,0,388,024,box2    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7    ,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,ChkBox2     ,220,520,590,062    ,0,152,024,box1    ,0,388,024,box2    ,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7    ,0,588,014,box8,"

        ' Radio records share the check-box layout. The first three button captions here match the
        ' three rbn_ radio buttons declared on this form. This record and the next are tagged Use
        ' with flag 1, while Radio3 is tagged Dummy with flag 0.
        mXml画面定義.Xmlラジオ1 = "  Use  ,1,出力対象:   ,180,500,700,062    ,0,100,024,在庫あり,0,250,024,在庫なし,0,400,024,すべて  ,0,550,024,btn4    ,0,588,024,btn5    ,0,588,024,btn6    ,0,588,014,btn7    ,0,588,014,btn8,"
        mXml画面定義.Xmlラジオ2 = "  Use  ,1,出力単位:   ,010,100,200,300    ,0,040,040,商品コード別  ,0,040,080,品番別      ,0,040,120,btn3    ,0,040,160,btn4    ,0,040,200,btn5    ,0,040,240,btn6    ,0,588,014,btn7    ,0,588,014,btn8,"
        mXml画面定義.Xmlラジオ3 = "  Dummy,0,Radio3      ,820,360,180,250    ,0,040,030,btn1    ,0,040,055,btn2    ,0,040,080,btn3    ,0,040,105,btn4    ,0,040,130,btn5    ,0,040,155,btn6    ,0,040,180,btn7    ,0,040,205,btn8,"


        ' Output header records hold a CSV tag in element 0 and column names from element 1
        ' onward. sub帳票ヘッダー項目定義変換処理 reads elements 1 through 30, so each record needs at least 31
        ' comma-separated elements. The trailing empty fields provide them.
        mXml画面定義.Xml帳票ヘッダーA = "CSV,品番,品名,ｶﾗｰ,ｻｲｽﾞ,初回投入日,投入枚数,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "CSV,合計売上数,売価変更日,ﾌﾟﾛﾊﾟｰ消化率,消化率,消化日数,合計在庫数,累計売上数,期間平均売上,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーC = "CSV,合計数,合計売価,合計原価,合計粗利,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーD = "CSV,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"
        ' Copied unchanged into gstrPrinterNm during the transfer.
        mXml画面定義.Xmlプリンター = ""

        ' False overwrites any existing file. The Shift_JIS encoding object is the same one the
        ' reader uses, so the written file reads back with the same encoding.
        Dim objW As New System.IO.StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        ' Uses the same serializer as the read path, so the file written here deserializes back
        ' into an XmlData.
        serializer.Serialize(objW, mXml画面定義)
        objW.Close()

    End Sub
    '*********************************************************************************
    '機能：XMLデータから項目定義項目へデータを移し変える処理

    '返り：なし

    '機能説明：本処理ではデシリアライズされた項目定義のXmlDataを項目定義変数(gudt項目Data)に移す。

    '備考：
    '
    '*********************************************************************************
    Private Sub subXml_to_項目Data()

        Dim strData() As String

        ' Assigned before the title record is converted into slot 0.
        gudt項目Data(0).mintHome = 14

        ' Each record is split on commas and converted into a fixed slot: the title into 0, the
        ' items into 1–24, then 27 and 28. Reordering these calls does not matter, but changing a
        ' slot number moves that field's settings to a different screen item.
        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)
        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, 3)
        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)
        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)
        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)
        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)
        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)
        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)
        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)
        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)
        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)
        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)
        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)
        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)
        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 16)
        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 17)
        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 18)
        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, 20)
        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, 21)
        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, 22)
        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, 23)
        strData = Split(mXml画面定義.Xml年月日５, ",")
        Call sub各項目定義変換処理(strData, 24)
        strData = Split(mXml画面定義.Xml店舗１, ",")
        Call sub各項目定義変換処理(strData, 27)
        strData = Split(mXml画面定義.Xmlテンダー, ",")
        Call sub各項目定義変換処理(strData, 28)

        ' Check boxes, radio groups and headers are numbered from 1. Slot 0 of those arrays is not
        ' filled here.
        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)


        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        ' The printer name is taken as is, with no splitting.
        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Split on an empty or missing command string returns a single empty element. In that case
        ' only gudtCommandData(1) is set, to an empty string. For "A,B,C", slots 1–3 get A, B and
        ' C, and slots 4 and 5 keep whatever they held before.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)
    End Sub

    '*********************************************************************************
    '機能：XMLデータから項目定義へのデータを移す処理
    '返り：なし
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)

        Dim intI As Integer

        ' Element k goes to slot k+1, for k from 0 to 4. Elements past index 4 fall through the
        ' Select and are ignored.
        For intI = 0 To strData.GetUpperBound(0)
            Select Case intI
                Case 0
                    gudtCommandData(1).mstrCommand = strData(0)
                Case 1
                    gudtCommandData(2).mstrCommand = strData(1)
                Case 2
                    gudtCommandData(3).mstrCommand = strData(2)
                Case 3
                    gudtCommandData(4).mstrCommand = strData(3)
                Case 4
                    gudtCommandData(5).mstrCommand = strData(4)
            End Select
        Next

    End Sub


    '*********************************************************************************
    '機能：XMLデータから帳票ヘッダー定義へのデータを移す処理
    '返り：なし
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        ' Reads elements 1 through 30 by fixed index, skipping the tag in element 0. A record with
        ' fewer than 31 elements throws IndexOutOfRangeException, and elements past 30 are
        ' ignored. For header A, element 1 is 品番, which becomes mstrHeaderNm1 of slot 1, and
        ' element 6 is 投入枚数, which becomes mstrHeaderNm6.
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm1 = strData(1)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm2 = strData(2)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm3 = strData(3)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm4 = strData(4)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm5 = strData(5)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm6 = strData(6)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm7 = strData(7)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm8 = strData(8)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm9 = strData(9)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm10 = strData(10)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm11 = strData(11)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm12 = strData(12)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm13 = strData(13)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm14 = strData(14)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm15 = strData(15)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm16 = strData(16)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm17 = strData(17)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm18 = strData(18)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm19 = strData(19)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm20 = strData(20)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm21 = strData(21)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm22 = strData(22)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm23 = strData(23)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm24 = strData(24)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm25 = strData(25)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm26 = strData(26)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm27 = strData(27)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm28 = strData(28)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm29 = strData(29)
        gudt帳票ヘッダー項目Data(intI).mstrHeaderNm30 = strData(30)

    End Sub


End Class
