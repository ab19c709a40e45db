#Region " Imports "

Imports System.ServiceModel
Imports System.IO
Imports System.Xml
Imports System.Xml.XPath
Imports System.Xml.Serialization
Imports System.Runtime.Serialization
Imports TALMEBEX.ActiveSessionService.Services
Imports TALMEBEX.Disconnected.Services
Imports TALMEBEX.Services.Disconnected.BusinessObjects
Imports TALMEBEX.ErrorLoggingServices.Services
Imports System.Exception
Imports Microsoft.ServiceModel.Samples
Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports TALMEBEX.Services.Base.BusinessObjects
Imports System.Threading
Imports System.Threading.Tasks
Imports TALMEBEX.Services.ObrefenEBTHost.Datasets
#End Region

#Region " Service "

' NOTE: You can use the "Rename" command on the "Refactor" menu to change the class name "ObrefenEBTHostService" in code, svc and config file together.
Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService, IDisposable
#Region " Private Members "

    ''' <summary>
    ''' Flag for the IDisposable pattern, meant to let cleanup run only once when Dispose is called
    ''' more than once.
    ''' </summary>
    Private disposedValue As Boolean        ' To detect redundant calls

#End Region

#Region " Private Methods "
#Region " Serialization Methods "

    ''' <summary>
    ''' Reads a data-contract XML string back into T with DataContractSerializer; the root element
    ''' must match T's data contract name and namespace, or ReadObject throws a
    ''' SerializationException.
    ''' </summary>
    Private Function ExtractMessage(Of T)(ByVal xmlStr As String) As T
        Dim r As XmlReader = XmlReader.Create(New StringReader(xmlStr))
        Dim serializer As New DataContractSerializer(GetType(T))
        Return CType(serializer.ReadObject(r), T)
    End Function

    ''' <summary>
    ''' Uses XmlSerializer rather than DataContractSerializer, so the output follows XmlSerializer
    ''' rules: public read/write members only, and T needs a parameterless constructor. Because it
    ''' writes into a StringWriter, the XML declaration names utf-16.
    ''' </summary>
    Private Function SerializeTheResponse(Of T)(ByVal entity As T) As String
        Dim w As New StringWriter
        Dim xtw As XmlWriter = XmlWriter.Create(w)
        Dim serializer As New XmlSerializer(GetType(T))
        serializer.Serialize(xtw, entity)
        ' Closing the writer flushes its buffer into the StringWriter; reading the builder before
        ' this can give partial or empty XML.
        xtw.Close()

        Return w.GetStringBuilder().ToString()
    End Function
