''' <summary>
''' The credit request posted to /credit-requests: header, applicant, vehicle and offer.
''' </summary>
Public Class LoanDocument
    Public header As LoanEnvelope
    Public applicant As LoanApplicantFinances
    Public vehicle As VehicleDetails
    Public offer As LoanOffer

End Class
