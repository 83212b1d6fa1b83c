Partial Public Class AspNetMaker9_Travel_System_Centralized

    ' Field data types (cField.FldDataType)
    Public Const EW_DATATYPE_NUMBER As Integer = 1
    ''' <summary>
    ''' Set by cField's constructor from the ADO type number; KeyFilter quotes the value of every
    ''' key field that is not EW_DATATYPE_NUMBER.
    ''' </summary>
    Public Const EW_DATATYPE_DATE As Integer = 2
    Public Const EW_DATATYPE_STRING As Integer = 3
    Public Const EW_DATATYPE_BOOLEAN As Integer = 4
    Public Const EW_DATATYPE_MEMO As Integer = 5

    ' Row types (cTable.RowType)
    Public Const EW_ROWTYPE_VIEW As Integer = 1
    ''' <summary>
    ''' One of these values is held in cTable.RowType.
    ''' </summary>
    Public Const EW_ROWTYPE_ADD As Integer = 2
    Public Const EW_ROWTYPE_EDIT As Integer = 3
    Public Const EW_ROWTYPE_SEARCH As Integer = 4
    Public Const EW_ROWTYPE_MASTER As Integer = 5
    Public Const EW_ROWTYPE_AGGREGATEINIT As Integer = 6

    '
    ' Table base class: session state, SQL, sorting, URLs and events shared by every table
    '
    Public Class cTable
        Implements IDisposable

        ''' <summary>
        ''' Supplies Language for captions and Conn for Update.
        ''' </summary>
        Friend m_Page As AspNetMakerPage
        ''' <summary>
        ''' TableVar and TableName both start as the constructor's name; TableVar builds session
        ''' keys, phrase lookups and page URLs, while TableName is placed inside [dbo].[...] in the
        ''' SQL.
        ''' </summary>
        Public TableVar As String
        Public TableName As String
        ''' <summary>
        ''' Read only by the SQL property; ListSQL uses SessionOrderBy instead.
        ''' </summary>
        Public SqlOrderBy As String = "" ' Default order
        ''' <summary>
        ''' Fields keeps AddField order, and KeyFields keeps the key fields in that same order,
        ''' which fixes the order of terms in KeyFilter and KeyUrl.
        ''' </summary>
        Public Fields As New List(Of cField)
        Public KeyFields As New List(Of cField)
        ''' <summary>
        ''' UpdateSort compares CurrentOrder with each field's FldName and reads CurrentOrderType as
        ''' ASC, as DESC, or as anything else, which means toggle.
        ''' </summary>
        Public CurrentOrder As String = ""
        Public CurrentOrderType As String = ""
        ''' <summary>
        ''' Used alone by SQL and added to SessionWhere by the list and count SQL.
        ''' </summary>
        Public CurrentFilter As String = ""
        Public CurrentAction As String = ""
        Public Export As String = ""
        Public RowType As Integer
        ''' <summary>
        ''' Keys are case-insensitive, so "Title" and "title" are one attribute.
        ''' </summary>
        Public RowAttrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public CssClass As String = ""
        Public CssStyle As String = ""
        Public TableCustomInnerHtml As String = ""
        Public UseTokenInUrl As Boolean = False
        Public ExportAll As Boolean = True
        Public GridAddRowCount As Integer = 5
        Public AllowAddDeleteRow As Boolean = True
        Public SendEmail As Boolean
        Public EventCancelled As Boolean
        Public CancelMessage As String = ""
        Public DetailAdd As Boolean
        Public DetailEdit As Boolean

        Public Sub New(ByVal APage As AspNetMakerPage, ByVal name As String)
            m_Page = APage
            TableVar = name
            TableName = name
        End Sub

        ' Language object of the page
        Public ReadOnly Property Language() As cLanguage
            Get
                ' m_Page is set in the constructor before any AddField call, so constructors of
                ' derived tables can already use phrases.
                Return m_Page.Language
            End Get
        End Property

        ' Add a field: FldVar is "x_" & name, the column defaults to the name
        Protected Function AddField(ByVal name As String, ByVal fldType As Integer, Optional ByVal dateFormat As Integer = 0, Optional ByVal column As String = "", Optional ByVal isKey As Boolean = False, Optional ByVal isUpload As Boolean = False) As cField
            ' An empty column means the column has the field's name.
            If column = "" Then column = name
            ' For AddField("zEmail", 202, column:="Email") this builds FldVar "x_zEmail", FldName
            ' "Email" and FldExpression "[Email]".
            Dim fld As New cField(TableVar, TableName, "x_" & name, column, "[" & column & "]", fldType, dateFormat, isUpload)
            ' Table must be set for caption and title phrases; without it FldPhrase returns an
            ' empty string.
            fld.Table = Me
            Fields.Add(fld)
            ' Key fields stay in Fields as well, so ResetAttrs and SetupFieldTitles treat them
            ' like the rest.
            If isKey Then KeyFields.Add(fld)
            Return fld
        End Function

        Public ReadOnly Property TableCaption() As String
            Get
                Return Language.TablePhrase(TableVar, "TblCaption")
            End Get
        End Property

