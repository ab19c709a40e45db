' Answers a benefit balance request for one household and eWIC card. It first confirms the session
' with the active-session service, then calls the external MIS interface through one of two client
' kinds, chosen by the UseServiceReference setting. Both branches read credentials, retry count,
' timeout and URL from the system parameters. They run each call on a task bounded by that
' timeout, map the returned objects into BenefitBalance items, and use the first item's return
' code to retry, stop or sign on again. The caller's security object is shared state: a fresh
' token from SignOn is written back into it and echoed in the response. After the loop the request
' may be written to the message log, and unexpected failures become a WCF fault.
#Region "Imports"

Imports TALMEBEX.Services.Base.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost.Datasets
Imports System.ServiceModel

#End Region

Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService, IDisposable

#Region "Implementation of Benefit related methods"

    ''' <summary>
    ''' Get Benefit Balance details
    ''' </summary>
    ''' <param name="sessionID">Session Identifier</param>
    ''' <param name="connectedType">The connected type</param>
    ''' <param name="incfID">Interface Identifier</param>
    ''' <param name="householdId">HouseholdId of the participant</param>
    ''' <param name="eWICCardNumber">eWIC CardNumber of the participant</param>
    ''' <param name="searchStartDate">The search start date</param>
    ''' <param name="searchEndDate">The search end date</param>
    ''' <param name="maximumRequestedCount">Maximum requested count</param>
    ''' <param name="security">Security details as required by Obrefen</param>
    ''' <returns>The benefit Balance details</returns>
    Public Function GetBenefitBalance(ByVal sessionID As Guid,
                                      ByVal connectedType As Byte,
                                      ByVal incfID As Guid,
                                      ByVal householdId As String,
                                      ByVal eWICCardNumber As String,
                                      ByVal searchStartDate As DateTime,
                                      ByVal searchEndDate As DateTime,
                                      ByVal maximumRequestedCount As Int16,
                                      ByVal security As SecurityAuthorization) _
        As EBTHostResponse(Of List(Of BenefitBalance)) _
        Implements IObrefenEBTHostService.GetBenefitBalance
        ' Filled in by whichever attempt ran last, since every outcome inside the retry loop
        ' overwrites result and SecurityToken; the returned value reflects only the final attempt.
        Dim responseObj As New EBTHostResponse(Of List(Of BenefitBalance))
        ' Error log identifier carried across WriteErrorLogs calls. Each call receives the
        ' previous id and its return value replaces it, and the final value is placed into the
        ' fault sent to the client. It stays 0 when nothing was logged, for example when the
        ' session check fails.
        Dim serviceExceptionId As Integer = 0
        ' Set only when the session check fails, so the outer Catch skips writing an error log for
        ' that case yet still raises the fault.
        Dim isSessionInvalid As Boolean = False
        Try
            ' The session check runs before any parameter lookup or MIS call. A missing session
            ' throws here and jumps straight to the outer generic Catch, so no remote call is made
            ' and no message log is written.
            Using activeSessionsServiceClient As New ActiveSessionService.Services.ActiveSessionService
                If Not activeSessionsServiceClient.IsSessionExist(sessionID) Then
                    isSessionInvalid = True
                    Throw New Exception("Session does not exist")
                End If
            End Using

            ' Request snapshot used both to supply the MIS call arguments and, later, as the
            ' payload handed to SaveTheMessageLog.
            Dim benefitBalanceEntity As BenefitBalanceEntity = _
                New BenefitBalanceEntity
            With benefitBalanceEntity
                .IncfId = incfID
                .HouseholdId = householdId
                .eWICCardNumber = eWICCardNumber
                .SearchStartDate = searchStartDate
                .SearchEndDate = searchEndDate
                .MaximumRequestedCount = maximumRequestedCount
                .Security = security
            End With

            'lets fetch the system parameters
            Dim systemParameters = New ObrefenEBTHostDataUtility().GetSystemParameters
            ' Only row 0 of the first table is read, by column position: 0 username, 1 password, 2
            ' retry count, 3 timeout in seconds, 4 service URL. An empty table makes Rows(0)
            ' throw, which lands in the outer Catch as a fault. The URL is used only by the
            ' web-service branch.
            Dim dt = systemParameters.Tables(0)
            Dim strUsername = CType(dt.Rows(0).Item(0), String)
            Dim strPassword = CType(dt.Rows(0).Item(1), String)
            Dim intRetryCount = CType(dt.Rows(0).Item(2), Integer)
            Dim decTimeOut = CType(dt.Rows(0).Item(3), Decimal)
            Dim strServiceURL = CType(dt.Rows(0).Item(4), String)
            ' Disposition recorded for the message log. Each attempt overwrites it, so the log
            ' gets the disposition of the last attempt.
            Dim strTranType As String = String.Empty
            ' The stored value counts retries, so one is added to get the total number of
            ' attempts: a stored 2 allows up to 3 calls, and a stored 0 still gives one attempt.
            intRetryCount += 1

            ' Raw serialized MIS response for the message log. Only the web-service branch assigns
            ' it, so the service-reference branch logs Nothing here.
            Dim strResponseContent As String = Nothing
            ' Both branches apply the same retry and return-code rules. Only the second one merges
            ' rows by start date and records the raw response.
            If My.MySettings.Default.UseServiceReference Then

                'Initialize the SecurityAuthorization Object from the Business Domain Object 
                Dim obrefenSecurityAuthorization = New ObrefenMISIntrfaceService.SecurityAuthorizationObject
                ' Copied field by field because the MIS client has its own
                ' SecurityAuthorizationObject type. This copy is what the call sends, so a
                ' refreshed token must be written here as well as into security.
                With obrefenSecurityAuthorization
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

                Dim obrefenObject = New ObrefenMISIntrfaceService.MISInterfaceClient

                ' Each pass either decrements intRetryCount (timeout, blank code, token expiry,
                ' exception) or sets it to 0 (success, any other code, a Nothing result). For
                ' example, with 3 attempts, replies of blank, blank, then "0000" end the loop
                ' after the third call with a Success disposition.
                Do While intRetryCount > 0

                    Try

                        ' The lambda reads obrefenObject and obrefenSecurityAuthorization when it
                        ' runs. A new client created after a timeout, or a token from SignOn, is
                        ' therefore used by the next attempt.
                        Dim res = Task.Factory.StartNew(Of ObrefenMISIntrfaceService.BenefitBalanceObject())(Function() obrefenObject.getBenefitBalance(benefitBalanceEntity.HouseholdId, benefitBalanceEntity.eWICCardNumber, benefitBalanceEntity.SearchStartDate, benefitBalanceEntity.SearchEndDate, benefitBalanceEntity.MaximumRequestedCount, obrefenSecurityAuthorization))
                        ' The timeout parameter is in seconds: 2.5 becomes 2500. On timeout
                        ' the call is aborted, and its result is never read.
                        res.Wait(Convert.ToInt32(decTimeOut * 1000)) 'Time is in milli seconds
                        Dim resArr As ObrefenMISIntrfaceService.BenefitBalanceObject()
                        ' A faulted call also counts as completed. Its exception surfaces as an
                        ' AggregateException from Wait or Result and is handled by the first Catch
                        ' below.
                        If res.IsCompleted Then
                            resArr = res.Result
                        Else
                            'The service did not complete the Request in the given period so send a Failure response
                            Dim TimeOutResponseObject = New ObrefenMISIntrfaceService.BenefitBalanceObject
                            ' The empty return code sends this attempt into the blank-code case
                            ' below, so a timeout is logged as Timeout and retried like any other
                            ' blank reply.
                            With TimeOutResponseObject
                                .FunctionReturnCode = String.Empty
                                .UniqueBenefitID = 0
                                .BenefitStartDate = Nothing
                                .BenefitEndDate = Nothing
                            End With
                            resArr = {TimeOutResponseObject}
                            ' Retry until Retry count becomes 0 (Retry logic)
                            ' The unfinished call is aborted, so that a retry does not run beside it.
                            obrefenObject.Abort()
                            ' A fresh client is needed because the aborted one cannot serve the
                            ' next attempt or a SignOn call.
                            obrefenObject = New ObrefenMISIntrfaceService.MISInterfaceClient
                        End If

                        If resArr IsNot Nothing Then

                            Dim bbList As New List(Of BenefitBalance)
                            ' Builds one BenefitBalance per returned row, in the MIS order, and
                            ' copies each row's food items one to one. Rows are not merged in this
                            ' branch.
                            For Each bb In resArr

                                Dim bbE = New BenefitBalance
                                With bbE
                                    .FunctionReturnCode = bb.FunctionReturnCode
                                    .UniqueBenefitID = bb.UniqueBenefitID
                                    .BenefitStartDate = bb.BenefitStartDate
                                    .BenefitEndDate = bb.BenefitEndDate

                                    If bb.FoodBenefitObject IsNot Nothing Then
                                        For Each fb In bb.FoodBenefitObject
                                            Dim fbe = New FoodBenefitBalance
                                            fbe.CategoryCode = fb.CategoryCode
                                            fbe.SubcategoryCode = fb.SubcategoryCode
                                            fbe.AvailableBenefitQuantity = fb.AvailableBenefitQuantity
                                            fbe.ActiveHoldQuantity = fb.ActiveHoldQuantity

                                            .FoodBenefitBalances.Add(fbe)
                                        Next
                                    End If
                                End With

                                bbList.Add(bbE)

                            Next
                            resArr = Nothing
                            ' Only the first item's return code decides the outcome for the whole
                            ' list.
                            Dim functionReturnCode = bbList(0).FunctionReturnCode
                            ' Select Case True runs the first Case whose expression is True. The
                            ' blank check must stay first because it keeps a Nothing code away
                            ' from the Equals calls below.
                            Select Case True
                                Case String.IsNullOrWhiteSpace(functionReturnCode)
                                    'Need to retry here
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Timeout.PadRight(4)
                                    intRetryCount -= 1
                                ' "0000" and "0018" both count as success and end the loop.
                                Case functionReturnCode.Equals("0000") OrElse functionReturnCode.Equals("0018")
                                    'Success
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Success.PadRight(4)
                                    intRetryCount = 0
                                ' The list is still stored as the response in case no attempts
                                ' remain. SignOn's return value becomes the new token only when it
                                ' isn't blank; otherwise the next attempt reuses the old token.
                                Case functionReturnCode.Equals("0003") OrElse functionReturnCode.Equals("0011")
                                    'SecurityToken Expired, need to regenerate the token and retry
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                                    functionReturnCode = obrefenObject.SignOn(strUsername, strPassword)
                                    If Not String.IsNullOrWhiteSpace(functionReturnCode) Then
                                        obrefenSecurityAuthorization.SecurityToken = functionReturnCode
                                        'The new security token replaces the existing one in the 
                                        'security object so it is handed to  the client
                                        security.SecurityToken = functionReturnCode
                                    End If
                                    intRetryCount -= 1
                                ' Any other code ends the loop without a retry, returning the MIS
                                ' list as is with an Abnormal disposition.
                                Case Else
                                    'Most probably an inactive EBT Account, so send the result back and Log as a Failure
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                                    intRetryCount = 0
                            End Select
                        Else
                            ' A Nothing array from the MIS is answered with a single placeholder
                            ' item coded "9999", and no retry follows.
                            responseObj.SecurityToken = security.SecurityToken
                            Dim emptyResponseObject = New BenefitBalance
                            emptyResponseObject.FunctionReturnCode = "9999"
                            Dim bbList As New List(Of BenefitBalance)
                            bbList.Add(emptyResponseObject)
                            responseObj.result = bbList
                            strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                            intRetryCount = 0
                        End If

                    Catch ex As AggregateException
                        ' Each failed attempt replaces the result with one "9999" item and uses up
                        ' an attempt. If attempts remain, the loop calls again and a later reply
                        ' overwrites this.
                        responseObj.SecurityToken = security.SecurityToken
                        'Initialize a error response 
                        Dim bbE = New BenefitBalance
                        bbE.FunctionReturnCode = "9999"
                        Dim bbList As New List(Of BenefitBalance)
                        bbList.Add(bbE)
                        responseObj.result = bbList
                        strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                        HandleAggregateExceptions(ex, sessionID, "Obrefen - GetBenefitBalance", serviceExceptionId)
                        intRetryCount -= 1
                    Catch ex As Exception
                        ' Same placeholder as above, but logged through WriteErrorLogs, whose
                        ' returned id is kept for later logs and for the fault.
                        responseObj.SecurityToken = security.SecurityToken
                        'Initialize a error response
                        Dim bbE = New BenefitBalance
                        bbE.FunctionReturnCode = "9999"
                        Dim bbList As New List(Of BenefitBalance)
                        bbList.Add(bbE)
                        responseObj.result = bbList
                        strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                        serviceExceptionId = WriteErrorLogs(ex, sessionID, serviceExceptionId, "Obrefen - GetBenefitBalance")
                        intRetryCount -= 1
                    End Try
                Loop
                ' Runs once after the loop, on whichever client is current, including one created
                ' after a timeout.
                CloseHostClient(obrefenObject)
            Else
                'Initialize the SecurityAuthorization Object from the Business Domain Object 
                Dim obrefenSecurityAuthorization = New SecurityAuthorizationObject
                With obrefenSecurityAuthorization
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

                ' The URL comes from the system parameters row and is set before any call is made.
                Dim objService As New MISInterfaceService
                objService.Url = strServiceURL
                Do While intRetryCount > 0
                    Try

                        Dim res = Task.Factory.StartNew(Of BenefitBalanceObject())(Function() objService.getBenefitBalance(benefitBalanceEntity.HouseholdId, benefitBalanceEntity.eWICCardNumber, benefitBalanceEntity.SearchStartDate, True, benefitBalanceEntity.SearchEndDate, True, benefitBalanceEntity.MaximumRequestedCount, obrefenSecurityAuthorization))
                        res.Wait(Convert.ToInt32(decTimeOut * 1000)) 'Time is in milli seconds
                        Dim resArr As BenefitBalanceObject()
                        If res.IsCompleted Then
                            resArr = res.Result
                        Else
                            'The service did not complete the Request in the given period so send a Failure response
                            Dim TimeOutResponseObject = New BenefitBalanceObject
                            With TimeOutResponseObject
                                .FunctionReturnCode = String.Empty
                                .UniqueBenefitID = 0
                                .BenefitStartDate = Nothing
                                .BenefitEndDate = Nothing
                            End With
                            resArr = {TimeOutResponseObject}
                            ' Retry until Retry count becomes 0 (Retry logic)
                            ' The unfinished call is aborted, so that a retry does not run beside it.
                            objService.Abort()
                        End If

                        ' The raw response is serialized before the rows are merged, so the
                        ' message log holds the MIS reply as it arrived.
                        If resArr IsNot Nothing Then
                            'serialize the actual response from the MIS
                            strResponseContent = SerializeTheResponse(Of BenefitBalanceObject())(resArr)

                            Dim bbList As New List(Of BenefitBalance)
                            ' bbDict groups rows by BenefitStartDate, so rows sharing a start date
                            ' become one BenefitBalance. fbDict holds, for each such entry, its
                            ' food balances keyed by category and subcategory.
                            Dim bbDict As New Dictionary(Of Date, BenefitBalance)
                            Dim fbDict As New _
                                Dictionary(Of BenefitBalance, _
                                            Dictionary(Of String, FoodBenefitBalance))

                            For Each bb In resArr

                                ' The first row for a start date creates the entry and its food
                                ' dictionary; later rows with the same date reuse both.
                                If Not bbDict.ContainsKey(bb.BenefitStartDate) Then
                                    Dim b = New BenefitBalance
                                    bbDict.Add(bb.BenefitStartDate, b)

                                    Dim f = New Dictionary(Of String, FoodBenefitBalance)
                                    fbDict.Add(b, f)
                                End If

                                ' The scalar fields are overwritten by every row with this start
                                ' date, so the merged entry keeps the return code, id and end date
                                ' of the last such row.
                                Dim bbE = bbDict(bb.BenefitStartDate)
                                With bbE
                                    .FunctionReturnCode = bb.FunctionReturnCode
                                    .UniqueBenefitID = bb.UniqueBenefitID
                                    .BenefitStartDate = bb.BenefitStartDate
                                    .BenefitEndDate = bb.BenefitEndDate

                                    If bb.FoodBenefitObject IsNot Nothing Then
                                        For Each fb In bb.FoodBenefitObject

                                            Dim f = fbDict(bbE)
                                            ' The key pads the category to two digits and the
                                            ' subcategory to three. Category "2" with subcategory
                                            ' "15" gives "02015", the same key as "02" with "015".
                                            Dim key = String.Concat(fb.CategoryCode.PadLeft(2, "0"c),
                                                                    fb.SubcategoryCode.PadLeft(3, "0"c))

                                            If Not f.ContainsKey(key) Then
                                                Dim b = New FoodBenefitBalance
                                                f.Add(key, b)
                                            End If

                                            With f(key)
                                                .CategoryCode = fb.CategoryCode
                                                .SubcategoryCode = fb.SubcategoryCode
                                                ' Quantities add up across rows that share a start
                                                ' date and key. Two rows for "02015" with available
                                                ' quantities 3 and 2 give 5. The codes take the last
                                                ' row's values.
                                                .AvailableBenefitQuantity += fb.AvailableBenefitQuantity
                                                .ActiveHoldQuantity += fb.ActiveHoldQuantity
                                            End With

                                            With bbE
                                                ' Each food balance object is listed once, even
                                                ' though it is reached again by every row that
                                                ' shares its key.
                                                If Not .FoodBenefitBalances.Contains(f(key)) Then
                                                    .FoodBenefitBalances.Add(f(key))
                                                End If
                                            End With

                                        Next
                                    End If
                                End With

                                ' Keeps the list in order of first appearance of each start date,
                                ' with one entry per date.
                                If Not bbList.Contains(bbE) Then
                                    bbList.Add(bbE)
                                End If

                            Next
                            resArr = Nothing
                            ' As in the other branch, only the first merged entry's code decides
                            ' the outcome.
                            Dim functionReturnCode = bbList(0).FunctionReturnCode
                            Select Case True
                                Case String.IsNullOrWhiteSpace(functionReturnCode)
                                    'Need to retry here
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Timeout.PadRight(4)
                                    intRetryCount -= 1
                                Case functionReturnCode.Equals("0000") OrElse functionReturnCode.Equals("0018")
                                    'Success
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Success.PadRight(4)
                                    intRetryCount = 0
                                ' Here SignOn goes through objService. A non-blank token updates
                                ' both the proxy's authorization object, used by the next attempt,
                                ' and the caller's security object.
                                Case functionReturnCode.Equals("0003") OrElse functionReturnCode.Equals("0011")
                                    'SecurityToken Expired, need to regenerate the token and retry
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                                    functionReturnCode = objService.SignOn(strUsername, strPassword)
                                    If Not String.IsNullOrWhiteSpace(functionReturnCode) Then
                                        obrefenSecurityAuthorization.SecurityToken = functionReturnCode
                                        'The new security token replaces the existing one in the 
                                        'security object so it is handed to  the client
                                        security.SecurityToken = functionReturnCode
                                    End If
                                    intRetryCount -= 1
                                Case Else
                                    'Most probably an inactive EBT Account, so send the result back and Log as a Failure
                                    responseObj.SecurityToken = security.SecurityToken
                                    responseObj.result = bbList
                                    strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                                    intRetryCount = 0
                            End Select
                        Else
                            ' A Nothing array gets the same single "9999" placeholder and ends the
                            ' loop.
                            responseObj.SecurityToken = security.SecurityToken
                            Dim emptyResponseObject = New BenefitBalance
                            emptyResponseObject.FunctionReturnCode = "9999"
                            Dim bbList As New List(Of BenefitBalance)
                            bbList.Add(emptyResponseObject)
                            responseObj.result = bbList
                            strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                            intRetryCount = 0
                        End If

                    Catch ex As AggregateException
                        ' As in the other branch, a failed attempt leaves a "9999" placeholder and
                        ' uses up an attempt, and a later successful reply overwrites it.
                        responseObj.SecurityToken = security.SecurityToken
                        'Initialize a error response 
                        Dim bbE = New BenefitBalance
                        bbE.FunctionReturnCode = "9999"
                        Dim bbList As New List(Of BenefitBalance)
                        bbList.Add(bbE)
                        responseObj.result = bbList
                        strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                        HandleAggregateExceptions(ex, sessionID, "Obrefen - GetBenefitBalance", serviceExceptionId)
                        intRetryCount -= 1
                    Catch ex As Exception
                        responseObj.SecurityToken = security.SecurityToken
                        'Initialize a error response
                        Dim bbE = New BenefitBalance
                        bbE.FunctionReturnCode = "9999"
                        Dim bbList As New List(Of BenefitBalance)
                        bbList.Add(bbE)
                        responseObj.result = bbList
                        strTranType = EBTMessageDisposition.Abnormal.PadRight(4)
                        serviceExceptionId = WriteErrorLogs(ex, sessionID, serviceExceptionId, "Obrefen - GetBenefitBalance")
                        intRetryCount -= 1
                    End Try
                Loop
                ' Closes the proxy once, after the final attempt.
                CloseHostClient(objService)
            End If

            'ConnectedType = 2 Stateless calls and type = 4 Reprocess calls
            'should not be saved in the Message Log.
            If connectedType <> ConnectedTypes.Online Then
                ' The logged response code is the first result item's code, or Nothing when there
                ' is no result. The log is written only when connectedType differs from both
                ' Online and Offline.
                Dim responseCode As String = Nothing
                If responseObj IsNot Nothing AndAlso responseObj.result IsNot Nothing AndAlso responseObj.result.Count > 0 Then responseCode = responseObj.result(0).FunctionReturnCode
                If connectedType <> ConnectedTypes.Offline Then Me.SaveTheMessageLog(Of BenefitBalanceEntity)(benefitBalanceEntity, sessionID, incfID, strTranType, responseCode, strResponseContent, security)
            End If

        Catch ex As EBTMessageLogException
            ' A failure while writing the message log does not fault the call. The error is
            ' logged, and the response is returned with a leading "-" added to the first item's
            ' code, so "0000" becomes "-0000".
            If Not isSessionInvalid Then _
                serviceExceptionId = WriteErrorLogs(ex, sessionID, serviceExceptionId, "WCF Services - GetBenefitBalance")

            If responseObj.result.Count > 0 Then
                responseObj.result(0).FunctionReturnCode = String.Concat("-", responseObj.result(0).FunctionReturnCode)
            End If
        Catch ex As Exception
            ' Every other failure becomes a FaultException with fault code "Service", carrying the
            ' current serviceExceptionId, message, stack trace, source and inner exception. This
            ' includes the missing session and any error outside the retry loop's own catches.
            If Not isSessionInvalid Then _
                serviceExceptionId = WriteErrorLogs(ex, sessionID, serviceExceptionId, "WCF Services - GetBenefitBalance")
            Dim serviceException As New TALMEBEXServiceException(serviceExceptionId, _
                                                                 ex.Message, _
                                                                 ex.StackTrace, _
                                                                 ex.Source, _
                                                                 ex.InnerException)

            'throw an exception to the client
            Throw New FaultException(Of TALMEBEXServiceException)(serviceException, _
                                                                  New FaultReason(serviceException.Message), _
                                                                  New FaultCode("Service"))
        End Try
        ' Reached after normal completion or after a message log failure. In both cases the result
        ' holds the outcome of the last attempt.
        Return responseObj
    End Function

#End Region

End Class
