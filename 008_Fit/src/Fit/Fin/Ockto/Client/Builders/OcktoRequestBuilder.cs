using Fit.Fin.Ockto.Client.Models;

namespace Fit.Fin.Ockto.Client.Builders;

/// <summary>
/// Each builder returns a new request object on every call, so callers may change the result
/// without affecting later requests.
/// </summary>
class OcktoRequestBuilder
{
    /** Construct request body for sending SYN03 message */
    public static OcktoDataRequest MakeOcktoDataRequest(string cdid, string personId)
    {
        // The request always names exactly one person and asks only for a PDF document.
        return new OcktoDataRequest
        {
            ClientConsumerDataId = cdid,
            DataRequestPersons = new()
            {
                new DataRequestPerson
                {
                    // Every data request carries the same fixed birth date, initials and surname,
                    // so only the person ID and cdid vary between calls.
                    BirthDate= "1970-01-01",
                    ID = personId,
                    Initials = "A.B.",
                    SurName = "Normaal",
                }
            },
            DataRequestReason = "008",
            OdmSetName = "OSN017",
            OdmVersion = "V5_1",
            RequestedDocuments = new() {"PDF"}
        };
    }

    /** Return constructed request for SYN06 messages */
    public static DatasourceAvailabilityRequest MakeDatasourceAvailabilityRequest(string ocktoType, bool psd2Included)
    {
        // Both fields are passed straight through, so any validation of ocktoType falls to the
        // caller or the service.
        return new DatasourceAvailabilityRequest()
        {
            OcktoType = ocktoType,
            Psd2InfoIncluded = psd2Included,
        };
    }

    /** Return constructed request for SYN01 message */
    public static StartOcktoSessionRequest MakeStartOcktoSessionRequest(
        string externalReference,
        string apiProvider,
        string retUrl,
        string retText,
        bool testMode
    )
    {
        // Only Id, Provider, FullReturnURL and ButtonTextReturnURL come from the caller, and all
        // other session settings are fixed here.
        var request = new StartOcktoSessionRequest
        {
            /** change to true when testing with provider */
            CsvFileRequired = false,

            /** CMD version */
            CmdVersion = "V5_0",

            /** 020 is a covenant ("convenant"), it allows the client to see messages sent by coordinator */
            ConsentCode = "020",

            /** 3 is used for making sure requests complete, while keeping client duration ready time relatively low */
            ConsentDurationInDays = 3,

            /** Seems to be mandatory, options true and false, allows customer to fill out their own values if none are found */
            DatasourceOptions = new DatasourceOptions
            {
                IdinAllowEIDV = false,
                IkbNumberOfYears = 1
            },

            /** Coordinator is disabled in the moment, cannot do certain operations, such as look at incoming queues */
            DisabledPartner = true,

            /** External ID that can be supplied by us to look for this same session */
            Id = externalReference,

            /** Deprecated */
            Mobile2Mobile = false,

            /** Url to get redirected to after ockto is done with what they have to do, temporary code */
            FullReturnURL = retUrl,

            /** Text to put on the button to return from the client to us */
            ButtonTextReturnURL = retText,

            /** The formatting of an ODM set, determines formatting of the returned XML file */
            OcktoType = "S",
            OdmSetName = "SmallOrientation",

            /** Change to true when CsvFileRequired is also true, and you actually want the Excel file */
            Psd2SpreadsheetRequired = false,

            /** See https://developers.ockto.nl/docs/code/Provider */
            Provider = apiProvider,

            Psd2 = new Psd2
            {
                /** Retrieval of bank information for the last entered months */
                AmountOfMonths = 1,

                /** Require only the saved information (more restrictive data protection), options:
                 * 005: "Request saved (psd2) bank statements only"
                 * 009: "Request all available bank statements for X months" */
                Categories = new() { "005" }
            },

            RequestedDocuments = new() { "VIA", "PDF" },
        };

        // Test mode only adds a test case ID, and every other field stays identical, so test and
        // live requests differ in TestCaseId alone.
        if (testMode)
        {
            request.TestCaseId = "TS001";
        }

        // When testMode is false, TestCaseId keeps whatever default StartOcktoSessionRequest gives
        // it.
        return request;
    }
}