#Region "Session state"

        ' Session variable name for this table
        Public Shared Function SessionKey(ByVal tblVar As String, ByVal name As String) As String
            ' Shared so that cField and cUpload build the same keys; SessionKey("Agents",
            ' "OrderBy") gives EW_SESSION_PREFIX & "Agents_OrderBy".
            Return EW_SESSION_PREFIX & tblVar & "_" & name
        End Function

        Private Property Sess(ByVal name As String) As Object
            Get
                ' Each table has its own session entries, keyed by TableVar.
                Return ew_Session(SessionKey(TableVar, name))
            End Get
            Set(ByVal v As Object)
                ew_Session(SessionKey(TableVar, name)) = v
            End Set
        End Property

        Public Property SessionOrderBy() As String
            Get
                Return Convert.ToString(Sess("OrderBy"))
            End Get
            Set(ByVal v As String)
                Sess("OrderBy") = v
            End Set
        End Property

        Public Property StartRecordNumber() As Integer
            Get
                ' When the entry holds Nothing, Convert.ToInt32 gives 0, so a fresh session starts
                ' at 0.
                Return Convert.ToInt32(Sess("Start"))
            End Get
            Set(ByVal v As Integer)
                Sess("Start") = v
            End Set
        End Property

        Public Property RecordsPerPage() As Integer
            Get
                Return Convert.ToInt32(Sess("RecPerPage"))
            End Get
            Set(ByVal v As Integer)
                Sess("RecPerPage") = v
            End Set
        End Property

        Public Property SessionWhere() As String
            Get
                Return Convert.ToString(Sess("Where"))
            End Get
            Set(ByVal v As String)
                Sess("Where") = v
            End Set
        End Property

        Public Property SearchWhere() As String
            Get
                Return Convert.ToString(Sess("SearchWhere"))
            End Get
            Set(ByVal v As String)
                Sess("SearchWhere") = v
            End Set
        End Property

        ' Return URL (the list page when none is stored)
        Public Property ReturnUrl() As String
            Get
                Dim sUrl As String = Convert.ToString(Sess("ReturnUrl"))
                ' A stored empty string counts as unset and gives ListUrl, e.g. "Agentslist.aspx".
                Return IIf(sUrl <> "", sUrl, ListUrl)
            End Get
            Set(ByVal v As String)
                Sess("ReturnUrl") = v
            End Set
        End Property

        Public Property ExportReturnUrl() As String
            Get
                Dim sUrl As String = Convert.ToString(Sess("ExportReturnUrl"))
                Return IIf(sUrl <> "", sUrl, ListUrl)
            End Get
            Set(ByVal v As String)
                Sess("ExportReturnUrl") = v
            End Set
        End Property

        ' Advanced search value, name is prefix & field parm (e.g. "x_CompanyID", "z_CompanyID")
        Public Sub SetAdvancedSearch(ByVal name As String, ByVal v As Object)
            ' The value is stored as text, so Nothing becomes "". A name such as "z_CompanyID" on
            ' UploadFiles is the same key that cField.GetAdvancedSearch("SearchOperator") reads
            ' for field x_CompanyID.
            Sess(name) = Convert.ToString(v)
        End Sub

        Public Function GetAdvancedSearch(ByVal name As String) As String
            Return Convert.ToString(Sess(name))
        End Function

        ' Record key
        Public Function GetKey(ByVal name As String) As Object
            ' Keys get their own "Key_" prefix, so they never share a session entry with a search
            ' value of the same name.
            Return Sess("Key_" & name)
        End Function

        Public Sub SetKey(ByVal name As String, ByVal v As Object)
            Sess("Key_" & name) = v
        End Sub