#End Region

    ''' <summary>
    ''' Adds a new response row to an existing message log and saves it. The response is attached to
    ''' the log entity, which is wrapped in a dataset entity under the session. That entity is then
    ''' loaded into a dataset that was first filled from the stored rows for the log's ID, and the
    ''' dataset is saved.
    ''' </summary>
    Private Sub SaveTheMessageLog(ByVal ebtMessageLog As EBTMessageLog, _
                                  ByVal sessionId As Guid, _
                                  ByVal dispositionCode As String, _
                                  ByVal ebtHostReturnCode As String, _
                                  ByVal security As SecurityAuthorization)

        ' Adding Response to the log
        Dim logResponse As New EBTMessageLogResponse
        With logResponse
            ' Each response gets a fresh ID and is tied to its parent log through EBTML_ID.
            ' DispositionDt carries the server's local offset, while InsertDt is recorded in UTC.
            .ID = Guid.NewGuid
            .EBTML_ID = ebtMessageLog.ID
            .ResendDt = Nothing
            .DispositionDt = DateTimeOffset.Now
            .DispositionCd = dispositionCode
            .EBTHostReturnCd = ebtHostReturnCode
            .InsertStfpID = security.StaffPersonId
            .InsertDt = DateTime.UtcNow
            .isNew = True
        End With
        ebtMessageLog.EBTMessageLogResponseList.Add(logResponse)

        Dim logDatasetEntity As New MessageLogDatasetEntity
        With logDatasetEntity
            .SessionID = sessionId
            .EBTMessageLogList.Add(ebtMessageLog)
        End With

        Dim logConvertor As New MessageLogConvertor
        Dim logDataset As MessageLogDataset
        logDataset = New MessageLogDataset

        ' The fill by log ID must come before the entity is loaded, so the dataset already holds
        ' the stored log rows when the new response goes in.
        logDataset.FillMessageLog(ebtMessageLog.ID)
        logConvertor.LoadCollectionIntoDataset(logDataset, logDatasetEntity)
        logDataset.SaveMessageLogDataset()
        ' The dataset is cleared and dropped after the save; nothing from it is handed back to the
        ' caller.
        logDataset.Clear()
        logDataset = Nothing

    End Sub
    ''' <summary>
    ''' Creates a new message log for an outgoing host message. The request parameters of type T are
    ''' serialized as the log contents, and one response row with the disposition and host return
    ''' code is attached. The pair is then saved through the same convertor and dataset path as the
    ''' other overload, but without a prior fill, since the log ID was just generated.
    ''' </summary>
    Private Sub SaveTheMessageLog(Of T)(ByVal parameters As T,
                               ByVal sessionId As Guid,
                               ByVal incFID As Guid,
                               ByVal dispositionCode As String,
                               ByVal ebtHostReturnCode As String,
                               ByVal responseXML As String,
                               ByVal security As SecurityAuthorization)

        Try

            Dim parametersXml As String

            Dim xtw As XmlWriter
            Dim w As New StringWriter
            xtw = XmlWriter.Create(w)
            ' DataContractSerializer matches ExtractMessage, so the stored contents XML can be
            ' read back with ExtractMessage(Of T) for the same T.
            Dim serializer As New DataContractSerializer(GetType(T))
            serializer.WriteObject(xtw, parameters)
            xtw.Close()

            parametersXml = w.GetStringBuilder().ToString()

            Dim ebtMessageLog As New EBTMessageLog
            With ebtMessageLog
                .ID = Guid.NewGuid
                .Incf_ID = incFID
                ' Message type and timestamp come from the caller's security block. New
                ' DateTimeOffset takes its offset from the DateTime's Kind: the local offset for
                ' Local or Unspecified, and zero for Utc.
                .EBTMessageTypeCd = security.MessageType
                .EBTMessageDt = New DateTimeOffset(security.MessageDateAndTime)
                .EBTMessageContentsXML = parametersXml
                .InsertStfpID = security.StaffPersonId
                .InsertDt = DateTime.UtcNow
                .isNew = True
            End With

            ' Adding Response to the log
            Dim logResponse As New EBTMessageLogResponse
            With logResponse
                .ID = Guid.NewGuid
                .EBTML_ID = ebtMessageLog.ID
                .ResendDt = Nothing
                .DispositionDt = DateTimeOffset.Now
                .DispositionCd = dispositionCode
                .EBTHostReturnCd = ebtHostReturnCode
                ' The response XML is stored exactly as given; AddCardHolder passes Nothing here.
                .EBTMessageResponseContentsXML = responseXML
                .InsertStfpID = security.StaffPersonId
                .InsertDt = DateTime.UtcNow
                .isNew = True
            End With

            ebtMessageLog.EBTMessageLogResponseList.Add(logResponse)

            Dim logDatasetEntity As New MessageLogDatasetEntity
            With logDatasetEntity
                .SessionID = sessionId
                .EBTMessageLogList.Add(ebtMessageLog)
            End With

            Dim logConvertor As New MessageLogConvertor
            Dim logDataset As MessageLogDataset
            logDataset = New MessageLogDataset

            logConvertor.LoadCollectionIntoDataset(logDataset, logDatasetEntity)
            logDataset.SaveMessageLogDataset()
            logDataset.Clear()
            logDataset = Nothing


        Catch ex As Exception
            ' Only ex.Message is carried into the new exception. AddCardHolder and AdjustBenefits
            ' catch this type separately, so they return a minus-prefixed result instead of a
            ' fault.
            Throw New EBTMessageLogException(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Logs the exceptions wrapped in an AggregateException and returns True if any direct inner
    ''' exception is a timeout, WCF communication or socket error. errorId is threaded ByRef through
    ''' each WriteInnerExceptions call, so the caller ends up with the ID from the last write. For
    ''' example, an aggregate holding an InvalidOperationException and a TimeoutException logs both
    ''' and returns True.
    ''' </summary>
    Private Function HandleAggregateExceptions(ByVal ex As AggregateException, ByVal sessionId As Guid, ByVal textDescription As String, ByRef errorId As Integer) As Boolean
        Dim timeOut As Boolean = False
        If ex.InnerExceptions IsNot Nothing AndAlso ex.InnerExceptions.Count > 0 Then
            For Each innerEx As Exception In ex.InnerExceptions
                ' Only direct inner exceptions are type-checked, so a TimeoutException nested one
                ' level deeper does not set the flag. EndpointNotFoundException derives from
                ' CommunicationException and so counts as a transport failure.
                If TypeOf innerEx Is TimeoutException OrElse _
                TypeOf innerEx Is CommunicationException OrElse _
                TypeOf innerEx Is System.Net.Sockets.SocketException Then

                    timeOut = True
                End If
                errorId = WriteInnerExceptions(innerEx, sessionId, errorId, textDescription)
            Next
        ElseIf ex.InnerException IsNot Nothing Then
            If TypeOf ex.InnerException Is TimeoutException OrElse _
                TypeOf ex.InnerException Is CommunicationException OrElse _
                TypeOf ex.InnerException Is System.Net.Sockets.SocketException Then
                timeOut = True
            End If
            errorId = WriteInnerExceptions(ex.InnerException, sessionId, errorId, textDescription)
        Else
            ' An aggregate with no inner exceptions at all is logged as itself.
            errorId = WriteInnerExceptions(ex, sessionId, errorId, textDescription)
        End If

        Return timeOut
    End Function

    ''' <summary>
    ''' Releases a host client once its calls are done: the WCF client's channel is closed, or
    ''' aborted when it can't close cleanly, and the ASMX proxy is disposed.
    ''' </summary>
    Private Shared Sub CloseHostClient(ByVal client As IDisposable)
        Try
            client.Dispose()
        Catch ex As Exception
            DirectCast(client, ICommunicationObject).Abort()
        End Try
    End Sub


#End Region

#Region " AddCardHolder "

    ''' <summary>
    ''' Sends a cardholder Add message for the household to the EBT host.
    ''' In disconnected mode the message is compressed and stored as a diffgram.
    ''' </summary>
    Public Function AddCardHolder(ByVal sessionID As Guid, _
                                  ByVal connectedType As Byte, _
                                  ByVal version As String, _
                                  ByVal incfID As Guid, _
                                  ByVal houseHoldID As String, _
                                  ByVal eWICCardNumber As String, _
                                  ByVal cardHolderTypeCd As String, _
                                  ByVal cardHolder As CardholderPerson, _
                                  ByVal security As SecurityAuthorization) _
                                  As EBTHostResponse(Of String) Implements IObrefenEBTHostService.AddCardHolder

        ' returnValue is rewritten on each pass of the retry loop, so its result and token reflect
        ' the last attempt.
        Dim returnValue As New EBTHostResponse(Of String)

        Dim errorId As Integer = 0
        ' Becomes True only when the active-session lookup fails, and tells both catch blocks to
        ' skip the error log for an expired session.
        Dim IsSessionTimeOut As Boolean = False

        Try

            'Validating the SessionId 
            If connectedType <> ConnectedTypes.Offline Then
                ' Every mode except Offline checks the session against the active-session store.
                ' The Using block disposes the store client even when the throw below leaves the
                ' block.
                Using activeSessionService As New ActiveSessionService.Services.ActiveSessionService
                    If Not activeSessionService.IsSessionExist(sessionID) Then
                        IsSessionTimeOut = True
                        ' This plain Exception reaches the last catch and is returned to the
                        ' client as a FaultException.
                        Throw New Exception("Session does not exist")
                    End If
                End Using
            Else
                ' Offline mode accepts only the session ID configured in settings. A mismatch also
                ' becomes a fault, but it is logged, because IsSessionTimeOut stays False.
                If Not sessionID.Equals(My.Settings.DisconnectedSessionID) Then
                    Throw New Exception("Session does not exist")
                End If
            End If
            'End of code for validating session Id

            'Begin logging EBTMessageLog table
            'Code change for Streamlining Synchronization process

            Dim cardHolderAdd As CardHolderAddEntity
            ' Captures the whole request as one entity, so it can be compressed for the diffgram
            ' and serialized into the message log.
            cardHolderAdd = New CardHolderAddEntity

            With cardHolderAdd
                .IncfId = incfID
                .HouseholdId = houseHoldID
                .eWICCardNumber = eWICCardNumber
                .CardHolderTypeCd = cardHolderTypeCd
                .CardHolder = cardHolder
                .Security = security
            End With

            Dim binaryMsg As Byte() = Nothing
            ' Compression happens only when connectedType is Online; otherwise binaryMsg stays
            ' Nothing. binaryMsg is read only by the diffgram save further down, which also runs
            ' only for Online.
            If connectedType = ConnectedTypes.Online Then
                Using zipCompression As New GZipCompression(Of CardHolderAddEntity)
                    binaryMsg = zipCompression.Compress(cardHolderAdd)
                End Using
            End If
            'End of code for logging EBTMessageLog table

            'run this code for online and standalone modes only
            If connectedType <> ConnectedTypes.Online Then

                ' The host is called for every mode except Online. The settings are read from the
                ' first row of the system parameters table by column position: username, password,
                ' retry count, timeout in seconds and MIS URL. An empty table throws, and
                ' DirectCast needs the exact stored types (String, String, Integer, Decimal,
                ' String) or it throws InvalidCastException into the fault path.
                Dim dtSystemParams = (New ObrefenEBTHostDataUtility).GetSystemParameters.Tables(0)

                Dim username As String = DirectCast(dtSystemParams.Rows(0)(0), String)
                Dim password As String = DirectCast(dtSystemParams.Rows(0)(1), String)
                Dim noOfTries As Integer = DirectCast(dtSystemParams.Rows(0)(2), Integer)
                Dim defaultTimeout As Decimal = DirectCast(dtSystemParams.Rows(0)(3), Decimal)
                Dim MISURL As String = DirectCast(dtSystemParams.Rows(0)(4), String)

                Dim ebtHostReturnCode As String
                ' Holds the disposition code written to the message log; it stays empty only if
                ' the loop body never runs.
                Dim returnCode As String = String.Empty


                ' The stored count is treated as retries after the first attempt, so a stored 2
                ' allows up to 3 calls. Each pass of the loop either decrements the counter or
                ' sets it to zero.
                noOfTries = noOfTries + 1

                ' The setting chooses between the WCF service-reference client and the web-service
                ' proxy in the Else branch; both branches follow the same retry and return-code
                ' rules.
                If My.Settings.UseServiceReference Then

                    Dim client As ObrefenMISIntrfaceService.MISInterfaceClient
                    Dim misTask As Task(Of String)

                    ' The cardholder and security data are copied field by field into the proxy's
                    ' own types before any call is made.
                    Dim cardholderPersonObject As New ObrefenMISIntrfaceService.CardholderPersonObject

                    With cardholderPersonObject
                        .FirstName = cardHolder.FirstName
                        .LastName = cardHolder.LastName
                        .MiddleInitial = cardHolder.MiddleInitial
                        .EmailAddress = cardHolder.EmailAddress
                        .DateOfBirth = cardHolder.DateOfBirth
                    End With
                    Dim securityAuthorizationObject As New ObrefenMISIntrfaceService.SecurityAuthorizationObject

                    With securityAuthorizationObject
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

                    ' One client is reused across attempts and replaced only after a call that did
                    ' not finish in time.
                    client = New ObrefenMISIntrfaceService.MISInterfaceClient

                    While noOfTries > 0

                        Try

                            ' The call runs on a task so the wait below can bound it. The lambda
                            ' captures the client variable, so after a replacement the next
                            ' attempt calls the new instance.
                            misTask = Task.Factory.StartNew(Of String)(Function() client.AddCardHolder(houseHoldID, eWICCardNumber, cardHolderTypeCd, cardholderPersonObject, securityAuthorizationObject))

                            ' Waits up to defaultTimeout seconds, converted to milliseconds: 30.5
                            ' gives 30500. CInt rounds halves to even. If the task faulted, Wait
                            ' rethrows its failure as an AggregateException, which the first catch
                            ' below handles.
                            misTask.Wait(CInt(defaultTimeout * 1000D))

                            If misTask.IsCompleted Then
                                ebtHostReturnCode = misTask.Result
                            Else
                                ' An empty code is what the first Case treats as a timeout.
                                ebtHostReturnCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                client.Abort()
                                ' A fresh client replaces the aborted one, because an aborted WCF
                                ' channel cannot be used again.
                                client = New ObrefenMISIntrfaceService.MISInterfaceClient()
                            End If

                            ' Select Case True takes the first matching Case, and the empty check
                            ' must stay first because a Nothing code would make the Equals calls
                            ' throw. The outcomes are: empty gives Timeout and a retry; 0000 or
                            ' 0018 gives Success and stops; 0003 or 0011 gives a fresh sign-on and
                            ' a retry; any other code gives Abnormal and stops. PadRight(4) widens
                            ' the disposition to four characters.
                            Select Case True
                                Case String.IsNullOrWhiteSpace(ebtHostReturnCode)
                                    returnValue.SecurityToken = security.SecurityToken

                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Timeout.PadRight(4)

                                    noOfTries -= 1

                                Case ebtHostReturnCode.Equals("0000") OrElse ebtHostReturnCode.Equals("0018")
                                    returnValue.SecurityToken = security.SecurityToken

                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Success.PadRight(4)

                                    noOfTries = 0
                                Case ebtHostReturnCode.Equals("0003") OrElse ebtHostReturnCode.Equals("0011")

                                    returnValue.SecurityToken = security.SecurityToken


                                    returnValue.result = ebtHostReturnCode

                                    ' The sign-on call that follows is made directly, not through
                                    ' a timed task, so defaultTimeout does not bound it. If it
                                    ' throws, the general catch counts that as a used try.
                                    returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                                    'logon again and try executing the procedure.
                                    ebtHostReturnCode = client.SignOn(username, password)

                                    'in case security token is returned
                                    If Not String.IsNullOrWhiteSpace(ebtHostReturnCode) Then
                                        ' A non-empty sign-on result is taken as the new token. It
                                        ' goes into the proxy's security object for the next
                                        ' attempt and into the caller's SecurityAuthorization,
                                        ' which each later Case copies into returnValue.
                                        securityAuthorizationObject.SecurityToken = ebtHostReturnCode
                                        'saving security token to the calling application
                                        security.SecurityToken = ebtHostReturnCode
                                    End If

                                    noOfTries -= 1


                                Case Else

                                    returnValue.SecurityToken = security.SecurityToken


                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                                    noOfTries = 0

                            End Select

                        Catch ex As AggregateException
                            ' A faulted host call ends up here. The result becomes 9999 with an
                            ' Abnormal disposition, the inner errors are logged, and one try is
                            ' used.
                            returnValue.SecurityToken = security.SecurityToken
                            returnValue.result = "9999"

                            returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                            ' errorId is passed ByRef, so the ID written here carries into later
                            ' error logs and into the fault's error ID.
                            HandleAggregateExceptions(ex, sessionID, "Obrefen - AddCardHolder", errorId)

                            noOfTries -= 1

                        Catch ex As Exception

                            returnValue.SecurityToken = security.SecurityToken
                            ' Any other failure, such as a throwing SignOn or a Result read that
                            ' fails, is handled the same way but logged through WriteErrorLogs.
                            returnValue.result = "9999"

                            returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                            'Begin logging - Write the inner exceptions to system exceptions table
                            errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - AddCardHolder")


                            noOfTries -= 1
                            'end logging

                        End Try
                    End While
                    ' The client is released once, after the loop ends, whatever the outcome.
                    CloseHostClient(client)

                Else
                    ' Same retry flow, using the web-service proxy; its endpoint is set from the
                    ' MIS URL system parameter.
                    Dim ws As MISInterfaceService
                    Dim misTask As Task(Of String)

                    Dim cardholderPersonObject As New CardholderPersonObject

                    With cardholderPersonObject
                        .FirstName = cardHolder.FirstName
                        .LastName = cardHolder.LastName
                        .MiddleInitial = cardHolder.MiddleInitial
                        .EmailAddress = cardHolder.EmailAddress
                        .DateOfBirth = cardHolder.DateOfBirth
                    End With
                    Dim securityAuthorizationObject As New SecurityAuthorizationObject

                    With securityAuthorizationObject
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

                    ws = New MISInterfaceService

                    ws.Url = MISURL

                    While noOfTries > 0

                        Try

                            ' Unlike the WCF branch, the same proxy object is kept after an Abort
                            ' and used for the next attempt.
                            misTask = Task.Factory.StartNew(Of String)(Function() ws.AddCardHolder(houseHoldID, eWICCardNumber, cardHolderTypeCd, cardholderPersonObject, securityAuthorizationObject))
                            misTask.Wait(CInt(defaultTimeout * 1000D))

                            If misTask.IsCompleted Then
                                ebtHostReturnCode = misTask.Result
                            Else
                                ebtHostReturnCode = String.Empty
                                'the unfinished call is aborted, so that a retry does not run beside it
                                ws.Abort()
                            End If

                            Select Case True
                                Case String.IsNullOrWhiteSpace(ebtHostReturnCode)
                                    returnValue.SecurityToken = security.SecurityToken

                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Timeout.PadRight(4)

                                    noOfTries -= 1

                                Case ebtHostReturnCode.Equals("0000") OrElse ebtHostReturnCode.Equals("0018")
                                    returnValue.SecurityToken = security.SecurityToken

                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Success.PadRight(4)

                                    noOfTries = 0
                                Case ebtHostReturnCode.Equals("0003") OrElse ebtHostReturnCode.Equals("0011")

                                    returnValue.SecurityToken = security.SecurityToken


                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                                    'logon again and try executing the procedure.
                                    ebtHostReturnCode = ws.SignOn(username, password)

                                    'in case security token is returned
                                    If Not String.IsNullOrWhiteSpace(ebtHostReturnCode) Then
                                        securityAuthorizationObject.SecurityToken = ebtHostReturnCode
                                        'saving security token to the calling application
                                        security.SecurityToken = ebtHostReturnCode
                                    End If

                                    noOfTries -= 1


                                Case Else

                                    returnValue.SecurityToken = security.SecurityToken


                                    returnValue.result = ebtHostReturnCode

                                    returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                                    noOfTries = 0

                            End Select

                        Catch ex As AggregateException
                            returnValue.SecurityToken = security.SecurityToken
                            returnValue.result = "9999"

                            returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                            HandleAggregateExceptions(ex, sessionID, "Obrefen - AddCardHolder", errorId)

                            noOfTries -= 1

                        Catch ex As Exception

                            returnValue.SecurityToken = security.SecurityToken
                            returnValue.result = "9999"

                            returnCode = EBTMessageDisposition.Abnormal.PadRight(4)

                            'Begin logging - Write the inner exceptions to system exceptions table
                            errorId = WriteErrorLogs(ex, sessionID, errorId, "Obrefen - AddCardHolder")


                            noOfTries -= 1
                            'end logging

                        End Try
                    End While
                    ' The proxy is released after the loop, as in the WCF branch.
                    CloseHostClient(ws)
                End If

                ' The log is written in every mode except Offline, so within this block only modes
                ' other than Online and Offline are logged. The host result is stored as
                ' EBTHostReturnCd and no response XML is kept. A save failure surfaces as
                ' EBTMessageLogException.
                If connectedType <> ConnectedTypes.Offline Then
                    SaveTheMessageLog(cardHolderAdd, _
                                      sessionID, _
                                      incfID, _
                                      returnCode, _
                                      returnValue.result, _
                                      Nothing, _
                                      security)
                End If

                'End logging

            Else
                ' In Online mode the host is not called: the result is empty and the caller's
                ' token is echoed back.
                returnValue.SecurityToken = security.SecurityToken

                returnValue.result = String.Empty
            End If
            'end of code to execute only online and standalone modes

            If connectedType = ConnectedTypes.Online Then
                'diffgram logging

                Using diffgramService As New DisconnectedDiffgramService
                    ' Online requests are saved as a compressed diffgram named AddCardHolder,
                    ' tagged with the caller's dataset version; binaryMsg was built at the top
                    ' only for this mode.
                    Dim diffgramDataset As New DisconnectedDiffgramDatasetEntity
                    Dim diffgram As New LaptopDiffgram
                    With diffgram
                        .ID = Guid.NewGuid
                        .DatasetNm = "AddCardHolder"
                        .DatasetVersion = version
                        .Diffgram = binaryMsg
                        .InsertDt = DateTime.UtcNow
                        .UpdateDt = DateTime.UtcNow
                        .isNew = True
                    End With

                    diffgramDataset.LaptopDiffgramList.Add(diffgram)

                    diffgramService.SaveDiffgrams(diffgramDataset)
                End Using

            End If


            'Code below returns back the return value to GridView Page
        Catch ex As EBTMessageLogException
            ' The message-log save runs after the host call, so the host result is kept but
            ' prefixed with a minus sign, and no fault is raised. For example, 0000 becomes -0000,
            ' and an empty result becomes just "-".
            If Not IsSessionTimeOut Then
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - AddCardHolder")
            End If

            returnValue.result = "-" & returnValue.result

        Catch ex As Exception
            ' Everything else, including a missing session, is returned to the client as a typed
            ' FaultException that carries the error ID. It is logged first unless the session had
            ' expired.
            If Not IsSessionTimeOut Then
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - AddCardHolder")
            End If
            'ErrorLogging end
            Dim returnEx As New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEXServiceException)(returnEx, New FaultReason(returnEx.Message), New FaultCode("Service"))
        End Try

        Return returnValue

    End Function

#End Region

#Region " AdjustBenefits "

    ''' <summary>
    ''' Checks the session the same way as AddCardHolder, then hands all host work to AdjustBenefit
    ''' and passes its response through unchanged.
    ''' </summary>
    Public Function AdjustBenefits(ByVal sessionID As Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal monthlyFoodBenefit As MonthlyFoodBenefit, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.AdjustBenefits

        Dim returnValue As New EBTHostResponse(Of String)

        Dim errorId As Integer = 0
        Dim IsSessionTimeOut As Boolean = False
        Try

            'Validating the SessionId 
            If connectedType <> ConnectedTypes.Offline Then
                Using activeSessionService As New ActiveSessionService.Services.ActiveSessionService
                    If Not activeSessionService.IsSessionExist(sessionID) Then
                        IsSessionTimeOut = True
                        Throw New Exception("Session does not exist")
                    End If
                End Using
            Else
                If Not sessionID.Equals(My.Settings.DisconnectedSessionID) Then
                    Throw New Exception("Session does not exist")
                End If
            End If
            'End of code for validating session Id


            returnValue = AdjustBenefit(sessionID, connectedType, version, incfID, monthlyFoodBenefit, security)

            'Code below returns back the return value to GridView Page
        Catch ex As EBTMessageLogException
            If Not IsSessionTimeOut Then
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - AdjustBenefits")
            End If

            ' If AdjustBenefit throws, the assignment to returnValue never happens, so result is
            ' still Nothing from the new response and becomes just "-".
            returnValue.result = "-" & returnValue.result

        Catch ex As Exception

            If Not IsSessionTimeOut Then
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - AdjustBenefits")
            End If

            Dim returnEx As New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEXServiceException)(returnEx, New FaultReason(returnEx.Message), New FaultCode("Service"))
        End Try

        Return returnValue
    End Function

    ''' <summary>
    ''' Runs AdjustBenefit once per benefit, in list order, passing the same security object to each
    ''' call. An empty list returns a response with no result and no token. A Nothing list throws in
    ''' the For Each and becomes a fault.
    ''' </summary>
    Public Function AdjustBenefits(ByVal sessionID As Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal monthlyFoodBenefits As List(Of MonthlyFoodBenefit), ByVal security As SecurityAuthorization) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.AdjustBenefits

        Dim returnValue As New EBTHostResponse(Of String)

        Dim errorId As Integer = 0
        Dim IsSessionTimeOut As Boolean = False

        Try

            'Validating the SessionId 
            If connectedType <> ConnectedTypes.Offline Then
                Using activeSessionService As New ActiveSessionService.Services.ActiveSessionService
                    If Not activeSessionService.IsSessionExist(sessionID) Then
                        IsSessionTimeOut = True
                        Throw New Exception("Session does not exist")
                    End If
                End Using
            Else
                If Not sessionID.Equals(My.Settings.DisconnectedSessionID) Then
                    Throw New Exception("Session does not exist")
                End If
            End If
            'End of code for validating session Id

            For Each monthlyFoodBenefit As MonthlyFoodBenefit In monthlyFoodBenefits
                ' For example, per-benefit results of 0000, 0042 and 0000 give a final result of
                ' 0042. A Nothing result can only appear before the first pass, so the test lets
                ' the first benefit's result through.
                Dim benefitValue As EBTHostResponse(Of String) = AdjustBenefit(sessionID, connectedType, version, incfID, monthlyFoodBenefit, security)
                'the first failed benefit's result is kept, so a later success does not hide it
                If returnValue.result Is Nothing OrElse returnValue.result.Equals("0000") OrElse returnValue.result.Equals("0018") Then returnValue.result = benefitValue.result
                ' The token follows each call, so the response carries the token from the last
                ' benefit processed.
                returnValue.SecurityToken = benefitValue.SecurityToken
            Next

            'Code below returns back the return value to GridView Page
        Catch ex As EBTMessageLogException
            If Not IsSessionTimeOut Then
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - AdjustBenefits")
            End If
            ' Adjustments made on earlier passes stay in effect; the combined result so far is
            ' returned with a minus prefix, so 0000 becomes -0000.
            returnValue.result = "-" & returnValue.result

            'Code below returns back the return value to GridView Page
        Catch ex As Exception
            If Not IsSessionTimeOut Then
                ' A failure partway through the list stops the loop, so the benefits after it are
                ' never sent to AdjustBenefit.
                errorId = WriteErrorLogs(ex, sessionID, errorId, "WCF Services - Adjustbenefits")
            End If
            Dim returnEx As New TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEXServiceException)(returnEx, New FaultReason(returnEx.Message), New FaultCode("Service"))
        End Try

        Return returnValue
    End Function
#End Region


End Class
#End Region
