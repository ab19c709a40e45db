' Declares a WCF service contract for signing on and off, creating and updating EBA and cardholder
' records, searching cards and benefit balances, adjusting benefits, unlocking PINs, resending
' messages and getting a security token. The v1 operations take flat parameter lists, and the v2
' region repeats several of them with a single entity argument. Because VB overloads share a
' method name, each added overload carries an explicit wire Name so it stays distinct. Every
' operation takes a session Guid first and declares the same typed fault. Event-handler delegates
' for completion events close the file.
Imports System.ServiceModel
Imports System.Collections.Generic
Imports System.CodeDom.Compiler

Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects
Imports TALMEBEX.Services.Base.BusinessObjects

''' <summary>
''' ServiceContract exposes each member marked OperationContract through a WCF endpoint.
''' </summary>
<ServiceContract()>
Public Interface IObrefenEBTHostService

#Region "Service"

    ''' <summary>
    ''' Each FaultContract lets the service send a TALMEBEXServiceException as a typed fault that
    ''' clients can catch. Other exceptions reach clients only as generic faults.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function SignOn(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal userID As String, ByVal password As String) As EBTHostResponse(Of String)

    ''' <summary>
    ''' Unlike most operations, SignOff returns a bare Boolean rather than an EBTHostResponse
    ''' wrapper.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function SignOff(ByVal sessionID As System.Guid, ByVal securityToken As String) As Boolean

    ''' <summary>
    ''' Parameter names and order form part of the serialized request, so renaming or reordering
    ''' them here changes the wire contract that existing clients depend on.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function AddCardHolder(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal houseHoldID As String, ByVal eWICCardNumber As String, ByVal cardHolderTypeCd As String, ByVal cardHolder As CardholderPerson, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)

    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function CreateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal household As Household, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)

    ''' <summary>
    ''' Both search dates are Date values, which cannot be Nothing, so callers must always send a
    ''' range. maximumRequestedCount is a Short, so any requested count is capped at 32767.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function GetCardHoldersCards(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal incfID As Guid, ByVal householdId As String, ByVal eWICCardNUmber As String, ByVal searchStartDate As Date, ByVal searchEndDate As Date, ByVal cardStatusCode As String, ByVal cardholderTypeCode As String, ByVal maximumRequestedCount As Short, ByVal security As SecurityAuthorization) As EBTHostResponse(Of List(Of CardholderSearchResult))

    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function AdjustBenefits(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal monthlyFoodBenefit As MonthlyFoodBenefit, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)

    ''' <summary>
    ''' WCF rejects two operations with the same name in one contract, so this Name keeps the list
    ''' overload from clashing with the single-benefit AdjustBenefits when the service description
    ''' is built. VB attribute arguments ignore case, so name:= sets the same Name property as
    ''' Name:= elsewhere.
    ''' </summary>
    <OperationContract(name:="AdjustMultipleBenefits")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function AdjustBenefits(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal monthlyFoodBenefits As List(Of MonthlyFoodBenefit), ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)

    ''' <summary>
    ''' Uses the same date range and Short count limits as GetCardHoldersCards, but has no card
    ''' status or cardholder type filter, and it returns BenefitBalance items.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function GetBenefitBalance(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal incfID As Guid, ByVal householdId As String, ByVal eWICCardNumber As String, ByVal searchStartDate As Date, ByVal searchEndDate As Date, ByVal maximumRequestedCount As Short, ByVal security As SecurityAuthorization) As EBTHostResponse(Of List(Of BenefitBalance))

    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function UnlockPIN(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal incfID As Guid, ByVal householdId As String, ByVal eWICCardNumber As String, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)

    ''' <summary>
    ''' The version argument appears on the write operations (AddCardHolder, CreateEBA, both
    ''' AdjustBenefits, UpdateCardHolder, UpdateEBA) but not on the searches or UnlockPIN.
    ''' cardStatusDate is a non-nullable Date, so a value is always sent.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function UpdateCardHolder(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal householdId As String, ByVal eWICCardNUmber As String, ByVal cardStatusCode As String, ByVal cardStatusReasonCode As String, ByVal cardStatusDate As Date, ByVal replacementWICCardNumber As String, ByVal cardHolderTypeCode As String, ByVal cardHolderPerson As CardholderPerson, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)

    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function UpdateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal version As String, ByVal incfID As Guid, ByVal houseHold As Household, ByVal security As SecurityAuthorization) As EBTHostResponse(Of String)
#End Region

