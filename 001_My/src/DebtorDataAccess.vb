Imports System.Data.Odbc
Imports System.Text.RegularExpressions
Imports System.Net

Partial Public NotInheritable Class DebtorDataAccess

    ''' <summary>
    ''' One connection object shared by every method. OpenConnection opens it only when it is not
    ''' already open, so each public method can call OpenConnection first without reconnecting each
    ''' time; CloseConnection closes and disposes it.
    ''' </summary>
    Private dbConnection As New OdbcConnection
    ''' <summary>
    ''' Shared DataSet that GetRowValue, GetRowText and GetRowDate read by table name, field name
    ''' and row index; LoadDebtorCase clears it before the co-debtor reads.
    ''' </summary>
    Private caseData As New DataSet
    Private settingText, providerText As String
    ''' <summary>
    ''' Computed once when the instance is created: the base directory plus resolved text is used as
    ''' a String.Format template, with today's date (formatted by a resolved pattern) as its
    ''' argument. An instance that stays alive past midnight keeps the earlier date.
    ''' </summary>
    Private yearFolder As String = String.Format(AppDomain.CurrentDomain.BaseDirectory + StringResolver.Resolve(309513979), Date.Today.ToString(StringResolver.Resolve(309513956)))
    ''' <summary>
    ''' Read once per instance from an INI file on the drive of the application directory (the first
    ''' two characters of the base path, a drive letter and colon). The fourth argument is the
    ''' fallback given to IniReader. The flag picks the password in OpenConnection and the query in
    ''' GetLastInsertId.
    ''' </summary>
    Private isLegacyServer As Boolean = (IniReader.ReadIniValue(AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) + StringResolver.Resolve(309510348), StringResolver.Resolve(309510327), StringResolver.Resolve(309510312), StringResolver.Resolve(309511336)) = StringResolver.Resolve(309510295))

    ''' <summary>
    ''' Returns True when the shared connection is already open or could be opened. Otherwise it
    ''' shows a message box and returns False. Callers test this result and skip their database work
    ''' on False.
    ''' </summary>
    Private Function OpenConnection() As Boolean

        Dim pGB As String = String.Empty
        Dim pGU As String = StringResolver.Resolve(309510287)
        Dim pGP As String = StringResolver.Resolve(309510275)
        Dim isOpen As Boolean = False
        Dim attempts As Integer
        Dim lastError As String = String.Empty
        ' Any state other than Open, including Broken, leads to a fresh connection string and new
        ' open attempts.
        If dbConnection.State <> ConnectionState.Open Then
            If isLegacyServer Then pGP = StringResolver.Resolve(309510265)
            ' The server value comes from the same INI file and section as isLegacyServer, under a
            ' different key, and is also shown in the failure message.
            pGB = IniReader.ReadIniValue(AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) + StringResolver.Resolve(309510348), StringResolver.Resolve(309510327), StringResolver.Resolve(309510254), StringResolver.Resolve(309510265))

            ' The connection string is rebuilt on every reconnect, so a changed INI value takes
            ' effect at the next open.
            dbConnection.ConnectionString = StringResolver.Resolve(309510244) & pGB & StringResolver.Resolve(309510233) & pGP & StringResolver.Resolve(309510221) & pGU & StringResolver.Resolve(309510209)

            ' attempts starts at 0 and is raised before each try, so at most 9 opens are tried
            ' (attempts 1 to 9), back to back with no delay between them.
            Do Until attempts > 8 OrElse isOpen = True
                attempts += 1
                Try
                    dbConnection.Open()
                    isOpen = True
                Catch ex As Exception
                    ' Only the message of the last failed attempt is kept for the message box.
                    lastError = StringResolver.Resolve(309510201) & ex.Message
                    isOpen = False
                End Try
            Loop
        Else
            isOpen = True
        End If
        If isOpen = False Then MsgBox(StringResolver.Resolve(309510159) + pGB + lastError)
        Return isOpen

    End Function

    ''' <summary>
    ''' Closes and disposes only when the state's name equals the resolved text. In any other state
    ''' nothing happens.
    ''' </summary>
    Public Sub CloseConnection()

        If dbConnection.State.ToString = StringResolver.Resolve(309510606) Then
            dbConnection.Close()
            dbConnection.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Builds a DebtorCase by calling the Read* helpers for one entity. Index 1 selects the main
    ''' debtor and index 2 the co-debtor, and the bank-account request is read first because its
    ''' hasCoDebtor flag decides whether the second round runs.
    ''' </summary>
    Public Function LoadDebtorCase(as_EntityId As Long, as_UserName As String) As DebtorCase

        Dim lo_ReadEntity As New DebtorCase

        lo_ReadEntity.miscellaneous = ReadBankAccountRequest(as_EntityId)

        lo_ReadEntity.debtor = New ApplicationData
        lo_ReadEntity.debtor.contact = ReadContactDetails(as_EntityId, 1)
        lo_ReadEntity.debtor.personal = ReadDebtorRecord(as_EntityId, 1)
        lo_ReadEntity.debtor.professional = ReadProfessionalDetails(as_EntityId, 1)
        lo_ReadEntity.debtor.financial = ReadFinancialProfile(as_EntityId, 1)
        Dim lb_Selfemployed = lo_ReadEntity.debtor.professional.profession = StringResolver.Resolve(309516283)
        If lo_ReadEntity.miscellaneous.hasCoDebtor Then
            ' The shared DataSet is emptied before the co-debtor reads, so tables left by the main
            ' debtor's reads are not seen by the second round.
            caseData.Clear()
            lo_ReadEntity.coDebtor = New ApplicationData
            lo_ReadEntity.coDebtor.contact = ReadContactDetails(as_EntityId, 2)
            lo_ReadEntity.coDebtor.personal = ReadDebtorRecord(as_EntityId, 2)
            lo_ReadEntity.coDebtor.professional = ReadProfessionalDetails(as_EntityId, 2)
            lo_ReadEntity.coDebtor.financial = ReadFinancialProfile(as_EntityId, 2)
            Dim lb_Selfemployed2 = lo_ReadEntity.coDebtor.professional.profession = StringResolver.Resolve(309516283)
        Else
            ' Without a co-debtor an empty ApplicationData is still assigned, so callers get an
            ' object rather than Nothing in coDebtor.
            lo_ReadEntity.coDebtor = New ApplicationData()
        End If
        ' The partner is read only for one specific user name. For every other user it stays at
        ' its default.
        If as_UserName = StringResolver.Resolve(309510595) Then lo_ReadEntity.partner = ReadPartner(as_EntityId, as_UserName)

        Return lo_ReadEntity
    End Function

    ''' <summary>
    ''' Company counterpart of LoadDebtorCase: the request, company and people are always read, and
    ''' the partner only for the same resolved user name.
    ''' </summary>
    Public Function LoadCompanyCase(as_EntityId As Long, as_UserName As String) As CompanyCase
        Dim lo_ReadEntity As New CompanyCase
        lo_ReadEntity.miscellaneous = ReadCompanyBankAccountRequest(as_EntityId)
        lo_ReadEntity.company = ReadCompany(as_EntityId)
        lo_ReadEntity.personal = ReadCompanyPeople(as_EntityId)
        If as_UserName = StringResolver.Resolve(309510595) Then lo_ReadEntity.partner = ReadCompanyPartner(as_EntityId, as_UserName)
        Return lo_ReadEntity
    End Function

    ''' <summary>
    ''' Returns the third column (index 2) of the first row for the given id, converted to Decimal.
    ''' It returns 0 when the connection fails, no row comes back or the value is DBNull.
    ''' </summary>
    Private Function GetBalance(as_scrid As Long) As Decimal

        Dim ls_SQL As String
        Dim lds_cmnd As New OdbcCommand
        Dim ld_OPbalance As Decimal

        If OpenConnection() Then
            ls_SQL = StringResolver.Resolve(309523898) + as_scrid.ToString
            lds_cmnd.Connection = dbConnection
            lds_cmnd.CommandText = ls_SQL
            Dim logReader As OdbcDataReader = lds_cmnd.ExecuteReader()
            If logReader.HasRows Then
                logReader.Read()
                If Not IsDBNull(logReader.GetValue(2)) Then ld_OPbalance = logReader.GetValue(2)
            End If
            logReader.Close()
            lds_cmnd.Dispose()
        End If

        Return ld_OPbalance

    End Function

    ''' <summary>
    ''' Reads one cell of the shared DataSet and converts it to T. DBNull gives Nothing, which is
    ''' the default of T (0 for numbers). A value whose type name equals the resolved name and whose
    ''' text is blank after trimming also returns Nothing.
    ''' </summary>
    Private Function GetRowValue(Of T)(as_Table As String, as_Field As String, ai_Row As Integer) As T

        If IsDBNull(caseData.Tables(as_Table).Rows(ai_Row)(as_Field)) Then Return Nothing

        GetRowValue = CType(caseData.Tables(as_Table).Rows(ai_Row)(as_Field), T)
        ' The blank test runs only after the CType conversion, so for example "   " becomes
        ' Nothing instead of a whitespace value.
        If GetRowValue.GetType.ToString = StringResolver.Resolve(309523752) Then
            If GetRowValue.ToString.Trim.Length = 0 Then Return Nothing
        End If
        Return GetRowValue

    End Function

    ''' <summary>
    ''' Like GetRowValue but for text: DBNull, or a value whose type name equals the resolved name
    ''' and which is blank after trimming, returns as_default.
    ''' </summary>
    Private Function GetRowText(as_Table As String, as_Field As String, ai_Row As Integer, as_default As String) As String

        If IsDBNull(caseData.Tables(as_Table).Rows(ai_Row)(as_Field)) Then Return as_default

        GetRowText = CType(caseData.Tables(as_Table).Rows(ai_Row)(as_Field), String)
        If GetRowText.GetType.ToString = StringResolver.Resolve(309523752) Then
            If GetRowText.ToString.Trim.Length = 0 Then GetRowText = as_default
        End If
        Return GetRowText

    End Function

    ''' <summary>
    ''' Returns the cell as text in the resolved date pattern, which is the same pattern
    ''' LoadOfferContact writes and GetAgeInYears parses, so those values round-trip. DBNull returns
    ''' as_default, and CDate throws when the value is not a date.
    ''' </summary>
    Private Function GetRowDate(as_Table As String, as_Field As String, ai_Row As Integer, as_default As String) As String

        If IsDBNull(caseData.Tables(as_Table).Rows(ai_Row)(as_Field)) Then Return as_default

        GetRowDate = CDate(caseData.Tables(as_Table).Rows(ai_Row)(as_Field)).ToString(StringResolver.Resolve(309516889))

        Return GetRowDate
    End Function

    ''' <summary>
    ''' Looks up a single value by table name and returns the first column of the first row,
    ''' converted to T. It returns Nothing (default of T) when ao_value is DBNull, the connection
    ''' fails or no row matches.
    ''' </summary>
    Public Function ReadScalar(Of T)(as_table As String, ao_value As Object) As T

        Dim lr_log As OdbcDataReader
        Dim lcmd_sql As OdbcCommand
        Dim ls_Sql As String

        ' The DBNull test comes first, so no connection is opened for a null lookup value.
        If Not IsDBNull(ao_value) AndAlso OpenConnection() Then
            Try
                Select Case as_table
                    Case StringResolver.Resolve(309517486)
                        ls_Sql = StringResolver.Resolve(309523732) & ao_value
                    Case StringResolver.Resolve(309517454)
                        ' CallByName reads a property of ao_value by its resolved name at run
                        ' time. An object without that property raises MissingMemberException,
                        ' which the InvalidCastException handler does not catch.
                        ls_Sql = StringResolver.Resolve(309523168) & CallByName(ao_value, StringResolver.Resolve(309523111), CallType.Get) & StringResolver.Resolve(309523100)
                    Case StringResolver.Resolve(309517402)
                        ls_Sql = StringResolver.Resolve(309523092) & CallByName(ao_value, StringResolver.Resolve(309523006), CallType.Get) & StringResolver.Resolve(309523100)
                    Case StringResolver.Resolve(309514465)
                        ls_Sql = StringResolver.Resolve(309522995) & ao_value & StringResolver.Resolve(309523100)
                    Case Else
                        ' Any other table name is lower-cased and placed in the query text
                        ' together with the value.
                        ls_Sql = StringResolver.Resolve(309523454) & as_table.ToLower & StringResolver.Resolve(309523373) & ao_value & StringResolver.Resolve(309523100)
                End Select
                lcmd_sql = New OdbcCommand(ls_Sql, dbConnection)
                lr_log = lcmd_sql.ExecuteReader()
                If lr_log.HasRows Then
                    lr_log.Read()
                    ' A value that cannot be converted to T raises InvalidCastException. The
                    ' handler below catches it, and the function returns the default of T.
                    ReadScalar = CType(lr_log.GetValue(0), T)
                Else
                    ReadScalar = Nothing
                End If
                lr_log.Close()
                lcmd_sql.Dispose()
            Catch ex As InvalidCastException
            End Try
        Else
            ReadScalar = Nothing
        End If

    End Function

    ''' <summary>
    ''' Returns the first column of the first matching row. It returns an empty string when the
    ''' connection fails, no row matches or the value is DBNull.
    ''' </summary>
    Public Function GetCaseComment(as_EntityId As Long) As String

        GetCaseComment = String.Empty
        If OpenConnection() Then
            Dim lr_log As OdbcDataReader
            Dim ls_Sql As String = StringResolver.Resolve(309523348) & as_EntityId.ToString
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then GetCaseComment = lr_log.GetValue(0)
            End If
            lr_log.Close()
        End If
        Return GetCaseComment

    End Function

    ''' <summary>
    ''' Returns Nothing when no row matches. When the connection fails it returns an empty
    ''' OfferLookup instead. LoadDocuments depends on this: it stops only on Nothing.
    ''' </summary>
    Public Function LoadOfferContact(as_EntityId As Long) As OfferLookup

        LoadOfferContact = New OfferLookup
        If OpenConnection() Then
            Dim lr_log As OdbcDataReader
            Dim ls_Sql As String = StringResolver.Resolve(309523287) & as_EntityId.ToString & StringResolver.Resolve(309522479)
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then LoadOfferContact.emailaddress = lr_log.GetValue(0)
                ' The birth date is stored as text in the shared resolved pattern, the same one
                ' GetAgeInYears expects in ParseExact.
                If Not IsDBNull(lr_log.GetValue(1)) Then LoadOfferContact.birthdate = Format(lr_log.GetValue(1), StringResolver.Resolve(309516889))
                If Not IsDBNull(lr_log.GetValue(2)) Then LoadOfferContact.offerNumber = lr_log.GetValue(2)
            Else
                LoadOfferContact = Nothing
            End If
            lr_log.Close()
        End If
        Return LoadOfferContact

    End Function

    ''' <summary>
    ''' Insert-or-update keyed by entity id: if the lookup returns a row, the key is updated,
    ''' otherwise a new row is inserted with the id and key. It returns True whenever it finishes,
    ''' even when the connection could not be opened.
    ''' </summary>
    Public Function SaveAssignee(as_EntityId As Long, as_key As String) As Boolean

        Dim lr_log As OdbcDataReader
        Dim ls_Sql As String
        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)

        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309522471) & as_EntityId.ToString
            lcmd_sql.CommandText = ls_Sql
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                ' The reader is closed before the same command object is given new text, because
                ' the connection is then reused for the write.
                lr_log.Close()
                ls_Sql = StringResolver.Resolve(309522922) & as_EntityId.ToString
                lcmd_sql.CommandText = ls_Sql
                lcmd_sql.Parameters.Clear()
                ' ODBC parameters are bound by position, not by name, so the order of AddWithValue
                ' calls must match the order of placeholders in the resolved statement.
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309522858), as_key)
                lcmd_sql.ExecuteNonQuery()
            Else
                lr_log.Close()
                ls_Sql = StringResolver.Resolve(309522842)
                lcmd_sql.CommandText = ls_Sql
                lcmd_sql.Parameters.Clear()
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309522774), as_EntityId)
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309522858), as_key)
                lcmd_sql.ExecuteNonQuery()
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Syncs the evidences of the first request in ao_report with stored claim rows for the entity.
    ''' Existing claims (looked up by key and status 1) get their result and percentage updated.
    ''' Missing ones are inserted, with an id from FindOrCreateId and a running order. Finally, one
    ''' statement built from the collected claim ids is run.
    ''' </summary>
    Public Function SyncEvidences(as_EntityId As Long, ByRef ao_report As EvidenceBatch) As Boolean

        Dim ls_ClaimKey As String
        Dim li_ClaimStatus, li_ClaimPercentage As Integer
        Dim ls_ClaimResult As String
        Dim ll_maxDatetime As DateTime = Date.Now.AddSeconds(-10)
        Dim ls_ProofLabel As String
        Dim ll_LOT As String = String.Empty
        Dim li_order As Integer
        Dim ll_REQUESTId, ll_ENTITY_REQUEST_id, ll_Dummyid, ll_ClaimId As Long
        Dim lr_log As OdbcDataReader
        Dim ls_Sql As String
        Dim ls_Array As New List(Of String)
        Dim lb_hasProof As Boolean
        ' Only requests(0) is read. An empty requests list throws here, and a missing or empty
        ' evidences list makes the method return True without touching the database.
        If ao_report.Requests.requests(0).evidences IsNot Nothing AndAlso ao_report.Requests.requests(0).evidences.Count > 0 Then
            If OpenConnection() Then
                Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)
                Dim lcmd_sql2 As New OdbcCommand(String.Empty, dbConnection)
                ' The request id is read once, before the loop, and used for every insert and for
                ' the closing statement. With no row it stays 0.
                ls_Sql = StringResolver.Resolve(309522758)
                lcmd_sql.CommandText = ls_Sql
                lr_log = lcmd_sql.ExecuteReader()
                If lr_log.HasRows Then
                    lr_log.Read()
                    ll_REQUESTId = lr_log.GetValue(0)
                End If
                lr_log.Close()
                For Each lo_claim As LabelKeyEntry In ao_report.Requests.requests(0).evidences
                    li_ClaimStatus = 1
                    ' The key is quoted with EscapeLiteral because it is placed into the query
                    ' text, while the entity id and status are numbers.
                    ls_Sql = StringResolver.Resolve(309522688) & as_EntityId.ToString & StringResolver.Resolve(309497389) & EscapeLiteral(lo_claim.key) & StringResolver.Resolve(309497850) & li_ClaimStatus.ToString
                    lcmd_sql.CommandText = ls_Sql
                    lr_log = lcmd_sql.ExecuteReader()
                    If lr_log.HasRows Then
                        lr_log.Read()
                        ll_ClaimId = lr_log.GetValue(0)
                        ' The claim counts as having proof when the second column is not DBNull.
                        ' This changes how one status value is mapped below.
                        lb_hasProof = If(Not IsDBNull(lr_log.GetValue(1)), True, False)
                        ls_Sql = StringResolver.Resolve(309497804) & ll_ClaimId.ToString
                        If lo_claim.status IsNot Nothing Then
                            Select Case lo_claim.status
                                Case StringResolver.Resolve(309497682)
                                    ' For this status a claim without proof gets 10 percent and
                                    ' keeps its status. A claim with proof is raised to 100 and
                                    ' gets the result text that the 100-percent case below uses.
                                    If lb_hasProof = False Then
                                        li_ClaimPercentage = 10
                                        ls_ClaimResult = lo_claim.status
                                    Else
                                        li_ClaimPercentage = 100
                                        ls_ClaimResult = StringResolver.Resolve(309497641)
                                    End If
                                Case StringResolver.Resolve(309497668)
                                    li_ClaimPercentage = 40
                                    ls_ClaimResult = lo_claim.status
                                Case StringResolver.Resolve(309497641)
                                    li_ClaimPercentage = 100
                                    ls_ClaimResult = lo_claim.status
                                Case StringResolver.Resolve(309497614)
                                    li_ClaimPercentage = 30
                                    ls_ClaimResult = lo_claim.status
                                Case StringResolver.Resolve(309497078)
                                    li_ClaimPercentage = 20
                                    ls_ClaimResult = lo_claim.status
                                Case Else
                                    li_ClaimPercentage = 0
                                    ls_ClaimResult = lo_claim.status
                            End Select
                        Else
                            li_ClaimPercentage = 0
                            ls_ClaimResult = String.Empty
                        End If
                        lcmd_sql2.CommandText = ls_Sql
                        lcmd_sql2.Parameters.Clear()
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497064), ls_ClaimResult)
                        ' A percentage of 0 (no status, or an unknown one) is written as DBNull
                        ' rather than 0.
                        If li_ClaimPercentage > 0 Then
                            lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497050), li_ClaimPercentage)
                        Else
                            lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497050), DBNull.Value)
                        End If
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497033), String.Empty)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497016), lo_claim.label)
                        ' ExecuteNonQuery returns the number of affected rows, so this variable
                        ' holds a row count, not an id.
                        ll_ENTITY_REQUEST_id = lcmd_sql2.ExecuteNonQuery()
                    Else
                        ll_Dummyid = FindOrCreateId(StringResolver.Resolve(309496996), lo_claim.key, lo_claim.label)
                        ' The new claim key joins the found-or-created id and the status with a
                        ' resolved separator. For example, id 42 gives "42", the separator, then
                        ' "1".
                        ls_ClaimKey = ll_Dummyid.ToString & StringResolver.Resolve(309496987) & li_ClaimStatus.ToString
                        ls_ProofLabel = lo_claim.label
                        ' Only inserted claims advance the order: the first new claim gets 100 and
                        ' the second 200, however many existing claims come between them.
                        li_order += 100
                        If lo_claim.status IsNot Nothing Then
                            Select Case lo_claim.status
                                Case StringResolver.Resolve(309497682)
                                    li_ClaimPercentage = 10
                                Case StringResolver.Resolve(309497668)
                                    li_ClaimPercentage = 40
                                Case StringResolver.Resolve(309497641)
                                    li_ClaimPercentage = 100
                                Case StringResolver.Resolve(309497614)
                                    li_ClaimPercentage = 30
                                Case StringResolver.Resolve(309497078)
                                    li_ClaimPercentage = 20
                                Case Else
                                    li_ClaimPercentage = 0
                            End Select
                            ' Unlike the update branch, an insert always stores the incoming
                            ' status text as the result, whether or not proof exists.
                            ls_ClaimResult = lo_claim.status
                        Else
                            li_ClaimPercentage = 0
                            ls_ClaimResult = String.Empty
                        End If
                        ls_Sql = StringResolver.Resolve(309496979)
                        lcmd_sql2.CommandText = ls_Sql
                        lcmd_sql2.Parameters.Clear()
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309522774), as_EntityId)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497220), ll_REQUESTId)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497197), ls_ClaimKey)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497016), lo_claim.label)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497178), ls_ProofLabel)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497064), ls_ClaimResult)
                        If li_ClaimPercentage > 0 Then
                            lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497050), li_ClaimPercentage)
                        Else
                            lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497050), DBNull.Value)
                        End If
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497033), String.Empty)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497165), DBNull.Value)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497153), Now)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497126), Now)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309497102), StringResolver.Resolve(309496572))
                        ' The same order value is bound to two positional parameters of the
                        ' insert.
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309496564), li_order)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309496546), li_ClaimStatus)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309496532), ll_Dummyid)
                        lcmd_sql2.Parameters.AddWithValue(StringResolver.Resolve(309496511), li_order)
                        ll_ENTITY_REQUEST_id = lcmd_sql2.ExecuteNonQuery()
                        ' Reads back the id of the row just inserted on this connection, so the
                        ' new claim's id is added to the list like an updated one.
                        ll_ClaimId = GetLastInsertId(StringResolver.Resolve(309496494))
                    End If
                    lr_log.Close()
                    ' The ids of updated and inserted claims are collected alike for the closing
                    ' statement.
                    ls_Array.Add(ll_ClaimId.ToString)
                Next
                If ls_Array.Count > 0 Then
                    ' Each id is followed by a resolved separator. Substring then drops the last
                    ' character, which assumes the separator is a single character, before the
                    ' closing text is appended.
                    ls_Sql = StringResolver.Resolve(309496447) & as_EntityId.ToString & StringResolver.Resolve(309496394) & ll_REQUESTId.ToString & StringResolver.Resolve(309496364)
                    For Each ls_element In ls_Array
                        ls_Sql += ls_element & StringResolver.Resolve(309496324)
                    Next
                    ls_Sql = ls_Sql.Substring(0, ls_Sql.Length - 1) & StringResolver.Resolve(309522479)
                    ExecuteCommand(ls_Sql)
                Else
                    ls_Sql = StringResolver.Resolve(309496447) & as_EntityId.ToString & StringResolver.Resolve(309496394) & ll_REQUESTId.ToString
                    ExecuteCommand(ls_Sql)
                End If
            End If
        End If
        Return True

    End Function

    ''' <summary>
    ''' Returns the id of the first row in as_table whose key equals as_key, or inserts a new row
    ''' and returns its generated id. It returns 0 when the connection fails or the found id is
    ''' DBNull.
    ''' </summary>
    Public Function FindOrCreateId(as_table As String, as_key As String, as_label As String) As Long

        Dim ls_Sql As String
        Dim lr_log As OdbcDataReader
        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)
        FindOrCreateId = 0
        If OpenConnection() Then
            ' The table name goes into the query text as given; only the key is escaped.
            ls_Sql = StringResolver.Resolve(309496828) & as_table & StringResolver.Resolve(309496759) & EscapeLiteral(as_key) & StringResolver.Resolve(309523100)
            lcmd_sql.CommandText = ls_Sql
            lr_log = lcmd_sql.ExecuteReader
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then FindOrCreateId = lr_log.GetValue(0)
                lr_log.Close()
            Else
                lr_log.Close()
                ' The insert statement is fixed text and does not use as_table. Its first
                ' parameter is the same resolved value that SyncEvidences passes as as_table.
                ls_Sql = StringResolver.Resolve(309496730)
                lcmd_sql.CommandText = ls_Sql
                lcmd_sql.Parameters.Clear()
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496596), StringResolver.Resolve(309496996))
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309497016), as_label)
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496546), 0)
                ' as_key is bound to two parameter positions, and the status parameter is set to
                ' 0.
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496581), as_key)
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496049), as_key)
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496033), StringResolver.Resolve(309510295))
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496019), StringResolver.Resolve(309495999))
                lcmd_sql.ExecuteNonQuery()
                FindOrCreateId = GetLastInsertId(StringResolver.Resolve(309495984))
            End If
        End If
        Return FindOrCreateId

    End Function

    ''' <summary>
    ''' Doubles single quotes so a value can sit inside a quoted SQL literal: "it's" becomes
    ''' "it''s". Nothing is returned unchanged.
    ''' </summary>
    Private Shared Function EscapeLiteral(as_value As String) As String

        If as_value Is Nothing Then Return as_value
        Return as_value.Replace("'", "''")

    End Function

    ''' <summary>
    ''' Runs two updates for the entity: first the offer number, then the status text, the current
    ''' time, the fixed code 20 and the offer number again. It returns True whenever it finishes,
    ''' even without a connection.
    ''' </summary>
    Public Function UpdateStatus(as_EntityId As Long, ao_report As ApiResult) As Boolean

        Dim ls_Sql As String
        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)
        Dim ls_status As String

        If ao_report.status IsNot Nothing AndAlso ao_report.status.Length > 0 Then
            ' The status is cut to at most 35 characters: a 50-character status keeps its first
            ' 35, and a 10-character one stays whole.
            ls_status = ao_report.status.Substring(0, Math.Min(ao_report.status.Length, 35))
        Else
            ls_status = String.Empty
        End If
        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309495941) & as_EntityId.ToString
            lcmd_sql.CommandText = ls_Sql
            lcmd_sql.Parameters.Clear()
            lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309495885), ao_report.offerNumber)
            lcmd_sql.ExecuteNonQuery()
            ls_Sql = StringResolver.Resolve(309495870) & as_EntityId.ToString & StringResolver.Resolve(309522479)
            lcmd_sql.CommandText = ls_Sql
            lcmd_sql.Parameters.Clear()
            ' Replaces a Nothing status on the caller's ApiResult object with an empty string. The
            ' value written to the database was already taken from ls_status.
            If ao_report.status Is Nothing Then ao_report.status = String.Empty
            lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309497033), ls_status)
            lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496143), Now)
            lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309497064), 20)
            lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309496125), ao_report.offerNumber)
            lcmd_sql.ExecuteNonQuery()
        End If
        Return True

    End Function

    ''' <summary>
    ''' Writes ai_status for the entity through one positional parameter. It returns True whether or
    ''' not the connection opened.
    ''' </summary>
    Public Function SetStatusCode(as_EntityId As Long, ai_status As Integer) As Boolean

        Dim ls_Sql As String
        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)

        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309496107) & as_EntityId.ToString & StringResolver.Resolve(309522479)
            lcmd_sql.CommandText = ls_Sql
            lcmd_sql.Parameters.Clear()
            lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309497064), ai_status)
            lcmd_sql.ExecuteNonQuery()
        End If
        Return True

    End Function

    ''' <summary>
    ''' Returns the last generated id. On a legacy server the entity name, lower-cased, is appended
    ''' to the query; otherwise a fixed query is used. Both callers run it directly after their
    ''' insert on the shared connection.
    ''' </summary>
    Private Function GetLastInsertId(as_Entity As String) As Long

        Dim lr_log As OdbcDataReader
        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)
        Dim ls_Sql As String
        If isLegacyServer Then
            ls_Sql = StringResolver.Resolve(309495395) + as_Entity.ToLower
        Else
            ls_Sql = StringResolver.Resolve(309495365)
        End If
        lcmd_sql.CommandText = ls_Sql
        lr_log = lcmd_sql.ExecuteReader()
        ' The first row is read without a HasRows check, so an empty result makes GetValue throw.
        lr_log.Read()

        GetLastInsertId = lr_log.GetValue(0)
        lr_log.Close()
        ' An id of 0 is treated as a failed insert and raises an exception that names the entity.
        If GetLastInsertId = 0 Then Throw New Exception(StringResolver.Resolve(309495330) + as_Entity + StringResolver.Resolve(309522479))

        Return GetLastInsertId

    End Function

    ''' <summary>
    ''' Reads one value and, when it is not DBNull, sends an HTTP request to a URL built from
    ''' resolved text, the report id and that value. The response body is ignored.
    ''' </summary>
    Public Sub TriggerRemoteRefresh(as_ReportId As String)

        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)
        Dim ls_Sql, ls_Dir As String

        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309495801)
            lcmd_sql.CommandText = ls_Sql
            Dim lr_log As OdbcDataReader = lcmd_sql.ExecuteReader
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then
                    ls_Dir = StringResolver.Resolve(309495759) & as_ReportId & StringResolver.Resolve(309496987) & lr_log.GetValue(0)

                    Dim myWebRequest As WebRequest = Nothing
                    Dim myWebResponse As WebResponse

                    myWebRequest = WebRequest.Create(ls_Dir)

                    Dim myNetCred As New NetworkCredential(StringResolver.Resolve(309495705), StringResolver.Resolve(309495686))

                    Dim myCredCache As New CredentialCache()
                    ' The credentials are registered for this exact URI with a resolved
                    ' authentication scheme. PreAuthenticate asks the request to send them with
                    ' the first request.
                    myCredCache.Add(New Uri(ls_Dir), StringResolver.Resolve(309495663), myNetCred)
                    myWebRequest.PreAuthenticate = True
                    myWebRequest.Credentials = myCredCache
                    ' GetResponse throws WebException on HTTP error statuses and network failures,
                    ' and this method does not catch it.
                    myWebResponse = myWebRequest.GetResponse()
                    myWebResponse.Close()
                End If
            End If
            lr_log.Close()
        End If
    End Sub

    ''' <summary>
    ''' Chains two lookups (an id from a fixed query, then one for the entity) into a parameterised
    ''' write. It returns True only when that write changes at least one row, and False when the
    ''' connection fails, a lookup is empty or DBNull, or no rows change.
    ''' </summary>
    Public Function MarkRecordProcessed(as_EntityId As Long, as_label As String) As Boolean

        If Not OpenConnection() Then Return False

        Dim ls_sql As String = StringResolver.Resolve(309495651)
        Dim lcmd_sql As New OdbcCommand(ls_sql, dbConnection)

        Dim logreader As OdbcDataReader = lcmd_sql.ExecuteReader()
        Dim ll_entityId, ll_cf_id, ll_rowsaffected As Long
        If logreader.HasRows Then
            logreader.Read()
            If Not IsDBNull(logreader.GetValue(0)) Then
                ll_entityId = logreader.GetValue(0)
                logreader.Close()
                ls_sql = StringResolver.Resolve(309495564) + as_EntityId.ToString
                lcmd_sql.CommandText = ls_sql
                logreader = lcmd_sql.ExecuteReader()
                If logreader.HasRows Then
                    logreader.Read()
                    If Not IsDBNull(logreader.GetValue(0)) Then
                        ll_cf_id = logreader.GetValue(0)
                        logreader.Close()
                        ls_sql = StringResolver.Resolve(309494991)
                        lcmd_sql.CommandText = ls_sql
                        lcmd_sql.Parameters.Clear()
                        lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309494875), Now)
                        ' The five parameters are bound by position, so their order must follow
                        ' the placeholders in the resolved statement.
                        lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309494858), StringResolver.Resolve(309494842))
                        lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309494821), ll_entityId)
                        lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309522774), ll_cf_id)
                        lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309497033), as_label)
                        ll_rowsaffected = lcmd_sql.ExecuteNonQuery()
                        If ll_rowsaffected > 0 Then
                            MarkRecordProcessed = True
                        End If
                    End If
                End If
            End If
        End If
        logreader.Close()

    End Function

    ''' <summary>
    ''' Returns the user name and password for an entity. Two settings read through GetFieldText
    ''' choose the first query, and a second query is tried if that finds nothing. When the
    ''' connection fails, an empty ApiSettings is returned without an exception.
    ''' </summary>
    Public Function LoadProfileLookup(as_entityId As Long) As ApiSettings

        LoadProfileLookup = New ApiSettings

        Dim lr_log As OdbcDataReader
        Dim ls_Sql As String
        Dim ls_username As String = String.Empty
        Dim ls_password As String = String.Empty
        Dim ls_lknsystem As String = GetFieldText(StringResolver.Resolve(309494795), StringResolver.Resolve(309494784), StringResolver.Resolve(309511336))
        Dim ls_LKNPOSTALCODES As String = GetFieldText(StringResolver.Resolve(309494795), StringResolver.Resolve(309495279), StringResolver.Resolve(309511336))
        Dim ls_Array() As String
        If OpenConnection() Then
            If ls_lknsystem = StringResolver.Resolve(309510295) Or ls_LKNPOSTALCODES = StringResolver.Resolve(309510295) Then
                ls_Sql = StringResolver.Resolve(309495262) & as_entityId.ToString
            Else
                ls_Sql = StringResolver.Resolve(309494488) & as_entityId.ToString
            End If
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then
                    ls_username = lr_log.GetValue(0)
                    If Not IsDBNull(lr_log.GetValue(2)) Then
                        ' The third column is split on a resolved separator. The first element
                        ' starting with the user name is used, and the password is its text after
                        ' the name plus one delimiter character, trimmed. With user "abc", the
                        ' element "abc:xyz " gives "xyz".
                        ls_Array = Split(lr_log.GetValue(2), StringResolver.Resolve(309510209))
                        For Each element In ls_Array
                            ' The prefix test is ordinal, and the first hit wins, so user "ab"
                            ' would also match an element starting with "abc".
                            If element.StartsWith(ls_username, StringComparison.Ordinal) Then
                                ls_password = element.Substring(ls_username.Length + 1).Trim
                                Exit For
                            End If
                        Next
                        ' If no element matches, the password is set to an empty string, not
                        ' Nothing, so the fallback query below is skipped.
                        LoadProfileLookup.Password = ls_password
                        LoadProfileLookup.UserName = ls_username
                    End If
                End If
            End If
            lr_log.Close()

            ' The fallback runs only when the first query returned no row, a DBNull user name or a
            ' DBNull list.
            If LoadProfileLookup.Password Is Nothing Then
                ls_Sql = StringResolver.Resolve(309494743) & as_entityId.ToString
                lcmd_sql.CommandText = ls_Sql
                lr_log = lcmd_sql.ExecuteReader()
                If lr_log.HasRows Then
                    lr_log.Read()
                    If Not IsDBNull(lr_log.GetValue(0)) Then
                        ls_username = lr_log.GetValue(0)
                        If Not IsDBNull(lr_log.GetValue(2)) Then
                            ls_Array = Split(lr_log.GetValue(2), StringResolver.Resolve(309510209))
                            For Each element In ls_Array
                                If element.StartsWith(ls_username, StringComparison.Ordinal) Then
                                    ls_password = element.Substring(ls_username.Length + 1).Trim
                                    Exit For
                                End If
                            Next
                            LoadProfileLookup.Password = ls_password
                            LoadProfileLookup.UserName = ls_username
                        End If
                    End If
                End If
                lr_log.Close()
            End If

            ' Reached only with an open connection: if neither query set a password, the method
            ' throws instead of returning empty credentials.
            If LoadProfileLookup.Password Is Nothing Then Throw New Exception(StringResolver.Resolve(309493977))
        End If

        Return LoadProfileLookup

    End Function

    ''' <summary>
    ''' Looks up one value with the database name, first name and zip code placed into the query
    ''' text. It returns Nothing when the connection fails or nothing is found.
    ''' </summary>
    Private Function FindZipCode(as_firstname As String, as_zipcode As String, as_pcdatabase As String) As String

        Dim lr_log As OdbcDataReader
        Dim ls_Sql As String
        Dim ls_zipcode As String = Nothing
        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309493931) + as_pcdatabase + StringResolver.Resolve(309493914) + as_firstname + StringResolver.Resolve(309493878) + as_zipcode + StringResolver.Resolve(309523100)
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then ls_zipcode = lr_log.GetValue(0)
            End If
            lr_log.Close()
        End If
        Return ls_zipcode

    End Function

    ''' <summary>
    ''' Computes whole years of age from text in the shared date pattern. For example, a birthday 5
    ''' days ahead in the current month gives years Y, months 0, days -5, so months becomes -1 and
    ''' years Y-1. The total is (Y-1)*12+11 months, which gives Y-1 years.
    ''' </summary>
    Private Function GetAgeInYears(as_date As String) As Integer

        Dim li_years As Integer = 0
        Dim li_days As Integer = 0
        Dim li_months As Integer = 0
        Dim li_totalmonths As Integer = 0
        Dim ld_today As Date = Today
        ' ParseExact throws FormatException when the text does not match the pattern, for example
        ' an empty string.
        Dim ld_birthdate As Date = Date.ParseExact(as_date, StringResolver.Resolve(309516889), Nothing)

        If Not IsDBNull(ld_birthdate) Then
            ' A birth date on or after today leaves the total at 0, so the method returns 0.
            If ld_birthdate < ld_today Then
                li_years = ld_today.Year - ld_birthdate.Year
                li_months = ld_today.Month - ld_birthdate.Month
                li_days = ld_today.Day - ld_birthdate.Day
                If li_days < 0 Then li_months -= 1
                If li_months < 0 Then
                    li_years -= 1
                End If
                If li_months >= 0 Then
                    li_totalmonths = li_years * 12 + li_months
                Else
                    li_totalmonths = li_years * 12 + 12 - Math.Abs(li_months)
                End If
            End If
        End If
        Return CInt(Int(li_totalmonths / 12))

    End Function

    ''' <summary>
    ''' Compares ai_field with two bounds read for the entity. A value below the first column and a
    ''' value above the second each append a resolved message with that bound. It returns an empty
    ''' string when the value is within range, either bound is DBNull or nothing is found.
    ''' </summary>
    Private Function CheckBirthDateRange(as_entityId As String, ai_field As Integer) As String

        Dim ls_Sql As String
        Dim ls_wdb As String = String.Empty
        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309493856) + as_entityId + StringResolver.Resolve(309523100)
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            Dim lr_log As OdbcDataReader = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then
                    ' The comparison is late-bound between an Integer and the column value as
                    ' Object.
                    If ai_field < lr_log.GetValue(0) Then ls_wdb &= StringResolver.Resolve(309493779) + lr_log.GetValue(0).ToString + StringResolver.Resolve(309494257)
                End If
                If Not IsDBNull(lr_log.GetValue(1)) Then
                    If ai_field > lr_log.GetValue(1) Then ls_wdb &= StringResolver.Resolve(309494234) + lr_log.GetValue(1).ToString + StringResolver.Resolve(309494257)
                End If
            End If
            lr_log.Close()
        End If
        Return ls_wdb

    End Function

    ''' <summary>
    ''' Returns the value stored for the table and field names, both lower-cased. as_value serves as
    ''' the default when the connection fails, no row matches or the value is DBNull.
    ''' </summary>
    Public Function GetFieldText(as_table As String, as_field As String, as_value As String) As String

        GetFieldText = as_value
        If OpenConnection() Then
            Dim ls_Sql As String = StringResolver.Resolve(309494200) + as_table.ToLower + StringResolver.Resolve(309494142) + as_field.ToLower + StringResolver.Resolve(309523100)
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            Dim lr_log As OdbcDataReader = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then
                    GetFieldText = lr_log.GetValue(0)
                End If
            End If
            lr_log.Close()
        End If
        Return GetFieldText

    End Function

    ''' <summary>
    ''' Runs arbitrary SQL and returns True when it changes at least one row. It returns False (the
    ''' default) when the connection fails.
    ''' </summary>
    Public Function ExecuteCommand(as_SQL As String) As Boolean

        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)

        If OpenConnection() Then
            lcmd_sql.CommandText = as_SQL
            Return lcmd_sql.ExecuteNonQuery > 0
        End If

    End Function

    ''' <summary>
    ''' Builds upload entries for the entity's stored files. Rows whose path is DBNull or whose file
    ''' is not on disk are skipped, and each remaining file is read fully into memory. It returns an
    ''' empty list when no offer exists or the connection fails.
    ''' </summary>
    Public Function LoadDocuments(as_EntityId As Long, as_UserName As String) As List(Of FileUpload)

        Dim lo_Filenames As New List(Of FileUpload)
        Dim lo_Offer As OfferLookup = LoadOfferContact(as_EntityId)
        ' Milliseconds since the Unix epoch, computed once so every file in this batch gets the
        ' same timestamp.
        Dim ls_todatetime As String = Math.Floor((DateTime.UtcNow - New DateTime(1970, 1, 1, 0, 0, 0)).TotalMilliseconds).ToString
        Dim lcmd_sql As New OdbcCommand(String.Empty, dbConnection)
        Dim ls_Sql As String
        Dim lr_log As OdbcDataReader
        If lo_Offer IsNot Nothing AndAlso OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309494111) + as_EntityId.ToString + StringResolver.Resolve(309501513)
            lcmd_sql.CommandText = ls_Sql
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                While lr_log.Read
                    Dim lo_cf As New FileUpload
                    If Not IsDBNull(lr_log.GetValue(0)) Then lo_cf.FileName = lr_log.GetValue(0)
                    ' Column 3 goes to CreatedAt and column 4 to ModifiedAt. UpdateDocumentStatus
                    ' later uses these values as its keys.
                    If Not IsDBNull(lr_log.GetValue(3)) Then lo_cf.CreatedAt = lr_log.GetValue(3)
                    If Not IsDBNull(lr_log.GetValue(4)) Then lo_cf.ModifiedAt = lr_log.GetValue(4)
                    If Not IsDBNull(lr_log.GetValue(2)) Then
                        lo_cf.FilePath = lr_log.GetValue(2)
                        If IO.File.Exists(lo_cf.FilePath) Then
                            lo_cf.Content = IO.File.ReadAllBytes(lo_cf.FilePath)
                            lo_cf.OfferNumber = lo_Offer.offerNumber
                            lo_cf.UserName = as_UserName
                            ' The path joins the date format, file name, offer number and batch
                            ' timestamp with a resolved separator. The hash is that path plus the
                            ' file's extension.
                            lo_cf.Path = lo_cf.DateFormat & StringResolver.Resolve(309496987) & lo_cf.FileName & StringResolver.Resolve(309496987) & lo_Offer.offerNumber.ToString & StringResolver.Resolve(309496987) & ls_todatetime
                            lo_cf.Hash = lo_cf.Path & IO.Path.GetExtension(lo_cf.FilePath)
                            lo_Filenames.Add(lo_cf)
                        End If
                    End If
                End While
            End If
            lr_log.Close()
        End If

        Return lo_Filenames

    End Function

    ''' <summary>
    ''' Writes ai_status to two places: the first update is keyed on CreatedAt and ModifiedAt, the
    ''' second on CreatedAt alone, both placed into the query text. It returns True whether or not
    ''' the connection opened.
    ''' </summary>
    Public Function UpdateDocumentStatus(as_CommunicationFile As FileUpload, ai_status As Integer) As Boolean

        Dim ls_Sql As String
        Dim lcmd_sqlCF As New OdbcCommand(String.Empty, dbConnection)

        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309501474) & as_CommunicationFile.CreatedAt.ToString & StringResolver.Resolve(309501867) & as_CommunicationFile.ModifiedAt
            lcmd_sqlCF.CommandText = ls_Sql
            lcmd_sqlCF.Parameters.Clear()
            lcmd_sqlCF.Parameters.AddWithValue(StringResolver.Resolve(309497050), ai_status)
            lcmd_sqlCF.ExecuteNonQuery()
            ls_Sql = StringResolver.Resolve(309501839) & as_CommunicationFile.CreatedAt.ToString
            lcmd_sqlCF.CommandText = ls_Sql
            lcmd_sqlCF.Parameters.Clear()
            lcmd_sqlCF.Parameters.AddWithValue(StringResolver.Resolve(309497050), ai_status)
            lcmd_sqlCF.ExecuteNonQuery()
        End If

        Return True

    End Function

    ''' <summary>
    ''' Looks up a related id for the entity and writes the note against it only when that id is
    ''' greater than 0. It returns False (default) when the connection fails, nothing is found or no
    ''' rows change.
    ''' </summary>
    Public Function SaveAssignedUser(as_EntityId As Long, as_note As String) As Boolean

        Dim ls_Sql As String
        Dim lr_log As OdbcDataReader
        Dim ll_entityId As Long

        If OpenConnection() Then
            ls_Sql = StringResolver.Resolve(309501725) + as_EntityId.ToString + StringResolver.Resolve(309501137)
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            lr_log = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                If Not IsDBNull(lr_log.GetValue(0)) Then ll_entityId = lr_log.GetValue(0)
            End If
            lr_log.Close()
            If ll_entityId > 0 Then
                ls_Sql = StringResolver.Resolve(309501096)
                lcmd_sql.CommandText = ls_Sql
                lcmd_sql.Parameters.Clear()
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309500974), ll_entityId)
                lcmd_sql.Parameters.AddWithValue(StringResolver.Resolve(309500951), as_note)
                SaveAssignedUser = lcmd_sql.ExecuteNonQuery() > 0
            End If
        End If
    End Function

    ''' <summary>
    ''' Always returns a three-element array. A slot gets the value of column 0, 1 or 2 only when it
    ''' is not DBNull and a property read by name through CallByName is greater than zero; otherwise
    ''' it stays an empty string.
    ''' </summary>
    Public Function GetPhoneNumbers(as_REQUESTId As Long) As String()

        Dim ls_ids() As String = {String.Empty, String.Empty, String.Empty}
        If OpenConnection() Then
            Dim ls_Sql As String = StringResolver.Resolve(309500936) + as_REQUESTId.ToString
            Dim lcmd_sql As New OdbcCommand(ls_Sql, dbConnection)
            Dim lr_log As OdbcDataReader = lcmd_sql.ExecuteReader()
            If lr_log.HasRows Then
                lr_log.Read()
                For i As Integer = 0 To 2
                    If Not IsDBNull(lr_log.GetValue(i)) Then
                        If CallByName(lr_log.GetValue(i), StringResolver.Resolve(309512705), CallType.Get) > 0 Then
                            ls_ids(i) = lr_log.GetValue(i)
                        End If
                    End If
                Next
            End If
            lr_log.Close()
        End If
        Return ls_ids

    End Function

    ''' <summary>
    ''' Normalises a six-character code. It upper-cases the input, removes the resolved separator,
    ''' tries 14 patterns in order (slot 0 is unused), then puts the separator back at positions
    ''' chosen by the first match. Any length other than 6 after cleaning throws.
    ''' </summary>
    Private Function FormatPostalCode(as_postalcode As String) As String

        Dim ls_Array(14) As String
        ls_Array(1) = StringResolver.Resolve(309501278)
        ls_Array(2) = StringResolver.Resolve(309501233)
        ls_Array(3) = StringResolver.Resolve(309501188)
        ls_Array(4) = StringResolver.Resolve(309500633)
        ls_Array(5) = StringResolver.Resolve(309500582)
        ls_Array(6) = StringResolver.Resolve(309500531)
        ls_Array(7) = StringResolver.Resolve(309500480)
        ls_Array(8) = StringResolver.Resolve(309500432)
        ls_Array(9) = StringResolver.Resolve(309500896)
        ls_Array(10) = StringResolver.Resolve(309500848)
        ls_Array(11) = StringResolver.Resolve(309500800)
        ls_Array(12) = StringResolver.Resolve(309500749)
        ls_Array(13) = StringResolver.Resolve(309500698)
        ls_Array(14) = StringResolver.Resolve(309500141)

        as_postalcode = as_postalcode.ToUpper.Replace(StringResolver.Resolve(309500096), String.Empty)

        Dim li_x, li_select As Integer
        If as_postalcode.Length = 6 Then
            For li_x = 1 To 14
                Dim ao_Reg As Regex = New Regex(ls_Array(li_x))
                Dim ao_Match As Match = ao_Reg.Match(as_postalcode)
                If ao_Match.Success Then
                    li_select = li_x
                    Exit For
                End If
            Next
            If li_x > 0 Then
                If li_select > 0 Then
                    ' Patterns 1 to 6 split 2-2-2, 7 and 9 split 2-3-1, 8 and 10 split 1-3-2, 11
                    ' and 14 split 3-2-1, and 12 and 13 split 1-2-3. For example, under pattern 1,
                    ' "AB12CD" becomes "AB", separator, "12", separator, "CD".
                    If li_select <= 6 Then as_postalcode = as_postalcode.Substring(0, 2) + StringResolver.Resolve(309500096) + as_postalcode.Substring(2, 2) + StringResolver.Resolve(309500096) + as_postalcode.Substring(4, 2)
                    If li_select = 7 Or li_select = 9 Then as_postalcode = as_postalcode.Substring(0, 2) + StringResolver.Resolve(309500096) + as_postalcode.Substring(2, 3) + StringResolver.Resolve(309500096) + as_postalcode.Substring(5, 1)
                    If li_select = 8 Or li_select = 10 Then as_postalcode = as_postalcode.Substring(0, 1) + StringResolver.Resolve(309500096) + as_postalcode.Substring(1, 3) + StringResolver.Resolve(309500096) + as_postalcode.Substring(4, 2)
                    If li_select = 11 Or li_select = 14 Then as_postalcode = as_postalcode.Substring(0, 3) + StringResolver.Resolve(309500096) + as_postalcode.Substring(3, 2) + StringResolver.Resolve(309500096) + as_postalcode.Substring(5, 1)
                    If li_select = 12 Or li_select = 13 Then as_postalcode = as_postalcode.Substring(0, 1) + StringResolver.Resolve(309500096) + as_postalcode.Substring(1, 2) + StringResolver.Resolve(309500096) + as_postalcode.Substring(3, 3)
                End If
            End If
        Else
            Throw New Exception(StringResolver.Resolve(309500088))
        End If

        ' When no pattern matches, li_select stays 0 and the upper-cased code without separators
        ' is returned.
        Return as_postalcode

    End Function

    ''' <summary>
    ''' Starts a program from a resolved folder on the application's drive, with the file name and
    ''' extension as arguments joined by resolved text. Process.Start does not wait for it to
    ''' finish, and True is returned as an Object.
    ''' </summary>
    Private Function StartExternalTool(as_filename As String, as_ext As String) As Object

        ' String.Format with an empty argument array returns the drive text as it is, unless that
        ' text contains braces.
        Dim ls_outputpath As String = String.Format(AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2), New Object() {}) + StringResolver.Resolve(309500061)

        Dim ps As New ProcessStartInfo
        ps.FileName = ls_outputpath + StringResolver.Resolve(309500049)
        ps.WorkingDirectory = ls_outputpath + StringResolver.Resolve(309500001)
        ps.Arguments = as_filename + StringResolver.Resolve(309499975) + as_ext
        Process.Start(ps)
        Return True

    End Function

End Class