#End Region

#Region "SQL"

        ' Filter from the key fields' current values
        Public ReadOnly Property KeyFilter() As String
            Get
                Dim sFilter As String = ""
                For Each fld As cField In KeyFields
                    Dim sVal As String
                    ' A number key that fails IsNumeric ends the loop at once and yields "0=1", a
                    ' filter that matches no row.
                    If fld.FldDataType = EW_DATATYPE_NUMBER Then
                        If Not IsNumeric(fld.CurrentValue) Then Return "0=1" ' Invalid key
                        sVal = ew_AdjustSql(fld.CurrentValue)
                    Else
                        ' All other types are quoted after passing through ew_AdjustSql.
                        sVal = "'" & ew_AdjustSql(fld.CurrentValue) & "'"
                    End If
                    ' With no key fields the loop does not run and the filter stays empty.
                    If sFilter <> "" Then sFilter &= " AND "
                    sFilter &= fld.FldExpression & " = " & sVal
                Next
                Return sFilter
            End Get
        End Property

        Private Function BuildSql(ByVal sSelect As String, ByVal sWhere As String, ByVal sOrderBy As String) As String
            ' BuildSql("SELECT COUNT(*)", "[CompanyID] = 2", "") on UploadFiles gives "SELECT
            ' COUNT(*) FROM [dbo].[UploadFiles] WHERE [CompanyID] = 2"; an empty where or order
            ' part is left out.
            Dim sSql As String = sSelect & " FROM [dbo].[" & TableName & "]"
            If sWhere <> "" Then sSql &= " WHERE " & sWhere
            If sOrderBy <> "" Then sSql &= " ORDER BY " & sOrderBy
            Return sSql
        End Function

        ' SQL for one record (CurrentFilter)
        Public ReadOnly Property SQL() As String
            Get
                ' CurrentFilter must be set, for example to KeyFilter, before this is read; when
                ' it is empty, the SQL selects the whole table.
                Return BuildSql("SELECT *", CurrentFilter, SqlOrderBy)
            End Get
        End Property

        Private ReadOnly Property ListWhere() As String
            Get
                Dim sWhere As String = SessionWhere
                ' ew_AddFilter takes sWhere by reference and adds CurrentFilter to it, so the list
                ' and count SQL see the stored where and the current filter together.
                ew_AddFilter(sWhere, CurrentFilter)
                Return sWhere
            End Get
        End Property

        ' SQL for the list page
        Public ReadOnly Property ListSQL() As String
            Get
                Return BuildSql("SELECT *", ListWhere, SessionOrderBy)
            End Get
        End Property

        Public ReadOnly Property SelectCountSQL() As String
            Get
                ' Uses the same where as ListSQL, so the count matches the rows listed; a count
                ' needs no order.
                Return BuildSql("SELECT COUNT(*)", ListWhere, "")
            End Get
        End Property

        ' Update the record of KeyFilter, rs holds column name -> new value
        Public Function Update(ByVal rs As OrderedDictionary) As Integer
            Dim sSet As String = ""
            Dim parms As New OrderedDictionary
            ' Each key of rs serves as both the column name and the parameter name, so rs
            ' {"Title": "A", "Show": True} gives "[Title]=@Title, [Show]=@Show" with parameters
            ' Title and Show.
            For Each sCol As String In rs.Keys
                If sSet <> "" Then sSet &= ", "
                sSet &= "[" & sCol & "]=@" & sCol
                parms(sCol) = rs(sCol)
            Next
            ' The WHERE comes from KeyFilter, so the key fields' CurrentValue must hold the
            ' record's key before the call; the result is whatever m_Page.Conn.Execute returns.
            Return m_Page.Conn.Execute("UPDATE [dbo].[" & TableName & "] SET " & sSet & " WHERE " & KeyFilter, parms)
        End Function

#End Region

