' Sends an adjustment to a household's monthly food benefit for an income family to the EBT host.
' When the connection type is Online, it instead compresses the request and stores it as a
' diffgram record without calling the host. On the host path, system parameters supply the vendor
' credentials, retry count, timeout and URL. The benefit and security details are copied into
' request objects for either a service-reference client or a web-reference client, chosen by an
' application setting. Each attempt runs on a task with a timeout, and the host's status code
' decides whether to stop, retry, or sign on for a new token and retry.
#Region "Imports"

Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects

#End Region

Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService

#Region "Public Methods"

#Region "Adjust Benefit"

    ''' <summary>
    ''' This method sends an adjustment of an existing household's monthly food benefit to the EBT host.
    ''' </summary>
    ''' <param name="sessionId">Guid, Contains the Session Id.</param>
    ''' <param name="connectedType">Byte, Contains whether the client connected with Server or in Disconnected mode.</param>
    ''' <param name="version">String, Contains the dataset version used when saving the diffgram.</param>
    ''' <param name="incfID">Guid, Contains the Income Family Id.</param>
    ''' <param name="monthlyFoodBenefit">MonthlyFoodBenefit, Contains a MonthlyFoodBenefit object.</param>
    ''' <param name="security">SecurityAuthorization, Contains the security authorization details.</param>
    ''' <returns>EBTHostResponse, Contains success or failure code.</returns>
    Private Function AdjustBenefit(sessionId As Guid, connectedType As Byte, version As String, incfID As Guid, monthlyFoodBenefit As MonthlyFoodBenefit, security As SecurityAuthorization) As EBTHostResponse(Of [String])

        ' Passed to both error-logging helpers; only the general exception handler assigns the
        ' returned id back into it.
        Dim errorId As Integer = 0
        ' Its result ends up as the host's status code, "9999" after a handled exception, or an
        ' empty string after a timeout or in Online mode; SecurityToken echoes the token that was
        ' current when the result was set.
        Dim response As New EBTHostResponse(Of [String])()

        Try
            ' Bundles the inputs once; in Online mode it is compressed into the diffgram,
            ' otherwise it is handed to the message log.
            Dim bfEntity As New BenefitEntity()
            bfEntity.IncfId = incfID
            bfEntity.MonthlyFoodBenefit = monthlyFoodBenefit
            bfEntity.Security = security

            ' Stays Nothing unless the type is Online, and it is read only by the Online diffgram
            ' block at the end, so both blocks must keep the same condition.
            Dim diffgram As Byte() = Nothing
            If connectedType = ConnectedTypes.Online Then
                Using gZip As New Microsoft.ServiceModel.Samples.GZipCompression(Of BenefitEntity)()
                    diffgram = gZip.Compress(bfEntity)
                End Using
            End If

            ' Every type other than Online contacts the host; Online falls to the else branch,
            ' which returns an empty result without any call.
            If connectedType <> ConnectedTypes.Online Then

                '---Get System Configuration Params---'
                Dim objDT As DataTable = New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility().GetSystemParameters.Tables(0)
                ' Row 0 is read by column position: 0 user id, 1 password, 2 retry count, 3
                ' timeout in seconds, 4 service URL. DirectCast needs the exact stored type, so a
                ' DBNull, a different numeric type or an empty table throws here, and the outer
                ' handler passes that to the caller before any host call is made.
                Dim vendorUserID As String = DirectCast(objDT.Rows(0)(0), String)
                Dim vendorPwd As String = DirectCast(objDT.Rows(0)(1), String)
                ' The stored value counts retries after the first try and is raised by one below,
                ' so 2 allows three calls and 0 still allows one.
                Dim retryCtr As Integer = DirectCast(objDT.Rows(0)(2), Integer)
                Dim timeoutSeconds As Decimal = DirectCast(objDT.Rows(0)(3), Decimal)
                ' Only the web-reference client uses this URL; the service-reference client is
                ' created without it.
                Dim url As String = DirectCast(objDT.Rows(0)(4), String)
                Dim serviceResult As String
                ' Holds the disposition written to the message log; it stays empty only when the
                ' loop body never runs, which happens if the stored retry count is below zero.
                Dim txnStatus As String = String.Empty

                '---Performs the number of times in retry count---'
                retryCtr += 1
                ' True selects the service-reference proxy types, False the web-reference types.
                ' Both paths copy the same fields and apply the same status rules, but they catch
                ' exceptions at different levels, which changes how many attempts follow a
                ' failure.
                If My.MySettings.Default.UseServiceReference = True Then

                    '---Initialize the Obrefen webservice call---'
                    Dim monthlyFoodBenefitObj As New ObrefenMISIntrfaceService.MonthlyFoodBenefitObject
                    ' The proxy has its own request types, so each field is copied across by name.
                    With monthlyFoodBenefitObj
                        .HouseholdID = monthlyFoodBenefit.HouseholdID
                        .eWICCardNumber = monthlyFoodBenefit.eWICCardNumber
                        .UniqueBenefitID = monthlyFoodBenefit.UniqueBenefitID
                        .LocalAgencyID = monthlyFoodBenefit.LocalAgencyID
                        .ClinicID = monthlyFoodBenefit.ClinicID
                        .BenefitStartDate = monthlyFoodBenefit.BenefitStartDate
                        .BenefitEndDate = monthlyFoodBenefit.BenefitEndDate
                        .BenefitActionCode = monthlyFoodBenefit.BenefitActionCode

                        Dim foodBenefitList As New List(Of ObrefenMISIntrfaceService.FoodBenefitObject)
                        For Each foodBenefit As FoodBenefit In monthlyFoodBenefit.FoodBenefits
                            Dim foodBenefitObject As New ObrefenMISIntrfaceService.FoodBenefitObject()
                            foodBenefitObject.CategoryCode = foodBenefit.CategoryCode
                            foodBenefitObject.SubcategoryCode = foodBenefit.SubCategoryCode
                            foodBenefitObject.BenefitQuantity = foodBenefit.BenefitQuantity
                            foodBenefitList.Add(foodBenefitObject)
                        Next

                        ' An empty FoodBenefits list leaves the array property unassigned instead
                        ' of sending an empty array.
                        If (foodBenefitList.Count > 0) Then
                            .FoodBenefitObject = foodBenefitList.ToArray()
                        End If
                    End With

                    ' Built once before the loop; afterwards only SecurityToken changes, when a
                    ' sign-on returns a new token.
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

                    ' One client serves every attempt until a timeout replaces it; whichever
                    ' instance is current is closed after the loop.
                    Dim obrefenWebServiceClient As New ObrefenMISIntrfaceService.MISInterfaceClient()

                    '---Start the asynchronous thread to call the Obrefen webservice---'
                    While (retryCtr > 0)
                        ' This Try sits inside the loop, so an exception uses up one attempt and
                        ' the next attempt still runs if any remain.
                        Try
                            ' The host call runs on a pool task so the wait below can give up on a
                            ' slow host. A call that faults before the timeout makes Wait throw an
                            ' AggregateException, which is handled below.
                            Dim adjustTask As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Factory.StartNew(Function() obrefenWebServiceClient.AdjustBenefits(monthlyFoodBenefitObj, securityObject))
                            ' Wait returns after the timeout, and an unfinished call is aborted,
                            ' treated as an empty result and retried on a new client. The
                            ' setting is in seconds, so 1.5 becomes 1500 ms.
                            adjustTask.Wait(Convert.ToInt32(timeoutSeconds * 1000))

                            ' A call that faults between the wait and this check makes Result
                            ' throw an AggregateException, handled the same way.
                            If (adjustTask.IsCompleted) Then
                                serviceResult = adjustTask.Result
                            Else
                                serviceResult = String.Empty
                                ' The unfinished call is aborted, so that a retry does not run beside it.
                                obrefenWebServiceClient.Abort()
                                obrefenWebServiceClient = New ObrefenMISIntrfaceService.MISInterfaceClient()
                            End If

                            ' Select Case True runs the first matching Case. The blank check must
                            ' stay first because it also guards the Equals calls below against a
                            ' Nothing result.
                            Select Case True

                                '---Based on the response, updates the transaction status as {T}ry Again, {S}uccess or {A}bort---'
                                Case String.IsNullOrWhiteSpace(serviceResult)
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    ' PadRight(4) appends spaces to a shorter disposition, so the
                                    ' log always receives at least four characters.
                                    txnStatus = EBTMessageDisposition.Timeout.PadRight(4)
                                    ' A timeout uses one attempt; if it was the last, the empty
                                    ' result is what the caller gets.
                                    retryCtr -= 1

                                ' Both "0000" and "0018" count as success and end the loop at
                                ' once.
                                Case serviceResult.Equals("0000") _
                                OrElse (serviceResult.Equals("0018"))
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Success.PadRight(4)
                                    retryCtr = 0

                                ' These two codes request a new token and try again. The response
                                ' keeps the old token set just above. For example, with one
                                ' attempt left, a "0003" reply and a successful sign-on bring the
                                ' counter to 0, so "0003" is returned with the old token while
                                ' security holds the new one.
                                Case serviceResult.Equals("0003") OrElse serviceResult.Equals("0011")
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)

                                    '---Call Obrefen SignOn method to request a new TOKEN ID from Obrefen End---'
                                    serviceResult = obrefenWebServiceClient.SignOn(vendorUserID, vendorPwd)

                                    '---Set the old value of TOKEN ID with the new one (if sign on call succeeds)---'
                                    If Not String.IsNullOrWhiteSpace(serviceResult) Then
                                        ' A blank sign-on reply keeps the old token, so the next
                                        ' attempt is sent with it again.
                                        securityObject.SecurityToken = serviceResult
                                        security.SecurityToken = serviceResult
                                    End If
                                    retryCtr -= 1

                                ' Any other code is treated as a final rejection: it is returned
                                ' as-is and no further attempts are made.
                                Case Else
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)
                                    retryCtr = 0

                            End Select

                        Catch e As AggregateException
                            ' A faulted host call or failed sign-on is reported as "9999" and uses
                            ' one attempt, so another try follows if any remain.
                            response.SecurityToken = security.SecurityToken
                            response.result = "9999"
                            txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)
                            HandleAggregateExceptions(e, sessionId, "Obrefen - AdjustBenefits", errorId)
                            retryCtr -= 1
                        Catch ex As Exception
                            response.SecurityToken = security.SecurityToken
                            response.result = "9999"
                            txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)
                            ' WriteErrorLogs returns the error id, which is carried into
                            ' later calls.
                            errorId = WriteErrorLogs(ex, sessionId, errorId, "Obrefen - AdjustBenefits")
                            retryCtr -= 1
                        End Try
                    End While
                    ' After a timeout this closes the replacement client, not the aborted one.
                    CloseHostClient(obrefenWebServiceClient)
                Else
                    ' Same mapping as the service-reference branch, but onto the web-reference
                    ' types.
                    Dim monthlyFoodBenefitObj As New MonthlyFoodBenefitObject
                    With monthlyFoodBenefitObj
                        .HouseholdID = monthlyFoodBenefit.HouseholdID
                        .eWICCardNumber = monthlyFoodBenefit.eWICCardNumber
                        .UniqueBenefitID = monthlyFoodBenefit.UniqueBenefitID
                        .LocalAgencyID = monthlyFoodBenefit.LocalAgencyID
                        .ClinicID = monthlyFoodBenefit.ClinicID
                        .BenefitStartDate = monthlyFoodBenefit.BenefitStartDate
                        .BenefitEndDate = monthlyFoodBenefit.BenefitEndDate
                        .BenefitActionCode = monthlyFoodBenefit.BenefitActionCode

                        Dim foodBenefitList As New List(Of FoodBenefitObject)
                        For Each foodBenefit As FoodBenefit In monthlyFoodBenefit.FoodBenefits
                            Dim foodBenefitObject As New FoodBenefitObject()
                            foodBenefitObject.CategoryCode = foodBenefit.CategoryCode
                            foodBenefitObject.SubcategoryCode = foodBenefit.SubCategoryCode
                            foodBenefitObject.BenefitQuantity = foodBenefit.BenefitQuantity
                            foodBenefitList.Add(foodBenefitObject)
                        Next

                        If (foodBenefitList.Count > 0) Then
                            .FoodBenefitObject = foodBenefitList.ToArray()
                        End If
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

                    ' This client is kept for all attempts, including after Abort on a timeout,
                    ' and the URL comes from the system parameters.
                    Dim obrefenWebServiceClient As New MISInterfaceService
                    obrefenWebServiceClient.Url = url

                    '---Start the asynchronous thread to call the Obrefen webservice---'
                    Try
                        ' Here the Try encloses the whole loop, so any exception, including a
                        ' faulted call or a failed sign-on, ends all further attempts with a
                        ' single "9999" result; the decrements in the handlers below have no later
                        ' effect.
                        While (retryCtr > 0)
                            Dim adjustTask As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Factory.StartNew(Function() obrefenWebServiceClient.AdjustBenefits(monthlyFoodBenefitObj, securityObject))
                            adjustTask.Wait(Convert.ToInt32(timeoutSeconds * 1000))

                            If (adjustTask.IsCompleted) Then
                                serviceResult = adjustTask.Result
                            Else
                                serviceResult = String.Empty
                                ' The unfinished call is aborted, so that a retry does not run beside it.
                                obrefenWebServiceClient.Abort()
                            End If

                            ' Same status rules as the service-reference branch; the blank check
                            ' must stay first for the same reason.
                            Select Case True

                                '---Based on the response, updates the transaction status as {T}ry Again, {S}uccess or {A}bort---'
                                Case String.IsNullOrWhiteSpace(serviceResult)
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Timeout.PadRight(4)
                                    retryCtr -= 1

                                Case serviceResult.Equals("0000") _
                                OrElse (serviceResult.Equals("0018"))
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Success.PadRight(4)
                                    retryCtr = 0

                                ' After a token refresh, the next pass reuses the same client with
                                ' the updated security object.
                                Case serviceResult.Equals("0003") OrElse serviceResult.Equals("0011")
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)

                                    '---Call Obrefen SignOn method to request a new TOKEN ID from Obrefen End---'
                                    serviceResult = obrefenWebServiceClient.SignOn(vendorUserID, vendorPwd)

                                    '---Set the old value of TOKEN ID with the new one (if sign on call succeeds)---'
                                    If Not String.IsNullOrWhiteSpace(serviceResult) Then
                                        securityObject.SecurityToken = serviceResult
                                        security.SecurityToken = serviceResult
                                    End If
                                    retryCtr -= 1

                                Case Else
                                    response.SecurityToken = security.SecurityToken
                                    response.result = serviceResult
                                    txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)
                                    retryCtr = 0

                            End Select

                        End While
                    Catch e As AggregateException
                        response.SecurityToken = security.SecurityToken
                        response.result = "9999"
                        txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)
                        HandleAggregateExceptions(e, sessionId, "Obrefen - AdjustBenefits", errorId)
                        retryCtr -= 1
                    Catch ex As Exception
                        response.SecurityToken = security.SecurityToken
                        response.result = "9999"
                        txnStatus = EBTMessageDisposition.Abnormal.PadRight(4)
                        errorId = WriteErrorLogs(ex, sessionId, errorId, "Obrefen - AdjustBenefits")
                        retryCtr -= 1
                    End Try
                    ' Reached after success, after the attempts run out, or after a handled
                    ' exception, because both handlers return normally.
                    CloseHostClient(obrefenWebServiceClient)
                End If

                ' This branch already excludes Online, so the log is written only when the type is
                ' neither Online nor Offline; an Offline call returns the host result with no log
                ' entry.
                If (connectedType <> ConnectedTypes.Offline) Then
                    SaveTheMessageLog(bfEntity, sessionId, incfID, txnStatus, response.result, Nothing, security)
                End If

            Else

                ' No host call is made in Online mode; the caller receives an empty result with
                ' the token it sent.
                response.SecurityToken = security.SecurityToken
                response.result = String.Empty
            End If

            '---Save it to the Diffgram---'
            If (connectedType = ConnectedTypes.Online) Then
                ' The Using block disposes the diffgram service even when saving throws.
                Using dg As New TALMEBEX.Disconnected.Services.DisconnectedDiffgramService
                    Dim dgEntity As New TALMEBEX.Services.Disconnected.BusinessObjects.DisconnectedDiffgramDatasetEntity
                    Dim ldg As New TALMEBEX.Services.Disconnected.BusinessObjects.LaptopDiffgram

                    ' Each call adds a fresh record with a new id; nothing here looks for an
                    ' earlier record of the same request, so repeated calls store repeated
                    ' diffgrams.
                    ldg.ID = Guid.NewGuid()
                    ' The dataset name and the caller's version label the compressed BenefitEntity
                    ' bytes stored beside them.
                    ldg.DatasetNm = "AdjustBenefits"
                    ldg.DatasetVersion = version
                    ldg.Diffgram = diffgram
                    ldg.InsertDt = DateTime.UtcNow
                    ldg.UpdateDt = DateTime.UtcNow
                    ldg.isNew = True
                    dgEntity.LaptopDiffgramList.Add(ldg)

                    dg.SaveDiffgrams(dgEntity)
                End Using
            End If

        Catch logex As EBTMessageLogException
            ' Both handlers pass exceptions on to the caller. Failures in reading parameters,
            ' writing the log or saving the diffgram therefore never become a response, unlike
            ' host-call failures, which the loops turn into "9999".
            Throw logex
        Catch ex As Exception
            Throw
        End Try

        ' Reached only when no exception escaped; the response reflects the last attempt, or the
        ' empty Online result.
        Return response
    End Function

#End Region

#End Region

End Class
