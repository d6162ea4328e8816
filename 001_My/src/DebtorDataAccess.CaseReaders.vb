Imports System.Data.Odbc

''' <summary>
''' The case readers: each fills its own table of caseData from the database and reads row 0 (or
''' every row of a list). A case without a row gives an empty object.
''' </summary>
Partial Public NotInheritable Class DebtorDataAccess

    ''' <summary>
    ''' Clears any rows left in the named table from an earlier call before filling it again,
    ''' because DataAdapter.Fill appends to an existing table rather than replacing it. Clear keeps
    ''' the columns, so a table shared by several readers keeps the columns of every earlier SELECT.
    ''' Those columns are DBNull in the new rows, so each reader must read only the columns its own
    ''' query returns. The result is True only when the table exists and now holds at least one row.
    ''' </summary>
    Private Function FillCaseTable(as_Table As String, as_Sql As String, ParamArray ao_Values() As Object) As Boolean

        If caseData.Tables.Contains(as_Table) Then caseData.Tables(as_Table).Clear()
        ' If OpenConnection fails, nothing is filled and the table stays empty after the Clear
        ' above, so the function returns False and the caller keeps its empty object.
        If OpenConnection() Then
            Dim lcmd_sql As New OdbcCommand(as_Sql, dbConnection)
            For Each lo_Value As Object In ao_Values
                ' ODBC binds parameters by position to the ? markers, not by name, so the order of
                ' ao_Values must match the order of the ? in as_Sql. The generated names p0, p1
                ' and so on only keep the names distinct.
                lcmd_sql.Parameters.AddWithValue("p" & lcmd_sql.Parameters.Count.ToString, lo_Value)
            Next
            Dim lda_case As New OdbcDataAdapter(lcmd_sql)
            ' Fill creates the table in caseData on first use, or adds to the existing one. The
            ' table name passed here is the key every GetRow* call uses afterwards.
            lda_case.Fill(caseData, as_Table)
            lcmd_sql.Dispose()
        End If
        Return caseData.Tables.Contains(as_Table) AndAlso caseData.Tables(as_Table).Rows.Count > 0

    End Function

    Private Function ReadBankAccountRequest(as_EntityId As Long) As BankAccountRequest

        ReadBankAccountRequest = New BankAccountRequest
        ' A case has at most one loan_case row in use, since only row 0 is read. With no row, the
        ' returned object keeps the defaults it had when created.
        If FillCaseTable("loan_case", "SELECT has_co_debtor, bank_account_number, bank_account_owner, license_plate, vin_number FROM loan_case WHERE case_id = ?", as_EntityId) Then
            ReadBankAccountRequest.hasCoDebtor = GetRowValue(Of Boolean)("loan_case", "has_co_debtor", 0)
            ReadBankAccountRequest.bankAccountNumber = GetRowText("loan_case", "bank_account_number", 0, Nothing)
            ReadBankAccountRequest.bankAccountOwner = GetRowText("loan_case", "bank_account_owner", 0, Nothing)
            ReadBankAccountRequest.licensePlate = GetRowText("loan_case", "license_plate", 0, Nothing)
            ' Unlike the other columns of this row, vin_number passes String.Empty instead of
            ' Nothing as the last argument of GetRowText.
            ReadBankAccountRequest.vinNumber = GetRowText("loan_case", "vin_number", 0, String.Empty)
        End If
        Return ReadBankAccountRequest

    End Function

    Private Function ReadContactDetails(as_EntityId As Long, ai_Applicant As Integer) As ContactDetails

        ReadContactDetails = New ContactDetails
        ' ai_Applicant selects the applicant by seq_no within the case. For example,
        ' ReadCompanyPeople passes 1 and 2. The query uses the shared "applicant" table, so each
        ' call replaces the rows of the previous applicant read.
        If FillCaseTable("applicant", "SELECT gender, prefix, name, first_name, email, phone FROM applicant WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            ReadContactDetails.gender = GetRowText("applicant", "gender", 0, Nothing)
            ReadContactDetails.prefix = GetRowText("applicant", "prefix", 0, Nothing)
            ReadContactDetails.name = GetRowText("applicant", "name", 0, Nothing)
            ReadContactDetails.firstName = GetRowText("applicant", "first_name", 0, Nothing)
            ReadContactDetails.email = GetRowText("applicant", "email", 0, Nothing)
            ReadContactDetails.phone = GetRowText("applicant", "phone", 0, Nothing)
        End If
        Return ReadContactDetails

    End Function

    Private Function ReadDebtorRecord(as_EntityId As Long, ai_Applicant As Integer) As DebtorRecord

        ReadDebtorRecord = New DebtorRecord
        ' SELECT * is used because many applicant columns are read below. The address object is
        ' created only inside this branch, so when no applicant row exists the returned record has
        ' address Nothing.
        If FillCaseTable("applicant", "SELECT * FROM applicant WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            ReadDebtorRecord.civilStatus = GetRowText("applicant", "civil_status", 0, Nothing)
            ReadDebtorRecord.nationality = GetRowText("applicant", "nationality", 0, Nothing)
            ReadDebtorRecord.idCardType = GetRowText("applicant", "id_card_type", 0, Nothing)
            ReadDebtorRecord.idCardNumber = GetRowText("applicant", "id_card_number", 0, Nothing)
            ReadDebtorRecord.idCardExpeditionDate = GetRowDate("applicant", "id_card_expedition_date", 0, Nothing)
            ReadDebtorRecord.idCardExpirationDate = GetRowDate("applicant", "id_card_expiration_date", 0, Nothing)
            ReadDebtorRecord.idCardExpeditionPlace = GetRowText("applicant", "id_card_expedition_place", 0, Nothing)
            ReadDebtorRecord.birthDate = GetRowDate("applicant", "birth_date", 0, Nothing)
            ReadDebtorRecord.birthPlace = GetRowText("applicant", "birth_place", 0, Nothing)
            ReadDebtorRecord.debtorType = GetRowText("applicant", "debtor_type", 0, Nothing)
            ReadDebtorRecord.languageCode = GetRowText("applicant", "language_code", 0, Nothing)
            ReadDebtorRecord.address = New PostalAddress
            ReadDebtorRecord.address.street = GetRowText("applicant", "street", 0, Nothing)
            ReadDebtorRecord.address.number = GetRowText("applicant", "house_number", 0, Nothing)
            ' mailbox is read as an untyped Object, not as text, so whatever value type the column
            ' returns is passed through unchanged.
            ReadDebtorRecord.address.mailbox = GetRowValue(Of Object)("applicant", "mailbox", 0)
            ReadDebtorRecord.address.zip = GetRowText("applicant", "zip", 0, Nothing)
            ReadDebtorRecord.address.locality = GetRowText("applicant", "locality", 0, Nothing)
            ReadDebtorRecord.address.countryCode = GetRowText("applicant", "country_code", 0, Nothing)
            ReadDebtorRecord.dateSinceAtCurrentAddress = GetRowDate("applicant", "date_since_at_current_address", 0, Nothing)
        End If
        Return ReadDebtorRecord

    End Function

    Private Function ReadProfessionalDetails(as_EntityId As Long, ai_Applicant As Integer) As ProfessionalDetails

        ReadProfessionalDetails = New ProfessionalDetails
        ' Reuses the "applicant" table with a one-column query. After an earlier SELECT * the
        ' table still has the other columns, but in this row they hold no values.
        If FillCaseTable("applicant", "SELECT profession FROM applicant WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            ReadProfessionalDetails.profession = GetRowText("applicant", "profession", 0, Nothing)
        End If
        Return ReadProfessionalDetails

    End Function

    Private Function ReadFinancialProfile(as_EntityId As Long, ai_Applicant As Integer) As FinancialProfile

        ReadFinancialProfile = New FinancialProfile
        ' Fills two tables in turn: first the single finance row of the applicant, then every
        ' other_income row. Either part can be missing without affecting the other.
        If FillCaseTable("applicant_finance", "SELECT * FROM applicant_finance WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            ReadFinancialProfile.salary = GetRowValue(Of Integer)("applicant_finance", "salary", 0)
            ReadFinancialProfile.otherIncomes = GetRowValue(Of Integer)("applicant_finance", "other_incomes", 0)
            ReadFinancialProfile.childrenCount = GetRowValue(Of Object)("applicant_finance", "children_count", 0)
            ReadFinancialProfile.propertyOwnerType = GetRowText("applicant_finance", "property_owner_type", 0, Nothing)
            ReadFinancialProfile.rent = GetRowValue(Of Object)("applicant_finance", "rent", 0)
            ReadFinancialProfile.mortgage = GetRowValue(Of Object)("applicant_finance", "mortgage", 0)
            ReadFinancialProfile.rentAllowance = GetRowValue(Of Object)("applicant_finance", "rent_allowance", 0)
            ReadFinancialProfile.alimonyChild = GetRowValue(Of Object)("applicant_finance", "alimony_child", 0)
            ReadFinancialProfile.alimony = GetRowValue(Of Object)("applicant_finance", "alimony", 0)
            ReadFinancialProfile.hasDuoLoan = GetRowValue(Of Boolean)("applicant_finance", "has_duo_loan", 0)
            ReadFinancialProfile.startDateDuoLoan = GetRowDate("applicant_finance", "start_date_duo_loan", 0, Nothing)
            ReadFinancialProfile.statusDuoLoan = GetRowText("applicant_finance", "status_duo_loan", 0, Nothing)
            ReadFinancialProfile.amountDuoLoan = GetRowValue(Of Object)("applicant_finance", "amount_duo_loan", 0)
            ReadFinancialProfile.installmentDuoLoan = GetRowValue(Of Object)("applicant_finance", "installment_duo_loan", 0)
            ReadFinancialProfile.childCare = GetRowValue(Of Object)("applicant_finance", "child_care", 0)
            ReadFinancialProfile.childCareAllowance = GetRowValue(Of Object)("applicant_finance", "child_care_allowance", 0)
            ReadFinancialProfile.otherCosts = GetRowValue(Of Object)("applicant_finance", "other_costs", 0)
            ReadFinancialProfile.otherCostsCode = GetRowValue(Of Object)("applicant_finance", "other_costs_code", 0)
            ReadFinancialProfile.otherCostsDescription = GetRowValue(Of Object)("applicant_finance", "other_costs_description", 0)
            ReadFinancialProfile.hasPension = GetRowValue(Of Boolean)("applicant_finance", "has_pension", 0)
            ReadFinancialProfile.hasThirteenthMonth = GetRowValue(Of Boolean)("applicant_finance", "has_thirteenth_month", 0)
            ReadFinancialProfile.hasOtherIncome = GetRowValue(Of Boolean)("applicant_finance", "has_other_income", 0)
            ReadFinancialProfile.boardLodgingFee = GetRowValue(Of Object)("applicant_finance", "board_lodging_fee", 0)
            ReadFinancialProfile.comments = GetRowText("applicant_finance", "comments", 0, Nothing)
        End If
        ' The list is created only when at least one other_income row exists. When there are none,
        ' otherIncomeList stays as the new FinancialProfile left it, not an empty list, so callers
        ' must allow for that.
        If FillCaseTable("other_income", "SELECT amount, income_type, frequency, permanent, end_date FROM other_income WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            ReadFinancialProfile.otherIncomeList = New List(Of OtherIncome)
            ' Every row is read, not only row 0. For example, three other_income rows for case 10,
            ' seq_no 2 give a list of three OtherIncome items in the order the query returned
            ' them.
            For li_row As Integer = 0 To caseData.Tables("other_income").Rows.Count - 1
                Dim lo_income As New OtherIncome
                lo_income.amountOtherIncome = GetRowValue(Of Object)("other_income", "amount", li_row)
                lo_income.typeOtherIncome = GetRowValue(Of Object)("other_income", "income_type", li_row)
                lo_income.frequencyOtherIncome = GetRowText("other_income", "frequency", li_row, Nothing)
                lo_income.permOtherIncome = GetRowValue(Of Boolean)("other_income", "permanent", li_row)
                ' The fallback passed is the item's own current endDateOtherIncome, so a row
                ' without an end date leaves that field as the new OtherIncome set it.
                lo_income.endDateOtherIncome = GetRowDate("other_income", "end_date", li_row, lo_income.endDateOtherIncome)
                ReadFinancialProfile.otherIncomeList.Add(lo_income)
            Next
        End If
        Return ReadFinancialProfile

    End Function

    Private Function ReadPartner(as_EntityId As Long, as_UserName As String) As PartyRecord

        ReadPartner = New PartyRecord
        ' The partner is looked up by user name alone. as_EntityId is not part of the query, so
        ' every case read for the same user gets the same partner row. If several rows match, only
        ' row 0 is used.
        If FillCaseTable("partner", "SELECT * FROM partner WHERE user_name = ?", as_UserName) Then
            ReadPartner = ReadPartyRecord("partner")
        End If
        Return ReadPartner

    End Function

    Private Function ReadCompanyBankAccountRequest(as_EntityId As Long) As BankAccountRequest

        ' The company path reads the same loan_case row, through the same query, as the debtor
        ' path.
        Return ReadBankAccountRequest(as_EntityId)

    End Function

    Private Function ReadCompany(as_EntityId As Long) As PartyRecord

        ReadCompany = New PartyRecord
        ' SELECT * is needed because ReadPartyRecord reads its columns by name, and the company
        ' table must carry every column it reads.
        If FillCaseTable("company", "SELECT * FROM company WHERE case_id = ?", as_EntityId) Then
            ReadCompany = ReadPartyRecord("company")
        End If
        Return ReadCompany

    End Function

    ''' <summary>
    ''' The company's manager and contact person are the case's applicants 1 and 2.
    ''' </summary>
    Private Function ReadCompanyPeople(as_EntityId As Long) As CompanyPeople

        ReadCompanyPeople = New CompanyPeople
        ' Each call refills the shared "applicant" table, so the manager's values are copied out
        ' before the contact's query clears them.
        ReadCompanyPeople.manager = ReadContactDetails(as_EntityId, 1)
        ReadCompanyPeople.contact = ReadContactDetails(as_EntityId, 2)
        Return ReadCompanyPeople

    End Function

    Private Function ReadCompanyPartner(as_EntityId As Long, as_UserName As String) As PartyRecord

        ' Identical to ReadPartner; the company case gets the partner row of the user, whatever
        ' the case id.
        Return ReadPartner(as_EntityId, as_UserName)

    End Function

    ''' <summary>
    ''' Reads row 0 of a table that the caller has already filled. It is called only after
    ''' FillCaseTable returned True for that table, so a row is there. Both the "company" and
    ''' "partner" tables must therefore have the name, kvk_number, country_code, address, bank
    ''' account and email columns used here.
    ''' </summary>
    Private Function ReadPartyRecord(as_Table As String) As PartyRecord

        Dim lo_Party As New PartyRecord
        lo_Party.identifier = New CompanyInfo
        lo_Party.identifier.name = GetRowText(as_Table, "name", 0, Nothing)
        lo_Party.identifier.kvkNumber = GetRowText(as_Table, "kvk_number", 0, Nothing)
        lo_Party.identifier.countryCode = GetRowText(as_Table, "country_code", 0, Nothing)
        lo_Party.address = New StreetAddress
        lo_Party.address.streetName = GetRowText(as_Table, "street_name", 0, Nothing)
        lo_Party.address.streetNumber = GetRowText(as_Table, "street_number", 0, Nothing)
        lo_Party.address.mailbox = GetRowValue(Of Object)(as_Table, "mailbox", 0)
        lo_Party.address.zipCode = GetRowText(as_Table, "zip_code", 0, Nothing)
        lo_Party.address.locality = GetRowText(as_Table, "locality", 0, Nothing)
        lo_Party.other = New BankDetails
        lo_Party.other.bankAccountNumber = GetRowText(as_Table, "bank_account_number", 0, Nothing)
        lo_Party.other.email = GetRowText(as_Table, "email", 0, Nothing)
        Return lo_Party

    End Function

    Public Function LoadSimulationData(as_EntityId As Long, as_UserName As String) As LoanSimulationData

        LoadSimulationData = New LoanSimulationData
        ' Public entry point. It reads the case's single loan_simulation row, and with no row it
        ' returns a LoanSimulationData whose members keep their defaults. as_UserName is not used
        ' by the query.
        If FillCaseTable("loan_simulation", "SELECT * FROM loan_simulation WHERE case_id = ?", as_EntityId) Then
            With LoadSimulationData
                .creditUsage = GetRowText("loan_simulation", "credit_usage", 0, Nothing)
                .creditType = GetRowText("loan_simulation", "credit_type", 0, Nothing)
                .creditObject = GetRowText("loan_simulation", "credit_object", 0, Nothing)
                ' creditAmount, totalAmount and balloonAmount are read through GetRowText, while
                ' most other amounts here are read as untyped Object values.
                .creditAmount = GetRowText("loan_simulation", "credit_amount", 0, Nothing)
                ' duration is read as Integer, so the column value must convert to a whole number.
                .duration = GetRowValue(Of Integer)("loan_simulation", "duration", 0)
                .cashDownPayment = GetRowValue(Of Object)("loan_simulation", "cash_down_payment", 0)
                .tradeInCar = GetRowValue(Of Object)("loan_simulation", "trade_in_car", 0)
                .tradeInCarRefinancing = GetRowValue(Of Object)("loan_simulation", "trade_in_car_refinancing", 0)
                .downPayment = GetRowValue(Of Object)("loan_simulation", "down_payment", 0)
                .totalAmount = GetRowText("loan_simulation", "total_amount", 0, Nothing)
                .balloonAmount = GetRowText("loan_simulation", "balloon_amount", 0, Nothing)
                .rate = GetRowValue(Of Object)("loan_simulation", "rate", 0)
                .promo = GetRowText("loan_simulation", "promo", 0, Nothing)
                .brand = GetRowText("loan_simulation", "brand", 0, Nothing)
                .model = GetRowText("loan_simulation", "model", 0, Nothing)
                .firstRegistrationDate = GetRowDate("loan_simulation", "first_registration_date", 0, Nothing)
                .listPrice = GetRowValue(Of Object)("loan_simulation", "list_price", 0)
                .listPriceWithOption = GetRowValue(Of Object)("loan_simulation", "list_price_with_option", 0)
                .residualValueGrid = GetRowValue(Of Object)("loan_simulation", "residual_value_grid", 0)
                .kilometerPerYear = GetRowValue(Of Object)("loan_simulation", "kilometer_per_year", 0)
                .licensePlateTradeinVehicle = GetRowText("loan_simulation", "license_plate_tradein_vehicle", 0, String.Empty)
                .description = GetRowText("loan_simulation", "description", 0, Nothing)
            End With
        End If
        Return LoadSimulationData

    End Function

End Class
