' Wraps a WCF channel to the MIS interface service so that callers can invoke each operation
' either with a message-contract request object or with plain arguments. Each operation comes as a
' pair: an interface implementation that hands the request object straight to the base class's
' Channel, and a convenience overload that fills a new request from its arguments, sends it
' through that implementation and returns only the result member of the response. The constructors
' only choose how ClientBase finds its binding and address. Every call shares that one channel, so
' the client must be usable (not closed or faulted) whenever an operation runs.
Option Explicit On
Imports TALMEBEX.ObrefenEBTHost.Services.ObrefenMISIntrfaceService
Imports System.Security.Cryptography

Namespace ObrefenMISIntrfaceService

    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these one-line forwarding members instead
    ''' of into them.
    ''' </summary>
    <System.Diagnostics.DebuggerStepThroughAttribute(), _
     System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0")> _
    Public Class MISInterfaceClient
        Inherits System.ServiceModel.ClientBase(Of ObrefenMISIntrfaceService.IMISInterface)
        Implements ObrefenMISIntrfaceService.IMISInterface

        ''' <summary>
        ''' Uses the endpoint configured for IMISInterface in the application configuration;
        ''' ClientBase throws if no endpoint, or more than one, is configured for the contract.
        ''' </summary>
        Public Sub New()
            MyBase.New()
        End Sub

        ''' <summary>
        ''' Selects the configured endpoint whose name matches, keeping both its binding and its
        ''' address.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String)
            MyBase.New(endpointConfigurationName)
        End Sub

        ''' <summary>
        ''' Takes the binding and behaviours from the named configuration entry but replaces its
        ''' address with the given URI string.
        ''' </summary>
        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As String)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        Public Sub New(ByVal endpointConfigurationName As String, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(endpointConfigurationName, remoteAddress)
        End Sub

        ''' <summary>
        ''' Bypasses configuration entirely, so the caller must supply both the binding and the
        ''' address.
        ''' </summary>
        Public Sub New(ByVal binding As System.ServiceModel.Channels.Binding, ByVal remoteAddress As System.ServiceModel.EndpointAddress)
            MyBase.New(binding, remoteAddress)
        End Sub

        ''' <summary>
        ''' Hidden from IntelliSense by default so that callers see the plain-argument overload
        ''' first.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function AdjustBenefits(ByVal request As ObrefenMISIntrfaceService.AdjustBenefitsRequest) As ObrefenMISIntrfaceService.AdjustBenefitsResponse Implements ObrefenMISIntrfaceService.IMISInterface.AdjustBenefits
            ' The request goes to the channel unchanged; ClientBase opens the channel on first
            ' use, and any fault or communication exception propagates to the caller.
            Return MyBase.Channel.AdjustBenefits(request)
        End Function

        ''' <summary>
        ''' Convenience form: wraps both objects in a new AdjustBenefitsRequest, sends it, and
        ''' returns only AdjustBenefitsResult, discarding the rest of the response.
        ''' </summary>
        Public Function AdjustBenefits(ByVal MonthlyFoodBenefitObject As ObrefenMISIntrfaceService.MonthlyFoodBenefitObject, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As String

            Dim request As New ObrefenMISIntrfaceService.AdjustBenefitsRequest
            request.MonthlyFoodBenefitObject = MonthlyFoodBenefitObject
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            ' Calling through the interface rather than by method name always reaches the
            ' Implements member, whatever that member is called; SignOff depends on this.
            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).AdjustBenefits(request).AdjustBenefitsResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function CreateEBA(ByVal request As ObrefenMISIntrfaceService.CreateEBARequest) As ObrefenMISIntrfaceService.CreateEBAResponse Implements ObrefenMISIntrfaceService.IMISInterface.CreateEBA
            Return MyBase.Channel.CreateEBA(request)
        End Function

        ''' <summary>
        ''' Same wrap, send and unwrap pattern as AdjustBenefits, with the household object in place
        ''' of the benefit object.
        ''' </summary>
        Public Function CreateEBA(ByVal HouseholdObject As ObrefenMISIntrfaceService.HouseholdObject, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As String

            Dim request As New ObrefenMISIntrfaceService.CreateEBARequest
            request.HouseholdObject = HouseholdObject
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).CreateEBA(request).CreateEBAResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function GetBenefitBalance(ByVal request As ObrefenMISIntrfaceService.GetBenefitBalanceRequest) As ObrefenMISIntrfaceService.GetBenefitBalanceResponse Implements ObrefenMISIntrfaceService.IMISInterface.GetBenefitBalance
            Return MyBase.Channel.GetBenefitBalance(request)
        End Function

        ''' <summary>
        ''' Copies every search argument into the request unchanged; nothing is range-checked here,
        ''' so a start date after the end date, or a count of zero or below, reaches the service
        ''' exactly as given.
        ''' </summary>
        Public Function GetBenefitBalance(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchEndDate As Date, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As ObrefenMISIntrfaceService.BenefitBalanceObject()

            Dim request As New ObrefenMISIntrfaceService.GetBenefitBalanceRequest
            request.HouseholdID = HouseholdID
            request.eWICCardNumber = eWICCardNumber
            request.SearchStartDate = SearchStartDate
            request.SearchEndDate = SearchEndDate
            request.MaximumRequestedCount = MaximumRequestedCount
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            ' Only GetBenefitBalanceResult is returned, so the caller gets the array and not the
            ' response wrapper.
            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).GetBenefitBalance(request).GetBenefitBalanceResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function GetCardholdersCards(ByVal request As ObrefenMISIntrfaceService.GetCardholdersCardsRequest) As ObrefenMISIntrfaceService.GetCardholdersCardsResponse Implements ObrefenMISIntrfaceService.IMISInterface.GetCardholdersCards
            Return MyBase.Channel.GetCardholdersCards(request)
        End Function

        ''' <summary>
        ''' Like GetBenefitBalance, but also filters by card status and cardholder type codes, which
        ''' are passed through as strings without validation.
        ''' </summary>
        Public Function GetCardholdersCards(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchEndDate As Date, ByVal CardStatusCode As String, ByVal CardholderTypeCode As String, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As ObrefenMISIntrfaceService.CardholderSearchResultObject()

            Dim request As New ObrefenMISIntrfaceService.GetCardholdersCardsRequest
            request.HouseholdID = HouseholdID
            request.eWICCardNumber = eWICCardNumber
            request.SearchStartDate = SearchStartDate
            request.SearchEndDate = SearchEndDate
            request.CardStatusCode = CardStatusCode
            request.CardholderTypeCode = CardholderTypeCode
            request.MaximumRequestedCount = MaximumRequestedCount
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).GetCardholdersCards(request).GetCardholdersCardsResult

        End Function

        ''' <summary>
        ''' The interface's SignOff is implemented under a longer name, so the plain-argument
        ''' SignOff below cannot reach it by name; its interface cast is what routes the call here.
        ''' </summary>
        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function ObrefenMISIntrfaceService_IMISInterface_SignOff(ByVal request As ObrefenMISIntrfaceService.SignOffRequest) As ObrefenMISIntrfaceService.SignOffResponse Implements ObrefenMISIntrfaceService.IMISInterface.SignOff
            Return MyBase.Channel.SignOff(request)
        End Function

        ''' <summary>
        ''' Unlike the other operations, this one takes only a session ID and no security
        ''' authorization object, and it returns the Boolean SignOffResult.
        ''' </summary>
        Public Function SignOff(ByVal SessionID As String) As Boolean

            Dim request As New ObrefenMISIntrfaceService.SignOffRequest
            request.SessionID = SessionID

            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).SignOff(request).SignOffResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function SignOn(ByVal request As ObrefenMISIntrfaceService.SignOnRequest) As ObrefenMISIntrfaceService.SignOnResponse Implements ObrefenMISIntrfaceService.IMISInterface.SignOn
            Return MyBase.Channel.SignOn(request)
        End Function

        ''' <summary>
        ''' Puts the user ID and password into the request unchanged and returns the SignOnResult
        ''' string.
        ''' </summary>
        Public Function SignOn(ByVal UserID As String, ByVal Password As String) As String

            Dim request As New ObrefenMISIntrfaceService.SignOnRequest
            request.UserID = UserID
            request.Password = Password

            ' The returned string is the only thing the caller keeps from the sign-on response.
            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).SignOn(request).SignOnResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function UpdateCardholder(ByVal request As ObrefenMISIntrfaceService.UpdateCardholderRequest) As ObrefenMISIntrfaceService.UpdateCardholderResponse Implements ObrefenMISIntrfaceService.IMISInterface.UpdateCardholder
            Return MyBase.Channel.UpdateCardholder(request)
        End Function

        ''' <summary>
        ''' The nine arguments map one to one onto request fields. CardStatusDate is a Date value
        ''' type, so some date is always sent; an unset Date reaches the service as Date's default
        ''' value.
        ''' </summary>
        Public Function UpdateCardholder(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardStatusCode As String, ByVal CardStatusReasonCode As String, ByVal CardStatusDate As Date, ByVal ReplacementeWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As ObrefenMISIntrfaceService.CardholderPersonObject, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As String

            Dim request As New ObrefenMISIntrfaceService.UpdateCardholderRequest
            request.HouseholdID = HouseholdID
            request.eWICCardNumber = eWICCardNumber
            request.CardStatusCode = CardStatusCode
            request.CardStatusReasonCode = CardStatusReasonCode
            request.CardStatusDate = CardStatusDate
            request.ReplacementeWICCardNumber = ReplacementeWICCardNumber
            request.CardholderTypeCode = CardholderTypeCode
            request.CardholderPersonObject = CardholderPersonObject
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            ' Returns UpdateCardholderResult only.
            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).UpdateCardholder(request).UpdateCardholderResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function UpdateEBA(ByVal request As ObrefenMISIntrfaceService.UpdateEBARequest) As ObrefenMISIntrfaceService.UpdateEBAResponse Implements ObrefenMISIntrfaceService.IMISInterface.UpdateEBA
            Return MyBase.Channel.UpdateEBA(request)
        End Function

        ''' <summary>
        ''' Mirrors CreateEBA but sends an UpdateEBARequest, so the same household object shape
        ''' serves both creation and update.
        ''' </summary>
        Public Function UpdateEBA(ByVal HouseholdObject As ObrefenMISIntrfaceService.HouseholdObject, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As String

            Dim request As New ObrefenMISIntrfaceService.UpdateEBARequest
            request.HouseholdObject = HouseholdObject
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).UpdateEBA(request).UpdateEBAResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function AddCardholder(ByVal request As ObrefenMISIntrfaceService.AddCardholderRequest) As ObrefenMISIntrfaceService.AddCardholderResponse Implements ObrefenMISIntrfaceService.IMISInterface.AddCardholder
            Return MyBase.Channel.AddCardholder(request)
        End Function

        ''' <summary>
        ''' Sends the household ID, card number, cardholder type and person object, and returns the
        ''' AddCardholderResult string unchanged.
        ''' </summary>
        Public Function AddCardholder(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As ObrefenMISIntrfaceService.CardholderPersonObject, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As String

            Dim request As New ObrefenMISIntrfaceService.AddCardholderRequest
            request.HouseholdID = HouseholdID
            request.eWICCardNumber = eWICCardNumber
            request.CardholderTypeCode = CardholderTypeCode
            request.CardholderPersonObject = CardholderPersonObject
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).AddCardholder(request).AddCardholderResult

        End Function

        <System.ComponentModel.EditorBrowsableAttribute(System.ComponentModel.EditorBrowsableState.Advanced)> _
        Public Function UnlockPIN(ByVal request As ObrefenMISIntrfaceService.UnlockPINRequest) As ObrefenMISIntrfaceService.UnlockPINResponse Implements ObrefenMISIntrfaceService.IMISInterface.UnlockPIN
            Return MyBase.Channel.UnlockPIN(request)
        End Function

        ''' <summary>
        ''' Identifies the card by household ID and card number only, and returns the
        ''' UnlockPINResult string.
        ''' </summary>
        Public Function UnlockPIN(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject) As String

            Dim request As New ObrefenMISIntrfaceService.UnlockPINRequest
            request.HouseholdID = HouseholdID
            request.eWICCardNumber = eWICCardNumber
            request.SecurityAuthorizationObject = SecurityAuthorizationObject

            Return CType(Me, ObrefenMISIntrfaceService.IMISInterface).UnlockPIN(request).UnlockPINResult

        End Function
    End Class

End Namespace
