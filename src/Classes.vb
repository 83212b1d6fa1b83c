'
' Shared classes of the site's pages: the database connection, the language file, the posted
' form, list options, the pager and the encryption of lookup queries.
'
Partial Public Class AspNetMaker9_Travel_System_Centralized

#Region "Connection"
    ' The database connection of a page. A list keeps its main reader open while it looks up
    ' names, so look-ups (GetTempDataReader, GetRows) run on a second connection.
    Public Class cConnection
        Implements IDisposable

        Public Conn As SqlConnection
        Private TempConn As SqlConnection
        Private TempDataReader As SqlDataReader

        Public Sub New()
            Conn = OpenConnection()
        End Sub

        ''' <summary>
        ''' Reads the "ConnectionString" entry from the configuration on every call, so Conn and
        ''' TempConn use the same database; a missing entry makes the indexer return Nothing and the
        ''' call fails. A failed Open throws to the caller.
        ''' </summary>
        Private Shared Function OpenConnection() As SqlConnection
            Dim c As New SqlConnection(Configuration.ConfigurationManager.ConnectionStrings("ConnectionString").ConnectionString)
            c.Open()
            Return c
        End Function

        ''' <summary>
        ''' The caller owns the returned reader and must close it; the reader stays tied to Conn.
        ''' </summary>
        Public Function GetDataReader(ByVal Sql As String) As SqlDataReader
            Return New SqlCommand(Sql, Conn).ExecuteReader()
        End Function

        Public Function GetTempDataReader(ByVal Sql As String) As SqlDataReader
            ' Closing first means a temp reader a caller still holds from an earlier call is
            ' closed here, so each look-up must finish with its reader before the next one starts.
            CloseTempDataReader()
            ' TempConn is opened only on the first look-up and then reused until Dispose.
            If TempConn Is Nothing Then TempConn = OpenConnection()
            TempDataReader = New SqlCommand(Sql, TempConn).ExecuteReader()
            Return TempDataReader
        End Function

        Public Sub CloseTempDataReader()
            If TempDataReader IsNot Nothing Then TempDataReader.Close()
            TempDataReader = Nothing
        End Sub

        ' The current row of a reader by column name
        Public Function GetRow(ByVal dr As DbDataReader) As OrderedDictionary
            Dim od As New OrderedDictionary
            ' With a duplicate column name, the later value replaces the earlier one under the
            ' same key and keeps the first position, so the row then has fewer entries than
            ' FieldCount.
            For i As Integer = 0 To dr.FieldCount - 1
                od(dr.GetName(i)) = dr(i)
            Next
            Return od
        End Function

        ' All rows of a query; each row is readable by name and by position
        Public Function GetRows(ByVal Sql As String) As ArrayList
            Dim rows As New ArrayList
            ' Goes through GetTempDataReader, so any temp reader a caller still holds is closed.
            Dim dr As SqlDataReader = GetTempDataReader(Sql)
            Try
                While dr.Read()
                    rows.Add(GetRow(dr))
                End While
            Finally
                ' Finally closes the reader even if Read or GetRow throws; TempConn itself stays
                ' open for later look-ups.
                CloseTempDataReader()
            End Try
            Return rows
        End Function

        ''' <summary>
        ''' ADO.NET returns Nothing when the query yields no rows, and DBNull.Value when the first
        ''' column is NULL.
        ''' </summary>
        Public Function ExecuteScalar(ByVal Sql As String) As Object
            Return New SqlCommand(Sql, Conn).ExecuteScalar()
        End Function

        ' Runs a statement with its values as parameters (@name); returns the rows affected
        Public Function Execute(ByVal Sql As String, Optional ByVal Params As IDictionary = Nothing) As Integer
            Dim cmd As New SqlCommand(Sql, Conn)
            If Params IsNot Nothing Then
                ' Callers pass names without "@": a key "Name" binds @Name. Each parameter's type
                ' is inferred from its value.
                For Each k As Object In Params.Keys
                    ' A parameter whose value is Nothing would not be sent at all, so Nothing is
                    ' passed as DBNull.Value, which is SQL NULL.
                    cmd.Parameters.AddWithValue("@" & Convert.ToString(k), IIf(Params(k) Is Nothing, DBNull.Value, Params(k)))
                Next
            End If
            Return cmd.ExecuteNonQuery()
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The temp reader is closed before its connection is disposed.
            CloseTempDataReader()
            If TempConn IsNot Nothing Then TempConn.Dispose()
            TempConn = Nothing
            If Conn IsNot Nothing Then Conn.Dispose()
        End Sub
    End Class
