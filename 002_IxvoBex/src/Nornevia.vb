Option Explicit On
Imports System.Data.Odbc
Imports System.IO

Partial Public Class Nornevia
    ''' <summary>
    ''' Single connection shared by every query in the class. OpenConnection opens it on demand and
    ''' reuses it while open, and CloseNorneviaDb closes and disposes it. Because all commands run
    ''' on this one connection, each reader must be closed before the next command executes.
    ''' </summary>
    Dim dbC As OdbcConnection = New OdbcConnection
    ''' <summary>
    ''' Holds the tables "tabvrgrs" and "algproduct" that GeneralValidation fills.
    ''' ConvertDbNullValues and the GetData overloads read rows from here by table name.
    ''' </summary>
    Dim ds As DataSet = New DataSet
    ''' <summary>
    ''' Dossier key given to the constructor. Queries concatenate it into their SQL as dossierid,
    ''' dossierId or polis_id, and it is bound as a parameter in InsertNotification and
    ''' UpdateDossierLog.
    ''' </summary>
    Dim polisId As Long
    Dim dsnName As String
    ''' <summary>
    ''' GeneralValidation reads looptijd, leenBedrag and productCodeMij from this object. The
    ''' product code selects the algproduct row; the term and amount are checked against that row's
    ''' limits.
    ''' </summary>
    Dim appReq As KredietAanvraagData = New KredietAanvraagData
    Dim readViaApi As Boolean = False
    ''' <summary>
    ''' Evaluated once when the instance is created. The first two characters of the base directory
    ''' (a drive such as "C:") locate the ini file, and the flag is true only when Settings/Omgeving
    ''' is exactly "Test". It switches the database user in OpenConnection and selects the test
    ''' tables in UpdateFdnverkeer and GetLastLogId.
    ''' </summary>
    Dim testRalvavik As Boolean = (IniReader.ReadINI(System.AppDomain.CurrentDomain.BaseDirectory.Substring(0, 2) & "\Data\MD\IxvoBex.ini", "Settings", "Omgeving", "") = "Test")

    ''' <summary>
    ''' Only stores its arguments; no connection is opened here. The first method that calls
    ''' OpenConnection does that.
    ''' </summary>
    Public Sub New(ByVal dsn As String, ByVal polisId As Long, viaApi As Boolean)
        dsnName = dsn
        Me.polisId = polisId
        readViaApi = viaApi
    End Sub

    ''' <summary>
    ''' Returns True or throws, never False, so the callers' If OpenConnection() branches always run
    ''' when it returns. An already open connection is reused untouched. Otherwise the connection
    ''' string is rebuilt from dsnName and the test flag, and opening is retried.
    ''' </summary>
    Private Function OpenConnection() As Boolean
        Dim attempts As Integer
        Dim gelukt As Boolean
        Dim strUserId As String
        Dim strPassword As String = "Ralvavik"

        strUserId = "maw"
        gelukt = False
        ' The connection string is assigned only while the connection is closed, because an
        ' OdbcConnection does not accept a new connection string while it is open.
        If dbC.State <> ConnectionState.Open Then
            If testRalvavik Then strUserId = "maq"
            dbC.ConnectionString = "DSN=" & dsnName & ";READONLY=0;UserID=" & strUserId & "; Password=" & strPassword & ";"
            ' attempts starts at zero and is incremented before each Open, so there are at most
            ' nine tries. They run back to back with no pause, and each failure's exception is
            ' discarded.
            While attempts < 9 And gelukt = False
                attempts += 1
                Try
                    dbC.Open()
                    gelukt = True
                Catch ex As Exception
                    gelukt = False
                End Try
            End While
        Else
            gelukt = True
        End If
        If Not gelukt Then
            ' Reached only after all nine tries fail. The driver's own error message is not
            ' carried into this exception.
            Throw New Exception("Naam database the goed ingelezen(Toegang tot database geweigerd), Probeer opnieuw")
        End If
        Return gelukt
    End Function

    ''' <summary>
    ''' The state is compared as text, so only an open connection is closed and disposed. An already
    ''' closed connection is left as it is.
    ''' </summary>
    Public Sub CloseNorneviaDb()
        If dbC.State.ToString = "Open" Then
            dbC.Close()
            dbC.Dispose()
        End If

    End Sub

    ''' <summary>
    ''' Fills each section of the request through its builder call, in this order, then wraps the
    ''' request in a SendData. Builders that look up frequencies through
    ''' GetSingleValue("periodicity", ...) need dbC to be open already.
    ''' </summary>
    Public Function CreateApplicationRequest() As SendData
        Dim sendAppRequest As SendData = New SendData
        Dim request As Ralvavik.ApplicationRequest

        request = New Ralvavik.ApplicationRequest
        request.creditDetails = CreateCreditDetails()
        request.primaryApplicant = CreatePrimaryApplicant()
        request.secondaryApplicant = CreateSecondaryApplicant()
        request.debtConsolidations = CreateDebtconsolidations()
        request._shared = CreateShared()
        sendAppRequest.request = request

        Return sendAppRequest

    End Function

    ''' <summary>
    ''' Returns the highest loopid recorded in fdnverkeer for this dossier. It falls back to 1 when
    ''' the result holds no row or a NULL, which is what max() yields when the dossier has no rows.
    ''' </summary>
    Private Function GetMaxLoopId() As Integer
        Dim sql As String
        Dim rc As OdbcDataReader
        sql = "select max (loopid) from fdnverkeer where dossierid = " & polisId.ToString
        Dim noLoops As Integer = 1
        If OpenConnection() Then
            Dim command As OdbcCommand
            command = New OdbcCommand(sql, dbC)
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then noLoops = rc.GetValue(0)
            End If
            rc.Close()
        End If
        Return noLoops
    End Function

    ''' <summary>
    ''' Returns Nothing, the default of T, for a DBNull cell. A string value that is empty after
    ''' trimming is also turned into Nothing, so "   " comes back as Nothing rather than blanks.
    ''' </summary>
    Private Function GetData(Of T)(ByVal tableName As String, ByVal columnName As String, ByVal row As Integer) As T
        Dim value As T
        If IsDBNull(ds.Tables(tableName).Rows(row)(columnName)) Then
            value = Nothing
        Else
            value = ds.Tables(tableName).Rows(row)(columnName)
            If value.GetType.ToString = "System.String" Then
                If value.ToString.Trim.Length = 0 Then value = Nothing
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Replaces every DBNull cell in the named table with a default chosen by the column's
    ''' DataType: "" for String, 0.0 for Double, 0 for Decimal and Int32, 1900-01-01 for DateTime,
    ''' and "" for any other type. GeneralValidation runs this before comparing cells. For example,
    ''' a NULL Int32 MinimumLeeftijd becomes 0 and a NULL Geboortedatum becomes 1900-01-01.
    ''' </summary>
    Private Sub ConvertDbNullValues(ByVal tablename As String)
        Dim dbValue As Object
        Dim valueType As String
        For Each row In ds.Tables(tablename).Rows
            For Each column In ds.Tables(tablename).Columns
                If IsDBNull(row(column)) Then
                    ' Retrieves the DataColumn itself again by name so that its DataType can be
                    ' inspected.
                    dbValue = ds.Tables(tablename).Columns.Item(column.ColumnName)
                    valueType = dbValue.DataType.ToString
                    Select Case valueType
                        Case "System.String"
                            row(column) = String.Empty
                        Case "System.Double"
                            row(column) = 0.0
                        Case "System.Decimal", "System.Int32"
                            row(column) = 0
                        Case "System.DateTime"
                            row(column) = CDate("1900-01-01")
                        Case Else
                            row(column) = String.Empty
                    End Select
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' A DBNull or whitespace-only cell yields defaultValue; any other cell is returned converted
    ''' to a string. For example, " " with default "N" returns "N".
    ''' </summary>
    Private Function GetData(ByVal tableName As String, ByVal columnName As String, ByVal row As Integer, ByVal defaultValue As String) As String
        Dim value As String
        If IsDBNull(ds.Tables(tableName).Rows(row)(columnName)) Then
            value = defaultValue
        Else
            value = ds.Tables(tableName).Rows(row)(columnName)
            If value.GetType.ToString = "System.String" Then
                If value.ToString.Trim.Length = 0 Then value = defaultValue
            End If
        End If
        Return value
    End Function

    ''' <summary>
    ''' Same as the default-value overload, then cuts the string to at most length characters. For
    ''' example, "Amsterdam" with length 5 returns "Amste".
    ''' </summary>
    Private Function GetData(ByVal tableName As String, ByVal columnName As String, ByVal row As Integer, ByVal length As Integer, ByVal defaultValue As String) As String
        Dim value As String
        If IsDBNull(ds.Tables(tableName).Rows(row)(columnName)) Then
            value = defaultValue
        Else
            value = ds.Tables(tableName).Rows(row)(columnName)
            If value.GetType.ToString = "System.String" Then
                If value.ToString.Trim.Length = 0 Then value = defaultValue
                ' Runs after the blank check, so a defaultValue longer than length is truncated
                ' too.
                If Not value Is Nothing AndAlso value.Length > length Then value = value.Substring(0, length)
            End If
        End If

        Return value
    End Function

    ''' <summary>
    ''' "date" formats the cell as yyyy-MM-dd. "money" formats it with exactly two decimals and no
    ''' grouping, then turns a comma decimal into a dot, so 1234.5 becomes "1234.50" under either
    ''' culture. Any other type returns the raw value. A result that is blank after trimming becomes
    ''' defaultValue.
    ''' </summary>
    Private Function GetData(ByVal tableName As String, ByVal columnName As String, ByVal row As Integer, ByVal type As String, ByVal defaultValue As String) As String
        Dim value As String
        If IsDBNull(ds.Tables(tableName).Rows(row)(columnName)) Then
            value = defaultValue
        Else
            Select Case type
                Case "date"
                    value = CType(ds.Tables(tableName).Rows(row)(columnName), Date).ToString("yyyy-MM-dd")
                Case "money"
                    Dim money As Decimal = CType(ds.Tables(tableName).Rows(row)(columnName), Decimal)
                    value = Format(money, "###########0.00").Replace(",", ".")
                Case Else
                    value = ds.Tables(tableName).Rows(row)(columnName)
            End Select
            If value.ToString.Trim.Length = 0 Then value = defaultValue
        End If
        Return value
    End Function

    ''' <summary>
    ''' Like the "date" case of the formatting overload, but without the blank check. Only DBNull
    ''' yields defaultValue.
    ''' </summary>
    Private Function GetDateData(ByVal tableName As String, ByVal columnName As String, ByVal row As Integer, ByVal defaultValue As String) As String
        Dim value As String

        If IsDBNull(ds.Tables(tableName).Rows(row)(columnName)) Then
            value = defaultValue
        Else
            value = CType(ds.Tables(tableName).Rows(row)(columnName), Date).ToString("yyyy-MM-dd")
        End If
        Return value
    End Function

    ''' <summary>
    ''' Translates a code into its description, choosing the query by columnName: tabelregels for
    ''' MBRECHT, VxAafi_SBI for Categorie, Status_number for an fdnverkeer_id, and otherwise a table
    ''' named after the lowercased columnName, searched on its code column. A DBNull input returns
    ''' "". A missing row raises "niet gevonden", and a NULL description returns "". The method does
    ''' not open dbC itself.
    ''' </summary>
    Private Function GetSingleValue(ByVal columnName As String, ByVal value As Object) As String
        Dim sqlStatement As String
        Dim retValue As String = String.Empty
        Dim rc As OdbcDataReader
        If Not IsDBNull(value) Then
            Try
                Dim paramValue As String
                Select Case columnName
                    Case "MBRECHT"
                        sqlStatement = "select omschrijving from tabelregels where tabel ='MBRECHT' and regel = ?"
                        paramValue = value & String.Empty
                    Case "Categorie"
                        sqlStatement = "select omschrijving from VxAafi_SBI where categorie = ?"
                        paramValue = value & String.Empty
                    Case "fdnverkeer_id"
                        sqlStatement = "select Status_number from fdnverkeer where fdnverkeer_id = ?"
                        ' Member access is late-bound here, so for this key the object passed in
                        ' must expose a Value property.
                        paramValue = value.Value & String.Empty
                    Case Else
                        ' For example, CreateComponent passes "periodicity" with frequency 1. That
                        ' queries table periodicity where code = '1' and returns its omschrijving.
                        sqlStatement = "select omschrijving from " & columnName.ToLower & " where code = ?"
                        paramValue = value & String.Empty
                End Select
                Dim command As OdbcCommand
                command = New OdbcCommand(sqlStatement, dbC)
                ' ODBC binds ? placeholders by position, so the parameter name is ignored. Only
                ' the order in which parameters are added matters.
                command.Parameters.AddWithValue("value", paramValue)
                rc = command.ExecuteReader()
                If rc.HasRows Then
                    If Not IsDBNull(rc.GetValue(0)) Then
                        retValue = rc.GetValue(0)
                    End If
                Else
                    Throw New Exception("Eigenschap " & columnName & " niet gevonden in Nornevia")
                End If
                rc.Close()
                command.Dispose()

            Catch ex As Exception
                ' Rethrows with only the message; the original exception type and stack trace are
                ' dropped.
                Throw New Exception(ex.Message)
            End Try
        Else
            retValue = String.Empty
        End If
        Return retValue
    End Function


    ''' <summary>
    ''' Returns True only when the insert affects a row. It stays False when the id lookup or the
    ''' aanvraag_nr lookup yields no row or a NULL, and in that case nothing is inserted.
    ''' </summary>
    Public Function InsertNotification(ByVal fdnverkeerId As Long, ByVal opmerking As String) As Boolean
        Dim returnValue As Boolean
        If OpenConnection() Then
            Dim aantalRecords As Long
            Dim sql As String
            ' Only ids ending in "00" are considered, and 100 is added to their maximum, so the
            ' suffix is kept. For example, a maximum of 4500 gives 4600.
            sql = "select max (notificatie_id) from notificatie where notificatie_id like ('%00')"
            Dim command As OdbcCommand
            command = New OdbcCommand(sql, dbC)
            Dim rc As OdbcDataReader
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    Dim nummerID As Long
                    Dim nummerFDN As Long
                    nummerID = rc.GetValue(0) + 100
                    rc.Close()
                    sql = "select aanvraag_nr from fdnverkeer where fdnverkeer_nr = " & fdnverkeerId.ToString
                    ' The same command object is reused. The previous reader is closed first
                    ' because the connection cannot run another command while a reader is open.
                    command.CommandText = sql
                    rc = command.ExecuteReader()
                    If rc.HasRows Then
                        If Not IsDBNull(rc.GetValue(0)) Then
                            nummerFDN = rc.GetValue(0)
                            rc.Close()
                            sql = "insert into Notificatie (datum, status, Notificatie_Id, fdnverkeer_id, polis_id, opmerking) values (?,?,?,?,?,?)"
                            command.CommandText = sql
                            ' Parameters are cleared and re-added in the same order as the column
                            ' list, because ODBC binds them by position.
                            command.Parameters.Clear()
                            command.Parameters.AddWithValue("datum", Now())
                            command.Parameters.AddWithValue("status", "Tevengaan")
                            command.Parameters.AddWithValue("Notificatie_Id", nummerID)
                            command.Parameters.AddWithValue("fdnverkeer_id", nummerFDN)
                            command.Parameters.AddWithValue("polis_id", polisId)
                            command.Parameters.AddWithValue("opmerking", opmerking)
                            aantalRecords = command.ExecuteNonQuery()
                            returnValue = aantalRecords > 0
                        End If
                    End If
                End If
            End If

        End If

        Return returnValue
    End Function

    ''' <summary>
    ''' Returns the first column as text, or Nothing when there is no row or the value is NULL. It
    ''' does not call OpenConnection, so dbC must already be open.
    ''' </summary>
    Public Function GetSingleValue(ByVal sql As String) As String
        Dim value As String = Nothing
        Dim rc As OdbcDataReader
        Dim command = New OdbcCommand(sql, dbC)
        rc = command.ExecuteReader()
        If rc.HasRows Then
            If Not IsDBNull(rc.GetValue(0)) Then value = rc.GetValue(0).ToString
        End If
        Return value
    End Function

    ''' <summary>
    ''' Generic form of the query above; it returns the default of T when there is no row or the
    ''' value is NULL.
    ''' </summary>
    Private Function GetSingleValue(Of T)(ByVal sql As String) As T
        Dim value As T
        value = Nothing
        Dim rc As OdbcDataReader
        Dim command = New OdbcCommand(sql, dbC)
        rc = command.ExecuteReader()
        If rc.HasRows Then
            If Not IsDBNull(rc.GetValue(0)) Then value = rc.GetValue(0)
        End If
        Return value

    End Function

    ''' <summary>
    ''' Both the section and the name are lowercased before the lookup in instell. defaultSetting is
    ''' returned when there is no row or the value is NULL.
    ''' </summary>
    Public Function GetSetting(ByVal section As String, ByVal setting As String, ByVal defaultSetting As String) As String
        Dim param As String = defaultSetting
        If OpenConnection() Then
            Dim sql As String = "select waarde from instell where sectie = ? and naam = ?"
            Dim command As OdbcCommand
            Dim rc As OdbcDataReader
            command = New OdbcCommand(sql, dbC)
            command.Parameters.AddWithValue("sectie", section.ToLower)
            command.Parameters.AddWithValue("naam", setting.ToLower)
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    param = rc.GetValue(0)
                    rc.Close()
                End If
            End If
        End If
        Return param

    End Function

    ''' <summary>
    ''' The status text is written to status_number and statusId to status_Kode. A non-empty
    ''' aanvraagNr is also stored on the fdnverkeer row and on the dossier's fdnbnd row, or
    ''' fdnbndtst in test mode. The method returns True whatever the statements affect.
    ''' </summary>
    Public Function UpdateFdnverkeer(ByVal fdnverkeerId As Long, ByVal statusId As Integer, ByVal status As String, ByVal aanvraagNr As String) As Boolean
        Dim sql As String
        Dim command As OdbcCommand
        command = New OdbcCommand(String.Empty, dbC)
        If status IsNot Nothing AndAlso status.Length > 0 Then
            ' Normalises the case and adds a suffix, so "REJECTED" becomes "Rejected gestuurd".
            ' UpdateDossierLog later swaps " gestuurd" for " ontvangen".
            status = status.Substring(0, 1).ToUpper + status.Substring(1).ToLower + " gestuurd"
        End If
        If OpenConnection() Then
            If aanvraagNr.Length > 0 Then
                sql = "update fdnverkeer set status_Kode = ?, status_number =?, aanvraag_nr = ? where fdnverkeer_nr = " & fdnverkeerId.ToString
                command.CommandText = sql
                command.Parameters.Clear()
                command.Parameters.AddWithValue("status_Kode", statusId)
                command.Parameters.AddWithValue("status_number", status)
                command.Parameters.AddWithValue("aanvraag_nr", aanvraagNr)
                command.ExecuteNonQuery()
                'Update FDNBND
                If testRalvavik Then
                    sql = "update fdnbndtst set aanvraag_nr =? where dossierId = " & polisId.ToString
                Else
                    sql = "update fdnbnd set aanvraag_nr =? where dossierId = " & polisId.ToString
                End If
                command.CommandText = sql
                command.Parameters.Clear()
                command.Parameters.AddWithValue("aanvraag_nr", aanvraagNr)
                command.ExecuteNonQuery()
            Else
                sql = "update fdnverkeer set status_Kode = ?, status_number =? where fdnverkeer_nr = " & fdnverkeerId.ToString
                command.CommandText = sql
                command.Parameters.Clear()
                command.Parameters.AddWithValue("status_Kode", statusId)
                command.Parameters.AddWithValue("status_number", status)
                command.ExecuteNonQuery()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Returns logid_nr of the fdnverkeer row, or 0 when there is no row or the value is NULL.
    ''' </summary>
    Private Function GetLogId(ByVal fdnverkeerId As Long) As Long
        Dim logId As Long = 0
        Dim sql As String
        sql = "select logid_nr from fdnverkeer where fdnverkeer_nr = " & fdnverkeerId.ToString

        If OpenConnection() Then
            Dim command As OdbcCommand
            Dim rc As OdbcDataReader
            command = New OdbcCommand(sql, dbC)
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    logId = rc.GetValue(0)
                End If
            End If
        End If
        Return logId
    End Function

    ''' <summary>
    ''' The caller owns the returned reader and must close it before dbC runs another command.
    ''' </summary>
    Private Function GetReader(ByVal sql As String) As OdbcDataReader
        Dim rc As OdbcDataReader = Nothing
        If OpenConnection() Then
            Dim command As OdbcCommand
            command = New OdbcCommand(sql, dbC)
            rc = command.ExecuteReader
        End If
        Return rc
    End Function

    ''' <summary>
    ''' In test mode this takes the highest log_id in dagboektst for the given polis, with primaryId
    ''' concatenated into the SQL. Otherwise it takes the highest log_id across all of dagboek,
    ''' whatever primaryId is.
    ''' </summary>
    Private Function GetLastLogId(ByVal primaryId As Object) As Long
        Dim rc As OdbcDataReader
        Dim sql As String
        Dim command As OdbcCommand
        command = New OdbcCommand(String.Empty, dbC)
        If testRalvavik Then
            sql = "select max (log_id) from dagboektst where polis_id = " & primaryId
        Else
            sql = "select max (log_id) from dagboek"
        End If
        command.CommandText = sql
        rc = command.ExecuteReader()
        ' max() always yields exactly one row, so a single Read is enough. A NULL maximum from an
        ' empty table cannot be converted to Long and raises an exception.
        rc.Read()
        Dim logId As Long = rc.GetValue(0)
        rc.Close()
        Return logId
    End Function

    ''' <summary>
    ''' The insert selects from dossier, so nothing is inserted when the polis has no dossier row,
    ''' and the method then returns 0. The log id is generated in the database by mwgen, and all
    ''' four date and time columns get today. dbC must already be open, because OpenConnection is
    ''' not called here.
    ''' </summary>
    Public Function InsertDossierLog(ByVal polisId As Long, ByVal dossierTekst As String) As Long
        Dim logId As Long
        Dim sql As String = "insert into dagboek (log_id,datum_aangem,tijd_aangem,datum,tijd,ruimte1,polis_id) select mwgen('DSS_DAGBOEK_LOG_ID','001'),today,today,today,today," _
                & "?,polis_id from dossier where polis_id = " & polisId.ToString
        Dim command As OdbcCommand
        command = New OdbcCommand(sql, dbC)
        command.Parameters.AddWithValue("ruimte1", dossierTekst & String.Empty)

        If command.ExecuteNonQuery() > 0 Then
            logId = GetLastLogId("MWGEN('DSS_DAGBOEK_LOG_ID', '000')")
        End If

        Return logId
    End Function

    ''' <summary>
    ''' businessPartnerId comes from GetAgentNr, which throws when no agent is found. endpoint and
    ''' apiKey come from the fdncombinatie row with the highest id, because of the descending order.
    ''' endpoint defaults to "" and apiKey stays unset when that row lacks them.
    ''' </summary>
    Public Function GetCredentials(ByVal polisId As Long) As Credentials
        Dim sql As String
        Dim returnValue As New Credentials
        sql = "select endpoint, credentialstring from fdncombinatie where wijzerbdbstatus_id = " & polisId.ToString() & " order by fdncombinatie_id desc"
        returnValue.endpoint = String.Empty
        returnValue.businessPartnerId = GetAgentNr(polisId)
        If OpenConnection() Then
            Dim command As OdbcCommand
            Dim rc As OdbcDataReader
            command = New OdbcCommand(sql, dbC)
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    returnValue.endpoint = rc.GetValue(0)
                End If
                If Not IsDBNull(rc.GetValue(1)) Then
                    returnValue.apiKey = rc.GetValue(1)
                End If

            End If
        End If
        Return returnValue

    End Function

    ''' <summary>
    ''' Uses the dossier's beheerder_ and falls back to the algemeen/agent setting in instell. When
    ''' both are empty it throws, so a successful call always returns a non-empty string.
    ''' </summary>
    Public Function GetAgentNr(ByVal polisId As Long) As String
        Dim rc As OdbcDataReader

        Dim agentNr As String = String.Empty
        Dim sql As String

        If OpenConnection() Then
            sql = "select beheerder_ from dossier where dossier_nr = " & polisId.ToString & " fetch first 1 rows only;"
            Dim command As OdbcCommand
            command = New OdbcCommand(sql, dbC)
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    agentNr = rc.GetValue(0)
                End If
            End If
            rc.Close()
            If agentNr.Length = 0 Then
                sql = "select waarde from instell where sectie ='algemeen' and naam = 'agent'"
                command.CommandText = sql
                rc = command.ExecuteReader()
                If rc.HasRows Then
                    If Not IsDBNull(rc.GetValue(0)) Then
                        agentNr = rc.GetValue(0)
                    End If
                End If
                rc.Close()
            End If

        End If

        If agentNr.Length = 0 Then Throw New Exception("Fout bij ophalen van de id van de Kredietagent")
        Return agentNr
    End Function

    ''' <summary>
    ''' Loads the applicants and the product row into ds, replaces NULLs, and appends one
    ''' CRLF-terminated message per failed rule, so an empty result means every check passed. Fill
    ''' appends to existing tables, so calling this twice on one instance adds the rows again, while
    ''' the checks still read rows 0 and 1.
    ''' </summary>
    Public Function GeneralValidation(ByVal polisId As Long) As String
        Dim validError As String = String.Empty
        Dim aanvragerSql As String
        Dim productSql As String
        Dim geboorteDatum As Date
        Dim rowCount As Long
        Dim adapter As OdbcDataAdapter
        Dim meerAanvragers As Boolean = False

        If OpenConnection() Then
            aanvragerSql = GetQuery("tabvrgrs", polisId, 0, 0, String.Empty)
            adapter = New OdbcDataAdapter(aanvragerSql, dbC)
            adapter.Fill(ds, "tabvrgrs")

            ' The product code is quoted directly into the SQL, so exactly one algproduct row is
            ' expected; the checks below read only row 0.
            productSql = GetQuery("algproduct", polisId, 0, 0, appReq.productCodeMij)

            adapter = New OdbcDataAdapter(productSql, dbC)
            adapter.Fill(ds, "algproduct")

            ' Hier gaat de check in
            rowCount = ds.Tables("tabvrgrs").Rows.Count
            If rowCount > 0 Then
                ' Rows come back ordered by volgnr, so row 0 is the first applicant and row 1 the
                ' second.
                meerAanvragers = ds.Tables("tabvrgrs").Rows.Count > 1
                ConvertDbNullValues("tabvrgrs")
            End If

            rowCount = ds.Tables("algproduct").Rows.Count
            If rowCount > 0 Then
                ConvertDbNullValues("algproduct")
            End If

            ' A looptijd of 0 skips both term checks. The limits are compared after
            ' ConvertDbNullValues, so a NULL limit counts as 0.
            If appReq.looptijd > 0 And appReq.looptijd < ds.Tables("algproduct").Rows(0)("MinimimLoopTijd") Then
                validError = validError & "De gewenste looptijd " & ds.Tables("algproduct").Rows(0)("MinimimLoopTijd").ToString _
                & " van het krediet is groter dan toegestaan volgens de eigenschappen van het Zendeno-product" & vbCrLf
            End If
            If appReq.looptijd > 0 And appReq.looptijd > ds.Tables("algproduct").Rows(0)("MaximumLooptijd") Then
                validError = validError & "De gewenste looptijd " & ds.Tables("algproduct").Rows(0)("MaximumLooptijd").ToString _
                & " van het krediet is kleiner dan toegestaan volgens de eigenschappen van het Zendeno-product" & vbCrLf
            End If

            ' Requires at least one applicant row, since Rows(0) is read unconditionally. A NULL
            ' birth date has already become 1900-01-01, which gives an age far above any maximum
            ' and triggers this message.
            geboorteDatum = CType(ds.Tables("tabvrgrs").Rows(0)("Geboortedatum"), DateTime)
            If GetAge(geboorteDatum, Today) < ds.Tables("algproduct").Rows(0)("MinimumLeeftijd") Or GetAge(geboorteDatum, Today) > ds.Tables("algproduct").Rows(0)("MaximumLeeftijdAanvraag") Then
                validError = validError & "Geboortedatum is ongeldig, de leeftijd moet liggen tussen " & ds.Tables("algproduct").Rows(0)("MinimumLeeftijd").ToString _
                & " en " & ds.Tables("algproduct").Rows(0)("MaximumLeeftijdAanvraag").ToString & " jaar." & vbCrLf
            End If
            If meerAanvragers Then
                geboorteDatum = CType(ds.Tables("tabvrgrs").Rows(1)("Geboortedatum"), DateTime)
                If GetAge(geboorteDatum, Today) < ds.Tables("algproduct").Rows(0)("MinimumLeeftijd") Or GetAge(geboorteDatum, Today) > ds.Tables("algproduct").Rows(0)("MaximumLeeftijdAanvraag") Then
                End If
            End If

            ' Hier gaat de check van minimum en maximum in
            If appReq.leenBedrag < ds.Tables("algproduct").Rows(0)("MinimumLeenBedrag") Then
                validError = validError & "Het bedrag " & ds.Tables("algproduct").Rows(0)("MinimumLeenBedrag").ToString _
                & " voor het krediet is groter dan toegestaan volgens de eigenschappen van het Zendeno-product" & vbCrLf
            End If
            If appReq.leenBedrag > ds.Tables("algproduct").Rows(0)("MaximumLeenBedrag") Then
                validError = validError & "Het bedrag " & ds.Tables("algproduct").Rows(0)("MaximumLeenBedrag").ToString _
                & " voor het krediet is kleiner dan toegestaan volgens de eigenschappen van het Zendeno-product" & vbCrLf
            End If
            ' Compares the product row's own Aanfinancieren value with its MinimumAanfinancieren.
            If ds.Tables("algproduct").Rows(0)("Aanfinancieren") < ds.Tables("algproduct").Rows(0)("MinimumAanfinancieren") Then
                validError = validError & "De gewenste ""Aanfinanciering"" met ' " _
                    & ds.Tables("algproduct").Rows(0)("MinimumAanfinancieren").ToString _
                    & "' is minder dan toegestaan." & vbCrLf
            End If
            Dim maxLeeftijd As Integer = ds.Tables("algproduct").Rows(0)("MaximumLeeftijd")

            geboorteDatum = CType(ds.Tables("tabvrgrs").Rows(0)("Geboortedatum"), DateTime)
            ' The message is added when the date at which the applicant reaches MaximumLeeftijd is
            ' not after the end of the term. For example, an applicant turning 70 today with a
            ' maximum of 80 reaches it exactly at 120 months, so a term of 120 fails and a term of
            ' 119 passes.
            If geboorteDatum.AddYears(maxLeeftijd) > Today.AddMonths(appReq.looptijd) Then
            Else
                validError = validError & " De aanvrager wordt 80 jaar binnen de looptijd van het krediet" & vbCrLf
            End If
            If meerAanvragers Then
                maxLeeftijd = ds.Tables("algproduct").Rows(0)("MaximumLeeftijd")
                geboorteDatum = CType(ds.Tables("tabvrgrs").Rows(1)("Geboortedatum"), DateTime)
                If geboorteDatum.AddYears(maxLeeftijd) > Today.AddMonths(appReq.looptijd) Then
                End If
            End If
            If ds.Tables("tabvrgrs").Rows(0)("Variabel") = 0 Then validError = validError & "Rentevariabiliteit niet ingevuld" & vbCrLf
            If ds.Tables("tabvrgrs").Rows(0)("FinParams") = 0 Then validError = validError & "Er is geen financiele gegeven ingevuld" & vbCrLf
            ' Employment status 3 or 4 with a Bedrijf_sd year of 1980 or earlier is rejected. This
            ' also catches a NULL Bedrijf_sd, which ConvertDbNullValues has set to 1900-01-01.
            If (ds.Tables("tabvrgrs").Rows(0)("Arbeidsstatus") = 3 Or ds.Tables("tabvrgrs").Rows(0)("Arbeidsstatus") = 4) _
            And ds.Tables("tabvrgrs").Rows(0)("Bedrijf_sd").Year <= 1980 Then
                validError = validError & "Ingevoerde pensioengegevens zijn niet correct" & vbCrLf
            End If
        Else
            validError = validError & "Kan Nornevia database niet openen" & vbCrLf

        End If

        Return validError
    End Function

    ''' <summary>
    ''' Returns completed whole years between value and checkDate. It returns 0 for DBNull or when
    ''' value is not before checkDate. For example, a birth on the 15th of a month checked on the
    ''' 10th of the same month 40 years later gives days -5, so months -1 and years 39. That makes
    ''' totalMonths 39*12+12-1 = 479, which gives an age of 39.
    ''' </summary>
    Private Function GetAge(ByVal value As Object, ByVal checkDate As Date) As Object
        Dim months As Integer = 0
        Dim years As Integer
        Dim days As Integer = 0
        Dim totalMonths As Integer

        years = 0
        totalMonths = 0
        If Not IsDBNull(value) Then
            If value < checkDate Then
                years = checkDate.Year - value.Year
                months = checkDate.Month - value.Month
                days = checkDate.Day - value.Day
                If days < 0 Then months = months - 1
                If months < 0 Then years = years - 1
                If months >= 0 Then
                    totalMonths = years * 12 + months
                Else
                    ' The months are negative here only because the birthday month has not yet
                    ' come round in checkDate's year. Adding 12 minus their magnitude gives the
                    ' months elapsed since the last birthday.
                    totalMonths = (years * 12) + 12 - (Math.Abs(months))
                End If
            End If
        End If

        Return Int(totalMonths / 12)

    End Function

    ''' <summary>
    ''' The amount is stored multiplied by 100, so 12.34 becomes 1234. The frequency code is
    ''' translated through the periodicity table, and an unknown code throws from GetSingleValue.
    ''' </summary>
    Private Function CreateComponent(ByVal type As String, ByVal amount As Decimal, ByVal frequency As Integer) As Ralvavik.Component
        Dim component As Ralvavik.Component

        component = New Ralvavik.Component
        Dim cAmount = New Ralvavik.Amount
        component.type = type
        cAmount.amount = amount * 100
        component.amount = cAmount
        component.frequency = GetSingleValue("periodicity", frequency)

        Return component

    End Function

    ''' <summary>
    ''' Built the same way as CreateComponent: the amount times 100 and the frequency looked up in
    ''' periodicity.
    ''' </summary>
    Private Function CreateExpense(ByVal type As String, ByVal amount As Decimal, ByVal frequency As Integer) As Ralvavik.Expense
        Dim expense As Ralvavik.Expense

        expense = New Ralvavik.Expense
        Dim expAmount = New Ralvavik.Amount
        expense.type = type
        expAmount.amount = amount * 100
        expense.amount = expAmount
        expense.frequency = GetSingleValue("periodicity", frequency)

        Return expense
    End Function

    ''' <summary>
    ''' Each table uses only some of the arguments. For example, relatie needs polisId, index as
    ''' volgnr and recordId, while adres, inkomen, uitgaven, lening and werkgever use only recordId.
    ''' An unknown table name returns "".
    ''' </summary>
    Private Function GetQuery(ByVal tableName As String, ByVal polisId As Long, ByVal recordId As Long, ByVal index As Integer, ByVal productCode As String) As String
        Dim sql As String = String.Empty
        Select Case tableName
            Case "dossier"
                sql = "select * from dossier where polis_id = " & polisId.ToString
            Case "relatie"
                sql = "select * from relatie where polis_id = " & polisId.ToString & " and volgnr = " & index.ToString & " and relatie_id = " & recordId
            Case "adres"
                sql = "select * from adres where relatie_id = " & recordId.ToString
            Case "inkomen"
                sql = "select * from inkomen where relatie_id = " & recordId.ToString
            Case "uitgaven"
                sql = "select * from uitgaven where relatie_id = " & recordId.ToString
            Case "lening"
                sql = "select * from lening where relatie_id = " & recordId.ToString & " order by lening_id"
            Case "kredieten"
                sql = "select * from kredieten where polis_id = " & polisId.ToString & " order by krediet_id"
            Case "bezittingen"
                sql = "select * from bezittingen where polis_id = " & polisId.ToString & " order by bezitting_id"
            Case "werkgever"
                sql = "select * from werkgever where relatie_id = " & recordId.ToString & " order by werkgever_id"
            Case "aanvraag"
                sql = "select * from aanvraag where polis_id = " & polisId.ToString
            Case "tabvrgrs"
                sql = "select * from tabvrgrs where polis_id = " & polisId.ToString & " order by volgnr"
            Case "algproduct"
                sql = "select * from algproduct where polis_id = " & polisId.ToString & " and productcode = '" & productCode & "'"
        End Select
        Return sql
    End Function

    ''' <summary>
    ''' Returns True only when at least one row is affected, so an update matching nothing returns
    ''' False without a log entry. An exception is appended, with the SQL and any inner message, to
    ''' a per-day log file under the log folder, and False is returned. dbC must already be open.
    ''' </summary>
    Public Function ExecuteSql(ByVal sql As String) As Boolean

        Dim command As OdbcCommand
        command = New OdbcCommand(sql, dbC)
        Try
            Return command.ExecuteNonQuery() > 0
        Catch ex As Exception
            Dim logFile As String = String.Format(System.AppDomain.CurrentDomain.BaseDirectory & "\log\IxvoBex_SQL_Log_{0}.txt", Date.Today.ToString("yyyy-MM-dd"))
            If ex.InnerException IsNot Nothing AndAlso ex.InnerException.Message IsNot Nothing Then
                File.AppendAllText(logFile, DateTime.Now.ToString & vbCrLf & "SQL: " & sql & vbCrLf & "Error: " & ex.Message & vbCrLf & "Inner: " & ex.InnerException.Message & vbCrLf)
            Else
                File.AppendAllText(logFile, DateTime.Now.ToString & vbCrLf & "SQL: " & sql & vbCrLf & "Error: " & ex.Message & vbCrLf)
            End If
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Returns True whatever happens. If a dagboek row is found under the fdnverkeer id, the text
    ''' is appended to it. Otherwise, when fdnverkeer already holds a logid_nr, the text is appended
    ''' to the polis's newest dagboek entry and the latest log id is written back to fdnverkeer.
    ''' </summary>
    Public Function UpdateDossierLog(ByVal fdnverkeerData As FdnVerkeerData, ByVal dossierTekst As String) As Boolean
        Dim sql As String
        ' Opslaan van de laatste status van het request. Indien meerdere requests voor de polis
        ' worden aangevraagd, wordt de laatste status bijgehouden.
        Dim rc As OdbcDataReader
        Dim statusId As Long = 0
        Dim logDate As String = String.Empty
        Dim responsLogId As Long = 0
        ' Turns an outgoing status into its incoming form, so "Accepted gestuurd" becomes
        ' "Accepted ontvangen".
        dossierTekst = Replace(dossierTekst, " gestuurd", " ontvangen")
        If OpenConnection() Then
            sql = "SELECT dagboek.log_id, dagboek.tijd_aangem " _
            & "FROM dagboek  WHERE dagboek.polis_id = " & fdnverkeerData.fdnVerkeerId.ToString
            Dim command As OdbcCommand
            command = New OdbcCommand(sql, dbC)
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    statusId = rc.GetValue(0)
                    logDate = rc.GetDateTime(1).ToString("yyyy-MM-dd HH:mm:ss")
                End If
            End If
            rc.Close()

            If statusId > 0 Then
                ' || is SQL string concatenation, so the new text and timestamp are added directly
                ' after the existing ruimte1 without a separator.
                sql = "update dagboek set ruimte1 = ruimte1 || ?, gebruikerid = ?" _
                    & " where log_id = " & statusId.ToString
                command.CommandText = sql
                command.Parameters.Clear()
                command.Parameters.AddWithValue("ruimte1", dossierTekst & " " & logDate)
                command.Parameters.AddWithValue("gebruikerid", fdnverkeerData.gebruikerId.ToString)
                command.ExecuteNonQuery()
            Else
                'Eerst wordt gecheckt of de response al eerder verwerkt is.
                sql = "select logid_nr from fdnverkeer where fdnverkeer_nr = " & fdnverkeerData.fdnVerkeerId.ToString
                command.CommandText = sql
                rc = command.ExecuteReader()
                If rc.HasRows Then
                    If Not IsDBNull(rc.GetValue(0)) Then
                        responsLogId = rc.GetValue(0)
                        rc.Close()
                        sql = "update dagboek set ruimte1 = ruimte1 || ?" _
                            & ", gebruikerid = ? where log_id = (select max(log_id) from dagboek where polis_id = ?)"
                        command.CommandText = sql
                        command.Parameters.Clear()
                        command.Parameters.AddWithValue("ruimte1", responsLogId.ToString & " " & dossierTekst)
                        command.Parameters.AddWithValue("gebruikerid", fdnverkeerData.gebruikerId.ToString)
                        command.Parameters.AddWithValue("polis_id", polisId)
                        command.ExecuteNonQuery()
                        command.Parameters.Clear()
                        ' Outside test mode GetLastLogId ignores polisId and returns the highest
                        ' log_id of the whole dagboek.
                        statusId = GetLastLogId(polisId)
                        sql = "update fdnverkeer set logid_nr = " & statusId.ToString & " where fdnverkeer_nr = " & fdnverkeerData.fdnVerkeerId.ToString
                        command.CommandText = sql
                        command.ExecuteNonQuery()
                    End If
                End If
                rc.Close()
            End If
        End If
        Return True
    End Function

    ''' <summary>
    ''' Reads the maexoverz link value from instell and appends it to a fixed service address. It
    ''' then sends one request with Basic credentials and closes the response without reading it.
    ''' Nothing is sent when the setting is missing or NULL, and an HTTP error status surfaces as a
    ''' WebException from GetResponse.
    ''' </summary>
    Public Sub SendMetrics()
        Dim request As System.Net.WebRequest
        Dim rc As OdbcDataReader
        Dim url As String
        Dim command As OdbcCommand
        command = New OdbcCommand(String.Empty, dbC)
        Dim credCache As System.Net.CredentialCache

        If OpenConnection() Then
            command.CommandText = "SELECT instell.waarde FROM instell WHERE instell.sectie = 'link' AND instell.naam = 'maexoverz'"
            rc = command.ExecuteReader()
            If rc.HasRows Then
                If Not IsDBNull(rc.GetValue(0)) Then
                    url = "https://acceptatie.zallanor-vut.nl/thema_xpa/nl.gov.dgir.bot.dss.bedrijfswijze.wrapper.web.controller.NorneviaPortaalWrapperServlet?commando=website&lienr=9999&nornevia=" & rc.GetValue(0)
                    request = System.Net.WebRequest.Create(url)
                    Dim myCredentials As New System.Net.NetworkCredential("nornevia2", "dss2012")
                    credCache = New System.Net.CredentialCache()
                    credCache.Add(New Uri(url), "Basic", myCredentials)
                    request.PreAuthenticate = True
                    request.Credentials = credCache
                    Dim response As System.Net.WebResponse = request.GetResponse()
                    response.Close()
                End If
            End If
        End If

    End Sub


End Class
