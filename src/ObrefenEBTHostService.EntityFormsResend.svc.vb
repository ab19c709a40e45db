' Resends EBT host messages that were logged earlier, and exposes the entity-based service
' operations that the resend reuses. Each entity overload unpacks its entity into the field-based
' overload of the same name. On any exception, it logs the error through WriteErrorLogs and
' rethrows it as a FaultException that carries a TALMEBEXServiceException with the logged error
' ID. The two ResendMessages methods work in the same order: they read rows through
' MessageLogDataset, convert them with MessageLogConvertor, rebuild each row's entity from its XML
' with ExtractMessage, and send it through the matching operation. They then classify the host's
' return code with HandleResponse and record it with SaveTheMessageLog, and both accept only the
' configured disconnected session.
Imports System.Data.SqlClient
Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost.Datasets
Imports ObrefenEBTHostBO = TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports EDelivery = TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports System.IO.Compression
Imports TALMEBEX.Services.Disconnected.BusinessObjects
Imports System.ServiceModel

''' <summary>
''' This service implmentation transmits the benefit and emergency benefit messages to ebt host. 
''' </summary>
''' <remarks></remarks>
Partial Public Class ObrefenEBTHostService
    Implements IObrefenEBTHostService, IDisposable

    ''' <summary>
    ''' Exception type nested in the service class; its three constructors only forward to the
    ''' matching Exception constructors.
    ''' </summary>
    Public Class EBTMessageLogException
        Inherits Exception

        Public Sub New()
        End Sub

        Public Sub New(ByVal message As String)
            MyBase.New(message)
        End Sub

        Public Sub New(ByVal message As String, ByVal inner As Exception)
            MyBase.New(message, inner)
        End Sub

    End Class

#Region "IObrefenEBTHostService Members"