#End Region

#Region "Language"
    ' Phrases and captions from the site's language file (Admin/english.xml)
    Public Class cLanguage
        ''' <summary>
        ''' Shared, so the file is read once, by the first cLanguage created, and then reused by
        ''' every later page. Changes to the file are not seen while this stays loaded.
        ''' </summary>
        Private Shared m_Phrases As Dictionary(Of String, String)

        Public Sub New(ByVal APage As AspNetMakerPage)
            If m_Phrases Is Nothing Then m_Phrases = Load(HttpContext.Current.Server.MapPath("~/Admin/english.xml"))
        End Sub

        Private Shared Function Load(ByVal fileName As String) As Dictionary(Of String, String)
            Dim d As New Dictionary(Of String, String)
            Dim doc As New System.Xml.XmlDocument
            doc.Load(fileName)
            ' Each phrase key is prefixed with the ids of its enclosing field and table elements.
            ' For <table id="T"><field id="F"><phrase id="P"/>, the key is "T/F/P", which is the
            ' key FieldPhrase("T", "F", "P") looks up. When keys repeat, the later phrase wins.
            For Each n As System.Xml.XmlElement In doc.SelectNodes("//phrase")
                Dim sKey As String = n.GetAttribute("id")
                Dim p As System.Xml.XmlElement = n.ParentNode
                Do While p.Name = "field" OrElse p.Name = "table"
                    sKey = p.GetAttribute("id") & "/" & sKey
                    p = p.ParentNode
                Loop
                d(sKey) = n.GetAttribute("value")
            Next
            Return d
        End Function

        ''' <summary>
        ''' A missing key gives "", not Nothing, so callers can concatenate the result without
        ''' checks.
        ''' </summary>
        Private Function Find(ByVal key As String) As String
            Dim s As String = Nothing
            If m_Phrases.TryGetValue(key, s) Then Return s
            Return ""
        End Function

        Public Function Phrase(ByVal Id As String) As String
            Return Find(Id)
        End Function

        Public Function TablePhrase(ByVal TblVar As String, ByVal Id As String) As String
            Return Find(TblVar & "/" & Id)
        End Function

        Public Function FieldPhrase(ByVal TblVar As String, ByVal FldVar As String, ByVal Id As String) As String
            Return Find(TblVar & "/" & FldVar & "/" & Id)
        End Function
    End Class
#End Region

