Imports TALMEBEX.Services.Base.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost.Datasets
Imports ObrefenEBTHostBO = TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports System.Security.Cryptography
Imports TALMEBEX.ErrorLoggingServices
Imports System.ServiceModel
Imports System.Collections.Generic
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization
Imports System.Threading.Tasks
Imports System.Linq

Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService

#Region "PublicInterfaceConnected"

    ''' <summary>
    ''' Runs a cardholder card search against the EBT host after checking the session, retries
    ''' according to the host's return code, and then writes a message log unless the call is
    ''' offline. Every failure inside the retry loop becomes a result list whose first item carries
    ''' code 9999, not a fault. Only errors outside the loop (a missing session, the system
    ''' parameters, the message log) reach the outer Catch blocks. When a re-sign-on yields a new
    ''' token, the caller's security object is changed in place.
    ''' </summary>
    Public Function GetCardHoldersCards(ByVal sessionID As Guid, ByVal connectedType As Byte, ByVal incfID As Guid, ByVal householdId As String, _
                                          ByVal eWICCardNUmber As String, _
                                          ByVal searchStartDate As Date, _
                                          ByVal searchEndDate As Date, _
                                          ByVal cardStatusCode As String, _
                                          ByVal cardholderTypeCode As String, _
                                          ByVal maximumRequestedCount As Short, ByVal security As SecurityAuthorization) As EBTHostResponse(Of List(Of TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.CardholderSearchResult)) Implements IObrefenEBTHostService.GetCardHoldersCards
        Dim response As New EBTHostResponse(Of List(Of TALMEBEX.Services.ObrefenEBTHost.BusinessObjects.CardholderSearchResult))
        ' errorId stays zero until the first error is logged. From then on it holds the id
        ' returned by WriteErrorLogs, and later logs in this call reuse it.
        Dim errorId As Integer = 0
        ' This flag lets the outer Catch skip error logging when the only problem is a missing
        ' session, while still returning a fault.
        Dim sessionInvalid As Boolean = False
        Try
            ' The session check runs before any parameter read or host call. A missing session
            ' throws at once, and the Using block disposes the session service on the way out.
            Using sessionSvc As ActiveSessionService.Services.ActiveSessionService = New ActiveSessionService.Services.ActiveSessionService
                If Not sessionSvc.IsSessionExist(sessionID) Then
                    sessionInvalid = True
                    Throw New Exception("Session does not exist")
                End If
            End Using

            ' param is only passed to SaveTheMessageLog at the end; the host calls below take the
            ' raw arguments instead.
            Dim param As New CardHolderCardsEntity
            param.IncfId = incfID
            param.HouseholdId = householdId
            param.eWICCardNumber = eWICCardNUmber
            param.SearchStartDate = searchStartDate
            param.SearchEndDate = searchEndDate
            param.CardStatusCode = cardStatusCode
            param.CardHolderTypeCode = cardholderTypeCode
            param.MaximumRequestedCount = maximumRequestedCount
            param.Security = security

            ' Row 0 of the first system-parameter table holds, by column: username, password,
            ' retry count, timeout in seconds, host URL. DirectCast needs each boxed value to be
            ' exactly String, Integer or Decimal, so a column of another type, or an empty table,
            ' throws here and ends in a fault.
            Dim dt As DataTable = New ObrefenEBTHostDataUtility().GetSystemParameters().Tables(0)
            Dim EBTHostUsername As String = DirectCast(dt.Rows(0)(0), String)
            Dim EBTHostPassword As String = DirectCast(dt.Rows(0)(1), String)
            Dim EBTHostRetryCount As Integer = DirectCast(dt.Rows(0)(2), Integer)
            Dim EBTHostTimeoutPeriod As Decimal = DirectCast(dt.Rows(0)(3), Decimal)
            Dim EBTHostWebAppURL As String = DirectCast(dt.Rows(0)(4), String)
            Dim status As String = String.Empty
            ' The stored count is the number of retries after the first try, so a stored 2 gives
            ' up to three passes through the loop and a stored 0 gives one.
            EBTHostRetryCount += 1

            Dim serviceResponseCode As String
            Dim serializedResponse As String = Nothing
            ' The setting chooses between the WCF client, which takes its endpoint from its own
            ' configuration, and the SOAP proxy, which is pointed at the URL from the system
            ' parameters.
            If My.MySettings.Default.UseServiceReference Then
                ' The host client has its own security type, so each field is copied across; the
                ' token in this copy is the one a re-sign-on replaces.
                Dim misSecurity As New ObrefenMISIntrfaceService.SecurityAuthorizationObject
                With misSecurity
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
                Dim misClient As New ObrefenMISIntrfaceService.MISInterfaceClient
                ' Each pass ends in one of four ways: a success code or an unlisted code sets the
                ' count to 0 and stops; a blank code or an exception costs one try; codes 0003 and
                ' 0011 sign on again and cost one try; a Nothing reply stops at once.
                While EBTHostRetryCount > 0
                    Try
                        ' The host call runs on a task so it can be bounded by the timeout. If the
                        ' task faults before the timeout, Wait rethrows its error wrapped in an
                        ' AggregateException, which the first Catch below handles.
                        Dim searchTask = Task.Factory.StartNew(Function() misClient.GetCardHoldersCards(householdId, eWICCardNUmber, searchStartDate, searchEndDate, cardStatusCode, cardholderTypeCode, maximumRequestedCount, misSecurity))
                        ' The timeout is stored in seconds, so 2.5 becomes a wait of 2500 ms; Wait
                        ' returns early as soon as the call completes.
                        searchTask.Wait(Convert.ToInt32(EBTHostTimeoutPeriod * 1000))
                        Dim searchResult As ObrefenMISIntrfaceService.CardholderSearchResultObject()
                        If searchTask.IsCompleted Then
                            searchResult = searchTask.Result
                        Else
                            ' A call that has not finished is replaced by one placeholder item
                            ' with an empty return code, so the blank-code case below records
                            ' Timeout and spends one try.
                            Dim timeOut = New ObrefenMISIntrfaceService.CardholderSearchResultObject()
                            timeOut.FunctionReturnCode = String.Empty
                            timeOut.CardStatusDate = Nothing
                            timeOut.CardStatusDateSpecified = False
                            searchResult = New ObrefenMISIntrfaceService.CardholderSearchResultObject() {timeOut}
                            'the unfinished call is aborted, so that a retry does not run beside it
                            misClient.Abort()
                            ' An aborted WCF client cannot be used again, so a new one is built
                            ' for the next pass and for any re-sign-on.
                            misClient = New ObrefenMISIntrfaceService.MISInterfaceClient
                        End If
                        ' A Nothing array from the host leaves nothing to map; it becomes a single
                        ' 9999 item and ends the loop without a retry.
                        If searchResult IsNot Nothing Then
                            Dim result As List(Of ObrefenEBTHostBO.CardholderSearchResult) = New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                            For Each item In searchResult
                                Dim cardholderResult As New CardholderSearchResult
                                With cardholderResult
                                    .FunctionReturnCode = item.FunctionReturnCode
                                    .HouseholdID = item.HouseholdID
                                    .eWICCardNumber = item.eWICCardNumber
                                    .CardholderTypeCode = item.CardholderTypeCode
                                    .CardStatusDate = item.CardStatusDate
                                    .CardStatusDateSpecified = item.CardStatusDateSpecified
                                    .CardStatusCode = item.CardStatusCode
                                    .CardStatusReasonCode = item.CardStatusReasonCode
                                    ' On this path CardholderPerson is always created, left empty
                                    ' when the host sent no person. On the SOAP path below it
                                    ' stays unset in that case.
                                    .CardholderPerson = New HeadOfHouseholdPerson
                                    If item.CardholderPersonObject IsNot Nothing Then
                                        With .CardholderPerson
                                            .FirstName = item.CardholderPersonObject.FirstName
                                            .LastName = item.CardholderPersonObject.LastName
                                            .MiddleInitial = item.CardholderPersonObject.MiddleInitial
                                            .EmailAddress = item.CardholderPersonObject.EmailAddress
                                            .DateOfBirth = item.CardholderPersonObject.DateOfBirth
                                            .DateOfBirthSpecified = item.CardholderPersonObject.DateOfBirthSpecified
                                        End With
                                    End If

                                End With
                                result.Add(cardholderResult)
                            Next
                            searchResult = Nothing
                            ' The first item's return code decides the outcome for the whole list.
                            ' An empty array from the host makes result(0) throw, and the inner
                            ' Catch turns that into a 9999 item and one spent try.
                            serviceResponseCode = result(0).FunctionReturnCode
                            ' Select Case True takes the first Case that is True, so the blank
                            ' check must stay first: calling Equals on a Nothing code would
                            ' otherwise throw.
                            Select Case True
                                Case String.IsNullOrWhiteSpace(serviceResponseCode)
                                    response.SecurityToken = security.SecurityToken
                                    ' The mapped list is still stored, so if this was the last try
                                    ' the caller gets the items with their blank code.
                                    response.result = result
                                    status = EBTMessageDisposition.Timeout.PadRight(4)
                                    EBTHostRetryCount -= 1
                                Case serviceResponseCode.Equals("0000") OrElse _
                                    serviceResponseCode.Equals("0018")
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    status = EBTMessageDisposition.Success.PadRight(4)
                                    EBTHostRetryCount = 0
                                Case serviceResponseCode.Equals("0003") OrElse _
                                     serviceResponseCode.Equals("0011")
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    ''Re-sign on and try again
                                    status = EBTMessageDisposition.Abnormal.PadRight(4)
                                    ' The re-sign-on is not bounded by the timeout. A new token
                                    ' goes into both the client's copy and the caller's security
                                    ' object, so the next pass and the message log use it.
                                    ' response.SecurityToken was set from the old token above, so
                                    ' only a later pass puts the new token into the response. A
                                    ' blank reply leaves every token as it was.
                                    serviceResponseCode = misClient.SignOn(EBTHostUsername, EBTHostPassword)
                                    If Not String.IsNullOrWhiteSpace(serviceResponseCode) Then
                                        misSecurity.SecurityToken = serviceResponseCode
                                        security.SecurityToken = serviceResponseCode
                                    End If
                                    EBTHostRetryCount -= 1
                                ' Any other non-blank code is final: the list goes back as
                                ' received and the loop stops.
                                Case Else
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    status = EBTMessageDisposition.Abnormal.PadRight(4)
                                    EBTHostRetryCount = 0
                            End Select
                        Else
                            response.SecurityToken = security.SecurityToken
                            Dim emptyResult As New ObrefenEBTHostBO.CardholderSearchResult
                            emptyResult.FunctionReturnCode = "9999"
                            Dim emptyResultList As New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                            emptyResultList.Add(emptyResult)
                            response.result = emptyResultList
                            status = EBTMessageDisposition.Abnormal.PadRight(4)
                            EBTHostRetryCount = 0
                        End If
                    Catch ex As AggregateException
                        ' A faulted host call lands here. The pass yields a 9999 item and costs
                        ' one try, so a host that fails on every call gives one logged error per
                        ' pass and a final 9999 result.
                        response.SecurityToken = security.SecurityToken
                        Dim failed As New ObrefenEBTHostBO.CardholderSearchResult
                        failed.FunctionReturnCode = "9999"
                        Dim failedList As New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                        failedList.Add(failed)
                        response.result = failedList
                        status = EBTMessageDisposition.Abnormal.PadRight(4)
                        HandleAggregateExceptions(ex, sessionID, "Obrefen - GetCardHoldersCards", errorId)
                        EBTHostRetryCount -= 1
                    Catch ex As Exception
                        ' Other errors are logged with the running errorId and also cost one try;
                        ' these include the empty-array case and a throwing re-sign-on.
                        response.SecurityToken = security.SecurityToken
                        Dim failed As New ObrefenEBTHostBO.CardholderSearchResult
                        failed.FunctionReturnCode = "9999"
                        Dim failedList As New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                        failedList.Add(failed)
                        response.result = failedList
                        status = EBTMessageDisposition.Abnormal.PadRight(4)
                        errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - GetCardHoldersCards")
                        EBTHostRetryCount -= 1
                    End Try
                End While
                CloseHostClient(misClient)
            Else
                Dim soapSecurity As New SecurityAuthorizationObject
                With soapSecurity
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
                Dim missvc As New MISInterfaceService
                ' Only the SOAP proxy takes the host URL from the system parameters.
                missvc.Url = EBTHostWebAppURL
                While EBTHostRetryCount > 0
                    Try
                        Dim searchResult As CardholderSearchResultObject() = Nothing
                        ' Same timing scheme as on the service-reference path, but calling the
                        ' SOAP proxy on the task.
                        Dim searchTask = Task.Factory.StartNew(Function() missvc.GetCardHoldersCards(householdId, eWICCardNUmber, searchStartDate, searchEndDate, cardStatusCode, cardholderTypeCode, maximumRequestedCount, soapSecurity))
                        searchTask.Wait(Convert.ToInt32(EBTHostTimeoutPeriod * 1000))
                        If searchTask.IsCompleted Then
                            searchResult = searchTask.Result
                        Else
                            Dim timeOut = New CardholderSearchResultObject()
                            timeOut.FunctionReturnCode = String.Empty
                            timeOut.CardStatusDate = Nothing
                            timeOut.CardStatusDateSpecified = False
                            ' Same placeholder as above. Here the proxy is aborted but kept and
                            ' reused for the next pass and any re-sign-on.
                            searchResult = New CardholderSearchResultObject() {timeOut}
                            'the unfinished call is aborted, so that a retry does not run beside it
                            missvc.Abort()
                        End If

                        If searchResult IsNot Nothing Then
                            ' Only this path captures the host reply as serialized text for the
                            ' message log, a timeout placeholder included; on the other path
                            ' serializedResponse stays Nothing.
                            serializedResponse = SerializeTheResponse(Of CardholderSearchResultObject())(searchResult)
                            Dim result As List(Of ObrefenEBTHostBO.CardholderSearchResult) = New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                            For Each item In searchResult
                                Dim cardholderResult As New CardholderSearchResult
                                With cardholderResult
                                    .FunctionReturnCode = item.FunctionReturnCode
                                    .HouseholdID = item.HouseholdID
                                    .eWICCardNumber = item.eWICCardNumber
                                    .CardholderTypeCode = item.CardholderTypeCode
                                    .CardStatusDate = item.CardStatusDate
                                    .CardStatusDateSpecified = item.CardStatusDateSpecified
                                    .CardStatusCode = item.CardStatusCode
                                    .CardStatusReasonCode = item.CardStatusReasonCode
                                    ' Unlike the service-reference path, CardholderPerson is left
                                    ' unset when the host sent no person object.
                                    If item.CardholderPersonObject IsNot Nothing Then
                                        .CardholderPerson = New HeadOfHouseholdPerson
                                        With .CardholderPerson
                                            .FirstName = item.CardholderPersonObject.FirstName
                                            .LastName = item.CardholderPersonObject.LastName
                                            .MiddleInitial = item.CardholderPersonObject.MiddleInitial
                                            .EmailAddress = item.CardholderPersonObject.EmailAddress
                                            .DateOfBirth = item.CardholderPersonObject.DateOfBirth
                                            .DateOfBirthSpecified = item.CardholderPersonObject.DateOfBirthSpecified
                                        End With
                                    End If
                                End With
                                result.Add(cardholderResult)
                            Next
                            ' Same rules as on the service-reference path: first item's code,
                            ' blank checked first, then 0000 or 0018, then 0003 or 0011, then
                            ' anything else.
                            serviceResponseCode = result(0).FunctionReturnCode
                            Select Case True
                                Case String.IsNullOrWhiteSpace(serviceResponseCode)
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    status = EBTMessageDisposition.Timeout.PadRight(4)
                                    EBTHostRetryCount -= 1
                                Case serviceResponseCode.Equals("0000") OrElse _
                                    serviceResponseCode.Equals("0018")
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    status = EBTMessageDisposition.Success.PadRight(4)
                                    EBTHostRetryCount = 0
                                Case serviceResponseCode.Equals("0003") OrElse _
                                     serviceResponseCode.Equals("0011")
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    '' Resign and redo
                                    status = EBTMessageDisposition.Abnormal.PadRight(4)
                                    ' The new token replaces the token in soapSecurity and in the
                                    ' caller's object; the response gets it only on a later pass.
                                    serviceResponseCode = missvc.SignOn(EBTHostUsername, EBTHostPassword)
                                    If Not String.IsNullOrWhiteSpace(serviceResponseCode) Then
                                        soapSecurity.SecurityToken = serviceResponseCode
                                        security.SecurityToken = serviceResponseCode
                                    End If
                                    EBTHostRetryCount -= 1
                                Case Else
                                    response.SecurityToken = security.SecurityToken
                                    response.result = result
                                    status = EBTMessageDisposition.Abnormal.PadRight(4)
                                    EBTHostRetryCount = 0
                            End Select
                        Else
                            response.SecurityToken = security.SecurityToken
                            Dim emptyResult As New ObrefenEBTHostBO.CardholderSearchResult
                            emptyResult.FunctionReturnCode = "9999"
                            Dim emptyResultList As New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                            emptyResultList.Add(emptyResult)
                            response.result = emptyResultList
                            status = EBTMessageDisposition.Abnormal.PadRight(4)
                            EBTHostRetryCount = 0
                        End If
                    Catch ex As AggregateException
                        response.SecurityToken = security.SecurityToken
                        Dim failed As New ObrefenEBTHostBO.CardholderSearchResult
                        failed.FunctionReturnCode = "9999"
                        Dim failedList As New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                        failedList.Add(failed)
                        response.result = failedList
                        status = EBTMessageDisposition.Abnormal.PadRight(4)
                        ' Same handling as the AggregateException case on the other path, logged
                        ' under this path's description.
                        HandleAggregateExceptions(ex, sessionID, "Obrefen - GetCardHolderCards", errorId)
                        EBTHostRetryCount -= 1
                    Catch ex As Exception
                        response.SecurityToken = security.SecurityToken
                        Dim failed As New ObrefenEBTHostBO.CardholderSearchResult
                        failed.FunctionReturnCode = "9999"
                        Dim failedList As New List(Of ObrefenEBTHostBO.CardholderSearchResult)
                        failedList.Add(failed)
                        response.result = failedList
                        status = EBTMessageDisposition.Abnormal.PadRight(4)
                        errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - GetCardHolderCards")
                        EBTHostRetryCount -= 1
                    End Try
                End While
                CloseHostClient(missvc)
            End If
            Dim ebtHostResponseCode As String = Nothing
            ' The logged code is the first item's code from whatever the last pass left, for
            ' example 9999 after a final exception. It stays Nothing if the loop never ran.
            If response IsNot Nothing AndAlso response.result IsNot Nothing AndAlso response.result.Count > 0 Then ebtHostResponseCode = response.result(0).FunctionReturnCode

            ' Offline calls skip the message log. Every other connected type logs the request
            ' entity, the final status, this return code and the serialized reply.
            If connectedType <> ConnectedTypes.Offline Then
                SaveTheMessageLog(param, sessionID, incfID, status, ebtHostResponseCode, serializedResponse, security)
            End If


        Catch ex As EBTMessageLogException
            ' A message-log error is logged but does not become a fault; the search result is
            ' still returned, marked as described below.
            If Not sessionInvalid Then errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - GetCardHoldersCards")
            ' Signal back to the client 
            If response.result.Count > 0 Then
                ' A minus prefix tells the client that logging failed, so a code of 0000 is
                ' returned as -0000.
                response.result(0).FunctionReturnCode = "-" + response.result(0).FunctionReturnCode
            End If
        Catch ex As Exception
            ''' Write the Error Logs.
            If Not sessionInvalid Then errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - GetCardHoldersCards")
            ' Any other error reaches the client as a typed fault carrying errorId. That id is 0
            ' when the session was missing, because nothing was logged then.
            Dim fault As New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
        Return response
    End Function

#End Region

#Region "Writing The Error Logs"

    ''' <summary>
    ''' A zero errorId means nothing has been logged yet in this call, so the overload without an id
    ''' is used. After that, the returned id is passed back in so later errors use the overload that
    ''' takes it. Callers must store the return value to keep this chain.
    ''' </summary>
    Private Function WriteErrorLogs(ByVal ex As Exception, ByVal sessionId As Guid, ByVal errorId As Integer, ByVal textDescription As String) As Integer
        Dim loggingSVC As New ErrorLoggingServices.Services.ErrorLoggingService
        If errorId = 0 Then
            errorId = loggingSVC.SaveErrorLog(ex, sessionId, textDescription)
        Else
            errorId = loggingSVC.SaveErrorLog(errorId, ex, sessionId, textDescription)
        End If
        loggingSVC = Nothing
        Return errorId
    End Function

    ''' <summary>
    ''' Walks the InnerException chain recursively and logs the innermost exception first, passing
    ''' errorId along. For A wrapping B wrapping C, C is logged, then B, then A, each call receiving
    ''' the id returned by the one before.
    ''' </summary>
    Private Function WriteInnerExceptions(ByVal ex As Exception, ByVal sessionId As Guid, ByVal errorId As Integer, ByVal textDescription As String) As Integer
        If ex.InnerException IsNot Nothing Then
            errorId = WriteInnerExceptions(ex.InnerException, sessionId, errorId, textDescription)
        End If
        errorId = WriteErrorLogs(ex, sessionId, errorId, textDescription)
        Return errorId
    End Function

#End Region


#Region "EBT Host Sign Off"
    ''' <summary>
    ''' Signs the given token off at the host after a session check and returns the host's answer;
    ''' response starts as True.
    ''' </summary>
    Function SignOff(ByVal sessionID As Guid, ByVal securityToken As String) As Boolean Implements IObrefenEBTHostService.SignOff
        Dim response As Boolean = True
        Dim errorId As Integer = 0
        Try

            Using sessionSvc As ActiveSessionService.Services.ActiveSessionService = New ActiveSessionService.Services.ActiveSessionService
                If Not sessionSvc.IsSessionExist(sessionID) Then
                    Throw New Exception("Session does not exist")
                End If
            End Using

            ' The same system-parameter row is read here. The SOAP path needs only the URL, but a
            ' DirectCast failure on any column still ends in a fault.
            Dim dt As DataTable = New ObrefenEBTHostDataUtility().GetSystemParameters().Tables(0)
            Dim EBTHostUsername As String = DirectCast(dt.Rows(0)(0), String)
            Dim EBTHostPassword As String = DirectCast(dt.Rows(0)(1), String)
            Dim EBTHostRetryCount As Integer = DirectCast(dt.Rows(0)(2), Integer)
            Dim EBTHostTimeoutPeriod As Decimal = DirectCast(dt.Rows(0)(3), Decimal)
            Dim EBTHostWebAppURL As String = DirectCast(dt.Rows(0)(4), String)
            Dim SignOffSuccessful As Boolean = False

            If My.MySettings.Default.UseServiceReference Then
                Dim misClient As New ObrefenMISIntrfaceService.MISInterfaceClient
                ' This path has no inner Catch, so a host error here goes to the outer Catch and
                ' becomes a fault.
                response = misClient.SignOff(securityToken)
                CloseHostClient(misClient)
            Else
                Dim missvc As New MISInterfaceService
                missvc.Url = EBTHostWebAppURL
                Try
                    ' An error from the SOAP sign-off is only logged, not rethrown, so the method
                    ' still returns response with the value it holds at that point.
                    missvc.SignOff(securityToken, response, SignOffSuccessful)
                Catch ex As Exception
                    errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - SignOff")
                End Try
                CloseHostClient(missvc)
            End If
        Catch ex As Exception
            errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - SignOff")
            Dim fault As New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
        Return response
    End Function
#End Region

#Region "EBT Host SignOn"
    ''' <summary>
    ''' Gets a host security token after a session check and returns it as both SecurityToken and
    ''' result. When either credential argument is blank, the stored value is used instead. A blank
    ''' reply or a timeout leaves both as Nothing, and a missing session or bad parameter row
    ''' becomes a fault.
    ''' </summary>
    Function SignOn(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal userID As String, ByVal password As String) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.SignOn
        Dim responsePackage As New EBTHostResponse(Of String)
        Dim errorId As Integer = 0
        Dim sessionInvalid As Boolean = False
        Try
            Using sessionSvc As ActiveSessionService.Services.ActiveSessionService = New ActiveSessionService.Services.ActiveSessionService
                If Not sessionSvc.IsSessionExist(sessionID) Then
                    sessionInvalid = True
                    Throw New Exception("Session does not exist")
                End If
            End Using

            Dim dt = New ObrefenEBTHostDataUtility().GetSystemParameters().Tables(0)
            ' Each credential falls back on its own: a blank userID sent with a password uses the
            ' stored username together with the caller's password.
            If String.IsNullOrWhiteSpace(userID) Then
                userID = DirectCast(dt.Rows(0)(0), String)
            End If
            If String.IsNullOrWhiteSpace(password) Then
                password = DirectCast(dt.Rows(0)(1), String)
            End If
            Dim retryCount As Integer = DirectCast(dt.Rows(0)(2), Integer)
            Dim timeoutSeconds As Decimal = DirectCast(dt.Rows(0)(3), Decimal)
            Dim URL As String = DirectCast(dt.Rows(0)(4), String)
            Dim status As String = String.Empty
            ' As in the card search, the stored count means extra tries, so a stored 1 allows two
            ' attempts.
            retryCount += 1

            Dim serviceResponse As String

            If My.MySettings.Default.UseServiceReference Then
                Dim misClient As New ObrefenMISIntrfaceService.MISInterfaceClient
                While retryCount > 0
                    Try
                        Dim signOnTask = Task.Factory.StartNew(Function() misClient.SignOn(userID, password))
                        ' The sign-on wait is bounded the same way; a stored 30 gives 30000 ms.
                        signOnTask.Wait(Convert.ToInt32(timeoutSeconds * 1000))
                        If signOnTask.IsCompleted Then
                            serviceResponse = signOnTask.Result
                        Else
                            ' A timeout leaves serviceResponse as Nothing. The check below treats
                            ' that like a blank reply and ends the loop, so unlike the card
                            ' search, a timeout is not retried.
                            serviceResponse = Nothing
                            'the unfinished call is aborted, so that it does not run on after the sign-on returns
                            misClient.Abort()
                        End If


                        ' Every reply that arrives, blank or not, sets the count to 0, so only the
                        ' AggregateException path below can loop again.
                        If String.IsNullOrWhiteSpace(serviceResponse) Then
                            responsePackage.SecurityToken = Nothing
                            responsePackage.result = Nothing
                            retryCount = 0
                        Else
                            responsePackage.SecurityToken = serviceResponse
                            responsePackage.result = serviceResponse
                            retryCount = 0
                        End If
                    Catch ex As AggregateException
                        ' The return value of HandleAggregateExceptions decides the retry: True
                        ' spends one try and loops, False stops at once. responsePackage keeps
                        ' whatever earlier passes put in it.
                        Dim timedOut As Boolean = HandleAggregateExceptions(ex, sessionID, "Obrefen - SignOn", errorId)
                        If timedOut Then retryCount -= 1 Else retryCount = 0
                    Catch ex As Exception
                        ' Any other error is logged and stops the loop, and the caller gets an
                        ' empty package rather than a fault.
                        errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - SignOn")
                        retryCount = 0
                    End Try
                End While
                CloseHostClient(misClient)
            Else
                Dim missvc As New MISInterfaceService
                missvc.Url = URL
                While retryCount > 0
                    Try
                        ' Same bounded call as above, made through the SOAP proxy pointed at the
                        ' stored URL.
                        Dim signOnTask = Task.Factory.StartNew(Function() missvc.SignOn(userID, password))
                        signOnTask.Wait(Convert.ToInt32(timeoutSeconds * 1000))
                        If signOnTask.IsCompleted Then
                            serviceResponse = signOnTask.Result
                        Else
                            serviceResponse = Nothing
                            'the unfinished call is aborted, so that it does not run on after the sign-on returns
                            missvc.Abort()
                        End If

                        If String.IsNullOrWhiteSpace(serviceResponse) Then
                            responsePackage.SecurityToken = Nothing
                            responsePackage.result = Nothing
                            retryCount = 0
                        Else
                            responsePackage.SecurityToken = serviceResponse
                            responsePackage.result = serviceResponse
                            retryCount = 0
                        End If
                    Catch ex As AggregateException
                        ' Same retry decision as on the service-reference path.
                        Dim timedOut As Boolean = HandleAggregateExceptions(ex, sessionID, "Obrefen - SignOn", errorId)
                        If timedOut Then retryCount -= 1 Else retryCount = 0
                    Catch ex As Exception
                        errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - SignOn")
                        retryCount = 0
                    End Try
                End While
                CloseHostClient(missvc)
            End If
        Catch ex As Exception
            ' Write the Error Logs.
            If Not sessionInvalid Then errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - SignOn")
            ' Errors outside the loop, such as a missing session or a bad parameter row, reach the
            ' client as a typed fault carrying errorId.
            Dim fault As New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try

        Return responsePackage
    End Function
#End Region

End Class