#Region "Benefit Add / EBA"

    ''' <summary>
    ''' Sends a benefit adjustment built from the entity's IncfId, MonthlyFoodBenefit and Security,
    ''' then marks the resend for the entity's card under type code "2000". The connectedType
    ''' argument is passed through unchanged.
    ''' </summary>
    Public Function AdjustBenefits(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal adjustBenefitEntity As BenefitEntity) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.AdjustBenefits
        Dim returnResponse As EBTHostResponse(Of String)
        Dim errorID As Integer

        Try
            returnResponse = AdjustBenefits(sessionID, connectedType, Nothing, adjustBenefitEntity.IncfId, adjustBenefitEntity.MonthlyFoodBenefit, adjustBenefitEntity.Security)
            ' Runs only after the host call returns; if the call throws, the card is not marked
            ' and the Catch below produces the fault.
            Dim benUtility As New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility
            '2000	Benefit Adjustment
            benUtility.UpdateAfterResend("2000", adjustBenefitEntity.MonthlyFoodBenefit.eWICCardNumber)
        Catch ex As Exception
            ' errorID is still 0 when passed in; the ID that WriteErrorLogs returns is the one
            ' placed in the fault.
            errorID = WriteErrorLogs(ex, sessionID, errorID, "WCF Services - AdjustBenefits")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorID, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            ' The typed fault lets WCF clients receive the error ID, message and stack trace as
            ' fault detail; its reason is the exception message and its code is "Service".
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
        ' Reached only on success, because the Catch always throws.
        Return returnResponse
    End Function

    ''' <summary>
    ''' Unpacks the entity's IncfId, Household and Security into the field-based CreateEBA and
    ''' returns its response unchanged.
    ''' </summary>
    Public Function CreateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal ebaEntity As EBAEntity) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.CreateEBA
        Dim errorID As Integer

        Try
            Return CreateEBA(sessionID, connectedType, Nothing, ebaEntity.IncfId, ebaEntity.Household, ebaEntity.Security)
        Catch ex As Exception
            ' Same logging and fault conversion as AdjustBenefits; the log entry is tagged "WCF
            ' Services - CreateEBA".
            errorID = WriteErrorLogs(ex, sessionID, errorID, "WCF Services - CreateEBA")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorID, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
    End Function

    ''' <summary>
    ''' Unpacks the entity's IncfId, Household and Security into the field-based UpdateEBA and
    ''' returns its response unchanged.
    ''' </summary>
    Public Function UpdateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal ebaentity As EBAEntity) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.UpdateEBA
        Dim errorID As Integer

        Try
            Return UpdateEBA(sessionID, connectedType, Nothing, ebaentity.IncfId, ebaentity.Household, ebaentity.Security)
        Catch ex As Exception
            errorID = WriteErrorLogs(ex, sessionID, errorID, "WCF Services - UpdateEBA")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorID, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
    End Function

#End Region

#Region "Card Ops"

    ''' <summary>
    ''' Passes the entity's IncfId, HouseholdId, card number and Security to the field-based
    ''' UnlockPIN; unlike the overloads around it, no Nothing argument is passed.
    ''' </summary>
    Public Function UnlockPIN(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal unlockPinEntity As UnlockPinEntity) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.UnlockPIN
        Dim errorID As Integer

        Try
            Return UnlockPIN(sessionID, connectedType, unlockPinEntity.IncfId, unlockPinEntity.HouseholdId, unlockPinEntity.eWICCardNumber, unlockPinEntity.Security)
        Catch ex As Exception
            errorID = WriteErrorLogs(ex, sessionID, errorID, "WCF Services - UnlockPIN")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorID, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
    End Function

    ''' <summary>
    ''' Sends a card holder update from the entity's fields, then marks the resend for the card
    ''' under type code "1400".
    ''' </summary>
    Public Function UpdateCardHolder(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal cardHolderEntity As CardHolderUpdateEntity) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.UpdateCardHolder
        Dim returnResponse As EBTHostResponse(Of String)
        Dim errorID As Integer

        Try
            ' The connectedType argument is not passed on; this call always uses
            ' ConnectedTypes.Offline.
            returnResponse = UpdateCardHolder(sessionID, ConnectedTypes.Offline, Nothing, cardHolderEntity.IncfId, cardHolderEntity.HouseholdId, cardHolderEntity.eWICCardNumber, cardHolderEntity.CardStatusCode, cardHolderEntity.CardStatusReasonCode, cardHolderEntity.CardStatusDate, cardHolderEntity.ReplacementWICCardNumber, cardHolderEntity.CardHolderTypeCode, cardHolderEntity.CardHolder, cardHolderEntity.Security)
            Dim benUtility As New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility
            benUtility.UpdateAfterResend("1400", cardHolderEntity.eWICCardNumber)
        Catch ex As Exception
            errorID = WriteErrorLogs(ex, sessionID, errorID, "WCF Services - UpdateCardHolder")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorID, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
        Return returnResponse
    End Function

#End Region

#End Region

#Region "Private Methods"

    ''' <summary>
    ''' Maps a host return code to a disposition and reports whether the caller's loop must stop.
    ''' Both ByRef outputs receive the disposition padded to four characters and the raw response.
    ''' Only a null or blank response returns True.
    ''' </summary>
    Private Function HandleResponse(ByVal response As String, ByRef dispositionCode As String, ByRef returnCode As String) As Boolean

        Dim endloop As Boolean = False

        ' Select Case True takes the first matching case, so the blank check runs before
        ' response.Equals, which would fail on Nothing.
        Select Case True
            'Failed
            Case String.IsNullOrWhiteSpace(response)
                endloop = True
                ' A missing response is treated as a timeout, and it is the only case that ends
                ' the caller's loop.
                dispositionCode = EBTMessageDisposition.Timeout.PadRight(4) '"NULL response from server"
                returnCode = response
            ' "0000" and "0018" both count as success, so "0018" after its leading "-" is stripped
            ' becomes "S" padded to four characters.
            Case response.Equals("0000") OrElse response.Equals("0018")
                dispositionCode = EBTMessageDisposition.Success.PadRight(4) '"Successful"
                returnCode = response
            Case Else
                ' Any other non-blank code, for example "0101", is recorded as Abnormal, but
                ' processing continues with the next message.
                dispositionCode = EBTMessageDisposition.Abnormal.PadRight(4) '"Application"
                returnCode = response
        End Select

        Return endloop
    End Function

    ''' <summary>
    ''' Resends the logged messages of one income family and handles only type "2000" rows; rows of
    ''' other types are neither sent nor saved. The return value shows the outcome of the last
    ''' message handled: 1000 for success, 1001 for failure and 1002 when no rows are found.
    ''' </summary>
    Public Function ResendMessages(ByVal sessionId As System.Guid, ByVal incomeFamilyId As System.Guid) As Long Implements IObrefenEBTHostService.ResendMessages
        Dim retVal As Long = 0
        Dim errorId As Integer = 0

        Dim loopEnd As Boolean

        Try

            ' Only the disconnected session of the settings, which the reprocess (type 4) calls below
            ' require, is accepted. Any other ID raises an exception, which the Catch below turns into a
            ' service fault.
            If Not sessionId.Equals(My.Settings.DisconnectedSessionID) Then
                Throw New Exception("Session does not exist")
            End If
            Dim msgLogDataset As New TALMEBEX.Services.ObrefenEBTHost.Datasets.MessageLogDataset
            ' Fills the dataset with the family's rows selected for resending; the converter then
            ' exposes them as EBTMessageLogList.
            msgLogDataset.GetEUMessagesToResend(incomeFamilyId)
            Dim msgLogEntity As MessageLogDatasetEntity
            Dim msgConvertor As New MessageLogConvertor
            msgLogEntity = msgConvertor.LoadDatasetIntoCollection(msgLogDataset)

            If Not (msgLogEntity.EBTMessageLogList Is Nothing) AndAlso msgLogEntity.EBTMessageLogList.Count > 0 Then
#Region "If etms lookup messages are found in the messageLog table"
                For Each log As EBTMessageLog In msgLogEntity.EBTMessageLogList
                    Dim messageContents As String = log.EBTMessageContentsXML
                    Dim dispositionCode As String = String.Empty
                    Dim ReturnCode As String = String.Empty
                    ' The type code is trimmed, so a padded code such as "2000 " still matches the
                    ' case labels.
                    Dim messageType = log.EBTMessageTypeCd.Trim()


                    Select Case messageType
                        Case "2000" 'benefit Adjustment
                            ' Rebuilds the original request entity from the XML stored with the
                            ' log row.
                            Dim adjustBenefit As BenefitEntity = Me.ExtractMessage(Of BenefitEntity)(messageContents)
                            Dim retResponse As EBTHostResponse(Of String) = AdjustBenefits(sessionId, ConnectedTypes.Offline, adjustBenefit)
                            ' Strips a single leading "-" from the host result, so "-0018" becomes
                            ' "0018" before classification. A lone "-" is kept, because the length
                            ' must exceed one.
                            If Not String.IsNullOrWhiteSpace(retResponse.result) AndAlso retResponse.result.Trim.Substring(0, 1) = "-" AndAlso retResponse.result.Length > 1 Then
                                retResponse.result = retResponse.result.Substring(1)
                            End If
                            ' HandleResponse fills dispositionCode and ReturnCode for this row,
                            ' and its return value decides the Exit For below.
                            loopEnd = HandleResponse(retResponse.result, dispositionCode, ReturnCode)
                            ' The outcome is saved before the loop can exit, so a message that
                            ' timed out is still recorded.
                            SaveTheMessageLog(log, sessionId, dispositionCode, ReturnCode, adjustBenefit.Security)
                            ' retVal is overwritten for each row, so only the last handled message
                            ' determines the result.
                            If "0000".Equals(retResponse.result) OrElse "0018".Equals(retResponse.result) Then
                                'Successful "0000" and Success"0018"
                                retVal = 1000
                            Else
                                retVal = 1001
                            End If
                            ' A blank host response stops the loop after its row is saved, leaving
                            ' retVal at 1001 and any later rows unsent.
                            If loopEnd Then Exit For
                    End Select
                Next
#End Region
            Else
                ' Covers both a null list and an empty one.
                retVal = 1002
            End If

        Catch ex As Exception
            errorId = WriteErrorLogs(ex, sessionId, errorId, "WCF Services - ResendMessagesForEU")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' Resends every row selected for resending across all families, in date order within each
    ''' family. Returns a Long with the number of messages to resend in the high 32 bits and the
    ''' number of successes in the low 32 bits. Any exception, including a fault from an inner
    ''' operation, stops the whole run; rows saved before that point stay saved.
    ''' </summary>
    Public Function ResendMessages(ByVal sessionId As System.Guid) As Long Implements IObrefenEBTHostService.ResendMessages
        Dim retVal As Long = 0
        Dim messagesToResend As Integer = 0
        Dim messagesSucceeded As Integer = 0
        Dim errorId As Integer = 0

        Dim loopEnd As Boolean


        Try

            ' Only the disconnected session of the settings, which the reprocess (type 4) calls below
            ' require, is accepted. Any other ID is returned to the caller as a service fault.
            If Not sessionId.Equals(My.Settings.DisconnectedSessionID) Then
                Throw New Exception("Session does not exist")
            End If

            Dim msgLogDataset As New TALMEBEX.Services.ObrefenEBTHost.Datasets.MessageLogDataset
            ' Loads the rows selected for resending, with no family filter.
            msgLogDataset.GetMessagesToResend()
            Dim msgLogEntity As MessageLogDatasetEntity
            Dim msgConvertor As New MessageLogConvertor
            msgLogEntity = msgConvertor.LoadDatasetIntoCollection(msgLogDataset)


            ' Collects each income family ID once, so the families are processed one after
            ' another.
            Dim familyIds = From log In msgLogEntity.EBTMessageLogList
                              Select log.Incf_ID Distinct
            If familyIds IsNot Nothing AndAlso familyIds.Count > 0 Then
                For Each familyId In familyIds

                    ' Orders one family's messages by EBTMessageDt, so they are sent to the host
                    ' in the order in which they were logged.
                    Dim sortedlogs = From log In msgLogEntity.EBTMessageLogList
                                    Where log.Incf_ID = familyId
                                    Order By log.EBTMessageDt
                                    Select log
                    If sortedlogs IsNot Nothing AndAlso sortedlogs.Count > 0 Then
#Region "If etms lookup messages are found in the messageLog table"
                        ' All of the family's rows are counted, including rows of unlisted types
                        ' and rows skipped after an Exit For.
                        messagesToResend += sortedlogs.Count
                        For Each log In sortedlogs
                            Dim messageContents As String = log.EBTMessageContentsXML
                            Dim dispositionCode As String = String.Empty
                            Dim ReturnCode As String = String.Empty
                            Dim messageType = log.EBTMessageTypeCd.Trim()
                            Select Case messageType
                                Case "1000" 'Create EBA
                                    Dim createEBA As EBAEntity = Me.ExtractMessage(Of EBAEntity)(messageContents)
                                    ' The type "1000" row is sent through the entity CreateEBA
                                    ' defined above; if that throws, the resulting fault escapes
                                    ' to the Catch of this method.
                                    Dim retResponse As EBTHostResponse(Of String) = Me.CreateEBA(sessionId, ConnectedTypes.Offline, createEBA)
                                    If Not String.IsNullOrWhiteSpace(retResponse.result) AndAlso retResponse.result.Trim.Substring(0, 1) = "-" AndAlso retResponse.result.Length > 1 Then
                                        retResponse.result = retResponse.result.Substring(1)
                                    End If
                                    loopEnd = HandleResponse(retResponse.result, dispositionCode, ReturnCode)
                                    SaveTheMessageLog(log, sessionId, dispositionCode, ReturnCode, createEBA.Security)
                                    ' Exit For leaves only the inner loop over this family's rows,
                                    ' so a timeout skips the family's later messages and the next
                                    ' family still runs.
                                    If loopEnd Then Exit For
                                Case "1100" 'Update EBA
                                    Dim updateEBA As EBAEntity = Me.ExtractMessage(Of EBAEntity)(messageContents)
                                    Dim retResponse As EBTHostResponse(Of String) = Me.UpdateEBA(sessionId, ConnectedTypes.Offline, updateEBA)
                                    If Not String.IsNullOrWhiteSpace(retResponse.result) AndAlso retResponse.result.Trim.Substring(0, 1) = "-" AndAlso retResponse.result.Length > 1 Then
                                        retResponse.result = retResponse.result.Substring(1)
                                    End If
                                    loopEnd = HandleResponse(retResponse.result, dispositionCode, ReturnCode)
                                    SaveTheMessageLog(log, sessionId, dispositionCode, ReturnCode, updateEBA.Security)
                                    If loopEnd Then Exit For
                                Case "1300" 'Add Card Holder
                                    Dim addCardHolder As CardHolderAddEntity = Me.ExtractMessage(Of CardHolderAddEntity)(messageContents)
                                    ' Card holder additions are sent through the entity
                                    ' AddCardHolder overload with the Offline connection type.
                                    Dim retResponse As EBTHostResponse(Of String) = Me.AddCardHolder(sessionId, ConnectedTypes.Offline, addCardHolder)
                                    If Not String.IsNullOrWhiteSpace(retResponse.result) AndAlso retResponse.result.Trim.Substring(0, 1) = "-" AndAlso retResponse.result.Length > 1 Then
                                        retResponse.result = retResponse.result.Substring(1)
                                    End If
                                    loopEnd = HandleResponse(retResponse.result, dispositionCode, ReturnCode)
                                    SaveTheMessageLog(log, sessionId, dispositionCode, ReturnCode, addCardHolder.Security)
                                    Dim benUtility As New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility
                                    ' Marks the resend for the card using the row's own trimmed
                                    ' type code.
                                    benUtility.UpdateAfterResend(log.EBTMessageTypeCd.Trim, addCardHolder.eWICCardNumber)
                                    If loopEnd Then Exit For
                                Case "1400" 'Update Card Holder
                                    Dim updateCardHolder As CardHolderUpdateEntity = Me.ExtractMessage(Of CardHolderUpdateEntity)(messageContents)
                                    ' UpdateCardHolder already marks this card under "1400" after
                                    ' a successful call, so the UpdateAfterResend below makes a
                                    ' second call for the same card.
                                    Dim retResponse As EBTHostResponse(Of String) = Me.UpdateCardHolder(sessionId, ConnectedTypes.Offline, updateCardHolder)
                                    If Not String.IsNullOrWhiteSpace(retResponse.result) AndAlso retResponse.result.Trim.Substring(0, 1) = "-" AndAlso retResponse.result.Length > 1 Then
                                        retResponse.result = retResponse.result.Substring(1)
                                    End If
                                    loopEnd = HandleResponse(retResponse.result, dispositionCode, ReturnCode)
                                    SaveTheMessageLog(log, sessionId, dispositionCode, ReturnCode, updateCardHolder.Security)
                                    Dim benUtility As New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility
                                    benUtility.UpdateAfterResend(log.EBTMessageTypeCd.Trim, updateCardHolder.eWICCardNumber)
                                    If loopEnd Then Exit For
                                Case "2000" 'Adjust Benefits
                                    Dim adjustBenefit As BenefitEntity = Me.ExtractMessage(Of BenefitEntity)(messageContents)
                                    ' AdjustBenefits already marks the card under "2000" after a
                                    ' successful call, so this type also gets a second
                                    ' UpdateAfterResend for the same card below.
                                    Dim retResponse As EBTHostResponse(Of String) = AdjustBenefits(sessionId, ConnectedTypes.Offline, adjustBenefit)
                                    If Not String.IsNullOrWhiteSpace(retResponse.result) AndAlso retResponse.result.Trim.Substring(0, 1) = "-" AndAlso retResponse.result.Length > 1 Then
                                        retResponse.result = retResponse.result.Substring(1)
                                    End If
                                    loopEnd = HandleResponse(retResponse.result, dispositionCode, ReturnCode)
                                    SaveTheMessageLog(log, sessionId, dispositionCode, ReturnCode, adjustBenefit.Security)
                                    Dim benUtility As New TALMEBEX.Services.ObrefenEBTHost.Datasets.ObrefenEBTHostDataUtility
                                    benUtility.UpdateAfterResend(log.EBTMessageTypeCd.Trim, adjustBenefit.MonthlyFoodBenefit.eWICCardNumber)
                                    If loopEnd Then Exit For
                            End Select
                            ' The disposition is padded to four characters ("S   "), so it is
                            ' trimmed before comparing. Every message type that got an "S" is
                            ' counted here. A type not listed above leaves the disposition empty,
                            ' so it is never counted.
                            If dispositionCode.Trim.Equals(EBTMessageDisposition.Success, StringComparison.CurrentCultureIgnoreCase) Then
                                messagesSucceeded = messagesSucceeded + 1
                            End If
                        Next
#End Region
                    End If

                Next
            End If
            ' Packs the two counts: for example, 5 messages to resend and 3 successes give (5 <<
            ' 32) + 3 = 21474836483. A caller reads them back as retVal >> 32 and retVal And
            ' &HFFFFFFFF.
            Dim sumTotal As Long = messagesToResend
            ' The count is first copied into a Long, so the shift keeps all 64 bits instead of
            ' being applied to a 32-bit Integer.
            sumTotal = sumTotal << 32
            retVal = sumTotal + messagesSucceeded

        Catch ex As Exception
            ' Faults raised while resending are logged again here under "WCF Services -
            ' ResendMessages" and wrapped in a new fault.
            errorId = WriteErrorLogs(ex, sessionId, errorId, "WCF Services - ResendMessages")
            Dim fault As New TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException(errorId, ex.Message, ex.StackTrace, ex.Source, ex.InnerException)
            Throw New FaultException(Of TALMEBEX.Services.Base.BusinessObjects.TALMEBEXServiceException)(fault, New FaultReason(fault.Message), New FaultCode("Service"))
        End Try
        Return retVal
    End Function
#End Region

#Region "Security Token"
    ''' <summary>
    ''' Ignores sessionId and returns the same fixed text in both result and SecurityToken on every
    ''' call.
    ''' </summary>
    Public Function GetSecurityToken(ByVal sessionId As System.Guid) As EBTHostResponse(Of String) Implements IObrefenEBTHostService.GetSecurityToken
        Return New EBTHostResponse(Of String)() With {.result = "SecurityToken", .SecurityToken = "SecurityToken"}
    End Function

#End Region

#Region "Dispose"

    ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposedValue flag makes repeated Dispose calls do nothing after the first one.
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        ' Set even when disposing is False, so a later call from either path also does nothing.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "

    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object, because disposal has already
        ' happened.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
