''' <summary>
''' Start of the program: the command line goes to OfferWorkflow.Run.
''' </summary>
Module Program
    Sub Main()
        OfferWorkflow.Run()
    End Sub
End Module