#Region "Form"
    ' The posted form (multipart posts included); with Index > 0, "x_Name" reads "x<Index>_Name"
    Public Class cFormObj
        ''' <summary>
        ''' Names are rewritten only for a positive Index; the default -1 and 0 read names as given.
        ''' </summary>
        Public Index As Integer = -1

        Private Function FormName(ByVal name As String) As String
            ' The index goes after the first character only when the second character is "_": with
            ' Index 2, "x_Name" becomes "x2_Name", while "xName" and "x" stay unchanged.
            If Index > 0 AndAlso name.Length > 1 AndAlso name.Chars(1) = "_"c Then Return name.Substring(0, 1) & Index & name.Substring(1)
            Return name
        End Function

        Public Function HasValue(ByVal name As String) As Boolean
            ' Tells a field missing from the post (False) from one posted empty (True); GetValue
            ' returns "" for both.
            Return HttpContext.Current.Request.Form(FormName(name)) IsNot Nothing
        End Function

        Public Function GetValue(ByVal name As String) As String
            Return If(HttpContext.Current.Request.Form(FormName(name)), "")
        End Function
    End Class
#End Region

#Region "List options"
    Public Class cListOption
        Public Name As String
        Public Body As String = ""
        Public Visible As Boolean = True
        Public OnLeft As Boolean = False
        Public CssStyle As String = ""

        Public Sub New(ByVal AName As String)
            Name = AName
        End Sub
    End Class

    ' The links of a row (view, edit ...) or of a page (export): in table cells, or inside Tag
    ' elements joined by Separator
    Public Class cListOptions
        Public Items As New List(Of cListOption)
        Public Tag As String = "td"
        Public Separator As String = ""

        ''' <summary>
        ''' Duplicate names are not checked. Items keeps the order of Add, which is the order Render
        ''' writes.
        ''' </summary>
        Public Function Add(ByVal Name As String) As cListOption
            Dim item As New cListOption(Name)
            Items.Add(item)
            Return item
        End Function

        Public Function GetItem(ByVal Name As String) As cListOption
            ' Returns the first option with that name, or Nothing if none has it.
            Return Items.Find(Function(i) i.Name = Name)
        End Function

        ' Each row starts from empty bodies
        Public Sub LoadDefault()
            For Each item As cListOption In Items
                item.Body = ""
            Next
        End Sub

        ''' <summary>
        ''' Only visibility changes; bodies are kept.
        ''' </summary>
        Public Sub HideAllOptions()
            For Each item As cListOption In Items
                item.Visible = False
            Next
        End Sub

        ' Part is "header" or "body"; Pos "left" or "right" picks the options on that side
        Public Sub Render(ByVal Part As String, Optional ByVal Pos As String = "")
            Dim parts As New List(Of String)
            For Each item As cListOption In Items
                ' An empty Pos takes every visible option. "left" takes the options with OnLeft
                ' True, and any other Pos takes those with OnLeft False.
                If Not item.Visible OrElse (Pos <> "" AndAlso item.OnLeft <> (Pos = "left")) Then Continue For
                ' A header writes one placeholder cell for each option a body row would show, so
                ' the columns line up.
                Dim sBody As String = IIf(Part = "header", "&nbsp;", item.Body)
                Dim sStyle As String = IIf(item.CssStyle <> "", " style=""" & item.CssStyle & """", "")
                parts.Add("<" & Tag & sStyle & ">" & sBody & "</" & Tag & ">")
            Next
            ' The separator goes only between items. With no visible option, an empty string is
            ' written.
            ew_Write(String.Join(Separator, parts))
        End Sub
    End Class
#End Region

#Region "Pager"
    Public Class cPagerItem
        Public Start As Integer
        Public Enabled As Boolean

        Public Sub New(ByVal AStart As Integer, ByVal AEnabled As Boolean)
            Start = AStart
            Enabled = AEnabled
        End Sub
    End Class

    ' First / previous / next / last buttons for a page of PageSize records from record Start
    Public Class cPrevNextPager
        Public FirstButton, PrevButton, NextButton, LastButton As cPagerItem
        Public CurrentPage, PageCount, FromIndex, ToIndex, RecordCount As Integer

        ''' <summary>
        ''' Example: StartRec 21, PageSize 20, TotalRecs 45 gives lastStart 41, CurrentPage 2,
        ''' PageCount 3, FromIndex 21 and ToIndex 40. First and Prev go to 1, Next goes to 41 (41
        ''' &lt;= 45, enabled), and Last goes to 41 (21 &lt; 41, enabled).
        ''' </summary>
        Public Sub New(ByVal StartRec As Integer, ByVal PageSize As Integer, ByVal TotalRecs As Integer)
            ' A zero or negative page size means one page holding every record. It is at least 1,
            ' so the divisions below never divide by zero.
            If PageSize <= 0 Then PageSize = Math.Max(TotalRecs, 1)
            If StartRec < 1 Then StartRec = 1
            RecordCount = Math.Max(TotalRecs, 0)
            ' lastStart is the first record of the last page; with no records it is 1.
            Dim lastStart As Integer = (Math.Max(RecordCount - 1, 0) \ PageSize) * PageSize + 1
            CurrentPage = (StartRec - 1) \ PageSize + 1
            PageCount = IIf(RecordCount > 0, (RecordCount - 1) \ PageSize + 1, 0)
            ' With no records, FromIndex, ToIndex and PageCount are all 0, and Next and Last are
            ' disabled.
            FromIndex = IIf(RecordCount > 0, StartRec, 0)
            ToIndex = Math.Min(StartRec + PageSize - 1, RecordCount)
            FirstButton = New cPagerItem(1, StartRec > 1)
            PrevButton = New cPagerItem(Math.Max(StartRec - PageSize, 1), StartRec > 1)
            NextButton = New cPagerItem(StartRec + PageSize, StartRec + PageSize <= RecordCount)
            LastButton = New cPagerItem(lastStart, StartRec < lastStart)
        End Sub
    End Class
#End Region

#Region "TEA"
    ' Encrypts a text with the Tiny Encryption Algorithm (128-bit key from the key text, 64-bit
    ' blocks); the result is URL-safe base64
    Public Class cTEA
        ''' <summary>
        ''' The key's UTF-8 bytes fill 16 bytes: a shorter key is padded with zeros, and bytes after
        ''' the 16th are ignored. BitConverter reads them as four words in the machine's byte order.
        ''' </summary>
        Private Shared Function KeyWords(ByVal Key As String) As UInteger()
            Dim k(3) As UInteger
            Dim kb(15) As Byte
            Dim keyBytes As Byte() = Text.Encoding.UTF8.GetBytes(Key)
            Array.Copy(keyBytes, kb, Math.Min(16, keyBytes.Length))
            For i As Integer = 0 To 3
                k(i) = BitConverter.ToUInt32(kb, i * 4)
            Next
            Return k
        End Function

        Public Shared Function Encrypt(ByVal Data As String, ByVal Key As String) As String
            Dim k As UInteger() = KeyWords(Key)
            Dim plain As Byte() = Text.Encoding.UTF8.GetBytes(Data)
            ' The length rounds up to the next multiple of 8 and always adds at least one zero
            ' byte: 5 bytes give 8, 8 give 16 and 0 give 8. Decrypt trims this zero padding.
            Dim buf((plain.Length \ 8 + 1) * 8 - 1) As Byte
            Array.Copy(plain, buf, plain.Length)
            For b As Integer = 0 To buf.Length - 1 Step 8
                Dim v0 As UInteger = BitConverter.ToUInt32(buf, b), v1 As UInteger = BitConverter.ToUInt32(buf, b + 4)
                ' sum is masked to 32 bits after each add, so it wraps like a 32-bit unsigned
                ' value.
                Dim sum As ULong = 0
                For r As Integer = 1 To 32
                    sum = (sum + &H9E3779B9UL) And &HFFFFFFFFUL
                    ' Operands are widened to ULong and masked back to 32 bits, because a UInteger
                    ' sum that overflows would throw under VB's default overflow checks.
                    v0 = CUInt((v0 + ((((CULng(v1) << 4) And &HFFFFFFFFUL) + k(0)) Xor (v1 + sum) Xor ((v1 >> 5) + CULng(k(1))))) And &HFFFFFFFFUL)
                    v1 = CUInt((v1 + ((((CULng(v0) << 4) And &HFFFFFFFFUL) + k(2)) Xor (v0 + sum) Xor ((v0 >> 5) + CULng(k(3))))) And &HFFFFFFFFUL)
                Next
                BitConverter.GetBytes(v0).CopyTo(buf, b)
                BitConverter.GetBytes(v1).CopyTo(buf, b + 4)
            Next
            ' Base64's "+", "/" and "=" become "-", "_" and "." so the text can sit in a URL;
            ' Decrypt swaps them back.
            Return Convert.ToBase64String(buf).Replace("+", "-").Replace("/", "_").Replace("=", ".")
        End Function

        ' The inverse of Encrypt: the blocks decrypted, less the zero bytes that padded them
        Public Shared Function Decrypt(ByVal Data As String, ByVal Key As String) As String
            Dim k As UInteger() = KeyWords(Key)
            ' Text that is not valid base64 throws FormatException. A decoded length that is not a
            ' multiple of 8 makes ToUInt32 throw on the last partial block.
            Dim buf As Byte() = Convert.FromBase64String(Data.Replace("-", "+").Replace("_", "/").Replace(".", "="))
            For b As Integer = 0 To buf.Length - 1 Step 8
                Dim v0 As UInteger = BitConverter.ToUInt32(buf, b), v1 As UInteger = BitConverter.ToUInt32(buf, b + 4)
                ' sum starts at the value Encrypt's sum reaches after 32 rounds. It is not cut to
                ' 32 bits, but only its low 32 bits reach each result, because every round's value
                ' is masked.
                Dim sum As ULong = &H9E3779B9UL * 32
                For r As Integer = 1 To 32
                    ' Rounds are undone in reverse: v1 before v0, each with the same sum that
                    ' round used in Encrypt. Subtracting in Long and masking wraps negative
                    ' results into the 32-bit range.
                    v1 = CUInt((v1 - (CLng((((CULng(v0) << 4) And &HFFFFFFFFUL) + k(2)) Xor (v0 + sum) Xor ((v0 >> 5) + CULng(k(3)))) And &HFFFFFFFFL)) And &HFFFFFFFFL)
                    v0 = CUInt((v0 - (CLng((((CULng(v1) << 4) And &HFFFFFFFFUL) + k(0)) Xor (v1 + sum) Xor ((v1 >> 5) + CULng(k(1)))) And &HFFFFFFFFL)) And &HFFFFFFFFL)
                    sum -= &H9E3779B9UL
                Next
                BitConverter.GetBytes(v0).CopyTo(buf, b)
                BitConverter.GetBytes(v1).CopyTo(buf, b + 4)
            Next
            ' All trailing NUL characters are trimmed, so a text that itself ended in NUL
            ' characters comes back without them.
            Return Text.Encoding.UTF8.GetString(buf).TrimEnd(ChrW(0))
        End Function
    End Class
#End Region

End Class