#Region "Service v2"

#Region "Create EBA for Entity version of the service"
    ''' <summary>
    ''' Each v2 operation folds the v1 parameter list into one entity object. Its explicit Name is
    ''' the operation name clients see in the service metadata, distinct from the v1 overload's
    ''' name.
    ''' </summary>
    <OperationContract(Name:="CreateEBAWithEntity")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function CreateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal ebaEntity As EBAEntity) As EBTHostResponse(Of String)
#End Region

#Region "Update EBA for entity version of the service"
    <OperationContract(Name:="UpdateEBAWithEntity")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function UpdateEBA(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal ebaentity As EBAEntity) As EBTHostResponse(Of String)
#End Region

#Region "Add Cardholder for entity version of the service"
    ''' <summary>
    ''' AddCardHolder and UpdateCardHolder use separate entity types, so add and update requests can
    ''' carry different fields.
    ''' </summary>
    <OperationContract(Name:="AddCardHolderWithEntity")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function AddCardHolder(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal cardholderEntity As CardHolderAddEntity) As EBTHostResponse(Of String)
#End Region

#Region "Update Cardholder for entity version of the service"
    <OperationContract(Name:="UpdateCardHolderWithEntity")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function UpdateCardHolder(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal cardHolderEntity As CardHolderUpdateEntity) As EBTHostResponse(Of String)
#End Region

#Region "Adjusts benefits for entity version of the service"
    ''' <summary>
    ''' AdjustBenefits now has three overloads, each with its own wire name: AdjustBenefits,
    ''' AdjustMultipleBenefits and AdjustBenefitsWithEntity.
    ''' </summary>
    <OperationContract(Name:="AdjustBenefitsWithEntity")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function AdjustBenefits(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal adjustBenefitEntity As BenefitEntity) As EBTHostResponse(Of String)
#End Region

#Region "Unlock pin for entity version of the service"
    <OperationContract(Name:="UnlockPinWithEntity")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function UnlockPIN(ByVal sessionID As System.Guid, ByVal connectedType As Byte, ByVal unlockPinEntity As UnlockPinEntity) As EBTHostResponse(Of String)
#End Region

#End Region

#Region "Service Monitoring functions"

    ''' <summary>
    ''' Returns a raw Int64 instead of an EBTHostResponse, so no response wrapper reaches the
    ''' caller.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function ResendMessages(sessionId As Guid) As System.Int64

    ''' <summary>
    ''' Adds a second Guid to the session-only overload. The Name ResendMessagesForIncomeFamily
    ''' keeps the two overloads apart on the wire.
    ''' </summary>
    <OperationContract(name:="ResendMessagesForIncomeFamily")>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function ResendMessages(sessionId As Guid, incomeFamilyId As Guid) As System.Int64

    ''' <summary>
    ''' Takes only the session Guid, with no user ID or password, unlike SignOn.
    ''' </summary>
    <OperationContract()>
    <FaultContract(GetType(TALMEBEXServiceException))>
    Function GetSecurityToken(sessionId As Guid) As EBTHostResponse(Of String)

#End Region

End Interface

''' <summary>
''' Each delegate below has the usual sender-and-event-args shape for a completion event.
''' GeneratedCodeAttribute marks it as produced by the wsdl tool.
''' </summary>
<GeneratedCodeAttribute("wsdl", "4.0.30319.1")>
Public Delegate Sub SignOnCompletedEventHandler(ByVal sender As Object, ByVal e As SignOnCompletedEventArgs)
<GeneratedCodeAttribute("wsdl", "4.0.30319.1")>
Public Delegate Sub SignOffCompletedEventHandler(ByVal sender As Object, ByVal e As SignOffCompletedEventArgs)
<GeneratedCodeAttribute("wsdl", "4.0.30319.1")>
Public Delegate Sub UnlockPINCompletedEventHandler(ByVal sender As Object, ByVal e As UnlockPINCompletedEventArgs)
<GeneratedCodeAttribute("wsdl", "4.0.30319.1")>
Public Delegate Sub UpdateCardholderCompletedEventHandler(ByVal sender As Object, ByVal e As UpdateCardholderCompletedEventArgs)
''' <summary>
''' These delegates stand apart from the interface, and no operation in the contract refers to them.
''' </summary>
<GeneratedCodeAttribute("wsdl", "4.0.30319.1")>
Public Delegate Sub UpdateEBACompletedEventHandler(ByVal sender As Object, ByVal e As UpdateEBACompletedEventArgs)
