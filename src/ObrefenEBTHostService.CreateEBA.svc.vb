Option Strict On

Imports System.ServiceModel
Imports TALMEBEX.ObrefenEBTHost.Services.ObrefenMISIntrfaceService
Imports TALMEBEX.Disconnected.Services
Imports TALMEBEX.Services.Disconnected.BusinessObjects


Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService, IDisposable 'Service for the EBT Obrefen Host Interface

#Region "Create EBA Transaction"
    'Create EBA
    Public Function CreateEBA(sessionID As System.Guid, connectedType As Byte, version As String, incfID As System.Guid, household As TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.Household, security As TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.SecurityAuthorization) As TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.EBTHostResponse(Of String) Implements IObrefenEBTHostService.CreateEBA

        Dim returnObj As New TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.EBTHostResponse(Of String)
        Dim sessionGuid As System.Guid
        Dim returnError As Integer = 0
        Dim isSessionInvalid As Boolean = False 'flag to check session

        Dim ebaEntity As TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.EBAEntity
        Dim ebaDiffgram As Byte()

        Try
            'check the session id for the web,non PR site and disconnected applications
            'in the disconnected applications the session id is equal to the disconnected session guid of the settings
            If connectedType <> ConnectedTypes.Offline Then
                Using sessionService As New ActiveSessionService.Services.ActiveSessionService()
                    If (sessionService.IsSessionExist(sessionID) = False) Then
                        isSessionInvalid = True
                        Throw New Exception("Session does not exist")
                    Else
                        sessionGuid = sessionID
                    End If
                End Using
            Else
                'check with log user session this is disconnected session
                If sessionID.Equals(My.MySettings.Default.DisconnectedSessionID) Then
                    sessionGuid = sessionID
                Else
                    Throw New Exception("Session does not exist")
                End If

            End If
            'create EBT Diffgram for laptop user
            'create instance of enity
            ebaEntity = New TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.EBAEntity

            ebaEntity.IncfId = incfID
            ebaEntity.Household = household
            ebaEntity.Security = security

            'ebaDiffgram variable is used to hold the diffgram to insert into disconnected diffgram table
            ebaDiffgram = Nothing

            If connectedType = ConnectedTypes.Online Then
                '' Compress the EBT Entity data in to byte array
                Using gZip As New Microsoft.ServiceModel.Samples.GZipCompression(Of TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.EBAEntity)
                    ebaDiffgram = gZip.Compress(ebaEntity)
                End Using
            End If

            'call the EBT host service
            If connectedType <> ConnectedTypes.Online Then

                'get credentials and data services url from database
                Dim dataTable As System.Data.DataTable = New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility().GetSystemParameters().Tables(0)
                Dim SignOnUserName As String = DirectCast(dataTable.Rows(0)(0), String)
                Dim SignOnPassword As String = DirectCast(dataTable.Rows(0)(1), String)
                Dim retryLimit As Integer = DirectCast(dataTable.Rows(0)(2), Integer)
                Dim timeOutinSeconds As Decimal = DirectCast(dataTable.Rows(0)(3), Decimal)
                Dim webServiceUrl As String = DirectCast(dataTable.Rows(0)(4), String)
                Dim statusCode As String
                Dim messageLogStatusCode As String = String.Empty
                retryLimit += 1

                If My.MySettings.Default.UseServiceReference Then

                    Dim householdObj As New ObrefenMISIntrfaceService.HouseholdObject
                    householdObj.HouseholdID = household.HouseholdID
                    householdObj.HouseholdStatusCode = household.HouseholdStatusCode
                    householdObj.HouseholdTypeCode = household.HouseholdTypeCode
                    Dim headOfHouseholdObj As New ObrefenMISIntrfaceService.HeadOfHouseholdPersonObject
                    headOfHouseholdObj.FirstName = household.HeadOfHouseholdPerson.FirstName
                    headOfHouseholdObj.LastName = household.HeadOfHouseholdPerson.LastName
                    headOfHouseholdObj.MiddleInitial = household.HeadOfHouseholdPerson.MiddleInitial
                    headOfHouseholdObj.EmailAddress = household.HeadOfHouseholdPerson.EmailAddress
                    headOfHouseholdObj.DateOfBirth = household.HeadOfHouseholdPerson.DateOfBirth
                    headOfHouseholdObj.DateOfBirthSpecified = Not household.HeadOfHouseholdPerson.DateOfBirth.Equals(Nothing) AndAlso Not household.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MinValue) AndAlso Not household.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MaxValue)
                    householdObj.HeadOfHouseholdPersonObject = headOfHouseholdObj
                    Dim mailingAddressObj As New ObrefenMISIntrfaceService.HouseholdMailingAddressObject
                    mailingAddressObj.AddressLine1 = household.HouseholdMailingAddress.AddressLine1
                    mailingAddressObj.AddressLine2 = household.HouseholdMailingAddress.AddressLine2
                    mailingAddressObj.City = household.HouseholdMailingAddress.City
                    mailingAddressObj.StateAbbreviation = household.HouseholdMailingAddress.StateAbbreviation
                    mailingAddressObj.ZIPCode = household.HouseholdMailingAddress.ZIPCode
                    householdObj.HouseholdMailingAddressObject = mailingAddressObj
                    Dim securityAuthObj As New ObrefenMISIntrfaceService.SecurityAuthorizationObject
                    securityAuthObj.eWICSystemID = security.eWICSystemID
                    securityAuthObj.MessageType = security.MessageType
                    securityAuthObj.MessageVersion = security.MessageVersion
                    securityAuthObj.WICStateAgencyID = security.WICStateAgencyID
                    securityAuthObj.WICMISSystemID = security.WICMISSystemID
                    securityAuthObj.WorkstationID = security.WorkstationID
                    securityAuthObj.Username = security.Username
                    securityAuthObj.MessageDateAndTime = security.MessageDateAndTime
                    securityAuthObj.SecurityToken = security.SecurityToken
                    Dim miClient As New ObrefenMISIntrfaceService.MISInterfaceClient()

                    While (retryLimit > 0)
                        Try

                            Dim createEBAFromObrefenWSTask = Task.Factory.StartNew(Function() miClient.CreateEBA(householdObj, securityAuthObj))

                            createEBAFromObrefenWSTask.Wait(CInt((timeOutinSeconds * 1000)))

                            If createEBAFromObrefenWSTask.IsCompleted Then
                                statusCode = createEBAFromObrefenWSTask.Result
                            Else
                                statusCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                miClient.Abort()
                                miClient = New ObrefenMISIntrfaceService.MISInterfaceClient()
                            End If
                            Select Case True
                                Case (String.IsNullOrWhiteSpace(statusCode))
                                    'time elapsed and not got response, retry still the limit reached
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Timeout.PadRight(4)
                                    retryLimit -= 1
                                Case (statusCode.Equals("0000") OrElse statusCode.Equals("0018"))
                                    'return success or man in middle response to related EBT host service
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Success.PadRight(4)
                                    retryLimit = 0
                                Case (statusCode.Equals("0003") OrElse statusCode.Equals("0011"))
                                    'problem with security so relogin with same credentials
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)

                                    'relogin to service
                                    statusCode = miClient.SignOn(SignOnUserName, SignOnPassword)
                                    'if the user is logged in use new token issued by host service

                                    If Not String.IsNullOrWhiteSpace(statusCode) Then
                                        securityAuthObj.SecurityToken = statusCode
                                        security.SecurityToken = statusCode
                                    End If

                                    'reduce retry count
                                    retryLimit -= 1
                                Case Else
                                    'return NA response to related EBT host service
                                    'Except for P, A and S responses the host service will return NA (literal not available) do not retry in that case.
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)
                                    retryLimit = 0
                            End Select
                        Catch ex As System.AggregateException
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            HandleAggregateExceptions(ex, sessionID, "Obrefen - CreateEBA", returnError)
                            'reduce retry count
                            retryLimit -= 1
                        Catch ex As Exception
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            returnError = WriteErrorLogs(ex, sessionID, returnError, "Obrefen - CreateEBA")
                            'reduce retry count
                            retryLimit -= 1
                        End Try
                    End While
                    CloseHostClient(miClient)

                Else
                    'call the service using the web reference
                    Dim householdObj As New HouseholdObject
                    householdObj.HouseholdID = household.HouseholdID
                    householdObj.HouseholdStatusCode = household.HouseholdStatusCode
                    householdObj.HouseholdTypeCode = household.HouseholdTypeCode
                    Dim headOfHouseholdObj As New HeadOfHouseholdPersonObject
                    headOfHouseholdObj.FirstName = household.HeadOfHouseholdPerson.FirstName
                    headOfHouseholdObj.LastName = household.HeadOfHouseholdPerson.LastName
                    headOfHouseholdObj.MiddleInitial = household.HeadOfHouseholdPerson.MiddleInitial
                    headOfHouseholdObj.EmailAddress = household.HeadOfHouseholdPerson.EmailAddress
                    headOfHouseholdObj.DateOfBirth = household.HeadOfHouseholdPerson.DateOfBirth
                    headOfHouseholdObj.DateOfBirthSpecified = Not household.HeadOfHouseholdPerson.DateOfBirth.Equals(Nothing) AndAlso Not household.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MinValue) AndAlso Not household.HeadOfHouseholdPerson.DateOfBirth.Equals(Date.MaxValue)
                    householdObj.HeadOfHouseholdPersonObject = headOfHouseholdObj
                    Dim mailingAddressObj As New HouseholdMailingAddressObject
                    mailingAddressObj.AddressLine1 = household.HouseholdMailingAddress.AddressLine1
                    mailingAddressObj.AddressLine2 = household.HouseholdMailingAddress.AddressLine2
                    mailingAddressObj.City = household.HouseholdMailingAddress.City
                    mailingAddressObj.StateAbbreviation = household.HouseholdMailingAddress.StateAbbreviation
                    mailingAddressObj.ZIPCode = household.HouseholdMailingAddress.ZIPCode
                    householdObj.HouseholdMailingAddressObject = mailingAddressObj
                    Dim client As New MISInterfaceService()
                    Dim securityAuthObj As New SecurityAuthorizationObject
                    securityAuthObj.eWICSystemID = security.eWICSystemID
                    securityAuthObj.MessageType = security.MessageType
                    securityAuthObj.MessageVersion = security.MessageVersion
                    securityAuthObj.WICStateAgencyID = security.WICStateAgencyID
                    securityAuthObj.WICMISSystemID = security.WICMISSystemID
                    securityAuthObj.WorkstationID = security.WorkstationID
                    securityAuthObj.Username = security.Username
                    securityAuthObj.MessageDateAndTime = security.MessageDateAndTime
                    securityAuthObj.SecurityToken = security.SecurityToken
                    client.Url = webServiceUrl

                    While (retryLimit > 0)
                        Try

                            Dim createEBAFromObrefenWSTask = Task.Factory.StartNew(Function() client.CreateEBA(householdObj, securityAuthObj))

                            createEBAFromObrefenWSTask.Wait(CInt((timeOutinSeconds * 1000)))

                            If createEBAFromObrefenWSTask.IsCompleted Then
                                statusCode = createEBAFromObrefenWSTask.Result
                            Else
                                statusCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                client.Abort()
                            End If
                            Select Case True
                                Case (String.IsNullOrWhiteSpace(statusCode))
                                    'time elapsed and not got response, retry still the limit reached
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Timeout.PadRight(4)
                                    retryLimit -= 1
                                Case (statusCode.Equals("0000") OrElse statusCode.Equals("0018"))
                                    'return success or man in middle response to related EBT host service
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Success.PadRight(4)
                                    retryLimit = 0
                                Case (statusCode.Equals("0003") OrElse statusCode.Equals("0011"))
                                    'problem with security so relogin with same credentials
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)

                                    'relogin to service
                                    statusCode = client.SignOn(SignOnUserName, SignOnPassword)
                                    'if the user is logged in use new token issued by host service

                                    If Not String.IsNullOrWhiteSpace(statusCode) Then
                                        securityAuthObj.SecurityToken = statusCode
                                        security.SecurityToken = statusCode
                                    End If

                                    'reduce retry count
                                    retryLimit -= 1
                                Case Else
                                    'return NA response to related EBT host service
                                    'Except for P, A and S responses the host service will return NA (literal not available) do not retry in that case.
                                    returnObj.SecurityToken = security.SecurityToken
                                    returnObj.result = statusCode
                                    messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)
                                    retryLimit = 0
                            End Select
                        Catch ex As System.AggregateException
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            HandleAggregateExceptions(ex, sessionID, "Obrefen - CreateEBA", returnError)
                            'reduce retry count
                            retryLimit -= 1
                        Catch ex As Exception
                            returnObj.SecurityToken = security.SecurityToken
                            returnObj.result = "9999"
                            messageLogStatusCode = EBTMessageDisposition.Abnormal.PadRight(4)
                            returnError = WriteErrorLogs(ex, sessionID, returnError, "Obrefen - CreateEBA")
                            'reduce retry count
                            retryLimit -= 1
                        End Try
                    End While
                    CloseHostClient(client)
                End If

                'save the transaction log (request and response message)
                'not saving the message log for laptop user transaction
                'in the case laptop user message logging done in disconnected sync process data saving code.
                If connectedType <> ConnectedTypes.Offline Then
                    SaveTheMessageLog(ebaEntity, sessionID, incfID, messageLogStatusCode, returnObj.result, Nothing, security)
                End If

            Else
                returnObj.SecurityToken = security.SecurityToken
                returnObj.result = String.Empty
            End If

            'create disconnected diffgram xml and save in disconnected database
            If connectedType = ConnectedTypes.Online Then
                Using disconnectedService As New DisconnectedDiffgramService()

                    Dim disconnectedDiffgramDatasetEntity As New DisconnectedDiffgramDatasetEntity
                    Dim laptopDiffgramEntity As New LaptopDiffgram
                    laptopDiffgramEntity.ID = Guid.NewGuid()
                    laptopDiffgramEntity.DatasetNm = "CreateEBA"
                    laptopDiffgramEntity.DatasetVersion = version
                    laptopDiffgramEntity.Diffgram = ebaDiffgram
                    laptopDiffgramEntity.InsertDt = Date.UtcNow
                    laptopDiffgramEntity.UpdateDt = Date.UtcNow
                    'set record status as new
                    laptopDiffgramEntity.isNew = True
                    disconnectedDiffgramDatasetEntity.LaptopDiffgramList.Add(laptopDiffgramEntity)
                    disconnectedService.SaveDiffgrams(disconnectedDiffgramDatasetEntity)
                End Using
            End If

        Catch ex As EBTMessageLogException

            'write the error message and exception to error log table
            If Not isSessionInvalid Then
                returnError = WriteErrorLogs(ex, sessionID, returnError, "WCF Services - CreateEBA")
            End If

            'Add '-' as message prefix to indicate disconnected process of message saving fails
            returnObj.result = String.Concat("-", returnObj.result)

        Catch ex As Exception
            'write the error message and exception to error log table

            If Not isSessionInvalid Then
                returnError = WriteErrorLogs(ex, sessionID, returnError, "WCF Services - CreateEBA")
            End If

            Dim customException As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(returnError, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)

            'throw the system defined or userdefined exceptions to the client side
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(customException, New FaultReason(customException.Message), New FaultCode("Service"))
        End Try

        Return returnObj

    End Function

#End Region

End Class
