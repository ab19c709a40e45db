Imports TALMEBEX.Services.Base.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost

Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService, IDisposable

    ''' <summary>
    ''' Validates the caller's session, packs the arguments into a CardHolderUpdateEntity, then
    ''' either sends the card-holder update to the MIS interface (any connection type but Online)
    ''' or, for Online, only stores the compressed entity as an "UpdateCardHolder" diffgram. The MIS
    ''' call runs in a retry loop through either a service-reference client or a web-service proxy,
    ''' chosen by My.Settings.UseServiceReference, and both branches handle results the same way.
    ''' Codes "0003" and "0011" trigger a SignOn whose token replaces the one in the security
    ''' argument for later attempts. A message log is saved only when the type is neither Online nor
    ''' Offline. A message-log exception returns the result prefixed with "-"; any other exception
    ''' is logged and rethrown as a FaultException carrying the error ID.
    ''' </summary>
    Public Function UpdateCardHolder(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As System.Guid, ByVal householdId As String, ByVal eWICCardNUmber As String, ByVal cardStatusCode As String, ByVal cardStatusReasonCode As String, ByVal cardStatusDate As DateTime, ByVal replacementWICCardNumber As String, ByVal cardHolderTypeCode As String, ByVal cardHolder As BusinessObjects.CardholderPerson, ByVal security As BusinessObjects.SecurityAuthorization) As BusinessObjects.EBTHostResponse(Of String) Implements IObrefenEBTHostService.UpdateCardHolder

        Dim ebtResponse As New BusinessObjects.EBTHostResponse(Of String)
        ' errorID starts at 0 and is passed into WriteErrorLogs and replaced by its return value,
        ' so each log write in this call sees the ID from the previous one, and the final value is
        ' placed in the fault.
        Dim errorID As Integer = 0
        ' Set only when the active-session lookup fails, so the outer catch skips writing an error
        ' log for that case; the fault is still thrown.
        Dim sessionExpired As Boolean = False
        Try
            'Validate Session
            If connectedType <> ServiceModel.ConnectedTypes.Offline Then
                ' Every connection type other than Offline is checked against the active session
                ' store, and the Using block disposes that service even when the throw below
                ' leaves it.
                Using active As New ActiveSessionService.Services.ActiveSessionService
                    If active.IsSessionExist(sessionID) = False Then
                        sessionExpired = True
                        ' Caught by the outer handler, which converts it into a FaultException.
                        Throw New Exception("Session does not exist")
                    End If
                End Using
            Else
                ' Offline callers must present the single configured disconnected session ID;
                ' sessionExpired stays False here, so this rejection is written to the error log.
                If sessionID.Equals(My.Settings.DisconnectedSessionID) = False Then
                    Throw New Exception("Session does not exist")
                End If
            End If

            'Parameters
            Dim parameters As BusinessObjects.CardHolderUpdateEntity = New BusinessObjects.CardHolderUpdateEntity
            ' The entity gathers every input once and is used both for compression on the Online
            ' path and for the message log.
            parameters.IncfId = incfID
            parameters.HouseholdId = householdId
            parameters.eWICCardNumber = eWICCardNUmber
            parameters.CardStatusCode = cardStatusCode
            parameters.CardStatusReasonCode = cardStatusReasonCode
            parameters.CardStatusDate = cardStatusDate
            parameters.ReplacementWICCardNumber = replacementWICCardNumber
            parameters.CardHolderTypeCode = cardHolderTypeCode
            parameters.CardHolder = cardHolder
            parameters.Security = security

            ' Stays Nothing unless the type is Online, and it is read only in the Online diffgram
            ' block below, where it has always been set.
            Dim messageCompress() As Byte = Nothing
            'If online then compress
            If connectedType = ServiceModel.ConnectedTypes.Online Then
                ' Compression happens only for Online, whose sole other work is storing these
                ' bytes as a diffgram.
                Using compress As New Microsoft.ServiceModel.Samples.GZipCompression(Of BusinessObjects.CardHolderUpdateEntity)
                    messageCompress = compress.Compress(parameters)
                End Using
            End If

            If connectedType <> ServiceModel.ConnectedTypes.Online Then
                ' Row 0 of the first table supplies, by column position, user, password, retry
                ' count, timeout in seconds and URL. An empty table or a column of another type
                ' throws here and ends in the fault path.
                Dim systemParameters = New Datasets.ObrefenEBTHostDataUtility().GetSystemParameters().Tables(0)
                Dim interfaceUser = DirectCast(systemParameters.Rows(0)(0), String)
                Dim interfacePwd = DirectCast(systemParameters.Rows(0)(1), String)
                Dim interfaceTimes = DirectCast(systemParameters.Rows(0)(2), Integer)
                Dim interfaceTimeout = DirectCast(systemParameters.Rows(0)(3), Decimal)
                Dim interfaceURL = DirectCast(systemParameters.Rows(0)(4), String)
                Dim misResponseCode As String
                ' Stays empty if the loop never runs, and that empty code is what gets logged.
                Dim logResponseCode As String = String.Empty
                ' The configured value counts retries after the first try: 2 gives at most 3
                ' attempts, 0 gives one, and a negative value skips the loop and leaves result
                ' unset.
                interfaceTimes = interfaceTimes + 1

                ' True uses the generated WCF client; False uses the web-service proxy, whose
                ' address comes from the system parameters.
                If My.Settings.UseServiceReference Then
                    ' Each field is copied by hand into the proxy type, so a field added to
                    ' CardholderPerson must be mapped here and in the other branch.
                    Dim cardHolderPerson As New ObrefenMISIntrfaceService.CardholderPersonObject
                    With cardHolderPerson
                        .FirstName = cardHolder.FirstName
                        .LastName = cardHolder.LastName
                        .MiddleInitial = cardHolder.MiddleInitial
                        .EmailAddress = cardHolder.EmailAddress
                        .DateOfBirth = cardHolder.DateOfBirth
                    End With

                    Dim securityObject As New ObrefenMISIntrfaceService.SecurityAuthorizationObject
                    With securityObject
                        .eWICSystemID = security.eWICSystemID
                        .MessageType = security.MessageType
                        .MessageVersion = security.MessageVersion
                        .WICStateAgencyID = security.WICStateAgencyID
                        .WICMISSystemID = security.WICMISSystemID
                        .WorkstationID = security.WorkstationID
                        .Username = security.Username
                        .MessageDateAndTime = security.MessageDateAndTime
                        .SecurityToken = security.SecurityToken
                    End With
                    'Using Interface Service and sign-on
                    Dim serviceMIS As ObrefenMISIntrfaceService.MISInterfaceClient
                    serviceMIS = New ObrefenMISIntrfaceService.MISInterfaceClient()
                    'Walk through the loop
                    While interfaceTimes > 0
                        Try
                            ' The call runs on a task so Wait can bound it. The lambda captures
                            ' the variables securityObject and serviceMIS, so a refreshed token or
                            ' a replacement client is used on the next attempt.
                            Dim updateCardHolderReturn As Task(Of String) = Task.Factory.StartNew(Function() serviceMIS.UpdateCardHolder(householdId, eWICCardNUmber, cardStatusCode, cardStatusReasonCode, cardStatusDate, replacementWICCardNumber, cardHolderTypeCode, cardHolderPerson, securityObject))
                            ' Seconds become milliseconds, e.g. 2.5 gives 2500. On timeout Wait
                            ' returns False without throwing; if the task faulted, Wait throws
                            ' AggregateException, caught below.
                            updateCardHolderReturn.Wait(Convert.ToInt32(interfaceTimeout * 1000))

                            If updateCardHolderReturn.IsCompleted Then
                                misResponseCode = updateCardHolderReturn.Result
                            Else
                                ' An empty code is how a timeout reaches the first case below.
                                misResponseCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                serviceMIS.Abort()
                                ' A fresh client is needed because an aborted WCF client cannot
                                ' make further calls.
                                serviceMIS = New ObrefenMISIntrfaceService.MISInterfaceClient()
                            End If

                            ' The first true case wins, and the null/blank test must stay first
                            ' because Equals on a Nothing code would throw.
                            Select Case True
                                ' A timeout or empty reply uses one attempt; the empty code stays
                                ' in result if no later attempt replaces it.
                                Case String.IsNullOrWhiteSpace(misResponseCode)
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Timeout.PadRight(4)
                                    interfaceTimes = interfaceTimes - 1
                                ' "0000" and "0018" end the loop with a Success disposition.
                                Case misResponseCode.Equals("0000") OrElse misResponseCode.Equals("0018")
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Success.PadRight(4)
                                    interfaceTimes = 0
                                ' These codes record Abnormal, then sign on again and spend one
                                ' attempt, so the update is retried with the new token while
                                ' attempts remain.
                                Case misResponseCode.Equals("0003") OrElse misResponseCode.Equals("0011")
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                                    ' SignOn has no timeout wrapper; if it throws, the general
                                    ' catch sets "9999" and the attempt is still counted.
                                    misResponseCode = serviceMIS.SignOn(interfaceUser, interfacePwd)
                                    If Not String.IsNullOrWhiteSpace(misResponseCode) Then
                                        securityObject.SecurityToken = misResponseCode
                                        ' Writing into the caller's security object makes later
                                        ' ebtResponse.SecurityToken assignments and the message
                                        ' log carry the new token.
                                        security.SecurityToken = misResponseCode
                                    End If
                                    interfaceTimes = interfaceTimes - 1
                                ' Any other non-blank code ends the loop at once and is returned
                                ' to the caller unchanged.
                                Case Else
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                                    interfaceTimes = 0

                            End Select
                        Catch eAgg As AggregateException
                            ebtResponse.SecurityToken = security.SecurityToken
                            ' "9999" marks a faulted call; the loop still retries while attempts
                            ' remain, and a later attempt overwrites it.
                            ebtResponse.result = "9999"
                            logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            HandleAggregateExceptions(eAgg, sessionID, "Obrefen - UpdateCardHolder", errorID)
                            interfaceTimes = interfaceTimes - 1

                        Catch e As Exception
                            ebtResponse.SecurityToken = security.SecurityToken
                            ebtResponse.result = "9999"
                            logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            errorID = WriteErrorLogs(e, sessionID, errorID, "Obrefen - UpdateCardHolder")
                            interfaceTimes = interfaceTimes - 1
                        End Try
                    End While
                    ' Called once after the loop, with whichever client the variable holds at that
                    ' point.
                    CloseHostClient(serviceMIS)

                Else
                    ' Same mapping as the service-reference branch, into the web-service proxy's
                    ' own types.
                    Dim cardHolderPerson As New CardholderPersonObject
                    With cardHolderPerson
                        .FirstName = cardHolder.FirstName
                        .LastName = cardHolder.LastName
                        .MiddleInitial = cardHolder.MiddleInitial
                        .EmailAddress = cardHolder.EmailAddress
                        .DateOfBirth = cardHolder.DateOfBirth
                    End With

                    Dim securityObject As New SecurityAuthorizationObject
                    With securityObject
                        .eWICSystemID = security.eWICSystemID
                        .MessageType = security.MessageType
                        .MessageVersion = security.MessageVersion
                        .WICStateAgencyID = security.WICStateAgencyID
                        .WICMISSystemID = security.WICMISSystemID
                        .WorkstationID = security.WorkstationID
                        .Username = security.Username
                        .MessageDateAndTime = security.MessageDateAndTime
                        .SecurityToken = security.SecurityToken
                    End With
                    'Using Interface Service and sign-on
                    Dim serviceMIS As MISInterfaceService
                    serviceMIS = New MISInterfaceService
                    ' The URL comes from column 4 of the system-parameter row read above.
                    serviceMIS.Url = interfaceURL
                    'Walk through the loop
                    While interfaceTimes > 0
                        Try
                            Dim updateCardHolderReturn As Task(Of String) = Task.Factory.StartNew(Function() serviceMIS.UpdateCardHolder(householdId, eWICCardNUmber, cardStatusCode, cardStatusReasonCode, cardStatusDate, replacementWICCardNumber, cardHolderTypeCode, cardHolderPerson, securityObject))
                            updateCardHolderReturn.Wait(Convert.ToInt32(interfaceTimeout * 1000))

                            If updateCardHolderReturn.IsCompleted Then
                                misResponseCode = updateCardHolderReturn.Result
                            Else
                                misResponseCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                serviceMIS.Abort()
                            End If

                            ' Same case order and outcomes as the service-reference branch above.
                            Select Case True
                                Case String.IsNullOrWhiteSpace(misResponseCode)
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Timeout.PadRight(4)
                                    interfaceTimes = interfaceTimes - 1
                                Case misResponseCode.Equals("0000") OrElse misResponseCode.Equals("0018")
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Success.PadRight(4)
                                    interfaceTimes = 0
                                Case misResponseCode.Equals("0003") OrElse misResponseCode.Equals("0011")
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                                    misResponseCode = serviceMIS.SignOn(interfaceUser, interfacePwd)
                                    If Not String.IsNullOrWhiteSpace(misResponseCode) Then
                                        securityObject.SecurityToken = misResponseCode
                                        security.SecurityToken = misResponseCode
                                    End If
                                    interfaceTimes = interfaceTimes - 1
                                Case Else
                                    ebtResponse.SecurityToken = security.SecurityToken
                                    ebtResponse.result = misResponseCode
                                    logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                                    interfaceTimes = 0

                            End Select
                        Catch eAgg As AggregateException
                            ebtResponse.SecurityToken = security.SecurityToken
                            ebtResponse.result = "9999"
                            logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            HandleAggregateExceptions(eAgg, sessionID, "Obrefen - UpdateCardHolder", errorID)
                            interfaceTimes = interfaceTimes - 1

                        Catch e As Exception
                            ebtResponse.SecurityToken = security.SecurityToken
                            ebtResponse.result = "9999"
                            logResponseCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            errorID = WriteErrorLogs(e, sessionID, errorID, "Obrefen - UpdateCardHolder")
                            interfaceTimes = interfaceTimes - 1
                        End Try
                    End While
                    CloseHostClient(serviceMIS)
                End If

                'Find Interface Code and save the log
                If connectedType <> ServiceModel.ConnectedTypes.Offline Then
                    ' SaveTheMessageLog receives the final disposition and result of the loop and
                    ' the security object with any token refreshed by SignOn.
                    SaveTheMessageLog(Of BusinessObjects.CardHolderUpdateEntity)(parameters, sessionID, incfID, logResponseCode, ebtResponse.result, Nothing, security)
                End If
            Else
                'Write disconnected services.
                ebtResponse.SecurityToken = security.SecurityToken
                ' For Online nothing is sent to the MIS interface, so the caller gets an empty
                ' result.
                ebtResponse.result = String.Empty
            End If

            'Service Clause
            If connectedType = ServiceModel.ConnectedTypes.Online Then
                Using disconnect As New Disconnected.Services.DisconnectedDiffgramService
                    Dim disconnectDiffgramDatasetBO As New TALMEBEX.Services.Disconnected.BusinessObjects.DisconnectedDiffgramDatasetEntity
                    Dim laptopDiffgram As New TALMEBEX.Services.Disconnected.BusinessObjects.LaptopDiffgram
                    ' Each call adds a new row under a fresh Guid, with both timestamps in UTC.
                    laptopDiffgram.ID = Guid.NewGuid
                    laptopDiffgram.DatasetNm = "UpdateCardHolder"
                    laptopDiffgram.DatasetVersion = version
                    ' Holds the bytes compressed earlier, which are always set on this Online
                    ' path.
                    laptopDiffgram.Diffgram = messageCompress
                    laptopDiffgram.InsertDt = Date.UtcNow
                    laptopDiffgram.UpdateDt = Date.UtcNow
                    laptopDiffgram.isNew = True
                    disconnectDiffgramDatasetBO.LaptopDiffgramList.Add(laptopDiffgram)
                    disconnect.SaveDiffgrams(disconnectDiffgramDatasetBO)
                End Using
            End If


        Catch eLog As EBTMessageLogException
            ' Exceptions of this type do not become faults: e.g. a result of "0000" is returned as
            ' "-0000", and an empty result becomes "-".
            If Not sessionExpired Then
                errorID = WriteErrorLogs(eLog, sessionID, errorID, "WCF Services - UpdateCardHolder")
            End If
            ebtResponse.result = "-" & ebtResponse.result
        Catch e As Exception
            ' Logging is skipped only for a missing active session; the offline session check and
            ' all other failures are logged.
            If Not sessionExpired Then
                errorID = WriteErrorLogs(e, sessionID, errorID, "WCF Services - UpdateCardHolder")
            End If
            ' The errorID from the last WriteErrorLogs, or 0 when none ran, goes into the fault so
            ' the client can match it to the error log.
            Dim talmebexException As New TALMEBEXServiceException(errorID, e.Message, e.StackTrace, e.Source, e.InnerException)
            Throw New System.ServiceModel.FaultException(Of TALMEBEXServiceException)(talmebexException, New System.ServiceModel.FaultReason(talmebexException.Message), New System.ServiceModel.FaultCode("Service"))
        End Try

        ' Reached by every path that does not throw, including a loop that ran out of attempts,
        ' with result holding the last recorded code.
        Return ebtResponse
    End Function
End Class
