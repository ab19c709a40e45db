Imports System.ServiceModel
Imports TALMEBEX.Services.Disconnected.BusinessObjects
Imports System.IO
Imports Microsoft.ServiceModel.Samples
Imports TALMEBEX.Services.ObrefenEBTHost.Datasets
Imports TALMEBEX.Disconnected.Services
Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports TALMEBEX.Services.Base.BusinessObjects
Imports TALMEBEX.ErrorLoggingServices.Services

''' <summary>
''' This file contains the web methods that perform the following EBT functions
''' UnlockPIN
''' AddCardHolder
''' UpdateEBA
''' </summary>
Partial Public Class ObrefenEBTHostService

    ''' <summary>
    ''' This writes out a message to the obrefen responses to the EBT SOAP Message
    ''' to the layer 7 message log and saves the diff gram
    ''' </summary>
    Public Function UpdateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, _
                              ByVal version As String, _
                              ByVal incfID As System.Guid, _
                              ByVal houseHold As Household, _
                              ByVal security As SecurityAuthorization) _
                              As EBTHostResponse(Of String) Implements IObrefenEBTHostService.UpdateEBA

        ' Built up across the whole method: the host branch sets its SecurityToken and result, and
        ' the EBTMessageLogException handler prefixes the result. It is returned only when no
        ' other exception escapes.
        Dim returnObj As New EBTHostResponse(Of String)

        ' Holds the id returned by WriteErrorLogs. Each later WriteErrorLogs call receives the
        ' previous id, and the outer handler puts the last id into the fault it throws. It stays 0
        ' if nothing was logged.
        Dim errorId As Integer = 0

        ' Set only when the active session lookup fails. Both outer handlers check it, so a
        ' missing session raises the fault without writing an error log entry.
        Dim SessionExpiredFlag As Boolean = False


        ' Every path through this Try returns returnObj, except an exception that is not an
        ' EBTMessageLogException; that one is logged and turned into a FaultException for the
        ' caller.
        Try

            ' The session is checked in one of two ways. Every connected type except Offline asks
            ' the active session service. Offline accepts only the single session id held in
            ' settings as DisconnectedSessionID.
            If connectedType <> ConnectedTypes.Offline Then

                Using sessionService As New Global.TALMEBEX.ActiveSessionService.Services.ActiveSessionService

                    ' The flag is set before the throw so that the generic handler below skips
                    ' logging and only raises the fault.
                    If Not sessionService.IsSessionExist(sessionID) Then
                        SessionExpiredFlag = True

                        Throw New Exception("Session does not exist")
                    End If

                End Using

            Else
                ' For Offline callers there is no session store lookup, so any other Guid is
                ' rejected with the same message as a missing session.
                If Not sessionID.Equals(My.MySettings.Default.DisconnectedSessionID) Then
                    Throw New Exception("Session does not exist")
                End If
            End If

            ' Holds the caller's inputs together in one object. It is compressed into the diffgram
            ' for Online, and it is the payload written by SaveTheMessageLog for the other
            ' connected types.
            Dim eBAEntity As New EBAEntity
            eBAEntity.IncfId = incfID
            eBAEntity.Household = houseHold
            eBAEntity.Security = security

            ' Stays Nothing unless the type is Online. It is read only in the Online diffgram save
            ' at the end of the method.
            Dim diffGramMessage() As Byte = Nothing

            ' For Online callers the host is not contacted. The request is compressed here and
            ' stored later as a diffgram record.
            If connectedType = ConnectedTypes.Online Then

                Using comp As New GZipCompression(Of EBAEntity)

                    diffGramMessage = comp.Compress(eBAEntity)

                End Using

            End If


            'this makes the call for every connected type except laptop disconnected (2)
            If connectedType <> ConnectedTypes.Online Then
                ' Only the first row of the first table is read. Its columns by position are
                ' username, password, retry count, timeout in seconds and endpoint URL. If the
                ' table has no rows, this throws and ends in the fault handler.
                Dim dtEndPointInfo As DataTable = (New ObrefenEBTHostDataUtility).GetSystemParameters.Tables(0)

                Dim username As String = DirectCast(dtEndPointInfo.Rows(0)(0), String)
                Dim password As String = DirectCast(dtEndPointInfo.Rows(0)(1), String)
                ' The DirectCast calls need the column types to match exactly: Integer for
                ' retries, Decimal for timeout. A mismatched column type throws
                ' InvalidCastException here.
                Dim retries As Integer = DirectCast(dtEndPointInfo.Rows(0)(2), Integer)
                ' The timeout is in seconds and is converted to milliseconds below. For example,
                ' 2.5 becomes Wait(2500).
                Dim timeout As Decimal = DirectCast(dtEndPointInfo.Rows(0)(3), Decimal)
                Dim ObrefenEndPointUrl As String = DirectCast(dtEndPointInfo.Rows(0)(4), String)
                Dim codeTrace As String = String.Empty
                Dim responseCode As String

                ' The stored value counts retries, not attempts. Adding one gives the total number
                ' of loop passes: a stored 2 allows 3 calls to the host.
                retries += 1

                ' The setting chooses between two client stacks: the generated service reference
                ' client (MISInterfaceClient) and the MISInterfaceService proxy, whose Url is set
                ' from the system parameters. Each stack has its own copies of the request
                ' objects, and both run the same retry ladder.
                If My.MySettings.Default.UseServiceReference Then
                    Dim comm As New ObrefenMISIntrfaceService.HouseholdObject

                    comm.HouseholdID = houseHold.HouseholdID
                    comm.HouseholdStatusCode = houseHold.HouseholdStatusCode
                    comm.HouseholdTypeCode = houseHold.HouseholdTypeCode

                    Dim comm_HeadOfHouseholdPersonObject As New ObrefenMISIntrfaceService.HeadOfHouseholdPersonObject
                    comm_HeadOfHouseholdPersonObject.FirstName = houseHold.HeadOfHouseholdPerson.FirstName
                    comm_HeadOfHouseholdPersonObject.LastName = houseHold.HeadOfHouseholdPerson.LastName
                    comm_HeadOfHouseholdPersonObject.MiddleInitial = houseHold.HeadOfHouseholdPerson.MiddleInitial
                    comm_HeadOfHouseholdPersonObject.EmailAddress = houseHold.HeadOfHouseholdPerson.EmailAddress
                    comm_HeadOfHouseholdPersonObject.DateOfBirth = houseHold.HeadOfHouseholdPerson.DateOfBirth
                    ' DateOfBirthSpecified is false when the date equals Date.MinValue or
                    ' Date.MaxValue, so those values act as "no date". The generated proxy type
                    ' uses this flag to decide whether DateOfBirth is sent.
                    comm_HeadOfHouseholdPersonObject.DateOfBirthSpecified = Not houseHold.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MinValue) AndAlso Not houseHold.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MinValue) AndAlso Not houseHold.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MaxValue)

                    comm.HeadOfHouseholdPersonObject = comm_HeadOfHouseholdPersonObject

                    Dim comm_houseHoldMailingAddressObject As New ObrefenMISIntrfaceService.HouseholdMailingAddressObject
                    comm_houseHoldMailingAddressObject.AddressLine1 = houseHold.HouseholdMailingAddress.AddressLine1
                    comm_houseHoldMailingAddressObject.AddressLine2 = houseHold.HouseholdMailingAddress.AddressLine2
                    comm_houseHoldMailingAddressObject.City = houseHold.HouseholdMailingAddress.City
                    comm_houseHoldMailingAddressObject.StateAbbreviation = houseHold.HouseholdMailingAddress.StateAbbreviation
                    comm_houseHoldMailingAddressObject.ZIPCode = houseHold.HouseholdMailingAddress.ZIPCode

                    comm.HouseholdMailingAddressObject = comm_houseHoldMailingAddressObject


                    Dim security_comm As New ObrefenMISIntrfaceService.SecurityAuthorizationObject
                    security_comm.eWICSystemID = security.eWICSystemID
                    security_comm.MessageType = security.MessageType
                    security_comm.MessageVersion = security.MessageVersion
                    security_comm.WICStateAgencyID = security.WICStateAgencyID
                    security_comm.WICMISSystemID = security.WICMISSystemID
                    security_comm.WorkstationID = security.WorkstationID
                    security_comm.Username = security.Username
                    security_comm.MessageDateAndTime = security.MessageDateAndTime
                    security_comm.SecurityToken = security.SecurityToken
                    ' One client instance serves the whole loop. It is replaced only after a
                    ' timed-out attempt has been aborted, and whichever instance is current at the
                    ' end is handed to CloseHostClient.
                    Dim obrefenObj As New ObrefenMISIntrfaceService.MISInterfaceClient
                    ' Each pass either lowers retries by one (timeout, re-signon, exception) or
                    ' sets it to 0 (success or any other response code). The loop therefore runs
                    ' at most the original retries + 1 times.
                    Do While retries > 0

                        Try
                            ' The host call runs on a task so that the configured timeout can be
                            ' enforced without waiting for the call to return.
                            Dim obrefenTask = Task.Factory.StartNew(Function() obrefenObj.UpdateEBA( _
                                                                                                comm, _
                                                                                                security_comm))

                            ' Wait returns False when the time runs out and does not throw in that
                            ' case. If the task faulted inside the window, Wait throws
                            ' AggregateException, which the handler below catches.
                            obrefenTask.Wait(CInt(timeout * 1000))
                            ' A completed task can still be faulted. In that case reading Result
                            ' throws AggregateException, which also lands in the
                            ' AggregateException handler.
                            If obrefenTask.IsCompleted Then
                                responseCode = obrefenTask.Result
                            Else
                                responseCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                obrefenObj.Abort()
                                ' After Abort, a WCF client cannot be used again, so the next pass
                                ' gets a new MISInterfaceClient.
                                obrefenObj = New ObrefenMISIntrfaceService.MISInterfaceClient()
                            End If

                            'Parse the return code to decide what to do next
                            Select Case True
                                ' Select Case True takes the first case whose test is True. This
                                ' null/blank test comes first, so a Nothing response never reaches
                                ' the Equals calls below. The pass counts as a timeout and uses up
                                ' one attempt.
                                Case String.IsNullOrWhiteSpace(responseCode) 'is timeout error
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Timeout.PadRight(4)
                                    retries -= 1
                                ' "0000" and "0018" both end the loop with a Success trace. The
                                ' host code is passed back unchanged in result.
                                Case responseCode.Equals("0000") OrElse _
                                     responseCode.Equals("0018") 'already active
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Success.PadRight(4)
                                    retries = 0
                                ' On these two codes the method signs on again with the stored
                                ' username and password, then tries again. The failing code and
                                ' the old token are written into returnObj first. If this was the
                                ' last attempt, the caller gets them as they stand.
                                Case responseCode.Equals("0003") OrElse _
                                     responseCode.Equals("0011") 'signon token expired or invalid session
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                                    ' responseCode is reused to hold the token returned by SignOn.
                                    ' If SignOn throws, the generic handler below records "9999"
                                    ' and uses up an attempt.
                                    responseCode = obrefenObj.SignOn(username, password)
                                    ' A blank sign-on result leaves the old token in place. A
                                    ' non-blank one replaces it both in security_comm, for the
                                    ' next UpdateEBA call, and in security, so later passes copy
                                    ' it into returnObj.SecurityToken.
                                    If Not String.IsNullOrWhiteSpace(responseCode) Then
                                        security_comm.SecurityToken = responseCode
                                        security.SecurityToken = responseCode
                                    End If
                                    retries -= 1

                                ' Any code not listed above is final: it is returned as is with an
                                ' Abnormal trace, and no further attempt is made.
                                Case Else
                                    'Set security and result pass back that failed
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                                    retries = 0
                            End Select


                        Catch aggEx As AggregateException

                            ' Task failures (timeouts excluded) report the fixed result "9999" and
                            ' use up one attempt. A later pass can still overwrite this result.
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                            ' The AggregateException goes to HandleAggregateExceptions, which
                            ' receives errorId. Unlike WriteErrorLogs below, its return is not
                            ' assigned to errorId here.
                            HandleAggregateExceptions(aggEx, sessionID, _
                                                      "Obrefen - UpdateEBA", _
                                                      errorId)
                            retries -= 1


                        Catch ex As Exception

                            'Set security and result pass back that failed
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)


                            ' Non-task exceptions, such as one thrown by SignOn, are logged, and
                            ' the returned id becomes the errorId carried forward. In this branch
                            ' the loop keeps trying until the attempts run out.
                            errorId = WriteErrorLogs(ex, sessionID, _
                                                            errorId, "Obrefen - UpdateEBA")
                            retries -= 1
                        End Try

                    Loop
                    ' Called once after the loop, whatever the outcome, with whichever client
                    ' instance is current.
                    CloseHostClient(obrefenObj)
                Else
                    ' The non-service-reference path builds the same household, head-of-household,
                    ' mailing address and security objects from the types imported into this file.
                    Dim comm As New HouseholdObject

                    comm.HouseholdID = houseHold.HouseholdID
                    comm.HouseholdStatusCode = houseHold.HouseholdStatusCode
                    comm.HouseholdTypeCode = houseHold.HouseholdTypeCode

                    Dim comm_HeadOfHouseholdPersonObject As New HeadOfHouseholdPersonObject
                    comm_HeadOfHouseholdPersonObject.FirstName = houseHold.HeadOfHouseholdPerson.FirstName
                    comm_HeadOfHouseholdPersonObject.LastName = houseHold.HeadOfHouseholdPerson.LastName
                    comm_HeadOfHouseholdPersonObject.MiddleInitial = houseHold.HeadOfHouseholdPerson.MiddleInitial
                    comm_HeadOfHouseholdPersonObject.EmailAddress = houseHold.HeadOfHouseholdPerson.EmailAddress
                    comm_HeadOfHouseholdPersonObject.DateOfBirth = houseHold.HeadOfHouseholdPerson.DateOfBirth
                    comm_HeadOfHouseholdPersonObject.DateOfBirthSpecified = Not houseHold.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MinValue) AndAlso Not houseHold.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MinValue) AndAlso Not houseHold.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MaxValue)

                    comm.HeadOfHouseholdPersonObject = comm_HeadOfHouseholdPersonObject

                    Dim comm_houseHoldMailingAddressObject As New HouseholdMailingAddressObject
                    comm_houseHoldMailingAddressObject.AddressLine1 = houseHold.HouseholdMailingAddress.AddressLine1
                    comm_houseHoldMailingAddressObject.AddressLine2 = houseHold.HouseholdMailingAddress.AddressLine2
                    comm_houseHoldMailingAddressObject.City = houseHold.HouseholdMailingAddress.City
                    comm_houseHoldMailingAddressObject.StateAbbreviation = houseHold.HouseholdMailingAddress.StateAbbreviation
                    comm_houseHoldMailingAddressObject.ZIPCode = houseHold.HouseholdMailingAddress.ZIPCode

                    comm.HouseholdMailingAddressObject = comm_houseHoldMailingAddressObject


                    Dim security_comm As New SecurityAuthorizationObject
                    security_comm.eWICSystemID = security.eWICSystemID
                    security_comm.MessageType = security.MessageType
                    security_comm.MessageVersion = security.MessageVersion
                    security_comm.WICStateAgencyID = security.WICStateAgencyID
                    security_comm.WICMISSystemID = security.WICMISSystemID
                    security_comm.WorkstationID = security.WorkstationID
                    security_comm.Username = security.Username
                    security_comm.MessageDateAndTime = security.MessageDateAndTime
                    security_comm.SecurityToken = security.SecurityToken
                    Dim obrefenObj As New MISInterfaceService
                    ' This proxy's endpoint comes from the fifth system parameter column, not from
                    ' configuration.
                    obrefenObj.Url = ObrefenEndPointUrl
                    ' Same attempt budget and response ladder as the service reference branch. The
                    ' difference is that after a timeout the same proxy instance is aborted and
                    ' kept for the next pass.
                    Do While retries > 0
                        Try
                            Dim obrefenTask = Task.Factory.StartNew(Function() obrefenObj.UpdateEBA( _
                                                                                                comm, _
                                                                                                security_comm))

                            obrefenTask.Wait(CInt(timeout * 1000))
                            If obrefenTask.IsCompleted Then
                                responseCode = obrefenTask.Result
                            Else
                                responseCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                obrefenObj.Abort()
                            End If

                            'Parse the return code to decide what to do next
                            Select Case True
                                Case String.IsNullOrWhiteSpace(responseCode) 'is timeout error
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Timeout.PadRight(4)
                                    retries -= 1
                                Case responseCode.Equals("0000") OrElse _
                                     responseCode.Equals("0018") 'already active
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Success.PadRight(4)
                                    retries = 0
                                Case responseCode.Equals("0003") OrElse _
                                     responseCode.Equals("0011") 'signon token expired or invalid session
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                                    responseCode = obrefenObj.SignOn(username, password)
                                    If Not String.IsNullOrWhiteSpace(responseCode) Then
                                        security_comm.SecurityToken = responseCode
                                        security.SecurityToken = responseCode
                                    End If
                                    retries -= 1

                                Case Else
                                    'Set security and result pass back that failed
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = responseCode
                                    codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                                    retries = 0
                            End Select


                        Catch aggEx As AggregateException

                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                            HandleAggregateExceptions(aggEx, sessionID, _
                                                      "Obrefen - UpdateEBA", _
                                                      errorId)
                            retries -= 1


                        Catch ex As Exception

                            'Set security and result pass back that failed
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)


                            errorId = WriteErrorLogs(ex, sessionID, _
                                                            errorId, "Obrefen - UpdateEBA")
                            retries -= 1
                        End Try

                    Loop
                    CloseHostClient(obrefenObj)
                End If

                ' Inside the host branch the type is never Online, so this saves the message log
                ' only for types other than Online and Offline. The fifth argument is the final
                ' result after all attempts.
                If connectedType <> ConnectedTypes.Offline Then
                    'Response, codetrace, old system id and new systemid
                    SaveTheMessageLog(eBAEntity, _
                                      sessionID, _
                                      incfID, _
                                      codeTrace, _
                                      returnObj.result, _
                                      Nothing, _
                                      security)

                End If

            Else
                'Set security and result pass back that failed
                returnObj.SecurityToken = security.SecurityToken
                ' Online requests are not sent to the host, so the caller gets an empty result and
                ' its own token back.
                returnObj.result = String.Empty
            End If

            ' The diffgram is written only for Online, holding the bytes compressed earlier. Each
            ' call adds a new record with a new Guid.
            If connectedType = ConnectedTypes.Online Then
                Using disconnect As New DisconnectedDiffgramService

                    Dim diffgramEntity As New DisconnectedDiffgramDatasetEntity
                    Dim laptopDiffgram As New LaptopDiffgram()
                    With laptopDiffgram
                        ' InsertDt and UpdateDt each call Date.UtcNow separately, so the two
                        ' values can differ by a few ticks.
                        .ID = Guid.NewGuid()
                        .DatasetNm = "UpdateEBA"
                        .DatasetVersion = version
                        .Diffgram = diffGramMessage
                        .InsertDt = Date.UtcNow
                        .UpdateDt = Date.UtcNow
                        .IsNew = True
                    End With
                    diffgramEntity.LaptopDiffgramList.Add(laptopDiffgram)
                    ' SaveDiffgrams receives the entity holding this single LaptopDiffgram. If it
                    ' throws, the generic handler turns that into a fault even though returnObj
                    ' was already set.
                    disconnect.SaveDiffgrams(diffgramEntity)
                End Using
            End If

        Catch ex As EBTMessageLogException

            ' The handler logs the exception unless the session check failed, and does not
            ' rethrow. The caller still gets a normal response.
            If Not SessionExpiredFlag Then
                errorId = WriteErrorLogs(ex, sessionID, _
                                                errorId, "WCF Services - UpdateEBA")
            End If

            ' A leading "-" marks that an EBTMessageLogException was caught after the result was
            ' set. For example, "0000" comes back as "-0000", and an empty result comes back as
            ' "-".
            returnObj.result = "-" & returnObj.result

        Catch ex As Exception


            If Not SessionExpiredFlag Then

                ' Logged unless the session was missing. The id returned here, or the earlier one
                ' if logging was skipped, is placed in the fault.
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - UpdateEBA")
            End If

            ' The original message, stack trace, source and inner exception are copied into the
            ' detail object, so the client sees them in the fault.
            Dim svcex = New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)

            ' The fault code is always "Service", and the reason text is the detail's message.
            Throw New FaultException(Of TALMEBEXServiceException)(svcex, New FaultReason(svcex.Message), New FaultCode("Service"))

        End Try

        ' Reached on success, on any final host result code, or after an EBTMessageLogException
        ' was handled.
        Return returnObj


    End Function
    ''' <summary>
    ''' Sends the unlock pin request to obrefen, does not pass a new system id (node),
    ''' and returns the response to the BL
    ''' </summary>
    Public Function UnlockPIN(ByVal sessionID As System.Guid, _
                              ByVal connectedType As Byte, _
                              ByVal incfID As System.Guid, _
                              ByVal householdId As String, _
                              ByVal eWICCardNumber As String, _
                              ByVal security As SecurityAuthorization) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.UnlockPIN

        ' Same response shape as UpdateEBA: the last host code or "9999" in result, and the
        ' current token in SecurityToken.
        Dim returnObj As New EBTHostResponse(Of String)

        Dim errorId As Integer = 0

        Dim SessionExpiredFlag As Boolean = False

        Try

            ' Unlike UpdateEBA, every connected type, Offline included, must have a live session
            ' in the active session service.
            Using sessionService As New Global.TALMEBEX.ActiveSessionService.Services.ActiveSessionService

                If Not sessionService.IsSessionExist(sessionID) Then
                    SessionExpiredFlag = True

                    Throw New Exception("Session does not exist")
                End If

            End Using

            ' This entity is the payload for SaveTheMessageLog at the end of the method.
            Dim unlockPinEntity As New UnlockPinEntity
            unlockPinEntity.IncfId = incfID
            unlockPinEntity.HouseholdId = householdId
            unlockPinEntity.eWICCardNumber = eWICCardNumber
            unlockPinEntity.Security = security

            ' For Online, the entity is compressed within this Using block. The host call below
            ' still runs for every connected type.
            If connectedType = ConnectedTypes.Online Then

                Using comp As New GZipCompression(Of UnlockPinEntity)

                    Dim diffGramMessage() As Byte = comp.Compress(unlockPinEntity)

                End Using

            End If
            ' Same positional system parameter row as UpdateEBA: username, password, retry count,
            ' timeout in seconds, endpoint URL.
            Dim dtEndPointInfo As DataTable = (New ObrefenEBTHostDataUtility).GetSystemParameters.Tables(0)

            Dim username As String = DirectCast(dtEndPointInfo.Rows(0)(0), String)
            Dim password As String = DirectCast(dtEndPointInfo.Rows(0)(1), String)
            Dim retries As Integer = DirectCast(dtEndPointInfo.Rows(0)(2), Integer)
            Dim timeout As Decimal = DirectCast(dtEndPointInfo.Rows(0)(3), Decimal)
            Dim ObrefenEndPointUrl As String = DirectCast(dtEndPointInfo.Rows(0)(4), String)
            Dim codeTrace As String = String.Empty
            Dim responseCode As String

            ' A stored retry count of 0 still gives one call to the host. For example, a count of
            ' 3 allows 4 passes.
            retries += 1

            ' Chooses the generated service reference client or the MISInterfaceService proxy.
            ' Both send householdId, eWICCardNumber and the copied security data.
            If My.MySettings.Default.UseServiceReference Then
                Dim security_comm As New ObrefenMISIntrfaceService.SecurityAuthorizationObject
                security_comm.eWICSystemID = security.eWICSystemID
                security_comm.MessageType = security.MessageType
                security_comm.MessageVersion = security.MessageVersion
                security_comm.WICStateAgencyID = security.WICStateAgencyID
                security_comm.WICMISSystemID = security.WICMISSystemID
                security_comm.WorkstationID = security.WorkstationID
                security_comm.Username = security.Username
                security_comm.MessageDateAndTime = security.MessageDateAndTime
                security_comm.SecurityToken = security.SecurityToken
                Dim obrefenObj As New ObrefenMISIntrfaceService.MISInterfaceClient
                Do While retries > 0

                    Try


                        ' The call runs on a task so that Wait can enforce the timeout. A fault
                        ' thrown inside the call reaches the AggregateException handler through
                        ' Wait or Result.
                        Dim obrefenTask = Task.Factory.StartNew(Function() obrefenObj.UnlockPIN(householdId, _
                                                                                            eWICCardNumber, _
                                                                                            security_comm))

                        ' The timeout is in seconds. For example, a stored 15 waits 15000 ms. A
                        ' False return leaves IsCompleted False and is treated as a timeout.
                        obrefenTask.Wait(CInt(timeout * 1000))
                        If obrefenTask.IsCompleted Then
                            responseCode = obrefenTask.Result
                        Else
                            responseCode = String.Empty
                            'the unfinished call is aborted, so that a retry does not run beside it
                            obrefenObj.Abort()
                            ' The aborted WCF client is replaced so that the next pass has a
                            ' usable channel.
                            obrefenObj = New ObrefenMISIntrfaceService.MISInterfaceClient()
                        End If

                        'Parse the return code to decide what to do next
                        Select Case True
                            ' A null or blank response counts as a timeout and uses up one
                            ' attempt. This test comes before the Equals checks, so Nothing is
                            ' handled safely.
                            Case String.IsNullOrWhiteSpace(responseCode) 'is timeout error
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Timeout.PadRight(4)
                                retries -= 1
                            ' "0000" and "0018" stop the loop with a Success trace and the host
                            ' code as result.
                            Case responseCode.Equals("0000") OrElse _
                                 responseCode.Equals("0018") 'Pin Unlock succeeded
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Success.PadRight(4)
                                retries = 0
                            ' The stored credentials are used to sign on again, and the loop tries
                            ' again. Worked case: with 2 passes, the first returns "0011", SignOn
                            ' gives a new token, and the second returns "0000". The caller then
                            ' gets "0000" with the new token.
                            Case responseCode.Equals("0003") OrElse _
                                 responseCode.Equals("0011") 'signon token expired or invalid session
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)

                                ' A non-blank SignOn result becomes the token for the next call
                                ' and for returnObj. A blank result keeps the old token.
                                responseCode = obrefenObj.SignOn(username, password)
                                If Not String.IsNullOrWhiteSpace(responseCode) Then
                                    security_comm.SecurityToken = responseCode
                                    security.SecurityToken = responseCode
                                End If
                                retries -= 1

                            ' Any unlisted code ends the loop at once with an Abnormal trace and
                            ' that code as result.
                            Case Else
                                'Set security and result pass back that failed
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                                retries = 0
                        End Select


                    Catch aggEx As AggregateException

                        'Set security and result pass back that failed
                        returnObj.SecurityToken = security.SecurityToken
                        ' Task failures report "9999" and use up one attempt, so a later pass can
                        ' still succeed.
                        returnObj.result = "9999"
                        codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                        HandleAggregateExceptions(aggEx, _
                                                  sessionID, _
                                                  "Obrefen - UnlockPIN", _
                                                  errorId)
                        retries -= 1

                    Catch ex As Exception

                        'Set security and result pass back that failed
                        returnObj.SecurityToken = security.SecurityToken
                        returnObj.result = "9999"
                        codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)


                        ' In this service reference branch, a non-task exception is logged and
                        ' then ends the loop. Any attempts left are not used.
                        errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - UnlockPIN")
                        'The error has already been logged above,
                        'so retries is set to zero to get out of the do loop
                        retries = 0
                    End Try
                Loop
                CloseHostClient(obrefenObj)
            Else
                Dim security_comm As New SecurityAuthorizationObject
                security_comm.eWICSystemID = security.eWICSystemID
                security_comm.MessageType = security.MessageType
                security_comm.MessageVersion = security.MessageVersion
                security_comm.WICStateAgencyID = security.WICStateAgencyID
                security_comm.WICMISSystemID = security.WICMISSystemID
                security_comm.WorkstationID = security.WorkstationID
                security_comm.Username = security.Username
                security_comm.MessageDateAndTime = security.MessageDateAndTime
                security_comm.SecurityToken = security.SecurityToken
                Dim obrefenObj As New MISInterfaceService
                ' The proxy points at the endpoint URL from the system parameters.
                obrefenObj.Url = ObrefenEndPointUrl
                ' In this branch both kinds of exception use up one attempt instead of ending the
                ' loop.
                Do While retries > 0
                    Try
                        Dim obrefenTask = Task.Factory.StartNew(Function() obrefenObj.UnlockPIN(householdId, _
                                                                                            eWICCardNumber, _
                                                                                            security_comm))


                        obrefenTask.Wait(CInt(timeout * 1000))
                        If obrefenTask.IsCompleted Then
                            responseCode = obrefenTask.Result
                        Else
                            responseCode = String.Empty
                            'the unfinished call is aborted, so that a retry does not run beside it
                            obrefenObj.Abort()
                        End If

                        'Parse the return code to decide what to do next
                        Select Case True
                            Case String.IsNullOrWhiteSpace(responseCode) 'is timeout error
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Timeout.PadRight(4)
                                retries -= 1
                            Case responseCode.Equals("0000") OrElse _
                                 responseCode.Equals("0018") 'Pin Unlock succeeded
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Success.PadRight(4)
                                retries = 0
                            Case responseCode.Equals("0003") OrElse _
                                 responseCode.Equals("0011") 'signon token expired or invalid session
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)

                                responseCode = obrefenObj.SignOn(username, password)
                                If Not String.IsNullOrWhiteSpace(responseCode) Then
                                    security_comm.SecurityToken = responseCode
                                    security.SecurityToken = responseCode
                                End If
                                retries -= 1

                            Case Else
                                'Set security and result pass back that failed
                                returnObj.SecurityToken = security.SecurityToken
                                returnObj.result = responseCode
                                codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                                retries = 0
                        End Select


                    Catch aggEx As AggregateException

                        'Set security and result pass back that failed
                        returnObj.SecurityToken = security.SecurityToken
                        returnObj.result = "9999"
                        codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)
                        HandleAggregateExceptions(aggEx, _
                                                  sessionID, _
                                                  "Obrefen - UnlockPIN", _
                                                  errorId)
                        retries -= 1

                    Catch ex As Exception

                        'Set security and result pass back that failed
                        returnObj.SecurityToken = security.SecurityToken
                        returnObj.result = "9999"
                        codeTrace = EBTMessageDisposition.Abnormal.PadRight(4)


                        ' Unlike the service reference branch, logging here is followed by a
                        ' decrement, so the remaining attempts still run.
                        errorId = WriteErrorLogs(ex, sessionID, _
                                                        errorId, "Obrefen - UnlockPIN")
                        retries -= 1
                    End Try
                Loop
                CloseHostClient(obrefenObj)
            End If


            ' The message log is written only for connected types other than Online and Offline.
            ' The Online and Offline cases are empty on purpose, so those calls skip the log.
            Select Case connectedType
                Case ConnectedTypes.Online


                Case ConnectedTypes.Offline


                ' The log receives the final codeTrace and result of the last pass. For example,
                ' after three timeouts that is the Timeout trace and an empty result.
                Case Else

                    'Response, codetrace, old system id and new systemid
                    SaveTheMessageLog(unlockPinEntity, _
                                      sessionID, _
                                      incfID, _
                                      codeTrace, _
                                      returnObj.result, _
                                      Nothing, _
                                      security)

            End Select

        Catch ex As EBTMessageLogException

            If Not SessionExpiredFlag Then
                errorId = WriteErrorLogs(ex, sessionID, _
                                                errorId, "WCF Services - UnlockPIN")
            End If

            ' The EBTMessageLogException is logged and does not fault the call. The result gets a
            ' "-" prefix, so "0018" becomes "-0018".
            returnObj.result = "-" & returnObj.result

        Catch ex As Exception


            If Not SessionExpiredFlag Then

                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - UnlockPIN")
            End If

            ' Same fault wrapping as UpdateEBA, carrying the last logged errorId.
            Dim svcex = New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)

            Throw New FaultException(Of TALMEBEXServiceException)(svcex, New FaultReason(svcex.Message), New FaultCode("Service"))

        End Try

        ' Reached after a normal finish or after a handled EBTMessageLogException.
        Return returnObj

    End Function

    ''' <summary>
    ''' Obrefen - not a real ws method
    ''' </summary>
    ''' <remarks>This should just handle the parsing of the input and then make the call.
    ''' The calls to the obrefen service are done by the method it wraps.</remarks>
    Public Function AddCardHolder(ByVal sessionID As System.Guid, _
                                  ByVal connectedType As Byte, _
                                  ByVal cardholderEntity As CardHolderAddEntity) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.AddCardHolder

        ' Left unassigned, so it is 0 when passed to WriteErrorLogs in the handler.
        Dim errorId As Integer


        ' The work goes to the nine-argument AddCardHolder overload, which receives the entity's
        ' fields one by one and Nothing in the third position. The active card update runs only if
        ' that overload returns without throwing.
        Try


            'final call that makes the actual call to obrefen
            Dim returnObj = AddCardHolder(sessionID, _
                                          connectedType, _
                                          Nothing, _
                                          cardholderEntity.IncfId, _
                                          cardholderEntity.HouseholdId, _
                                          cardholderEntity.eWICCardNumber, _
                                          cardholderEntity.CardHolderTypeCd, _
                                          cardholderEntity.CardHolder, _
                                          cardholderEntity.Security)

            'update activecard table
            'All other EBT methods send the request to Layer 7, this one doesn't, likely because this is
            'being called after the card has already been sent.
            Dim ebtDataAccess As New ObrefenEBTHostDataUtility

            ' Runs after every normal return of the overload, whatever result code it produced. It
            ' passes "1300" with the card number to UpdateAfterResend.
            ebtDataAccess.UpdateAfterResend("1300", cardholderEntity.eWICCardNumber)

            ' The overload's response goes back unchanged.
            Return returnObj

        Catch ex As Exception


            ' Any exception is caught here, including a FaultException raised by the overload, and
            ' is logged again under this method's name.
            errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - AddCardHolder")

            Dim svcex = New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)

            ' A fault from the overload is wrapped a second time. The new fault's reason is the
            ' inner fault's message, and its detail has this call's errorId.
            Throw New FaultException(Of TALMEBEXServiceException)(svcex, New FaultReason(svcex.Message), New FaultCode("Service"))

        End Try
    End Function

End Class
