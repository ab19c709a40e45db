' A SOAP client proxy for ten remote operations that send document/literal requests and turn the
' replies back into .NET values. Each operation comes in four forms that produce the same message:
' a blocking method, a Begin/End pair built on IAsyncResult, and an ...Async method that reports
' its result through a matching ...Completed event. Every form passes the operation name and an
' argument array to the inherited Invoke, BeginInvoke or InvokeAsync. The base class reads the
' SOAP and XML attributes of the blocking method with that name, so the name strings and the
' argument order must match that method. The private callback fields are filled on first
' asynchronous use and send completions to handlers that raise them as typed events, and
' CancelAsync stops a pending ...Async call by its userState.
Option Strict Off
Option Explicit On

Imports System.ComponentModel
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' The binding name and the ns2 namespace here must match the service description, and ns2 is also
''' the request and response namespace on every operation below, so the wrapper elements and the
''' binding agree. DebuggerStepThrough makes the debugger step over these members, so put
''' breakpoints inside a method to trace a call. SoapHttpClientProtocol supplies Url, Invoke,
''' BeginInvoke, InvokeAsync and CancelAsync, and every member below depends on them.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Web.Services.WebServiceBindingAttribute(Name:="IMISInterfaceBinding", [Namespace]:="ns2")>  _
Public Class MISInterfaceService
    Inherits System.Web.Services.Protocols.SoapHttpClientProtocol
    
    ''' <summary>
    ''' Holds the callback that InvokeAsync runs when an AdjustBenefits call finishes. It stays
    ''' Nothing until the first AdjustBenefitsAsync call creates it, and later calls on this
    ''' instance reuse that same delegate. The nine fields below work the same way, one for each of
    ''' the other operations, and each is read only by its own ...Async method.
    ''' </summary>
    Private AdjustBenefitsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetBenefitBalanceOperationCompleted As System.Threading.SendOrPostCallback
    
    Private GetCardholdersCardsOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UpdateCardholderOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SignOnOperationCompleted As System.Threading.SendOrPostCallback
    
    Private SignOffOperationCompleted As System.Threading.SendOrPostCallback
    
    Private CreateEBAOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UpdateEBAOperationCompleted As System.Threading.SendOrPostCallback
    
    Private AddCardholderOperationCompleted As System.Threading.SendOrPostCallback
    
    Private UnlockPINOperationCompleted As System.Threading.SendOrPostCallback
    
    '''<remarks/>
    Public Sub New()
        MyBase.New
        ' Every call goes to a fixed address on the local machine until this is changed. To reach
        ' another server, set Url on the instance before making a call, because each Invoke,
        ' BeginInvoke or InvokeAsync takes the target from Url at the time it sends.
        Me.Url = "http://localhost:58631/vtwicmanage/MISInterface"
    End Sub
    
    '''<remarks/>
    Public Event AdjustBenefitsCompleted As AdjustBenefitsCompletedEventHandler
    
    '''<remarks/>
    Public Event GetBenefitBalanceCompleted As GetBenefitBalanceCompletedEventHandler
    
    '''<remarks/>
    Public Event GetCardholdersCardsCompleted As GetCardholdersCardsCompletedEventHandler
    
    '''<remarks/>
    Public Event UpdateCardholderCompleted As UpdateCardholderCompletedEventHandler
    
    '''<remarks/>
    Public Event SignOnCompleted As SignOnCompletedEventHandler
    
    '''<remarks/>
    Public Event SignOffCompleted As SignOffCompletedEventHandler
    
    '''<remarks/>
    Public Event CreateEBACompleted As CreateEBACompletedEventHandler
    
    '''<remarks/>
    Public Event UpdateEBACompleted As UpdateEBACompletedEventHandler
    
    '''<remarks/>
    Public Event AddCardholderCompleted As AddCardholderCompletedEventHandler
    
    '''<remarks/>
    Public Event UnlockPINCompleted As UnlockPINCompletedEventHandler
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function AdjustBenefits(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MonthlyFoodBenefitObject As MonthlyFoodBenefitObject, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Invoke finds this method by the name given and builds the request from its
        ' SoapDocumentMethod and XmlElement attributes. It wraps the two objects, in this order,
        ' in an AdjustBenefits element in namespace ns2, blocks until the reply arrives, and puts
        ' the return value at index 0 of the array. A SOAP fault from the service is thrown here
        ' as an exception instead of being returned.
        Dim results() As Object = Me.Invoke("AdjustBenefits", New Object() {MonthlyFoodBenefitObject, SecurityAuthorizationObject})
        ' The reply holds a single string. If the reply carries no value, the cast gives Nothing
        ' rather than failing, so callers should allow for Nothing.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginAdjustBenefits(ByVal MonthlyFoodBenefitObject As MonthlyFoodBenefitObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts the same request without blocking. The name string selects the attributes of the
        ' blocking AdjustBenefits, so the two values must stay in its parameter order. The
        ' callback runs when the reply arrives, and asyncState comes back on the returned
        ' IAsyncResult.
        Return Me.BeginInvoke("AdjustBenefits", New Object() {MonthlyFoodBenefitObject, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndAdjustBenefits(ByVal asyncResult As System.IAsyncResult) As String
        ' EndInvoke waits if the call is still running and rethrows any error from it. Call it
        ' once, with the IAsyncResult that BeginAdjustBenefits returned.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub AdjustBenefitsAsync(ByVal MonthlyFoodBenefitObject As MonthlyFoodBenefitObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' The short overload passes Nothing as userState, so handlers of AdjustBenefitsCompleted
        ' see UserState as Nothing and cannot tell overlapping calls apart.
        Me.AdjustBenefitsAsync(MonthlyFoodBenefitObject, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub AdjustBenefitsAsync(ByVal MonthlyFoodBenefitObject As MonthlyFoodBenefitObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        ' The delegate is created on first use and kept in the field, so repeated calls share one
        ' delegate instead of making a new one each time.
        If (Me.AdjustBenefitsOperationCompleted Is Nothing) Then
            Me.AdjustBenefitsOperationCompleted = AddressOf Me.OnAdjustBenefitsOperationCompleted
        End If
        ' InvokeAsync returns at once. When the reply or an error arrives, the base class calls
        ' the cached delegate with an InvokeCompletedEventArgs on the synchronization context that
        ' was current when this call was made, such as a UI thread. userState identifies this call
        ' to CancelAsync, so overlapping calls should each pass a different object.
        Me.InvokeAsync("AdjustBenefits", New Object() {MonthlyFoodBenefitObject, SecurityAuthorizationObject}, Me.AdjustBenefitsOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Completion handler for AdjustBenefitsAsync. It turns the base class's general completion
    ''' data into the typed AdjustBenefitsCompletedEventArgs that handlers receive.
    ''' </summary>
    Private Sub OnAdjustBenefitsOperationCompleted(ByVal arg As Object)
        ' AdjustBenefitsCompletedEvent is the hidden field that VB keeps for the
        ' AdjustBenefitsCompleted event. When no handler is attached, the test skips building
        ' event data and the result of the call is dropped.
        If (Not (Me.AdjustBenefitsCompletedEvent) Is Nothing) Then
            ' The cast is needed because a SendOrPostCallback receives a plain Object. InvokeAsync
            ' passes an InvokeCompletedEventArgs to it.
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            ' Results, Error, Cancelled and UserState are passed on unchanged. When a call fails,
            ' Error is set, so handlers must check it before they read the result.
            RaiseEvent AdjustBenefitsCompleted(Me, New AdjustBenefitsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetBenefitBalance(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal eWICCardNumber As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal SearchStartDate As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal SearchStartDateSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal SearchEndDate As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> <System.Xml.Serialization.XmlIgnoreAttribute()> ByVal SearchEndDateSpecified As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MaximumRequestedCount As Short, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> BenefitBalanceObject()
        ' The eight values go out in this order. They must follow this method's parameter order,
        ' because the serializer pairs them by position. Each ...Specified flag tells the
        ' serializer whether its date is written: with SearchStartDateSpecified False, the
        ' SearchStartDate element is left out whatever date is passed, so a caller that wants no
        ' start bound can pass any date with False. Because of DataType date, only the calendar
        ' day is sent, so 14:30 on a given day goes out as that day alone.
        Dim results() As Object = Me.Invoke("GetBenefitBalance", New Object() {HouseholdID, eWICCardNumber, SearchStartDate, SearchStartDateSpecified, SearchEndDate, SearchEndDateSpecified, MaximumRequestedCount, SecurityAuthorizationObject})
        ' The reply is an XML array whose items cannot be nil. If the reply holds no array, the
        ' cast gives Nothing, so callers should test for Nothing as well as for an empty array.
        Return CType(results(0),BenefitBalanceObject())
    End Function
    
    '''<remarks/>
    Public Function BeginGetBenefitBalance(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchStartDateSpecified As Boolean, ByVal SearchEndDate As Date, ByVal SearchEndDateSpecified As Boolean, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Takes the same eight values as GetBenefitBalance, in the same order, including both
        ' Specified flags. If a flag were left out, every later value would move one place and
        ' reach the wrong parameter.
        Return Me.BeginInvoke("GetBenefitBalance", New Object() {HouseholdID, eWICCardNumber, SearchStartDate, SearchStartDateSpecified, SearchEndDate, SearchEndDateSpecified, MaximumRequestedCount, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetBenefitBalance(ByVal asyncResult As System.IAsyncResult) As BenefitBalanceObject()
        ' Rethrows any fault from the call, then casts index 0 to the same BenefitBalanceObject
        ' array that the blocking form returns.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),BenefitBalanceObject())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetBenefitBalanceAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchStartDateSpecified As Boolean, ByVal SearchEndDate As Date, ByVal SearchEndDateSpecified As Boolean, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState, so GetBenefitBalanceCompleted handlers see UserState
        ' as Nothing.
        Me.GetBenefitBalanceAsync(HouseholdID, eWICCardNumber, SearchStartDate, SearchStartDateSpecified, SearchEndDate, SearchEndDateSpecified, MaximumRequestedCount, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetBenefitBalanceAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchStartDateSpecified As Boolean, ByVal SearchEndDate As Date, ByVal SearchEndDateSpecified As Boolean, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.GetBenefitBalanceOperationCompleted Is Nothing) Then
            Me.GetBenefitBalanceOperationCompleted = AddressOf Me.OnGetBenefitBalanceOperationCompleted
        End If
        ' MaximumRequestedCount is a Short, so the largest count a caller can ask for is 32767.
        ' Like every other value here, it is sent unchecked.
        Me.InvokeAsync("GetBenefitBalance", New Object() {HouseholdID, eWICCardNumber, SearchStartDate, SearchStartDateSpecified, SearchEndDate, SearchEndDateSpecified, MaximumRequestedCount, SecurityAuthorizationObject}, Me.GetBenefitBalanceOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Handles completion the same way as OnAdjustBenefitsOperationCompleted, producing
    ''' GetBenefitBalanceCompletedEventArgs for GetBenefitBalanceCompleted handlers and doing
    ''' nothing when none are attached.
    ''' </summary>
    Private Sub OnGetBenefitBalanceOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetBenefitBalanceCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetBenefitBalanceCompleted(Me, New GetBenefitBalanceCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function GetCardholdersCards(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal eWICCardNumber As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal SearchStartDate As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> ByVal SearchEndDate As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardStatusCode As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardholderTypeCode As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal MaximumRequestedCount As Short, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)> CardholderSearchResultObject()
        ' Unlike GetBenefitBalance, the two dates here have no Specified flags, so both are always
        ' written. A Date the caller never set goes out as its default, January 1 of year 1, and
        ' only the day part is sent because of DataType date. CardStatusCode and
        ' CardholderTypeCode are strings, and a Nothing string is left out of the request rather
        ' than sent empty.
        Dim results() As Object = Me.Invoke("GetCardholdersCards", New Object() {HouseholdID, eWICCardNumber, SearchStartDate, SearchEndDate, CardStatusCode, CardholderTypeCode, MaximumRequestedCount, SecurityAuthorizationObject})
        ' As with the balance query, the result may be Nothing rather than an empty array when the
        ' reply carries no items.
        Return CType(results(0),CardholderSearchResultObject())
    End Function
    
    '''<remarks/>
    Public Function BeginGetCardholdersCards(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchEndDate As Date, ByVal CardStatusCode As String, ByVal CardholderTypeCode As String, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The eight values must stay in the same order as in GetCardholdersCards. Both dates come
        ' directly after eWICCardNumber, with no flags between them.
        Return Me.BeginInvoke("GetCardholdersCards", New Object() {HouseholdID, eWICCardNumber, SearchStartDate, SearchEndDate, CardStatusCode, CardholderTypeCode, MaximumRequestedCount, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndGetCardholdersCards(ByVal asyncResult As System.IAsyncResult) As CardholderSearchResultObject()
        ' Returns the CardholderSearchResultObject array from index 0 after rethrowing any error
        ' from the call.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),CardholderSearchResultObject())
    End Function
    
    '''<remarks/>
    Public Overloads Sub GetCardholdersCardsAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchEndDate As Date, ByVal CardStatusCode As String, ByVal CardholderTypeCode As String, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState.
        Me.GetCardholdersCardsAsync(HouseholdID, eWICCardNumber, SearchStartDate, SearchEndDate, CardStatusCode, CardholderTypeCode, MaximumRequestedCount, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub GetCardholdersCardsAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SearchStartDate As Date, ByVal SearchEndDate As Date, ByVal CardStatusCode As String, ByVal CardholderTypeCode As String, ByVal MaximumRequestedCount As Short, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.GetCardholdersCardsOperationCompleted Is Nothing) Then
            Me.GetCardholdersCardsOperationCompleted = AddressOf Me.OnGetCardholdersCardsOperationCompleted
        End If
        ' userState reaches GetCardholdersCardsCompleted handlers as UserState, which lets them
        ' match a reply to the search that requested it.
        Me.InvokeAsync("GetCardholdersCards", New Object() {HouseholdID, eWICCardNumber, SearchStartDate, SearchEndDate, CardStatusCode, CardholderTypeCode, MaximumRequestedCount, SecurityAuthorizationObject}, Me.GetCardholdersCardsOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises GetCardholdersCardsCompleted with typed event data, only when at least one handler is
    ''' attached.
    ''' </summary>
    Private Sub OnGetCardholdersCardsOperationCompleted(ByVal arg As Object)
        If (Not (Me.GetCardholdersCardsCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent GetCardholdersCardsCompleted(Me, New GetCardholdersCardsCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateCardholder(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal eWICCardNumber As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardStatusCode As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardStatusReasonCode As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardStatusDate As Date, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal ReplacementeWICCardNumber As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardholderTypeCode As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardholderPersonObject As CardholderPersonObject, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Sends nine values in parameter order. CardStatusDate has no DataType date, so unlike the
        ' search dates it goes out as a full date-time value, time of day included.
        ' CardholderPersonObject is written as a nested element built from its own members. A
        ' Nothing ReplacementeWICCardNumber or code string is omitted from the request.
        Dim results() As Object = Me.Invoke("UpdateCardholder", New Object() {HouseholdID, eWICCardNumber, CardStatusCode, CardStatusReasonCode, CardStatusDate, ReplacementeWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject})
        ' Returns the single string from the reply, or Nothing when the reply carries no value.
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginUpdateCardholder(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardStatusCode As String, ByVal CardStatusReasonCode As String, ByVal CardStatusDate As Date, ByVal ReplacementeWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As CardholderPersonObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same nine values as UpdateCardholder, in the same order. CardStatusDate is fifth and
        ' CardholderPersonObject is eighth.
        Return Me.BeginInvoke("UpdateCardholder", New Object() {HouseholdID, eWICCardNumber, CardStatusCode, CardStatusReasonCode, CardStatusDate, ReplacementeWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUpdateCardholder(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault and returns the string reply from index 0.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UpdateCardholderAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardStatusCode As String, ByVal CardStatusReasonCode As String, ByVal CardStatusDate As Date, ByVal ReplacementeWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As CardholderPersonObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState.
        Me.UpdateCardholderAsync(HouseholdID, eWICCardNumber, CardStatusCode, CardStatusReasonCode, CardStatusDate, ReplacementeWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UpdateCardholderAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardStatusCode As String, ByVal CardStatusReasonCode As String, ByVal CardStatusDate As Date, ByVal ReplacementeWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As CardholderPersonObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.UpdateCardholderOperationCompleted Is Nothing) Then
            Me.UpdateCardholderOperationCompleted = AddressOf Me.OnUpdateCardholderOperationCompleted
        End If
        ' The argument array here must stay the same as in the blocking UpdateCardholder, because
        ' InvokeAsync serializes it using that method's attributes.
        Me.InvokeAsync("UpdateCardholder", New Object() {HouseholdID, eWICCardNumber, CardStatusCode, CardStatusReasonCode, CardStatusDate, ReplacementeWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject}, Me.UpdateCardholderOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises UpdateCardholderCompleted with typed event data when a handler is attached.
    ''' </summary>
    Private Sub OnUpdateCardholderOperationCompleted(ByVal arg As Object)
        If (Not (Me.UpdateCardholderCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UpdateCardholderCompleted(Me, New UpdateCardholderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function SignOn(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal UserID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal Password As String) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Sends UserID and Password as two elements inside the SignOn wrapper and returns the
        ' string the service replies with. This class keeps no state between calls, so the caller
        ' must hold any value from SignOn that later calls, such as SignOff with its SessionID,
        ' depend on.
        Dim results() As Object = Me.Invoke("SignOn", New Object() {UserID, Password})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginSignOn(ByVal UserID As String, ByVal Password As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts SignOn without blocking. The two strings keep the same order as in the blocking
        ' form.
        Return Me.BeginInvoke("SignOn", New Object() {UserID, Password}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndSignOn(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault and returns the reply string from index 0.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub SignOnAsync(ByVal UserID As String, ByVal Password As String)
        ' Forwards with Nothing as userState.
        Me.SignOnAsync(UserID, Password, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SignOnAsync(ByVal UserID As String, ByVal Password As String, ByVal userState As Object)
        If (Me.SignOnOperationCompleted Is Nothing) Then
            Me.SignOnOperationCompleted = AddressOf Me.OnSignOnOperationCompleted
        End If
        ' Passes the same two values to InvokeAsync. The reply reaches SignOnCompleted handlers
        ' through the cached delegate.
        Me.InvokeAsync("SignOn", New Object() {UserID, Password}, Me.SignOnOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises SignOnCompleted with typed event data only when a handler is attached. Otherwise the
    ''' returned string is not kept anywhere.
    ''' </summary>
    Private Sub OnSignOnOperationCompleted(ByVal arg As Object)
        If (Not (Me.SignOnCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SignOnCompleted(Me, New SignOnCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Sub SignOff(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SessionID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByRef SignOffResult As Boolean, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> <System.Xml.Serialization.XmlIgnoreAttribute()> ByRef SignOffResultSpecified As Boolean)
        ' Only SessionID goes into the request. The two ByRef parameters are not sent; they are
        ' filled from the reply. For a Sub, Invoke returns the output values in parameter order,
        ' so results has two entries: index 0 is SignOffResult and index 1 is
        ' SignOffResultSpecified.
        Dim results() As Object = Me.Invoke("SignOff", New Object() {SessionID})
        ' SignOffResultSpecified is the serializer's presence flag for SignOffResult. A False
        ' there means the reply had no SignOffResult element, so a False in SignOffResult then
        ' says nothing about the outcome.
        SignOffResult = CType(results(0),Boolean)
        SignOffResultSpecified = CType(results(1),Boolean)
    End Sub
    
    '''<remarks/>
    Public Function BeginSignOff(ByVal SessionID As String, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Takes only SessionID, because the two outputs are collected later by EndSignOff.
        Return Me.BeginInvoke("SignOff", New Object() {SessionID}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Sub EndSignOff(ByVal asyncResult As System.IAsyncResult, ByRef SignOffResult As Boolean, ByRef SignOffResultSpecified As Boolean)
        ' Uses the same two-entry layout as the blocking SignOff. The result can only reach the
        ' caller through the ByRef parameters, because the method returns nothing.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        SignOffResult = CType(results(0),Boolean)
        SignOffResultSpecified = CType(results(1),Boolean)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SignOffAsync(ByVal SessionID As String)
        ' Forwards with Nothing as userState.
        Me.SignOffAsync(SessionID, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub SignOffAsync(ByVal SessionID As String, ByVal userState As Object)
        If (Me.SignOffOperationCompleted Is Nothing) Then
            Me.SignOffOperationCompleted = AddressOf Me.OnSignOffOperationCompleted
        End If
        ' Only SessionID is serialized. The two outputs come back inside the completion data, not
        ' through parameters.
        Me.InvokeAsync("SignOff", New Object() {SessionID}, Me.SignOffOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Both outputs stay in invokeArgs.Results, in the same order as in the blocking form, and are
    ''' passed to SignOffCompletedEventArgs for handlers to read.
    ''' </summary>
    Private Sub OnSignOffOperationCompleted(ByVal arg As Object)
        If (Not (Me.SignOffCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent SignOffCompleted(Me, New SignOffCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function CreateEBA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdObject As HouseholdObject, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Sends a HouseholdObject with the authorization object and returns a string. The message
        ' looks the same as in UpdateEBA except for the operation name, so the name string alone
        ' decides which operation the service runs.
        Dim results() As Object = Me.Invoke("CreateEBA", New Object() {HouseholdObject, SecurityAuthorizationObject})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginCreateEBA(ByVal HouseholdObject As HouseholdObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' The name string must stay exactly CreateEBA. Any other existing name would send the same
        ' values to a different operation.
        Return Me.BeginInvoke("CreateEBA", New Object() {HouseholdObject, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndCreateEBA(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault and returns the string reply, which is Nothing when the reply carries
        ' no value.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub CreateEBAAsync(ByVal HouseholdObject As HouseholdObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState.
        Me.CreateEBAAsync(HouseholdObject, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub CreateEBAAsync(ByVal HouseholdObject As HouseholdObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.CreateEBAOperationCompleted Is Nothing) Then
            Me.CreateEBAOperationCompleted = AddressOf Me.OnCreateEBAOperationCompleted
        End If
        ' Passes the cached CreateEBA delegate, so this completion is never routed to the
        ' UpdateEBA handler even though the arguments look the same.
        Me.InvokeAsync("CreateEBA", New Object() {HouseholdObject, SecurityAuthorizationObject}, Me.CreateEBAOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises CreateEBACompleted with typed event data when a handler is attached.
    ''' </summary>
    Private Sub OnCreateEBAOperationCompleted(ByVal arg As Object)
        If (Not (Me.CreateEBACompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent CreateEBACompleted(Me, New CreateEBACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UpdateEBA(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdObject As HouseholdObject, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Takes the same two arguments as CreateEBA. Only the name string differs, so a mistake in
        ' it would send an update as a create, or the reverse, with no error on this side.
        Dim results() As Object = Me.Invoke("UpdateEBA", New Object() {HouseholdObject, SecurityAuthorizationObject})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginUpdateEBA(ByVal HouseholdObject As HouseholdObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts UpdateEBA without blocking. The name string selects the attributes of the
        ' blocking method above.
        Return Me.BeginInvoke("UpdateEBA", New Object() {HouseholdObject, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUpdateEBA(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault and returns the string reply from index 0.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UpdateEBAAsync(ByVal HouseholdObject As HouseholdObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState.
        Me.UpdateEBAAsync(HouseholdObject, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UpdateEBAAsync(ByVal HouseholdObject As HouseholdObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.UpdateEBAOperationCompleted Is Nothing) Then
            Me.UpdateEBAOperationCompleted = AddressOf Me.OnUpdateEBAOperationCompleted
        End If
        ' Passes the UpdateEBA delegate cached just above, which keeps its completions apart from
        ' those of CreateEBA.
        Me.InvokeAsync("UpdateEBA", New Object() {HouseholdObject, SecurityAuthorizationObject}, Me.UpdateEBAOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises UpdateEBACompleted with typed event data when a handler is attached.
    ''' </summary>
    Private Sub OnUpdateEBAOperationCompleted(ByVal arg As Object)
        If (Not (Me.UpdateEBACompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UpdateEBACompleted(Me, New UpdateEBACompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function AddCardholder(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal eWICCardNumber As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardholderTypeCode As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal CardholderPersonObject As CardholderPersonObject, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Sends five values in this order. Four of them have the same names and types as in
        ' UpdateCardholder, but there is no status, date or replacement card here. A Nothing
        ' string is left out of the request, and CardholderPersonObject is written as a nested
        ' element.
        Dim results() As Object = Me.Invoke("AddCardholder", New Object() {HouseholdID, eWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginAddCardholder(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As CardholderPersonObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Same five values in the same order as AddCardholder, followed by the callback and
        ' asyncState.
        Return Me.BeginInvoke("AddCardholder", New Object() {HouseholdID, eWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndAddCardholder(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault and returns the string reply from index 0.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub AddCardholderAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As CardholderPersonObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState.
        Me.AddCardholderAsync(HouseholdID, eWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub AddCardholderAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal CardholderTypeCode As String, ByVal CardholderPersonObject As CardholderPersonObject, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.AddCardholderOperationCompleted Is Nothing) Then
            Me.AddCardholderOperationCompleted = AddressOf Me.OnAddCardholderOperationCompleted
        End If
        ' Serializes the five values by the attributes of the blocking AddCardholder and reports
        ' completion through the cached delegate.
        Me.InvokeAsync("AddCardholder", New Object() {HouseholdID, eWICCardNumber, CardholderTypeCode, CardholderPersonObject, SecurityAuthorizationObject}, Me.AddCardholderOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises AddCardholderCompleted with typed event data when a handler is attached.
    ''' </summary>
    Private Sub OnAddCardholderOperationCompleted(ByVal arg As Object)
        If (Not (Me.AddCardholderCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent AddCardholderCompleted(Me, New AddCardholderCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    <System.Web.Services.Protocols.SoapDocumentMethodAttribute("", RequestNamespace:="ns2", ResponseNamespace:="ns2", Use:=System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle:=System.Web.Services.Protocols.SoapParameterStyle.Wrapped)>  _
    Public Function UnlockPIN(<System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal HouseholdID As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal eWICCardNumber As String, <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> ByVal SecurityAuthorizationObject As SecurityAuthorizationObject) As <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> String
        ' Sends HouseholdID, eWICCardNumber and the authorization object, in that order, and
        ' returns the string reply. A Nothing identifier string is left out of the request rather
        ' than sent empty.
        Dim results() As Object = Me.Invoke("UnlockPIN", New Object() {HouseholdID, eWICCardNumber, SecurityAuthorizationObject})
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Function BeginUnlockPIN(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal callback As System.AsyncCallback, ByVal asyncState As Object) As System.IAsyncResult
        ' Starts UnlockPIN without blocking, with the three values in the same order.
        Return Me.BeginInvoke("UnlockPIN", New Object() {HouseholdID, eWICCardNumber, SecurityAuthorizationObject}, callback, asyncState)
    End Function
    
    '''<remarks/>
    Public Function EndUnlockPIN(ByVal asyncResult As System.IAsyncResult) As String
        ' Rethrows any fault and returns the string reply from index 0.
        Dim results() As Object = Me.EndInvoke(asyncResult)
        Return CType(results(0),String)
    End Function
    
    '''<remarks/>
    Public Overloads Sub UnlockPINAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject)
        ' Forwards with Nothing as userState.
        Me.UnlockPINAsync(HouseholdID, eWICCardNumber, SecurityAuthorizationObject, Nothing)
    End Sub
    
    '''<remarks/>
    Public Overloads Sub UnlockPINAsync(ByVal HouseholdID As String, ByVal eWICCardNumber As String, ByVal SecurityAuthorizationObject As SecurityAuthorizationObject, ByVal userState As Object)
        If (Me.UnlockPINOperationCompleted Is Nothing) Then
            Me.UnlockPINOperationCompleted = AddressOf Me.OnUnlockPINOperationCompleted
        End If
        ' Sends the three values through InvokeAsync, and the result is reported by
        ' OnUnlockPINOperationCompleted.
        Me.InvokeAsync("UnlockPIN", New Object() {HouseholdID, eWICCardNumber, SecurityAuthorizationObject}, Me.UnlockPINOperationCompleted, userState)
    End Sub
    
    ''' <summary>
    ''' Raises UnlockPINCompleted with typed event data when a handler is attached.
    ''' </summary>
    Private Sub OnUnlockPINOperationCompleted(ByVal arg As Object)
        If (Not (Me.UnlockPINCompletedEvent) Is Nothing) Then
            Dim invokeArgs As System.Web.Services.Protocols.InvokeCompletedEventArgs = CType(arg,System.Web.Services.Protocols.InvokeCompletedEventArgs)
            RaiseEvent UnlockPINCompleted(Me, New UnlockPINCompletedEventArgs(invokeArgs.Results, invokeArgs.Error, invokeArgs.Cancelled, invokeArgs.UserState))
        End If
    End Sub
    
    '''<remarks/>
    Public Shadows Sub CancelAsync(ByVal userState As Object)
        ' Shadows hides the base method of the same signature and simply forwards to it. It
        ' cancels a pending ...Async call that was started with the same userState, and the
        ' matching completed event then reports Cancelled. Blocking calls and Begin/End calls are
        ' not reached by it.
        MyBase.CancelAsync(userState)
    End Sub
End Class
