'
' Lookup page of the search panels' lists: runs a list's lookup SQL, which the view hands to the
' browser encrypted (s), with the parent list's value (f) in place of {filter_value}, and answers
' the rows' value and text as JSON, [["value","text"], ...]. Only a logged-in user gets rows.
'
Partial Public Class ewlookup
    Inherits AspNetMaker9_Travel_System_Centralized

    Protected Sub Page_Load(ByVal sender As Object, ByVal e As EventArgs)
        Security = New cAdvancedSecurity(Nothing)
        If Not Security.IsLoggedIn() Then Security.AutoLogin()
        ew_Header(False)
        Response.ContentType = "application/json"
        Dim rows As New List(Of String)
        Dim sSql As String = If(Security.IsLoggedIn(), cTEA.Decrypt(ew_Get("s"), EW_RANDOM_KEY), "")
        ' A list that hangs on a parent list has no rows while the parent has no value
        If sSql <> "" AndAlso Not (sSql.Contains("{filter_value}") AndAlso ew_Get("f") = "") Then
            Using c As New cConnection
                Dim cmd As New SqlCommand(sSql.Replace("{filter_value}", "@filter_value"), c.Conn)
                cmd.Parameters.AddWithValue("@filter_value", ew_Get("f"))
                Using dr As SqlDataReader = cmd.ExecuteReader()
                    While dr.Read()
                        rows.Add("[""" & ew_JsEncode2(dr(0)) & """,""" & ew_JsEncode2(dr(1)) & """]")
                    End While
                End Using
            End Using
        End If
        ew_Write("[" & String.Join(",", rows) & "]")
    End Sub

End Class