#Region "Sorting"

        ' Set the sort of fld from CurrentOrder/CurrentOrderType, other fields lose their sort
        Public Sub UpdateSort(ByVal fld As cField)
            ' Called once per field; FldName is the column, so the order parameter must be
            ' "Email", not "zEmail".
            If CurrentOrder = fld.FldName Then
                Dim sType As String = CurrentOrderType.ToUpper()
                ' Any other order type toggles the stored sort: "ASC" becomes "DESC", while "DESC"
                ' or no sort becomes "ASC".
                If sType <> "ASC" AndAlso sType <> "DESC" Then sType = IIf(fld.Sort = "ASC", "DESC", "ASC")
                fld.Sort = sType
                ' Example: CurrentOrder "Title", CurrentOrderType "" and Title stored as ASC give
                ' Sort "DESC" and SessionOrderBy "[Title] DESC".
                SessionOrderBy = fld.FldExpression & " " & sType
            Else
                ' Other fields only lose their stored sort; SessionOrderBy is written only by the
                ' matching field.
                fld.Sort = ""
            End If
        End Sub

        ' URL of a column header click (reverse of the current sort)
        Public Function SortUrl(ByVal fld As cField) As String
            ' The link sends FldName and the opposite of the current sort, which UpdateSort then
            ' applies; an unsorted field links to ASC.
            Return ew_CurrentPage() & "?order=" & ew_UrlEncode(fld.FldName) & "&ordertype=" & IIf(fld.Sort = "ASC", "DESC", "ASC")
        End Function

#End Region

#Region "URLs"

        ' Key part of the record URLs
        Public ReadOnly Property KeyUrl() As String
            Get
                Dim sUrl As String = ""
                For Each fld As cField In KeyFields
                    If sUrl <> "" Then sUrl &= "&"
                    ' Each key field contributes FldName=value with the value URL-encoded, e.g.
                    ' "BranchID=2&LanguageID=1".
                    sUrl &= fld.FldName & "=" & ew_UrlEncode(fld.CurrentValue)
                Next
                Return sUrl
            End Get
        End Property

        Public ReadOnly Property ListUrl() As String
            Get
                ' Page names are TableVar plus a suffix, e.g. "UploadFileslist.aspx".
                Return TableVar & "list.aspx"
            End Get
        End Property

        Public ReadOnly Property AddUrl() As String
            Get
                Return TableVar & "add.aspx"
            End Get
        End Property

        Public ReadOnly Property ViewUrl() As String
            Get
                Return TableVar & "view.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property EditUrl() As String
            Get
                ' With no key fields, the URL ends in "?".
                Return TableVar & "edit.aspx?" & KeyUrl
            End Get
        End Property

        Public Function GetEditUrl(ByVal parm As String) As String
            ' A non-empty parm is appended after "&", so GetEditUrl("x=1") gives
            ' "UploadFilesedit.aspx?UploadID=9&x=1" for record 9.
            Return EditUrl & IIf(parm <> "", "&" & parm, "")
        End Function

        Public ReadOnly Property CopyUrl() As String
            Get
                ' Copy opens the add page with the key of the record the copy is made from.
                Return TableVar & "add.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property DeleteUrl() As String
            Get
                Return TableVar & "delete.aspx?" & KeyUrl
            End Get
        End Property

        Public ReadOnly Property InlineEditUrl() As String
            Get
                ' Inline edit and copy stay on the current page and add a=edit or a=copy after the
                ' key.
                Return ew_CurrentPage() & "?" & KeyUrl & "&a=edit"
            End Get
        End Property

        Public ReadOnly Property InlineCopyUrl() As String
            Get
                Return ew_CurrentPage() & "?" & KeyUrl & "&a=copy"
            End Get
        End Property

#End Region

