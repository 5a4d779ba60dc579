' Stands in for Microsoft SQL Server: a TDS front end over PostgreSQL.
' T-SQL to PostgreSQL (the least that the statements reaching it need), and the column types
' of PostgreSQL's results described and written as SQL Server's.
Imports System.Globalization
Imports System.IO
Imports System.Numerics
Imports System.Text
Imports System.Text.RegularExpressions
Imports Npgsql

Module Sql
    Private ReadOnly SessionSet As New Regex("\GSET\s+(FMTONLY|NO_BROWSETABLE)\b", RegexOptions.IgnoreCase)

    ' Splits a batch on the semicolons that are outside quotes, brackets and comments.
    Function Split(batch As String) As List(Of String)
        Dim parts As New List(Of String)
        Dim start = 0, i = 0
        Do While i < batch.Length
            Dim skip = SkipQuoted(batch, i)
            If skip > i Then
                i = skip
            ElseIf batch(i) = ";"c Then
                parts.Add(batch.Substring(start, i - start))
                i += 1
                start = i
            ElseIf i > start AndAlso Char.IsWhiteSpace(batch(i - 1)) AndAlso SessionSet.IsMatch(batch, i) Then
                ' SqlClient appends "SET FMTONLY OFF;" to a schema query without a semicolon before it.
                parts.Add(batch.Substring(start, i - start))
                start = i
                i += 1
            Else
                i += 1
            End If
        Loop
        parts.Add(batch.Substring(start))
        Return parts.FindAll(Function(p) p.Trim() <> "")
    End Function

    ' Where a literal, quoted name or comment starting at i ends; i itself when none starts there.
    Private Function SkipQuoted(s As String, i As Integer) As Integer
        Dim c = s(i)
        Dim nxt = If(i + 1 < s.Length, s(i + 1), ChrW(0))
        Dim close As String
        If c = "'"c Then
            close = "'"
        ElseIf c = """"c Then
            close = """"
        ElseIf c = "["c Then
            close = "]"
        ElseIf c = "-"c AndAlso nxt = "-"c Then
            close = vbLf
        ElseIf c = "/"c AndAlso nxt = "*"c Then
            close = "*/"
        Else
            Return i
        End If
        Dim j = i + 1
        Do
            j = s.IndexOf(close, j, StringComparison.Ordinal)
            ' An unclosed literal, name or comment swallows the rest of the text here, where SQL
            ' Server rejects the batch with a syntax error.
            If j < 0 Then Return s.Length
            j += close.Length
            ' A doubled quote or bracket stands for itself inside.
            If close.Length = 1 AndAlso close <> vbLf AndAlso j < s.Length AndAlso s(j) = close(0) Then
                j += 1
            Else
                Return j
            End If
        Loop
    End Function

    ' One T-SQL statement as PostgreSQL text: [names] and "names" become lower-case quoted names,
    ' dbo. prefixes go, @name parameters become $1, $2 ... in the order of params (names added
    ' as first met), and DELETE gets its FROM. Every name in the text goes into names (lower-case
    ' -> as written), so result columns can be given their case back.
    Function Translate(stmt As String, params As List(Of String), names As Dictionary(Of String, String)) As String
        Dim o As New StringBuilder
        Dim i = 0
        Do While i < stmt.Length
            Dim c = stmt(i)
            Dim skip = SkipQuoted(stmt, i)
            If skip > i AndAlso (c = "["c OrElse c = """"c) Then
                Dim name = stmt.Substring(i + 1, skip - i - 2).Replace("]]", "]").Replace("""""", """")
                i = skip
                If name.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso i < stmt.Length AndAlso stmt(i) = "."c Then
                    i += 1
                Else
                    names(name.ToLowerInvariant()) = name
                    o.Append(""""c).Append(name.ToLowerInvariant().Replace("""", """""")).Append(""""c)
                End If
            ElseIf skip > i Then
                o.Append(stmt, i, skip - i)
                i = skip
            ElseIf Char.IsLetter(c) OrElse c = "_"c OrElse (c = "@"c AndAlso i + 1 < stmt.Length AndAlso IsWordChar(stmt(i + 1))) Then
                Dim j = i + 1
                Do While j < stmt.Length AndAlso IsWordChar(stmt(j))
                    j += 1
                Loop
                Dim word = stmt.Substring(i, j - i)
                i = j
                If c = "@"c Then
                    Dim key = word.Substring(1).ToLowerInvariant()
                    If Not params.Contains(key) Then params.Add(key)
                    o.Append("$").Append(params.IndexOf(key) + 1)
                ElseIf word.Equals("dbo", StringComparison.OrdinalIgnoreCase) AndAlso i < stmt.Length AndAlso stmt(i) = "."c Then
                    i += 1
                Else
                    names(word.ToLowerInvariant()) = word
                    o.Append(word)
                End If
            Else
                o.Append(c)
                i += 1
            End If
        Loop
        Return Regex.Replace(o.ToString(), "^(\s*DELETE)\s+(?!FROM\b)", "$1 FROM ", RegexOptions.IgnoreCase)
    End Function

    Private Function IsWordChar(c As Char) As Boolean
        Return Char.IsLetterOrDigit(c) OrElse c = "_"c OrElse c = "$"c OrElse c = "#"c
    End Function

    ' ---- Result columns ----

    Enum Kind
        Guid
        NVarChar   ' nvarchar(Size)
        NText      ' nvarchar(max), sent as PLP
        Bit
        Int        ' intn of Size bytes
        Float      ' fltn of Size bytes
        Dec        ' decimaln(Precision, Scale)
        DateTime   ' datetimn 8
        Binary     ' varbinary(max), sent as PLP
    End Enum

    Class Column
        Public Name As String
        Public Kind As Kind
        Public Size, Precision, Scale As Integer
        Public Nullable As Boolean = True
        Public BaseTable, BaseColumn As String
        Public IsKey As Boolean
    End Class

    ' SQL Server's spelling of a name that PostgreSQL gives in lower case.
    Function CaseOf(name As String, names As Dictionary(Of String, String)) As String
        If name Is Nothing OrElse name = "?column?" Then Return ""
        Dim found As String = Nothing
        If names.TryGetValue(name.ToLowerInvariant(), found) OrElse SchemaNames.TryGetValue(name.ToLowerInvariant(), found) Then Return found
        Return name
    End Function

    Function Describe(rd As NpgsqlDataReader, names As Dictionary(Of String, String), keyInfo As Boolean) As List(Of Column)
        Dim cols As New List(Of Column)
        For i = 0 To rd.FieldCount - 1
            Dim col As New Column With {.Name = CaseOf(rd.GetName(i), names)}
            Dim t = rd.GetDataTypeName(i).ToLowerInvariant()
            Dim m = Regex.Match(t, "\((\d+)(?:,(\d+))?\)")
            Dim n = If(m.Success, CInt(m.Groups(1).Value), 0)
            If t = "uuid" Then
                col.Kind = Kind.Guid
            ElseIf t.StartsWith("character") AndAlso n > 0 AndAlso n <= 4000 Then
                col.Kind = Kind.NVarChar : col.Size = n
            ElseIf t = "boolean" Then
                col.Kind = Kind.Bit
            ElseIf t = "smallint" OrElse t = "integer" OrElse t = "bigint" Then
                col.Kind = Kind.Int : col.Size = If(t = "smallint", 2, If(t = "integer", 4, 8))
            ElseIf t = "real" OrElse t = "double precision" Then
                col.Kind = Kind.Float : col.Size = If(t = "real", 4, 8)
            ElseIf t.StartsWith("numeric") Then
                col.Kind = Kind.Dec
                col.Precision = If(m.Success, Math.Min(n, 38), 38)
                col.Scale = If(m.Groups(2).Success, CInt(m.Groups(2).Value), 4)
            ElseIf t.StartsWith("timestamp") OrElse t = "date" Then
                ' A date result is described as datetime and sent at midnight, where SQL Server
                ' would send it as its own date type.
                col.Kind = Kind.DateTime
            ElseIf t = "bytea" Then
                col.Kind = Kind.Binary
            Else
                col.Kind = Kind.NText
            End If
            cols.Add(col)
        Next
        ' Without keyInfo every column is reported nullable, whereas SQL Server always marks each
        ' column's real nullability.
        If keyInfo Then
            Dim schema = rd.GetColumnSchema()
            For i = 0 To cols.Count - 1
                Dim s = schema(i)
                cols(i).Nullable = s.AllowDBNull.GetValueOrDefault(True)
                If s.BaseTableName IsNot Nothing AndAlso s.BaseColumnName IsNot Nothing Then
                    cols(i).BaseTable = CaseOf(s.BaseTableName, names)
                    cols(i).BaseColumn = CaseOf(s.BaseColumnName, names)
                    cols(i).IsKey = s.IsKey.GetValueOrDefault()
                End If
            Next
        End If
        Return cols
    End Function

    ' TYPE_INFO of a result column.
    Sub WriteTypeInfo(w As BinaryWriter, col As Column)
        Select Case col.Kind
            Case Kind.Guid : w.Write(Tds.B(&H24, 16))
            Case Kind.NVarChar : w.Write(CByte(&HE7)) : w.Write(CUShort(col.Size * 2)) : w.Write(Tds.Collation)
            Case Kind.NText : w.Write(CByte(&HE7)) : w.Write(&HFFFFUS) : w.Write(Tds.Collation)
            Case Kind.Bit : w.Write(Tds.B(&H68, 1))
            Case Kind.Int : w.Write(Tds.B(&H26, CByte(col.Size)))
            Case Kind.Float : w.Write(Tds.B(&H6D, CByte(col.Size)))
            Case Kind.Dec : w.Write(Tds.B(&H6A, 17, CByte(col.Precision), CByte(col.Scale)))
            Case Kind.DateTime : w.Write(Tds.B(&H6F, 8))
            Case Kind.Binary : w.Write(CByte(&HA5)) : w.Write(&HFFFFUS)
        End Select
    End Sub

    ' One value of a ROW.
    Sub WriteValue(w As BinaryWriter, col As Column, rd As NpgsqlDataReader, i As Integer)
        Dim isNull = rd.IsDBNull(i)
        Select Case col.Kind
            Case Kind.Guid
                If isNull Then w.Write(CByte(0)) Else w.Write(CByte(16)) : w.Write(rd.GetGuid(i).ToByteArray())
            Case Kind.NVarChar
                If isNull Then
                    w.Write(&HFFFFUS)
                Else
                    Dim b = Encoding.Unicode.GetBytes(rd.GetString(i))
                    w.Write(CUShort(b.Length)) : w.Write(b)
                End If
            Case Kind.NText
                WritePlp(w, If(isNull, Nothing, Encoding.Unicode.GetBytes(Convert.ToString(rd.GetValue(i), CultureInfo.InvariantCulture))))
            Case Kind.Binary
                WritePlp(w, If(isNull, Nothing, rd.GetFieldValue(Of Byte())(i)))
            Case Else
                If isNull Then
                    w.Write(CByte(0))
                    Return
                End If
                Dim v = rd.GetValue(i)
                Select Case col.Kind
                    Case Kind.Bit : w.Write(CByte(1)) : w.Write(CByte(If(CBool(v), 1, 0)))
                    Case Kind.Int
                        w.Write(CByte(col.Size))
                        w.Write(BitConverter.GetBytes(Convert.ToInt64(v)), 0, col.Size)
                    Case Kind.Float
                        w.Write(CByte(col.Size))
                        If col.Size = 4 Then w.Write(Convert.ToSingle(v)) Else w.Write(Convert.ToDouble(v))
                    Case Kind.Dec
                        ' Digits beyond the column's scale are dropped by Decimal.Round, which
                        ' sends midpoints to the even digit, so 0.00005 at scale 4 goes out as
                        ' 0.0000, where SQL Server rounds such a midpoint away from zero to
                        ' 0.0001.
                        Dim d = Decimal.Round(Convert.ToDecimal(v), col.Scale)
                        Dim bits = Decimal.GetBits(d)
                        Dim mag = New BigInteger(CUInt(bits(0))) + (New BigInteger(CUInt(bits(1))) << 32) + (New BigInteger(CUInt(bits(2))) << 64)
                        mag *= BigInteger.Pow(10, col.Scale - ((bits(3) >> 16) And &HFF))
                        Dim mb = mag.ToByteArray()
                        w.Write(CByte(17)) : w.Write(CByte(If(d < 0, 0, 1)))
                        w.Write(mb, 0, Math.Min(mb.Length, 16))
                        If mb.Length < 16 Then w.Write(New Byte(15 - mb.Length) {})
                    Case Kind.DateTime
                        Dim dt = rd.GetDateTime(i)
                        Dim ticks = CLng(Math.Round(dt.TimeOfDay.Ticks * 300.0 / TimeSpan.TicksPerSecond))
                        ' Dates before 1753, which SQL Server's datetime cannot hold, are still
                        ' sent, as a negative day count from 1900.
                        Dim days = (dt.Date - #1/1/1900#).Days
                        If ticks >= 300L * 86400 Then days += 1 : ticks = 0
                        w.Write(CByte(8)) : w.Write(days) : w.Write(CUInt(ticks))
                End Select
        End Select
    End Sub

    ' A partially length-prefixed value: total length, one chunk, terminator; all ones for NULL.
    Sub WritePlp(w As BinaryWriter, b As Byte())
        If b Is Nothing Then
            w.Write(ULong.MaxValue)
            Return
        End If
        w.Write(CULng(b.Length))
        If b.Length > 0 Then w.Write(CUInt(b.Length)) : w.Write(b)
        w.Write(0UI)
    End Sub
End Module
