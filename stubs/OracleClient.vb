' Stand-in for System.Data.OracleClient: the members the program calls, handing on to
' PostgreSQL through Npgsql. Oracle's (+) outer-join conditions are turned into LEFT OUTER
' JOINs before a text runs; NVL, TO_NUMBER and ALL_OBJECTS come from stubs/oracle.sql.
Imports System.Data.Common
Imports System.Text.RegularExpressions
Imports Npgsql

Namespace System.Data.OracleClient

    Public Class OracleConnection
        ''' <summary>
        ''' The connection string goes to NpgsqlConnection, so it takes Npgsql's keys (Host, Port,
        ''' Database, Username) rather than the Oracle client's.
        ''' </summary>
        Friend mcnn As New NpgsqlConnection

        Public Property ConnectionString As String
            Get
                Return mcnn.ConnectionString
            End Get
            Set(ByVal value As String)
                mcnn.ConnectionString = value
            End Set
        End Property

        Public ReadOnly Property State As ConnectionState
            Get
                Return mcnn.State
            End Get
        End Property

        Public Sub Open()
            mcnn.Open()
        End Sub

        Public Sub Close()
            mcnn.Close()
        End Sub
    End Class

    Public Class OracleCommand
        Private mcmd As New NpgsqlCommand

        Public Property CommandType As CommandType = CommandType.Text
        Public Property CommandText As String
        Public Property Connection As OracleConnection

        ''' <summary>Bind variables are written :name in the text.</summary>
        Public ReadOnly Property Parameters As NpgsqlParameterCollection
            Get
                Return mcmd.Parameters
            End Get
        End Property

        Public Function ExecuteReader() As OracleDataReader
            mcmd.CommandType = CommandType
            ' System.Data.OracleClient sends the text to Oracle unchanged; this stub first removes
            ' -- comments and rewrites (+) joins, and the text then runs on PostgreSQL.
            mcmd.CommandText = fncOuterJoin(CommandText)
            mcmd.Connection = Connection.mcnn
            Return New OracleDataReader(mcmd.ExecuteReader())
        End Function

        ''' <summary>
        ''' Rewrites each FROM list whose WHERE holds alias.col(+) conditions: the other tables are
        ''' cross joined, and each (+) table is left outer joined on its own conditions.
        ''' </summary>
        Friend Shared Function fncOuterJoin(ByVal strSQL As String) As String
            ' SELECT A.X FROM T1 A, T2 B WHERE A.K = B.K(+) AND A.Y = 1 becomes, up to spacing,
            ' SELECT A.X FROM T1 A LEFT OUTER JOIN T2 B ON (A.K = B.K) WHERE A.Y = 1: T1 A has no
            ' (+) condition and stays plain, while T2 B takes its (+) condition as the ON clause.
            Dim intPos As Integer
            strSQL = Regex.Replace(strSQL, "--[^\r\n]*", "")
            intPos = strSQL.IndexOf("(+)")
            Do While intPos >= 0
                Dim intWhere As Integer = fncFindBack(strSQL, intPos, "WHERE")
                Dim intFrom As Integer = fncFindBack(strSQL, intWhere, "FROM")
                Dim intEnd As Integer = fncFindEnd(strSQL, intWhere + 5)
                Dim lstItems As List(Of String) = fncSplit(strSQL.Substring(intFrom + 4, intWhere - intFrom - 4), ",")
                Dim lstConds As List(Of String) = fncSplit(strSQL.Substring(intWhere + 5, intEnd - intWhere - 5), "\bAND\b")
                Dim strInner As New List(Of String)
                Dim strOuter As String = ""
                For Each strItem As String In lstItems
                    Dim strAlias As String = Regex.Match(strItem, "(\w+)\s*$").Groups(1).Value
                    Dim lstOn As List(Of String) = lstConds.FindAll(Function(c) Regex.IsMatch(c, "\b" & strAlias & "\.\w+\s*\(\+\)", RegexOptions.IgnoreCase))
                    If lstOn.Count = 0 Then
                        strInner.Add(strItem.Trim)
                    Else
                        lstConds.RemoveAll(Function(c) lstOn.Contains(c))
                        strOuter &= " LEFT OUTER JOIN " & strItem.Trim & " ON (" & String.Join(" AND ", lstOn).Replace("(+)", "") & ")"
                    End If
                Next
                strSQL = strSQL.Substring(0, intFrom) & "FROM " & String.Join(" CROSS JOIN ", strInner) & strOuter & _
                         If(lstConds.Count = 0, " ", " WHERE " & String.Join(" AND ", lstConds) & " ") & strSQL.Substring(intEnd)
                intPos = strSQL.IndexOf("(+)")
            Loop
            Return strSQL
        End Function

        ' The nearest keyword before intPos at the same bracket depth.
        Private Shared Function fncFindBack(ByVal strSQL As String, ByVal intPos As Integer, ByVal strWord As String) As Integer
            Dim intDepth As Integer = 0
            For i As Integer = intPos - 1 To 0 Step -1
                If strSQL(i) = ")"c Then intDepth += 1
                If strSQL(i) = "("c Then intDepth -= 1
                If intDepth = 0 AndAlso fncIsWord(strSQL, i, strWord) Then Return i
            Next
            Throw New InvalidOperationException("(+) outside a WHERE clause")
        End Function

        ' Where a WHERE clause ends: its closing bracket, the next clause keyword, or the text's end.
        Private Shared Function fncFindEnd(ByVal strSQL As String, ByVal intPos As Integer) As Integer
            Dim intDepth As Integer = 0
            For i As Integer = intPos To strSQL.Length - 1
                If strSQL(i) = "("c Then intDepth += 1
                If strSQL(i) = ")"c Then intDepth -= 1
                If intDepth < 0 Then Return i
                If intDepth = 0 AndAlso (fncIsWord(strSQL, i, "GROUP") OrElse fncIsWord(strSQL, i, "ORDER") OrElse _
                   fncIsWord(strSQL, i, "UNION") OrElse fncIsWord(strSQL, i, "HAVING")) Then Return i
            Next
            Return strSQL.Length
        End Function

        Private Shared Function fncIsWord(ByVal strSQL As String, ByVal i As Integer, ByVal strWord As String) As Boolean
            Dim intEnd As Integer = i + strWord.Length
            Return String.Compare(strSQL, i, strWord, 0, strWord.Length, True) = 0 _
                AndAlso (i = 0 OrElse Not Regex.IsMatch(strSQL(i - 1), "\w")) _
                AndAlso (intEnd >= strSQL.Length OrElse Not Regex.IsMatch(strSQL(intEnd), "\w"))
        End Function

        ' Splits at the separator where it stands outside brackets.
        Private Shared Function fncSplit(ByVal strText As String, ByVal strSep As String) As List(Of String)
            Dim chrFlat() As Char = strText.ToCharArray
            Dim intDepth As Integer = 0
            Dim lstOut As New List(Of String)
            Dim intStart As Integer = 0
            For i As Integer = 0 To chrFlat.Length - 1
                If chrFlat(i) = ")"c Then intDepth -= 1
                If intDepth > 0 Then chrFlat(i) = " "c
                If strText(i) = "("c Then intDepth += 1
            Next
            For Each m As Match In Regex.Matches(New String(chrFlat), strSep, RegexOptions.IgnoreCase)
                lstOut.Add(strText.Substring(intStart, m.Index - intStart))
                intStart = m.Index + m.Length
            Next
            lstOut.Add(strText.Substring(intStart))
            Return lstOut
        End Function
    End Class

    Public Class OracleDataReader
        Inherits DbDataReader
        Private r As DbDataReader

        Friend Sub New(ByVal objReader As DbDataReader)
            r = objReader
        End Sub

        Public Overrides Sub Close()
            r.Close()
        End Sub
        Public Overrides Function GetSchemaTable() As DataTable
            Return r.GetSchemaTable()
        End Function
        Public Overrides ReadOnly Property Depth As Integer
            Get
                Return r.Depth
            End Get
        End Property
        Public Overrides ReadOnly Property FieldCount As Integer
            Get
                Return r.FieldCount
            End Get
        End Property
        Public Overrides ReadOnly Property HasRows As Boolean
            Get
                Return r.HasRows
            End Get
        End Property
        Public Overrides ReadOnly Property IsClosed As Boolean
            Get
                Return r.IsClosed
            End Get
        End Property
        Public Overrides ReadOnly Property RecordsAffected As Integer
            Get
                Return r.RecordsAffected
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal i As Integer) As Object
            Get
                Return r(i)
            End Get
        End Property
        Default Public Overrides ReadOnly Property Item(ByVal name As String) As Object
            Get
                Return r(name)
            End Get
        End Property
        Public Overrides Function GetBoolean(ByVal i As Integer) As Boolean
            Return r.GetBoolean(i)
        End Function
        Public Overrides Function GetByte(ByVal i As Integer) As Byte
            Return r.GetByte(i)
        End Function
        Public Overrides Function GetBytes(ByVal i As Integer, ByVal o As Long, ByVal b() As Byte, ByVal bo As Integer, ByVal l As Integer) As Long
            Return r.GetBytes(i, o, b, bo, l)
        End Function
        Public Overrides Function GetChar(ByVal i As Integer) As Char
            Return r.GetChar(i)
        End Function
        Public Overrides Function GetChars(ByVal i As Integer, ByVal o As Long, ByVal b() As Char, ByVal bo As Integer, ByVal l As Integer) As Long
            Return r.GetChars(i, o, b, bo, l)
        End Function
        Public Overrides Function GetDataTypeName(ByVal i As Integer) As String
            Return r.GetDataTypeName(i)
        End Function
        Public Overrides Function GetDateTime(ByVal i As Integer) As Date
            Return r.GetDateTime(i)
        End Function
        Public Overrides Function GetDecimal(ByVal i As Integer) As Decimal
            Return r.GetDecimal(i)
        End Function
        Public Overrides Function GetDouble(ByVal i As Integer) As Double
            Return r.GetDouble(i)
        End Function
        Public Overrides Function GetEnumerator() As IEnumerator
            Return r.GetEnumerator()
        End Function
        Public Overrides Function GetFieldType(ByVal i As Integer) As Type
            Return r.GetFieldType(i)
        End Function
        Public Overrides Function GetFloat(ByVal i As Integer) As Single
            Return r.GetFloat(i)
        End Function
        Public Overrides Function GetGuid(ByVal i As Integer) As Guid
            Return r.GetGuid(i)
        End Function
        Public Overrides Function GetInt16(ByVal i As Integer) As Short
            Return r.GetInt16(i)
        End Function
        Public Overrides Function GetInt32(ByVal i As Integer) As Integer
            Return r.GetInt32(i)
        End Function
        Public Overrides Function GetInt64(ByVal i As Integer) As Long
            Return r.GetInt64(i)
        End Function
        Public Overrides Function GetName(ByVal i As Integer) As String
            Return r.GetName(i)
        End Function
        Public Overrides Function GetOrdinal(ByVal name As String) As Integer
            Return r.GetOrdinal(name)
        End Function
        Public Overrides Function GetString(ByVal i As Integer) As String
            Return r.GetString(i)
        End Function
        Public Overrides Function GetValue(ByVal i As Integer) As Object
            Return r.GetValue(i)
        End Function
        Public Overrides Function GetValues(ByVal v() As Object) As Integer
            Return r.GetValues(v)
        End Function
        Public Overrides Function IsDBNull(ByVal i As Integer) As Boolean
            Return r.IsDBNull(i)
        End Function
        Public Overrides Function NextResult() As Boolean
            Return r.NextResult()
        End Function
        Public Overrides Function Read() As Boolean
            Return r.Read()
        End Function
    End Class

End Namespace
