Imports System.Data.Odbc

''' <summary>
''' The case readers: each fills its own table of caseData from the database and reads row 0 (or
''' every row of a list). A case without a row gives an empty object.
''' </summary>
Partial Public NotInheritable Class DebtorDataAccess

    Private Function FillCaseTable(as_Table As String, as_Sql As String, ParamArray ao_Values() As Object) As Boolean

        If caseData.Tables.Contains(as_Table) Then caseData.Tables(as_Table).Clear()
        If OpenConnection() Then
            Dim lcmd_sql As New OdbcCommand(as_Sql, dbConnection)
            For Each lo_Value As Object In ao_Values
                lcmd_sql.Parameters.AddWithValue("p" & lcmd_sql.Parameters.Count.ToString, lo_Value)
            Next
            Dim lda_case As New OdbcDataAdapter(lcmd_sql)
            lda_case.Fill(caseData, as_Table)
            lcmd_sql.Dispose()
        End If
        Return caseData.Tables.Contains(as_Table) AndAlso caseData.Tables(as_Table).Rows.Count > 0

    End Function

    Private Function pi(as_EntityId As Long) As BankAccountRequest

        pi = New BankAccountRequest
        If FillCaseTable("loan_case", "SELECT has_co_debtor, bank_account_number, bank_account_owner, license_plate, vin_number FROM loan_case WHERE case_id = ?", as_EntityId) Then
            pi.hasCoDebtor = GetRowValue(Of Boolean)("loan_case", "has_co_debtor", 0)
            pi.bankAccountNumber = GetRowText("loan_case", "bank_account_number", 0, Nothing)
            pi.bankAccountOwner = GetRowText("loan_case", "bank_account_owner", 0, Nothing)
            pi.licensePlate = GetRowText("loan_case", "license_plate", 0, Nothing)
            pi.vinNumber = GetRowText("loan_case", "vin_number", 0, String.Empty)
        End If
        Return pi

    End Function

    Private Function pi(as_EntityId As Long, ai_Applicant As Integer) As ContactDetails

        pi = New ContactDetails
        If FillCaseTable("applicant", "SELECT gender, prefix, name, first_name, email, phone FROM applicant WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            pi.gender = GetRowText("applicant", "gender", 0, Nothing)
            pi.prefix = GetRowText("applicant", "prefix", 0, Nothing)
            pi.name = GetRowText("applicant", "name", 0, Nothing)
            pi.firstName = GetRowText("applicant", "first_name", 0, Nothing)
            pi.email = GetRowText("applicant", "email", 0, Nothing)
            pi.phone = GetRowText("applicant", "phone", 0, Nothing)
        End If
        Return pi

    End Function

    Private Function sk(as_EntityId As Long, ai_Applicant As Integer) As DebtorRecord

        sk = New DebtorRecord
        If FillCaseTable("applicant", "SELECT * FROM applicant WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            sk.civilStatus = GetRowText("applicant", "civil_status", 0, Nothing)
            sk.nationality = GetRowText("applicant", "nationality", 0, Nothing)
            sk.idCardType = GetRowText("applicant", "id_card_type", 0, Nothing)
            sk.idCardNumber = GetRowText("applicant", "id_card_number", 0, Nothing)
            sk.idCardExpeditionDate = GetRowDate("applicant", "id_card_expedition_date", 0, Nothing)
            sk.idCardExpirationDate = GetRowDate("applicant", "id_card_expiration_date", 0, Nothing)
            sk.idCardExpeditionPlace = GetRowText("applicant", "id_card_expedition_place", 0, Nothing)
            sk.birthDate = GetRowDate("applicant", "birth_date", 0, Nothing)
            sk.birthPlace = GetRowText("applicant", "birth_place", 0, Nothing)
            sk.debtorType = GetRowText("applicant", "debtor_type", 0, Nothing)
            sk.languageCode = GetRowText("applicant", "language_code", 0, Nothing)
            sk.address = New PostalAddress
            sk.address.street = GetRowText("applicant", "street", 0, Nothing)
            sk.address.number = GetRowText("applicant", "house_number", 0, Nothing)
            sk.address.mailbox = GetRowValue(Of Object)("applicant", "mailbox", 0)
            sk.address.zip = GetRowText("applicant", "zip", 0, Nothing)
            sk.address.locality = GetRowText("applicant", "locality", 0, Nothing)
            sk.address.countryCode = GetRowText("applicant", "country_code", 0, Nothing)
            sk.dateSinceAtCurrentAddress = GetRowDate("applicant", "date_since_at_current_address", 0, Nothing)
        End If
        Return sk

    End Function

    Private Function sl(as_EntityId As Long, ai_Applicant As Integer) As ProfessionalDetails

        sl = New ProfessionalDetails
        If FillCaseTable("applicant", "SELECT profession FROM applicant WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            sl.profession = GetRowText("applicant", "profession", 0, Nothing)
        End If
        Return sl

    End Function

    Private Function sm(as_EntityId As Long, ai_Applicant As Integer) As FinancialProfile

        sm = New FinancialProfile
        If FillCaseTable("applicant_finance", "SELECT * FROM applicant_finance WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            sm.salary = GetRowValue(Of Integer)("applicant_finance", "salary", 0)
            sm.otherIncomes = GetRowValue(Of Integer)("applicant_finance", "other_incomes", 0)
            sm.childrenCount = GetRowValue(Of Object)("applicant_finance", "children_count", 0)
            sm.propertyOwnerType = GetRowText("applicant_finance", "property_owner_type", 0, Nothing)
            sm.rent = GetRowValue(Of Object)("applicant_finance", "rent", 0)
            sm.mortgage = GetRowValue(Of Object)("applicant_finance", "mortgage", 0)
            sm.rentAllowance = GetRowValue(Of Object)("applicant_finance", "rent_allowance", 0)
            sm.alimonyChild = GetRowValue(Of Object)("applicant_finance", "alimony_child", 0)
            sm.alimony = GetRowValue(Of Object)("applicant_finance", "alimony", 0)
            sm.hasDuoLoan = GetRowValue(Of Boolean)("applicant_finance", "has_duo_loan", 0)
            sm.startDateDuoLoan = GetRowDate("applicant_finance", "start_date_duo_loan", 0, Nothing)
            sm.statusDuoLoan = GetRowText("applicant_finance", "status_duo_loan", 0, Nothing)
            sm.amountDuoLoan = GetRowValue(Of Object)("applicant_finance", "amount_duo_loan", 0)
            sm.installmentDuoLoan = GetRowValue(Of Object)("applicant_finance", "installment_duo_loan", 0)
            sm.childCare = GetRowValue(Of Object)("applicant_finance", "child_care", 0)
            sm.childCareAllowance = GetRowValue(Of Object)("applicant_finance", "child_care_allowance", 0)
            sm.otherCosts = GetRowValue(Of Object)("applicant_finance", "other_costs", 0)
            sm.otherCostsCode = GetRowValue(Of Object)("applicant_finance", "other_costs_code", 0)
            sm.otherCostsDescription = GetRowValue(Of Object)("applicant_finance", "other_costs_description", 0)
            sm.hasPension = GetRowValue(Of Boolean)("applicant_finance", "has_pension", 0)
            sm.hasThirteenthMonth = GetRowValue(Of Boolean)("applicant_finance", "has_thirteenth_month", 0)
            sm.hasOtherIncome = GetRowValue(Of Boolean)("applicant_finance", "has_other_income", 0)
            sm.boardLodgingFee = GetRowValue(Of Object)("applicant_finance", "board_lodging_fee", 0)
            sm.comments = GetRowText("applicant_finance", "comments", 0, Nothing)
        End If
        If FillCaseTable("other_income", "SELECT amount, income_type, frequency, permanent, end_date FROM other_income WHERE case_id = ? AND seq_no = ?", as_EntityId, ai_Applicant) Then
            sm.otherIncomeList = New List(Of OtherIncome)
            For li_row As Integer = 0 To caseData.Tables("other_income").Rows.Count - 1
                Dim lo_income As New OtherIncome
                lo_income.amountOtherIncome = GetRowValue(Of Object)("other_income", "amount", li_row)
                lo_income.typeOtherIncome = GetRowValue(Of Object)("other_income", "income_type", li_row)
                lo_income.frequencyOtherIncome = GetRowText("other_income", "frequency", li_row, Nothing)
                lo_income.permOtherIncome = GetRowValue(Of Boolean)("other_income", "permanent", li_row)
                lo_income.endDateOtherIncome = GetRowDate("other_income", "end_date", li_row, lo_income.endDateOtherIncome)
                sm.otherIncomeList.Add(lo_income)
            Next
        End If
        Return sm

    End Function

    Private Function ry(as_EntityId As Long, as_UserName As String) As PartyRecord

        ry = New PartyRecord
        If FillCaseTable("partner", "SELECT * FROM partner WHERE user_name = ?", as_UserName) Then
            ry = ReadPartyRecord("partner")
        End If
        Return ry

    End Function

    Private Function sc(as_EntityId As Long) As BankAccountRequest

        Return pi(as_EntityId)

    End Function

    Private Function sd(as_EntityId As Long) As PartyRecord

        sd = New PartyRecord
        If FillCaseTable("company", "SELECT * FROM company WHERE case_id = ?", as_EntityId) Then
            sd = ReadPartyRecord("company")
        End If
        Return sd

    End Function

    ''' <summary>
    ''' The company's manager and contact person are the case's applicants 1 and 2.
    ''' </summary>
    Private Function se(as_EntityId As Long) As CompanyPeople

        se = New CompanyPeople
        se.manager = pi(as_EntityId, 1)
        se.contact = pi(as_EntityId, 2)
        Return se

    End Function

    Private Function rz(as_EntityId As Long, as_UserName As String) As PartyRecord

        Return ry(as_EntityId, as_UserName)

    End Function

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
        If FillCaseTable("loan_simulation", "SELECT * FROM loan_simulation WHERE case_id = ?", as_EntityId) Then
            With LoadSimulationData
                .creditUsage = GetRowText("loan_simulation", "credit_usage", 0, Nothing)
                .creditType = GetRowText("loan_simulation", "credit_type", 0, Nothing)
                .creditObject = GetRowText("loan_simulation", "credit_object", 0, Nothing)
                .creditAmount = GetRowText("loan_simulation", "credit_amount", 0, Nothing)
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