#Region "Rendering"

        Public ReadOnly Property HighlightName() As String
            Get
                Return TableVar & "_Highlight"
            End Get
        End Property

        Public ReadOnly Property RowAttributes() As String
            Get
                ' RowAttrs are rendered first and class and style are appended after them; an
                ' empty CssClass or CssStyle adds nothing.
                Dim sAtt As String = cField.RenderAttrs(RowAttrs, "")
                If CssClass <> "" Then sAtt &= " class=""" & CssClass & """"
                If CssStyle <> "" Then sAtt &= " style=""" & CssStyle & """"
                Return sAtt
            End Get
        End Property

        ''' <summary>
        ''' Clears CssClass, CssStyle and RowAttrs here, and each field's attribute dictionaries
        ''' through cField.ResetAttrs.
        ''' </summary>
        Public Sub ResetAttrs()
            CssClass = ""
            CssStyle = ""
            RowAttrs.Clear()
            For Each fld As cField In Fields
                fld.ResetAttrs()
            Next
        End Sub

        ' Field titles as the edit controls' title attributes
        Public Sub SetupFieldTitles()
            For Each fld As cField In Fields
                Dim sTitle As String = fld.FldTitle
                ' Only non-empty titles are written, and ResetAttrs removes them again, so this
                ' call belongs after ResetAttrs.
                If sTitle <> "" Then fld.EditAttrs("title") = sTitle
            Next
        End Sub

#End Region

#Region "Events"

        ' Recordset Selecting event
        Public Sub Recordset_Selecting(ByRef filter As String)
        End Sub

        ' Recordset Selected event
        Public Sub Recordset_Selected(ByVal rs As SqlDataReader)
        End Sub

        ' Recordset Search Validated event
        Public Sub Recordset_SearchValidated()
        End Sub

        ' Recordset Searching event
        Public Sub Recordset_Searching(ByRef filter As String)
        End Sub

        ' Row Selecting event
        Public Sub Row_Selecting(ByRef filter As String)
        End Sub

        ' Row Selected event
        Public Sub Row_Selected(ByRef rs As OrderedDictionary)
        End Sub

        ' Row Rendering event
        Public Sub Row_Rendering()
        End Sub

        ' Row Rendered event
        Public Sub Row_Rendered()
        End Sub

        ' Row Updating event
        Public Function Row_Updating(ByVal rsold As OrderedDictionary, ByRef rsnew As OrderedDictionary) As Boolean
            ' The base event returns True without looking at either record.
            Return True
        End Function

        ' Row Updated event
        Public Sub Row_Updated(ByVal rsold As OrderedDictionary, ByVal rsnew As OrderedDictionary)
        End Sub

#End Region

        ' Nothing is held open by a table object
        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

    '
    ' Field class
    '
    Public Class cField
        Public TblVar As String
        Public TblName As String
        Public FldVar As String ' "x_" & name
        Public FldName As String ' Column
        Public FldExpression As String ' "[Column]"
        ''' <summary>
        ''' FldType keeps the ADO number, and FldDataType the category the constructor derives from
        ''' it.
        ''' </summary>
        Public FldType As Integer ' ADO type number
        Public FldDataType As Integer
        Public FldDateTimeFormat As Integer
        Public FldErrMsg As String = ""
        Public FldIsDetailKey As Boolean
        Public [ReadOnly] As Boolean
        Public Visible As Boolean = True
        ''' <summary>
        ''' Holds the last value written through DbValue, FormValue or QueryStringValue, or set
        ''' directly; KeyFilter and KeyUrl read it.
        ''' </summary>
        Public CurrentValue As Object
        Public ViewValue As Object
        Public EditValue As Object
        Public EditValue2 As Object
        ''' <summary>
        ''' An empty or blank HrefValue makes LinkAttributes empty.
        ''' </summary>
        Public HrefValue As Object = ""
        Public TooltipValue As String = ""
        Public CustomMsg As String = ""
        Public EditCustomAttributes As String = ""
        Public ViewCustomAttributes As String = ""
        Public CellCustomAttributes As String = ""
        Public LinkCustomAttributes As String = ""
        Public EditAttrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public ViewAttrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public CellAttrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public LinkAttrs As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        Public AdvancedSearch As New cAdvancedSearch
        ''' <summary>
        ''' Nothing unless the field was added with isUpload.
        ''' </summary>
        Public Upload As cUpload ' File fields only
        ''' <summary>
        ''' Set by cTable.AddField; a field built elsewhere has no Table and gets empty captions.
        ''' </summary>
        Public Table As cTable
        Private m_DbValue As Object
        Private m_FormValue As String
        Private m_QueryStringValue As String

        Public Sub New(ByVal tblVar As String, ByVal tblName As String, ByVal fldVar As String, ByVal fldName As String, ByVal fldExpression As String, ByVal fldType As Integer, ByVal dateFormat As Integer, ByVal isUpload As Boolean)
            Me.TblVar = tblVar
            Me.TblName = tblName
            Me.FldVar = fldVar
            Me.FldName = fldName
            Me.FldExpression = fldExpression
            Me.FldType = fldType
            FldDateTimeFormat = dateFormat
            ' For the tables here, 3 and 6 map to number, 135 to date, 11 to boolean and 203 to
            ' memo, while 202 falls through to string.
            Select Case fldType
                Case 2, 3, 4, 5, 6, 14, 16, 17, 18, 19, 20, 21, 131, 139
                    FldDataType = EW_DATATYPE_NUMBER
                Case 7, 133, 134, 135, 145, 146
                    FldDataType = EW_DATATYPE_DATE
                Case 11
                    FldDataType = EW_DATATYPE_BOOLEAN
                Case 201, 203
                    FldDataType = EW_DATATYPE_MEMO
                Case Else
                    FldDataType = EW_DATATYPE_STRING
            End Select
            ' The cUpload keeps tblVar and fldVar to name its session entries and form inputs.
            If isUpload Then Upload = New cUpload(tblVar, fldVar)
        End Sub

        ' Database value (also the current value)
        Public Property DbValue() As Object
            Get
                Return m_DbValue
            End Get
            Set(ByVal v As Object)
                m_DbValue = v
                ' Setting DbValue, FormValue or QueryStringValue also overwrites CurrentValue, so
                ' whichever was set last becomes the current value.
                CurrentValue = v
            End Set
        End Property

        ' Posted value (also the current value)
        Public Property FormValue() As String
            Get
                Return m_FormValue
            End Get
            Set(ByVal v As String)
                m_FormValue = v
                CurrentValue = v
            End Set
        End Property

        ' Query string value (also the current value)
        Public Property QueryStringValue() As String
            Get
                Return m_QueryStringValue
            End Get
            Set(ByVal v As String)
                m_QueryStringValue = v
                CurrentValue = v
            End Set
        End Property

        ' Put value into rs(FldName) unless skipped, an empty value becomes the default
        Public Sub SetDbValue(ByVal rs As OrderedDictionary, ByVal value As Object, ByVal def As Object, ByVal skip As Boolean)
            ' With skip set, rs is left untouched, so the column stays out of the update.
            If skip Then Exit Sub
            ' Nothing, DBNull and empty text all become def, e.g. value "" with def DBNull.Value
            ' stores DBNull.
            If value Is Nothing OrElse IsDBNull(value) OrElse Convert.ToString(value) = "" Then value = def
            ' The key is FldName, the column, which cTable.Update turns into "[Email]=@Email" for
            ' zEmail.
            rs(FldName) = value
        End Sub

        ' Phrase of this field in the language file
        Private Function FldPhrase(ByVal id As String) As String
            If Table Is Nothing Then Return ""
            ' Substring(2) drops "x_", so field x_zEmail of table Agents looks up its phrases
            ' under "Agents" and "zEmail".
            Return Table.Language.FieldPhrase(TblVar, FldVar.Substring(2), id)
        End Function

        Public ReadOnly Property FldCaption() As String
            Get
                Return FldPhrase("FldCaption")
            End Get
        End Property

        Public ReadOnly Property FldTitle() As String
            Get
                Return FldPhrase("FldTitle")
            End Get
        End Property

        ' Caption of option i (1 = true, 2 = false for check boxes), empty when none
        Public ReadOnly Property FldTagCaption(ByVal i As Integer) As String
            Get
                ' FldTagCaption(1) reads the phrase "FldTagCaption1".
                Return FldPhrase("FldTagCaption" & i)
            End Get
        End Property

        ' Sort order kept in Session ("ASC", "DESC" or "")
        Public Property Sort() As String
            Get
                ' For Phone of Agents the entry is EW_SESSION_PREFIX & "Agents_x_Phone_Sort"; an
                ' entry holding Nothing gives "".
                Return Convert.ToString(ew_Session(cTable.SessionKey(TblVar, FldVar & "_Sort")))
            End Get
            Set(ByVal v As String)
                ew_Session(cTable.SessionKey(TblVar, FldVar & "_Sort")) = v
            End Set
        End Property

        ' Stored advanced search value of this field (the entry cTable.SetAdvancedSearch writes)
        Public Function GetAdvancedSearch(ByVal name As String) As String
            Dim sPrefix As String
            ' Names not listed, including "SearchValue", use "x_".
            Select Case name
                Case "SearchOperator" : sPrefix = "z_"
                Case "SearchCondition" : sPrefix = "v_"
                Case "SearchValue2" : sPrefix = "y_"
                Case "SearchOperator2" : sPrefix = "w_"
                Case Else : sPrefix = "x_"
            End Select
            ' The key matches cTable.SetAdvancedSearch: for x_CompanyID with "SearchOperator",
            ' both use TblVar & "_z_CompanyID".
            Return Convert.ToString(ew_Session(cTable.SessionKey(TblVar, sPrefix & FldVar.Substring(2))))
        End Function

        ' Upload folder (relative to the site root)
        Public ReadOnly Property UploadPath() As String
            Get
                ' Read from AppSettings on each call; a missing key gives Nothing.
                Return System.Configuration.ConfigurationManager.AppSettings("UploadDestPath")
            End Get
        End Property

        ' View value for a list cell
        Public ReadOnly Property ListViewValue() As String
            Get
                Dim sVal As String = Convert.ToString(ViewValue)
                ' A blank or whitespace-only value shows "&nbsp;" so the cell is not empty; other
                ' values are HTML-encoded.
                Return IIf(sVal.Trim() <> "", ew_HtmlEncode(sVal), "&nbsp;")
            End Get
        End Property

        ' Attributes as HTML
        Public Shared Function RenderAttrs(ByVal attrs As Dictionary(Of String, String), ByVal custom As String) As String
            Dim sAtt As String = ""
            For Each kv As KeyValuePair(Of String, String) In attrs
                ' Only attributes with a value are written, each with a leading space and an
                ' encoded value, so {"title": "Hi"} gives ' title="Hi"'.
                If ew_NotEmpty(kv.Value) Then sAtt &= " " & kv.Key & "=""" & ew_HtmlEncode(kv.Value) & """"
            Next
            ' The custom string is appended as it is, without encoding.
            If ew_NotEmpty(custom) Then sAtt &= " " & custom
            Return sAtt
        End Function

        Public ReadOnly Property EditAttributes() As String
            Get
                Return RenderAttrs(EditAttrs, EditCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property ViewAttributes() As String
            Get
                Return RenderAttrs(ViewAttrs, ViewCustomAttributes)
            End Get
        End Property

        Public ReadOnly Property CellAttributes() As String
            Get
                Return RenderAttrs(CellAttrs, CellCustomAttributes)
            End Get
        End Property

        ' Link attributes, empty when there is no link
        Public ReadOnly Property LinkAttributes() As String
            Get
                Dim sHref As String = Convert.ToString(HrefValue)
                ' With no href, the link attributes are left out as well.
                If sHref.Trim() = "" Then Return ""
                Return " href=""" & ew_HtmlEncode(sHref) & """" & RenderAttrs(LinkAttrs, LinkCustomAttributes)
            End Get
        End Property

        Public Sub ResetAttrs()
            ' Only the dictionaries are cleared, including any title set by SetupFieldTitles; the
            ' custom attribute strings remain.
            EditAttrs.Clear()
            ViewAttrs.Clear()
            CellAttrs.Clear()
            LinkAttrs.Clear()
        End Sub

    End Class

    '
    ' Advanced search values of a field (x_, z_, v_, y_, w_ of the search form)
    '
    Public Class cAdvancedSearch
        Public SearchValue As Object = ""
        Public SearchOperator As String = ""
        Public SearchCondition As String = ""
        Public SearchValue2 As Object = ""
        Public SearchOperator2 As String = ""
    End Class

    '
    ' Uploaded file of a file field
    '
    Public Class cUpload
        ''' <summary>
        ''' Values above 0 make UploadFile read the grid input of that row.
        ''' </summary>
        Public Index As Integer = -1
        Public TblVar As String
        Public FldVar As String
        Public DbValue As Object = DBNull.Value ' File name in the database
        Public Value As Object = DBNull.Value ' File bytes, DBNull when no file
        Public FileName As String = ""
        Public FileSize As Integer
        Public ContentType As String = ""
        Public Action As String = "" ' "1" keep, "2" remove, "3" replace
        Public Message As String = ""

        Public Sub New(ByVal tblVar As String, ByVal fldVar As String)
            Me.TblVar = tblVar
            Me.FldVar = fldVar
        End Sub

        ''' <summary>
        ''' Entries are per table and field, e.g. EW_SESSION_PREFIX &amp;
        ''' "UploadFiles_x_zUpload_Value".
        ''' </summary>
        Private Property Sess(ByVal name As String) As Object
            Get
                Return ew_Session(cTable.SessionKey(TblVar, FldVar & "_" & name))
            End Get
            Set(ByVal v As Object)
                ew_Session(cTable.SessionKey(TblVar, FldVar & "_" & name)) = v
            End Set
        End Property

        ' Action from the form ("a_" & field name)
        Public Sub SetForm(ByVal objForm As cFormObj)
            ' The action input drops "x_", e.g. "a_zUpload" for x_zUpload.
            Action = objForm.GetValue("a_" & FldVar.Substring(2))
        End Sub

        ' Read the posted file (input "x_Name", "x<Index>_Name" in a grid row)
        Public Function UploadFile() As Boolean
            Try
                ' Cleared first, so a request without a file leaves Value DBNull, FileName "" and
                ' FileSize 0; ContentType keeps its previous value.
                Value = DBNull.Value
                FileName = ""
                FileSize = 0
                ' With Index 2 and FldVar "x_zUpload", Substring(1) is "_zUpload" and the input is
                ' "x2_zUpload"; Index 0 or -1 uses "x_zUpload".
                Dim file As HttpPostedFile = HttpContext.Current.Request.Files(IIf(Index > 0, "x" & Index & FldVar.Substring(1), FldVar))
                ' A file of length 0 counts as no file.
                If file IsNot Nothing AndAlso file.ContentLength > 0 Then
                    ' Path.GetFileName keeps only the last part of the name the browser sent.
                    FileName = Path.GetFileName(file.FileName)
                    FileSize = file.ContentLength
                    ContentType = file.ContentType
                    Value = New BinaryReader(file.InputStream).ReadBytes(FileSize)
                End If
                ' Returns True even when no file was posted; it returns False only when reading
                ' throws, with the exception text in Message.
                Return True
            Catch ex As Exception
                Message = ex.Message
                Return False
            End Try
        End Function

        ' Keep the upload in Session
        Public Sub SaveToSession()
            ' DbValue is saved too, but RestoreFromSession leaves it alone; RestoreDbFromSession
            ' brings it back separately.
            Sess("Value") = Value
            Sess("FileName") = FileName
            Sess("FileSize") = FileSize
            Sess("ContentType") = ContentType
            Sess("DbValue") = DbValue
        End Sub

        Public Sub RestoreFromSession()
            ' An entry holding Nothing gives DBNull, the same no-file value that UploadFile uses.
            Value = IIf(Sess("Value") Is Nothing, DBNull.Value, Sess("Value"))
            FileName = Convert.ToString(Sess("FileName"))
            FileSize = Convert.ToInt32(Sess("FileSize"))
            ContentType = Convert.ToString(Sess("ContentType"))
        End Sub

        Public Sub RestoreDbFromSession()
            ' Without a stored value, DbValue keeps its current value.
            If Sess("DbValue") IsNot Nothing Then DbValue = Sess("DbValue")
        End Sub

        Public Sub RemoveFromSession()
            ' Clears each of the five entries that SaveToSession writes.
            For Each sName As String In New String() {"Value", "FileName", "FileSize", "ContentType", "DbValue"}
                Sess(sName) = Nothing
            Next
        End Sub

        ' Write the file into the upload folder
        Public Function SaveToFile(ByVal path As String, ByVal newFileName As String, ByVal overwrite As Boolean) As Boolean
            ' Without file bytes nothing is written and the result is False.
            If IsDBNull(Value) Then Return False
            Dim sFolder As String = ew_UploadPathEx(True, path)
            ' CreateDirectory does nothing when the folder already exists.
            Directory.CreateDirectory(sFolder)
            ' The parameter named path hides System.IO.Path, hence the full name here.
            Dim sFile As String = System.IO.Path.Combine(sFolder, newFileName)
            ' When overwrite is False, an existing file is kept and False is returned.
            If Not overwrite AndAlso File.Exists(sFile) Then Return False
            File.WriteAllBytes(sFile, CType(Value, Byte()))
            Return True
        End Function

    End Class

End Class
