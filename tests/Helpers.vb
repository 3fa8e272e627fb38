Imports System.Reflection

''' <summary>
''' Test helpers: the test data, the screen started as the program starts it, the screen's
''' private steps, and answers to the modal dialogs it opens.
''' </summary>
Module Helpers
    Private mblnDataLoaded As Boolean
    Private mstrIni As String
    Public ReadOnly Shift_JIS As Text.Encoding = Text.Encoding.GetEncoding("Shift_JIS")

    Public Function IniFile() As String
        Return Path.Combine(Application.StartupPath, "INI", "MateConst.xml")
    End Function

    ''' <summary>
    ''' Starts the screen on the shipped initial settings, with each pair of strReplace changed
    ''' in them: new shared instances (F1 releases them), the data loaded once, then Load and Shown.
    ''' </summary>
    Public Function StartScreen(ByVal ParamArray strReplace() As String) As frmMT2540
        If mstrIni Is Nothing Then mstrIni = File.ReadAllText(IniFile())
        Dim strIni As String = mstrIni
        For i As Integer = 0 To strReplace.Length - 1 Step 2
            strIni = strIni.Replace(strReplace(i), strReplace(i + 1))
        Next
        File.WriteAllText(IniFile(), strIni)
        gobjCommDB = New clsCommDB.clsCommDB
        gFrm店舗選択 = New frm店舗選択
        gobj共通4Out5in = New cls共通処理
        If Not mblnDataLoaded Then
            gobjCommDB.mstrPATH = Application.StartupPath
            gobjCommDB.pfc共通開始(Nothing)
            gobjCommDB.pfcDBOpen()
            Dim cmd As New OracleClient.OracleCommand
            cmd.CommandText = File.ReadAllText(Path.Combine(Application.StartupPath, "data.sql"))
            cmd.Connection = gobjCommDB.mcnnMate
            cmd.ExecuteReader().Close()
            gobjCommDB.mcnnMate.Close()
            mblnDataLoaded = True
        End If
        Dim frm As New frmMT2540
        frm.Show()
        Application.DoEvents()
        Return frm
    End Function

    Public Function CallPrivate(ByVal frm As frmMT2540, ByVal strName As String, ByVal ParamArray args() As Object) As Object
        Return GetType(frmMT2540).GetMethod(strName, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, args)
    End Function

    ''' <summary>Runs act; the first modal dialog it opens goes to answer, which must close it.
    ''' Returns the dialog's message (a message box) or caption.</summary>
    Public Function Answer(ByVal act As Action, ByVal answerDialog As Action(Of Form)) As String
        Dim strSeen As String = Nothing
        Dim tmr As New Timer With {.Interval = 100}
        AddHandler tmr.Tick, Sub()
                                 For Each f As Form In Application.OpenForms
                                     If f.Modal AndAlso f.Visible Then
                                         tmr.Stop()
                                         Dim fld As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                         strSeen = If(fld Is Nothing, f.Text, CStr(fld.GetValue(f)))
                                         answerDialog(f)
                                         Exit For
                                     End If
                                 Next
                             End Sub
        tmr.Start()
        act()
        tmr.Dispose()
        Return strSeen
    End Function

    ''' <summary>Sets the period and the choices, then runs the search and writes the CSV as F12 does.</summary>
    Public Function Export(ByVal frm As frmMT2540, ByVal blnByJan As Boolean, ByVal rbnFilter As RadioButton,
                           Optional ByVal strFrom As String = "2026/12/01", Optional ByVal strTo As String = "2026/12/05") As String()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "LP2544_test.csv")
        frm.txt売上期間F.Text = strFrom
        frm.txt売上期間T.Text = strTo
        frm.rbn_品番.Checked = Not blnByJan
        frm.rbn_商品コード.Checked = blnByJan
        rbnFilter.Checked = True
        CallPrivate(frm, "fnc検索条件チェック")
        If Not CBool(CallPrivate(frm, "fnc対象データ取得")) Then Return Nothing
        gobjCommDB.mstrCSV_Write_File_Name = strFile
        CallPrivate(frm, "fncCSV_Write_Head")
        CallPrivate(frm, "fncCSV_Write_Item")
        Return File.ReadAllLines(strFile, Shift_JIS)
    End Function
End Module
