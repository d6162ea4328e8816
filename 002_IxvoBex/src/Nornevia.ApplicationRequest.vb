Option Explicit On
Imports System.Data.Odbc

''' <summary>
''' The request half of Nornevia: the dossier's tables read into the DataSet and turned into the
''' lender's application request, and the fdnverkeer row of each message.
''' </summary>
Partial Public Class Nornevia

    ''' <summary>
    ''' Keeps kredietAanvraagData in appReq for CreateCreditDetails and reloads the dossier and
    ''' aanvraag tables for the polisId passed here; when OpenConnection returns False only appReq
    ''' changes and the tables keep what they held.
    ''' </summary>
    Public Sub UpdateKredietaanvraagData(ByVal polisId As Long, ByVal kredietAanvraagData As KredietAanvraagData)
        appReq = kredietAanvraagData
        If OpenConnection() Then
            ' CreateCreditDetails, CreatePrimaryApplicant and CreateSecondaryApplicant read these
            ' two tables at row 0.
            FillTable("dossier", GetQuery("dossier", polisId, 0, 0, String.Empty))
            FillTable("aanvraag", GetQuery("aanvraag", polisId, 0, 0, String.Empty))
        End If
    End Sub

    ''' <summary>
    ''' Runs three statements on dbC in order: reads the last successful application number, inserts
    ''' a new fdnverkeer row for the dossier, then reads back an fdnverkeer_nr.
    ''' </summary>
    Public Function CreateFdnverkeer(ByVal polisId As Long) As FdnVerkeerData
        Dim fdnData As New FdnVerkeerData
        Dim command As OdbcCommand
        Dim value As Object
        ' Het aanvraagnummer van de laatste gelukte aanvraag
        command = New OdbcCommand("select aanvraag_nr from fdnverkeer where dossierid = ? and status_kode = 2 order by loopid desc", dbC)
        command.Parameters.AddWithValue("dossierid", polisId)
        value = command.ExecuteScalar()
        If value IsNot Nothing AndAlso Not IsDBNull(value) Then fdnData.aanvraagNr = value.ToString.Trim

        ' The new loopid is the dossier's row count plus one, so a dossier with 3 rows gets loopid
        ' 4; fdnverkeer_nr comes from mwgen.
        command = New OdbcCommand("insert into fdnverkeer (fdnverkeer_nr, dossierid, loopid) select mwgen('DSS_FDNVERKEER_NR','001'), ?, count(*) + 1 from fdnverkeer where dossierid = ?", dbC)
        command.Parameters.AddWithValue("dossierid", polisId)
        ' ODBC binds ? markers by position, so the second parameter with the same name is still
        ' needed for the where clause.
        command.Parameters.AddWithValue("dossierid", polisId)
        command.ExecuteNonQuery()
        ' The value from GetMaxLoopId is then used as the loopid of the lookup below.
        fdnData.fdnVolgNr = GetMaxLoopId()

        command = New OdbcCommand("select fdnverkeer_nr from fdnverkeer where dossierid = ? and loopid = ?", dbC)
        command.Parameters.AddWithValue("dossierid", polisId)
        command.Parameters.AddWithValue("loopid", fdnData.fdnVolgNr)
        ' ExecuteScalar gives Nothing when no row matches dossierid and loopid.
        fdnData.fdnVerkeerId = command.ExecuteScalar()
        Return fdnData
    End Function

    ''' <summary>
    ''' Clearing first makes each call replace the table's rows instead of adding to them; Clear
    ''' keeps the columns, and Fill then loads the new rows into the same table.
    ''' </summary>
    Private Sub FillTable(ByVal tableName As String, ByVal sql As String)
        If ds.Tables.Contains(tableName) Then ds.Tables(tableName).Clear()
        Dim adapter As New OdbcDataAdapter(sql, dbC)
        adapter.Fill(ds, tableName)
    End Sub

    Private Function CreateCreditDetails() As Ralvavik.Creditdetails
        Dim creditDetails As New Ralvavik.Creditdetails
        creditDetails.productId = appReq.productCodeMij
        ' Amounts go out multiplied by 100, so a leenBedrag of 1500.50 becomes 150050, with
        ' currency EUR.
        creditDetails.totalLoanAmount = New Ralvavik.Totalloanamount With {.amount = appReq.leenBedrag * 100, .currencyCode = "EUR"}
        creditDetails.repaymentType = GetData("aanvraag", "aflosvorm", 0, Nothing)
        ' A looptijd of 0 or less and a dkPerc of 0 or less leave those fields unset; a dkPerc of
        ' 2.5 gives value 250 with 2 decimals.
        If appReq.looptijd > 0 Then creditDetails.numberOfInstallments = appReq.looptijd
        If appReq.dkPerc > 0 Then creditDetails.repaymentPercentage = New Ralvavik.Percentage With {.value = appReq.dkPerc * 100, .decimals = 2}
        ' The cash amount is the loan minus restSaldo, times 100: 10000 and 4000 give 600000.
        creditDetails.immediateCashAmount = New Ralvavik.Immediatecashamount With {.amount = (appReq.leenBedrag - appReq.restSaldo) * 100}
        creditDetails.iban = GetData("aanvraag", "iban", 0, 34, Nothing)
        creditDetails.spendingPurpose = GetData("aanvraag", "bestedingsdoel", 0, Nothing)
        creditDetails.spendingPurposeDescription = GetData("aanvraag", "omschrijving", 0, 100, Nothing)
        Return creditDetails
    End Function

    Private Function CreatePrimaryApplicant() As Ralvavik.Primaryapplicant
        Dim applicant As New Ralvavik.Primaryapplicant
        ' FillRelatie must run before the detail builders, because it replaces the relatie and
        ' adres tables they read at row 0.
        Dim relatieId As Long = GetData(Of Long)("dossier", "aanvrager1_id", 0)
        FillRelatie(relatieId, 1)
        applicant.personalDetails = CreatePersonalDetails()
        applicant.contactDetails = CreateContactDetails()
        ' With no address row, mainAddress and mainAddressSince stay unset.
        If ds.Tables("adres").Rows.Count > 0 Then
            applicant.mainAddress = New Ralvavik.Mainaddress
            applicant.mainAddress.street = GetData("adres", "straat", 0, Nothing)
            applicant.mainAddress.houseNumber = GetData("adres", "huisnummer", 0, Nothing)
            applicant.mainAddress.houseNumberAddition = GetData("adres", "toevoeging", 0, Nothing)
            applicant.mainAddress.postalCode = GetData("adres", "postcode", 0, Nothing)
            applicant.mainAddress.city = GetData("adres", "woonplaats", 0, Nothing)
            applicant.mainAddressSince = GetDateData("adres", "sinds", 0, Nothing)
        End If
        applicant.hasChildren = GetData(Of Integer)("relatie", "kinderen", 0) > 0
        ' This reads relatie row 0 directly, so it needs at least one relatie row.
        applicant.maritalStatus = GetSingleValue("MBRECHT", ds.Tables("relatie").Rows(0)("burg_staat"))
        ' CreateIncome and CreateExpenses reload their own tables for this relatieId.
        applicant.income = CreateIncome(relatieId)
        applicant.expenses = CreateExpenses("uitgaven", relatieId)
        Return applicant
    End Function

    Private Function CreateSecondaryApplicant() As Ralvavik.Secondaryapplicant
        Dim relatieId As Long = GetData(Of Long)("dossier", "aanvrager2_id", 0)
        ' An aanvrager2_id of 0 means no second applicant, and the tables are left unchanged.
        If relatieId = 0 Then Return Nothing
        Dim applicant As New Ralvavik.Secondaryapplicant
        ' From here the relatie and adres tables hold the second applicant's rows, replacing the
        ' first applicant's.
        FillRelatie(relatieId, 2)
        applicant.personalDetails = CreatePersonalDetails()
        applicant.contactDetails = CreateContactDetails()
        applicant.income = CreateIncome(relatieId)
        applicant.expenses = CreateExpenses("uitgaven", relatieId)
        Return applicant
    End Function

    Private Sub FillRelatie(ByVal relatieId As Long, ByVal volgnr As Integer)
        ' volgnr is passed only with the relatie query; the address query gets 0 in that place.
        FillTable("relatie", GetQuery("relatie", polisId, relatieId, volgnr, String.Empty))
        FillTable("adres", GetQuery("adres", polisId, relatieId, 0, String.Empty))
    End Sub

    Private Function CreatePersonalDetails() As Ralvavik.Personaldetails
        Dim details As New Ralvavik.Personaldetails
        ' Every field comes from row 0 of relatie, so only the first row FillRelatie loaded
        ' counts.
        details.gender = GetData("relatie", "geslacht", 0, Nothing)
        details.initials = GetData("relatie", "voorletters", 0, 10, Nothing)
        details.firstName = GetData("relatie", "voornaam", 0, Nothing)
        details.lastNamePrefix = GetData("relatie", "tussenvoegsel", 0, Nothing)
        details.lastName = GetData("relatie", "achternaam", 0, Nothing)
        details.dateOfBirth = GetDateData("relatie", "geboortedatum", 0, Nothing)
        details.nationality = GetData("relatie", "nationaliteit", 0, Nothing)
        Return details
    End Function

    Private Function CreateContactDetails() As Ralvavik.Contactdetails
        Dim details As New Ralvavik.Contactdetails
        details.email = GetData("relatie", "email", 0, Nothing)
        details.mainPhoneNumber = GetData("relatie", "telefoon", 0, Nothing)
        Return details
    End Function

    Private Function CreateIncome(ByVal relatieId As Long) As List(Of Ralvavik.Income)
        Dim incomes As New List(Of Ralvavik.Income)
        ' inkomen is loaded and passed through ConvertDbNullValues before werkgever is loaded;
        ' both tables are replaced for each applicant.
        FillTable("inkomen", GetQuery("inkomen", polisId, relatieId, 0, String.Empty))
        ConvertDbNullValues("inkomen")
        FillTable("werkgever", GetQuery("werkgever", polisId, relatieId, 0, String.Empty))
        For row As Integer = 0 To ds.Tables("inkomen").Rows.Count - 1
            Dim income As New Ralvavik.Income
            income.type = GetData("inkomen", "soort", row, Nothing)
            ' Each income row yields one Income holding exactly one component.
            income.components = New List(Of Ralvavik.Component)
            income.components.Add(CreateComponent(GetData("inkomen", "component", row, Nothing), GetData(Of Decimal)("inkomen", "bedrag", row), GetData(Of Integer)("inkomen", "frequentie", row)))
            ' The employer is found with a DataTable.Select filter on werkgever_id; when several
            ' rows match only the first is used, and its position in Rows is needed because
            ' GetData and GetDateData take a row index.
            Dim employer() As DataRow = ds.Tables("werkgever").Select("werkgever_id = " & GetData(Of Integer)("inkomen", "werkgever_id", row).ToString)
            If employer.Length > 0 Then
                Dim index As Integer = ds.Tables("werkgever").Rows.IndexOf(employer(0))
                Dim startDate As String = GetDateData("werkgever", "in_dienst", index, Nothing)
                Dim endDate As String = GetDateData("werkgever", "uit_dienst", index, Nothing)
                Dim name As String = GetData("werkgever", "naam", index, 100, Nothing)
                Dim occupation As String = GetSingleValue("Categorie", employer(0)("categorie"))
                ' The income type picks which details object is filled; any other type, or an
                ' income without a matching employer, gets none. BENEFITS carries no end date or
                ' occupation, and INDEPENDENT takes the legal form instead of the occupation.
                Select Case income.type
                    Case "FULL_TIME_EMPLOYMENT"
                        income.fulltimeEmploymentDetails = New Ralvavik.Fulltimeemploymentdetails With {.startDate = startDate, .endDate = endDate, .institutionName = name, .occupation = occupation}
                    Case "PART_TIME_EMPLOYMENT"
                        income.parttimeEmploymentDetails = New Ralvavik.Parttimeemploymentdetails With {.startDate = startDate, .endDate = endDate, .institutionName = name, .occupation = occupation}
                    Case "PENSION"
                        income.pensionDetails = New Ralvavik.PensionDetails With {.startDate = startDate, .endDate = endDate, .institutionName = name, .occupation = occupation}
                    Case "BENEFITS"
                        income.benefitsDetails = New Ralvavik.BenefitsDetails With {.startDate = startDate, .institutionName = name}
                    Case "INDEPENDENT"
                        income.independentDetails = New Ralvavik.IndependentDetails With {.startDate = startDate, .institutionName = name, .legalBusinessForm = GetData("werkgever", "rechtsvorm", index, Nothing)}
                End Select
            End If
            incomes.Add(income)
        Next
        Return incomes
    End Function

    Private Function CreateExpenses(ByVal tableName As String, ByVal relatieId As Long) As List(Of Ralvavik.Expense)
        Dim expenses As New List(Of Ralvavik.Expense)
        ' tableName selects both the query and the table, so uitgaven and lening rows are read the
        ' same way: soort, bedrag and frequentie, one expense per row.
        FillTable(tableName, GetQuery(tableName, polisId, relatieId, 0, String.Empty))
        ConvertDbNullValues(tableName)
        For row As Integer = 0 To ds.Tables(tableName).Rows.Count - 1
            expenses.Add(CreateExpense(GetData(tableName, "soort", row, Nothing), GetData(Of Decimal)(tableName, "bedrag", row), GetData(Of Integer)(tableName, "frequentie", row)))
        Next
        Return expenses
    End Function

    Private Function CreateDebtconsolidations() As List(Of Ralvavik.Debtconsolidation)
        Dim debts As New List(Of Ralvavik.Debtconsolidation)
        ' One Debtconsolidation per kredieten row; the three amounts are read through the money
        ' variant of GetData.
        FillTable("kredieten", GetQuery("kredieten", polisId, 0, 0, String.Empty))
        For row As Integer = 0 To ds.Tables("kredieten").Rows.Count - 1
            Dim debt As New Ralvavik.Debtconsolidation
            debt.financialInstitutionName = GetData("kredieten", "maatschappij", row, 100, Nothing)
            debt.contractNumber = GetData("kredieten", "contractnummer", row, Nothing)
            debt.creditType = GetData("kredieten", "soort", row, Nothing)
            debt.creditLimit = New Ralvavik.Creditlimit With {.amount = GetData("kredieten", "limiet", row, "money", Nothing)}
            debt.monthlyInstallmentAmount = New Ralvavik.Monthlyinstallmentamount With {.amount = GetData("kredieten", "termijn", row, "money", Nothing)}
            debt.outstandingLoanAmount = New Ralvavik.Outstandingloanamount With {.amount = GetData("kredieten", "saldo", row, "money", Nothing)}
            debts.Add(debt)
        Next
        Return debts
    End Function

    ''' <summary>
    ''' The household's part: a car among the dossier's possessions, and the loans of the first
    ''' applicant as shared expenses.
    ''' </summary>
    Private Function CreateShared() As Ralvavik._Shared
        Dim sharedData As New Ralvavik._Shared
        FillTable("bezittingen", GetQuery("bezittingen", polisId, 0, 0, String.Empty))
        ' ownCar is True when at least one possession row has soort AUTO.
        sharedData.ownCar = ds.Tables("bezittingen").Select("soort = 'AUTO'").Length > 0
        ' The lening table is reloaded here, so earlier rows in it are replaced.
        sharedData.expenses = CreateExpenses("lening", GetData(Of Long)("dossier", "aanvrager1_id", 0))
        Return sharedData
    End Function

End Class
