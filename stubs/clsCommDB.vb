' Stand-in for the maker's common class clsCommDB: initial settings, database connection,
' messages, CSV writing and the log.
Imports System.IO
Imports System.Data.OracleClient

Namespace clsCommDB

    ''' <summary>The initial settings file INI\MateConst.xml.</summary>
    Public Class XmlIniData
        Public Xml会社 As String
        Public Xml会社名 As String
        Public Xml店舗 As String
        Public Xml端末 As String
        Public Xml担当者 As String
        Public Xml担当Level As String
        Public XmlSYS_TYPE As String
        Public XmlDB_HOST As String
        Public XmlDB_PORT As String
        Public XmlDB_NAME As String
        Public XmlDB_USER As String
        Public XmlCSV_WRITE_PATH As String
        Public XmlCSV_WRITE_PATHLast As String
        Public XmlCSV_WRITE_Last As String
        Public XmlColorNameType As String
        Public XmlSizeNameType As String
        Public XmlBumonZkubnNot2 As String
        Public XmlSyohnTenpoLock As String
    End Class

    Public Class clsCommDB
        ''' <summary>The instance whose connection is open, for the pickers.</summary>
        Friend Shared gobjOpened As clsCommDB
        Public mstrPATH As String
        Public Xml初期設定 As New XmlIniData
        Public gintSYS_TYPE As Integer
        Public mcnnMate As New OracleConnection
        Public mstrMsg_1 As String
        Public mbln起動終了No_Log As Boolean

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private serializer As New Xml.Serialization.XmlSerializer(GetType(XmlIniData))

        Private Function fncIniFile() As String
            Return Path.Combine(mstrPATH, "INI", "MateConst.xml")
        End Function

        ''' <summary>Reads the initial settings.</summary>
        Public Function pfc共通開始(ByVal objForm As Object) As Boolean
            Try
                Using objR As New StreamReader(fncIniFile())
                    Xml初期設定 = CType(serializer.Deserialize(objR), XmlIniData)
                End Using
                gintSYS_TYPE = CInt(Xml初期設定.XmlSYS_TYPE)
                Return True
            Catch ex As Exception
                psbログ出力ERR("", ",共通開始", ex)
                Return False
            End Try
        End Function

        ''' <summary>Writes the initial settings back.</summary>
        Public Sub psb共通終了()
            Using objW As New StreamWriter(fncIniFile(), False)
                serializer.Serialize(objW, Xml初期設定)
            End Using
        End Sub

        Public Function pfcDBOpen() As Boolean
            Try
                With Xml初期設定
                    mcnnMate.ConnectionString = "Host=" & .XmlDB_HOST & ";Port=" & .XmlDB_PORT & _
                                                ";Database=" & .XmlDB_NAME & ";Username=" & .XmlDB_USER
                End With
                mcnnMate.Open()
                gobjOpened = Me
                Return True
            Catch ex As Exception
                psbログ出力ERR("", ",DBOpen", ex)
                Return False
            End Try
        End Function

        Public Function FncGET_MSG(ByVal intMsgNo As Integer, ByVal intSubNo As Integer) As Boolean
            Select Case intMsgNo
                Case 20 : mstrMsg_1 = "ＣＳＶファイルの作成に失敗しました。"
                Case 21 : mstrMsg_1 = "ＣＳＶ出力の対象データがありません。"
                Case 22 : mstrMsg_1 = "ＣＳＶファイルの作成を取り消しました。"
                Case 26 : mstrMsg_1 = "ＣＳＶファイルの保存先を指定してください。"
                Case 27 : mstrMsg_1 = "ＣＳＶファイルの作成が終了しました。"
                Case 90 : mstrMsg_1 = "画面定義ファイルを読み込めませんでした。"
                Case Else : Return False
            End Select
            Return True
        End Function

        ''' <summary>
        ''' Asks for the CSV file. Status 0: chosen, 2: cancelled, 9: failed.
        ''' </summary>
        Public Function pfcCSV_Write_Main() As Boolean
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    Dim ctlFocus As Control = Application.OpenForms(0).ActiveControl
                    Dim result As DialogResult = dlg.ShowDialog()
                    ' As on Windows, the focus is back where it was before the caller goes on.
                    If ctlFocus IsNot Nothing Then ctlFocus.Focus()
                    If result <> DialogResult.OK Then
                        mintCSV_Write_Status = 2
                        Return False
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                If Not mstrCSV_Write_File_Name.ToUpper.EndsWith(mstrCSV_Write_Filter_Chk.ToUpper) Then
                    mstrCSV_Write_File_Name &= mstrCSV_Write_Filter_Chk
                End If
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                mintCSV_Write_Status = 0
                Return True
            Catch ex As Exception
                psbログ出力ERR("", ",CSV", ex)
                mintCSV_Write_Status = 9
                Return False
            End Try
        End Function

        ''' <summary>Writes one line to the chosen CSV file; a new file when blnAppend is False.</summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strData As String) As Boolean
            Try
                Using objW As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Text.Encoding.GetEncoding("Shift_JIS"))
                    objW.Write(strData & vbCrLf)
                End Using
                Return True
            Catch ex As Exception
                psbログ出力ERR(strPGMID, ",CSV書込", ex)
                Return False
            End Try
        End Function

        Public Sub psbログ出力(ByVal strMsg As String)
            Dim strDir As String = Path.Combine(mstrPATH, "LOG")
            Directory.CreateDirectory(strDir)
            File.AppendAllText(Path.Combine(strDir, Format(Now, "yyyyMMdd") & ".log"), Format(Now, "HH:mm:ss ") & strMsg & vbCrLf)
        End Sub

        Public Sub psbログ出力ERR(ByVal strPGMID As String, ByVal strMsg As String, ByVal ex As Exception)
            psbログ出力(strPGMID & strMsg & If(ex Is Nothing, "", " " & ex.Message))
        End Sub
    End Class

End Namespace
