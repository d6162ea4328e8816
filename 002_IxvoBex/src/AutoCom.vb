' Submits one credit application to an external service through RalvavikClient, using a Nornevia
' instance to read and store the data behind it. CreateAanvraag first stores the supplied credit
' data, then reads credentials and runs a general validation, and continues only when that
' validation returns an empty message. It then builds the request and attaches a traffic record,
' optionally writing the request as JSON to a log folder. The request is sent as a new application
' or as an update, depending on whether the traffic record already holds an application number. A
' status of "204" records success; any other status collects the error text and removes or updates
' the traffic record.
Imports IxvoBex.Ralvavik

''' <summary>
''' Sends one credit application per call to the external service and returns a Response instead of
''' throwing. The flag set by enableApi is passed to both Nornevia and RalvavikClient.
''' </summary>
Public Class AutoCom

    ''' <summary>
    ''' Set once by the constructor and handed to each Nornevia instance that CreateAanvraag
    ''' creates.
    ''' </summary>
    Private fDsn As String
    ''' <summary>
    ''' The API flag is off until enableApi is called.
    ''' </summary>
    Private fApi As Boolean = False

    Public Sub New(dsn As String)
        fDsn = dsn
    End Sub


    ''' <summary>
    ''' Declares no return type and returns nothing. Nornevia and the client are built inside each
    ''' CreateAanvraag call, so the flag affects only calls made after this one.
    ''' </summary>
    Public Function enableApi()
        fApi = True
    End Function


    ''' <summary>
    ''' Never throws. ErrorCode "100" means validation failed or an exception occurred, including
    ''' from file writing or database calls. ErrorCode "101" means the request could not be built or
    ''' the service rejected it.
    ''' </summary>
    Public Function CreateAanvraag(polisId As Long, kredietAanvraagData As KredietAanvraagData) As Response

        Dim apiCredentials As Credentials
        ' A new instance is made per call, and polisId is given both here and to each method that
        ' follows.
        Dim norneviaData As New Nornevia(fDsn, polisId, fApi)
        Dim result As New Response

        Try

            ' The supplied data is stored before credentials and validation are read, so both see
            ' the updated data.
            norneviaData.UpdateKredietaanvraagData(polisId, kredietAanvraagData)

            apiCredentials = norneviaData.GetCredentials(polisId)

            dim generalValidationMessage as string = norneviaData.GeneralValidation(polisId)
           
            ' -------------------------------------------------------------------------------------------------
            '  Er zijn geen B-Risks in de Polis gevonden (conditie-1 voor maatschappijKeuzeList)
            ' -------------------------------------------------------------------------------------------------
            If(generalValidationMessage.Length=0) Then 
                
            
                ' -------------------------------------------------------------------------------------------------
                '  Zet de data voor het aanmaken van een Autocom Aanvraag
                ' -------------------------------------------------------------------------------------------------

                Dim applicationData = norneviaData.CreateApplicationRequest()

                ' A missing request ends the call with code 101, before any traffic record is
                ' fetched or anything is sent.
                If (Not applicationData.request Is Nothing) Then

                    ' Haal de persoonsgegevens voor het Fdn-verkeer op
                    Dim fdnData = norneviaData.CreateFdnverkeer(polisId)

                    ' Attached here because the log file name below reads the traffic id and
                    ' sequence number from it.
                    applicationData.fdnVerkeerData = fdnData

                    Dim logFolder  as string = norneviaData.GetSetting("apiLogFolder" , "ApiLogFolder" , string.Empty)

                    ' Logging happens only when the setting is non-empty. For example, traffic id
                    ' 42 with sequence 3 gives "request_42_3.json" inside that folder, replacing
                    ' any file with the same name.
                    if(logFolder.Length) > 0 Then
                        Dim requestJson as string = Newtonsoft.Json.JsonConvert.SerializeObject(applicationData.request)
                        system.io.file.writealltext(logFolder & "\" & "request_" & applicationData.fdnVerkeerData.fdnVerkeerId.ToString() & "_" & applicationData.fdnVerkeerData.fdnVolgNr.ToString() & ".json" , requestJson ) 
                    End if


                    ' Receives the same API flag that Nornevia got, so both follow one enableApi
                    ' setting.
                    Dim client As New RalvavikClient(apiCredentials.endpoint, apiCredentials.businessPartnerId, apiCredentials.apiKey, fApi)

                    Dim apiResult As Ralvavik.ApiResponse
                    ' -------------------------------------------------------------------------------------------------
                    '  Is het een nieuwe aanvraag of de update-call
                    ' -------------------------------------------------------------------------------------------------
                    if fdnData.aanvraagNr Is Nothing OrElse fdnData.aanvraagNr.Length = 0  ' Geen vorige aanvraagnummer
                        ' -------------------------------------------------------------------------------------------------
                        ' Het is een nieuwe aanvraag, POST - api/applications
                        ' -------------------------------------------------------------------------------------------------
                        apiResult = client.CreateApplication(applicationData.request)

                        ' Called only on the create path, and before the status is checked, so it
                        ' runs whether or not the service accepted the application.
                        norneviaData.SendMetrics()

                    Else
                        ' -------------------------------------------------------------------------------------------------
                        ' Het is een update aanvraag, PUT - api/applications/{id}
                        ' -------------------------------------------------------------------------------------------------
                        apiResult = client.UpdateApplication(applicationData.request, fdnData.aanvraagNr)
                    End If

                    ' -------------------------------------------------------------------------------------------------
                    '  De API call is gelukt
                    ' -------------------------------------------------------------------------------------------------
                    If apiResult.StatusCode = "204" Then
                        ' The status is compared as the string "204". The traffic record is marked
                        ' with state 2 and given the application id the service returned.
                        result.ResponseValid = True
                        ' Update fdnVerkeer
                        norneviaData.UpdateFdnverkeer(fdnData.fdnVerkeerId, 2, "204 ok", apiResult.applicationId)

                        ' Toevoeging van remark als het een nieuwe aanvraag is (aanvraagnummer is leeg)
                        If fdnData.aanvraagNr Is Nothing OrElse fdnData.aanvraagNr.Length = 0 Then
                            ' Only new applications get a remark. The key is built from the policy
                            ' id, so policy 1234 reads "dc_klantbehoefte_opmerking1234" in section
                            ' "algemeen", with an empty default.
                            Dim remarkTekst As String = norneviaData.GetSetting("algemeen", "dc_klantbehoefte_opmerking" & polisId.ToString(), "")
                            If(Not remarkTekst Is Nothing AndAlso remarkTekst.Length > 0) Then
                                Dim remarkData As New Remark With {.text = "Opmerking klant: " & remarkTekst}

                                ' The remark is attached to the application id just returned by
                                ' the create call.
                                Dim remarkResult As remarkResponse = client.SubmitRemark(apiResult.applicationId, remarkData )

                                ' Both 200 and 204 count as accepted. Any other status writes the
                                ' service's message to the dossier log instead.
                                if(remarkResult.statusCode = "204" Or remarkResult.statusCode = "200" )
                                    norneviaData.InsertDossierLog(polisId,"Opmerking aangeboden aan Savenport")
                                Else
                                    norneviaData.InsertDossierLog(polisId , remarkResult.message ) 
                                End If
                            End If
                        End If

                        ' -------------------------------------------------------------------------------------------------
                        '  De API call is niet gelukt
                        ' -------------------------------------------------------------------------------------------------
                    Else
                        ' After the error text is built, the traffic record is deleted when its
                        ' sequence number is 1. Otherwise it is updated with state 1 and the error
                        ' text, and the dossier log is updated in both cases.
                        result.ResponseValid = False
                        result.ErrorCode = "101"
                        If(apiResult.rootobjectErros IsNot nothing) Then
                        For Each errorMessage As Ralvavik._Error In apiResult.rootobjectErros.errors
                            ' Each message is followed by the property names it involves, each
                            ' with a trailing space. For example, "Invalid amount leenBedrag
                            ' looptijd ".
                            result.ErrorMessage &= errorMessage.message + " " 'API Response
                            ' -------------------------------------------------------------------------------------------------
                            '  Geef de niet goede velden als er sprake is van een validatie-error
                            ' -------------------------------------------------------------------------------------------------
                            If Not errorMessage.involvedProperties Is Nothing Then ' Geef de niet goede velden
                                For Each propertyName As String In errorMessage.involvedProperties
                                    result.ErrorMessage &= (propertyName + " ")
                                Next
                            End If
                        Next
                        Else
                            ' Used when the response carries no error object, so the later traffic
                            ' and dossier updates still get some text.
                            result.ErrorMessage =  "Geen goed errorbericht ontvangen"
                        End If 
                        ' -------------------------------------------------------------------------------------------------
                        ' Bij het eerste bericht wordt het fdnVerkeer verwijderd, anders wordt het bijgewerkt
                        ' -------------------------------------------------------------------------------------------------
                        If fdnData.fdnVolgNr = 1 Then
                            ' Remove fdnVerkeer
                            norneviaData.ExecuteSql("delete from fdnverkeer where fdnverkeer_nr = " & fdnData.fdnVerkeerId.ToString())
                        Else
                            ' Update fdnVerkeer
                            norneviaData.UpdateFdnverkeer(fdnData.fdnVerkeerId, 1, result.ErrorMessage, String.Empty)
                        End If
                        ' Update dossierLog
                        norneviaData.UpdateDossierLog(fdnData, result.ErrorMessage)
                    End If
                Else
                    result.ResponseValid = False
                    result.ErrorCode = "101"
                    ' No traffic record has been fetched yet on this path, so nothing is deleted
                    ' or logged.
                    result.ErrorMessage = "The Autocom request could not be generated"
                End If
            Else
                result.ResponseValid = False
                result.ErrorCode = "100"
                ' The non-empty validation text is passed through unchanged as the error message.
                result.ErrorMessage = generalValidationMessage
            End If
        Catch ex As Exception
            result.ResponseValid = False
            result.ErrorCode = "100"
            ' Only the exception message is kept, and any traffic record created before the
            ' failure is left as it was.
            result.ErrorMessage = ex.Message
        End Try
        Return result
    End Function

End Class

#Region "Types"

    ''' <summary>
    ''' Filled by Nornevia.GetCredentials. All three values go straight into the RalvavikClient
    ''' constructor.
    ''' </summary>
    Public Class Credentials

        Public endpoint As String
        Public businessPartnerId As String
        Public apiKey As String

    End Class

    ''' <summary>
    ''' An aanvraagNr that is Nothing or empty selects the create path; otherwise it is the id used
    ''' by the update call. A fdnVolgNr of 1 decides deletion on failure.
    ''' </summary>
    Public Class FdnVerkeerData
        Public fdnVerkeerId As Long
        Public fdnVolgNr As Integer
        Public aanvraagNr As String
        Public gebruikerId As Long
    End Class

    ''' <summary>
    ''' Given to Nornevia.UpdateKredietaanvraagData as the first step of CreateAanvraag, before
    ''' validation.
    ''' </summary>
    Public Class KredietAanvraagData
        Public productCodeMij As String
        Public labelId As Long
        Public leenBedrag As Decimal
        Public looptijd As Integer
        Public dkPerc As Decimal
        Public restSaldo As Decimal
        Public aanbetaling As Decimal
        Public productId As Long
        Public productCode As String
        Public maatschappijId As Long
        Public conceptType As Integer

    End Class
#End Region
