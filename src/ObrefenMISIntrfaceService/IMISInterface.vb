Option Strict Off
Option Explicit On

Namespace ObrefenMISIntrfaceService

    ''' <summary>
    ''' Contract of the EBT host's MIS interface as the service reference sees it: SOAP 1.1
    ''' document/literal, each request wrapped in an element named after the operation in the "ns2"
    ''' namespace with unqualified parameter elements, as the ASMX proxy MISInterfaceService sends.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.ServiceModel", "4.0.0.0"), _
     System.ServiceModel.ServiceContractAttribute([Namespace]:="ns2", ConfigurationName:="ObrefenMISIntrfaceService.IMISInterface")> _
    Public Interface IMISInterface

        ''' <summary>
        ''' Action:="" makes each request go out with an empty SOAP action, and ReplyAction:="*"
        ''' accepts a reply whatever its action. XmlSerializerFormat makes XmlSerializer, not
        ''' DataContractSerializer, handle the message classes below. That is what makes their
        ''' XmlElement, XmlArray and DataType settings shape the XML. Every operation in this
        ''' interface carries the same pair of attributes.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function AdjustBenefits(ByVal request As ObrefenMISIntrfaceService.AdjustBenefitsRequest) As ObrefenMISIntrfaceService.AdjustBenefitsResponse

        ''' <summary>
        ''' CreateEBA and UpdateEBA use the same request layout: a HouseholdObject followed by a
        ''' SecurityAuthorizationObject. Both return a single string, so the two calls differ on the
        ''' wire only by their wrapper element names.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function CreateEBA(ByVal request As ObrefenMISIntrfaceService.CreateEBARequest) As ObrefenMISIntrfaceService.CreateEBAResponse

        ''' <summary>
        ''' GetBenefitBalance is one of two operations that return an array rather than a single
        ''' value. The caller narrows the search by household, card number, a date range and a
        ''' maximum count.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function GetBenefitBalance(ByVal request As ObrefenMISIntrfaceService.GetBenefitBalanceRequest) As ObrefenMISIntrfaceService.GetBenefitBalanceResponse

        ''' <summary>
        ''' GetCardholdersCards takes the same filters as GetBenefitBalance plus a card status code
        ''' and a cardholder type code, and returns an array of CardholderSearchResultObject.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function GetCardholdersCards(ByVal request As ObrefenMISIntrfaceService.GetCardholdersCardsRequest) As ObrefenMISIntrfaceService.GetCardholdersCardsResponse

        ''' <summary>
        ''' SignOff is the only operation whose result is a Boolean, and its only input is a
        ''' SessionID string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function SignOff(ByVal request As ObrefenMISIntrfaceService.SignOffRequest) As ObrefenMISIntrfaceService.SignOffResponse

        ''' <summary>
        ''' SignOn and SignOff are the only operations whose request has no
        ''' SecurityAuthorizationObject. UserID and Password travel as ordinary string elements in
        ''' the body, and this contract adds no encoding of its own.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function SignOn(ByVal request As ObrefenMISIntrfaceService.SignOnRequest) As ObrefenMISIntrfaceService.SignOnResponse

        ''' <summary>
        ''' UpdateCardholder has the widest request in the contract, with nine body members covering
        ''' card status, replacement card, cardholder type and person data.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function UpdateCardholder(ByVal request As ObrefenMISIntrfaceService.UpdateCardholderRequest) As ObrefenMISIntrfaceService.UpdateCardholderResponse

        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function UpdateEBA(ByVal request As ObrefenMISIntrfaceService.UpdateEBARequest) As ObrefenMISIntrfaceService.UpdateEBAResponse

        ''' <summary>
        ''' AddCardholder sends a subset of the UpdateCardholder fields, without the status and
        ''' replacement fields, and returns a string.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function AddCardholder(ByVal request As ObrefenMISIntrfaceService.AddCardholderRequest) As ObrefenMISIntrfaceService.AddCardholderResponse

        ''' <summary>
        ''' UnlockPIN identifies its target only by HouseholdID and eWICCardNumber, plus the
        ''' SecurityAuthorizationObject.
        ''' </summary>
        <System.ServiceModel.OperationContractAttribute(Action:="", ReplyAction:="*"), _
         System.ServiceModel.XmlSerializerFormatAttribute()> _
        Function UnlockPIN(ByVal request As ObrefenMISIntrfaceService.UnlockPINRequest) As ObrefenMISIntrfaceService.UnlockPINResponse

    End Interface

    ''' <summary>
    ''' IsWrapped:=True puts a single AdjustBenefits element in the "ns2" namespace inside the SOAP
    ''' body. Each body member becomes a child of that element, emitted in ascending Order.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="AdjustBenefits", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class AdjustBenefitsRequest

        ''' <summary>
        ''' Namespace:="" together with the Unqualified form writes this child with no namespace,
        ''' even though its wrapper is in "ns2". Order 0 makes it the first child, so renumbering
        ''' the members changes the element sequence the other side reads.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MonthlyFoodBenefitObject As ObrefenMISIntrfaceService.MonthlyFoodBenefitObject

        ''' <summary>
        ''' SecurityAuthorizationObject is the last body member of every request except SignOn and
        ''' SignOff, so new members belong before it to keep it last.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' Response wrappers are named after the operation with "Response" appended, in the same "ns2"
    ''' namespace as the requests.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="AdjustBenefitsResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class AdjustBenefitsResponse

        ''' <summary>
        ''' XmlSerializer leaves this string Nothing when the reply has no AdjustBenefitsResult
        ''' element, so a caller cannot treat it as always set.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public AdjustBenefitsResult As String
    End Class

    ''' <summary>
    ''' This request has the same two-member layout as UpdateEBARequest, and only the wrapper name
    ''' tells them apart.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="CreateEBA", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class CreateEBARequest

        ''' <summary>
        ''' HouseholdObject is the payload at Order 0, and the authorization object follows it at
        ''' Order 1.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdObject As ObrefenMISIntrfaceService.HouseholdObject

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for CreateEBA, carrying one string.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="CreateEBAResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class CreateEBAResponse

        ''' <summary>
        ''' If the element is missing from the reply, the field stays Nothing rather than an empty
        ''' string.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CreateEBAResult As String
    End Class

    ''' <summary>
    ''' The order of the six members is the element sequence inside the GetBenefitBalance wrapper.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="GetBenefitBalance", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class GetBenefitBalanceRequest

        ''' <summary>
        ''' A HouseholdID of Nothing is left out of the XML, because XmlSerializer writes no element
        ''' for a null string here.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdID As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public eWICCardNumber As String

        ''' <summary>
        ''' DataType:="date" serializes the value as xs:date, so only the calendar day is sent. A
        ''' value of 15:30 on a given day goes out as that day alone.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public SearchStartDate As Date

        ''' <summary>
        ''' Date is a value type, so this element is always written. If the caller never sets it,
        ''' the minimum Date value is sent rather than the element being left out.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public SearchEndDate As Date

        ''' <summary>
        ''' Short is a value type, so the element is always sent, with 0 when left unset. The count
        ''' cannot exceed 32767.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MaximumRequestedCount As Short

        ''' <summary>
        ''' The authorization object comes last at Order 5, after the search filters.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for GetBenefitBalance, and its one member is an array.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="GetBenefitBalanceResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class GetBenefitBalanceResponse

        ''' <summary>
        ''' XmlArray writes one wrapper element with one child per item, each named
        ''' BenefitBalanceObject after the item type. IsNullable:=False means Nothing entries are
        ''' not written as nil. On reading, a missing wrapper leaves the field Nothing, while a
        ''' wrapper with no children gives an empty array.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public GetBenefitBalanceResult() As ObrefenMISIntrfaceService.BenefitBalanceObject
    End Class

    ''' <summary>
    ''' The first four members repeat GetBenefitBalanceRequest. The two code filters at Order 4 and
    ''' 5 push MaximumRequestedCount to Order 6.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="GetCardholdersCards", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class GetCardholdersCardsRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdID As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public eWICCardNumber As String

        ''' <summary>
        ''' As with the balance search, DataType:="date" drops the time of day from the start of the
        ''' range.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public SearchStartDate As Date

        ''' <summary>
        ''' The end of the range is also sent as a bare date and is always written, even when left
        ''' unset.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")> _
        Public SearchEndDate As Date

        ''' <summary>
        ''' CardStatusCode is a free string with no values enforced here, and leaving it Nothing
        ''' omits the element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardStatusCode As String

        ''' <summary>
        ''' CardholderTypeCode also appears in UpdateCardholder and AddCardholder, but at a
        ''' different Order in each request.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardholderTypeCode As String

        ''' <summary>
        ''' The same Short rules apply as in the balance search: 0 when unset, and at most 32767.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public MaximumRequestedCount As Short

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for GetCardholdersCards, holding one array.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="GetCardholdersCardsResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class GetCardholdersCardsResponse

        ''' <summary>
        ''' Each array item is written as a CardholderSearchResultObject element. A missing result
        ''' element leaves the field Nothing rather than an empty array.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified), System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)> _
        Public GetCardholdersCardsResult() As ObrefenMISIntrfaceService.CardholderSearchResultObject
    End Class

    ''' <summary>
    ''' SignOffRequest has a single body member and no authorization object.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SignOff", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class SignOffRequest

        ''' <summary>
        ''' SessionID is a plain string with no shape or length checks in this contract.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SessionID As String
    End Class

    ''' <summary>
    ''' This is the reply wrapper for SignOff.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SignOffResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class SignOffResponse

        ''' <summary>
        ''' A missing SignOffResult element leaves the Boolean at False. A False result therefore
        ''' cannot be told apart from a reply that omits the element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SignOffResult As Boolean
    End Class

    ''' <summary>
    ''' SignOnRequest carries only the two credential strings, at Order 0 and 1.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SignOn", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class SignOnRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public UserID As String

        ''' <summary>
        ''' Password is written as element text like any other string member, and a Nothing value
        ''' omits the element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public Password As String
    End Class

    ''' <summary>
    ''' This is the reply wrapper for SignOn.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="SignOnResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class SignOnResponse

        ''' <summary>
        ''' SignOnResult is a string, which is Nothing when the element is absent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SignOnResult As String
    End Class

    ''' <summary>
    ''' The nine members run from the card identifiers through status and replacement data to the
    ''' person object, with authorization last.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateCardholder", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class UpdateCardholderRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdID As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public eWICCardNumber As String

        ''' <summary>
        ''' CardStatusCode and CardStatusReasonCode are separate strings, and each is omitted when
        ''' Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardStatusCode As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardStatusReasonCode As String

        ''' <summary>
        ''' Unlike the search dates, this member has no DataType:="date". It is therefore written as
        ''' a full xs:dateTime, time of day included, and always sent because Date cannot be
        ''' Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardStatusDate As Date

        ''' <summary>
        ''' ReplacementeWICCardNumber is omitted from the XML when left Nothing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=5), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public ReplacementeWICCardNumber As String

        ''' <summary>
        ''' CardholderTypeCode sits at Order 6 here but at Order 2 in AddCardholderRequest.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=6), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardholderTypeCode As String

        ''' <summary>
        ''' CardholderPersonObject is the same type that AddCardholderRequest sends.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=7), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardholderPersonObject As ObrefenMISIntrfaceService.CardholderPersonObject

        ''' <summary>
        ''' Authorization is last, at Order 8.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=8), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for UpdateCardholder.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateCardholderResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class UpdateCardholderResponse

        ''' <summary>
        ''' The result is a single string, which is Nothing if the element is missing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public UpdateCardholderResult As String
    End Class

    ''' <summary>
    ''' UpdateEBARequest has the same members, order and types as CreateEBARequest.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateEBA", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class UpdateEBARequest

        ''' <summary>
        ''' HouseholdObject is at Order 0, exactly as in CreateEBA.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdObject As ObrefenMISIntrfaceService.HouseholdObject

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for UpdateEBA.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="UpdateEBAResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class UpdateEBAResponse

        ''' <summary>
        ''' The result stays Nothing when the reply carries no UpdateEBAResult element.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public UpdateEBAResult As String
    End Class

    ''' <summary>
    ''' Its members are a subset of UpdateCardholderRequest, renumbered so they run from 0 to 4
    ''' without gaps.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="AddCardholder", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class AddCardholderRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdID As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public eWICCardNumber As String

        ''' <summary>
        ''' CardholderTypeCode is at Order 2 here, directly before the person data.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardholderTypeCode As String

        ''' <summary>
        ''' The person object is at Order 3, followed only by the authorization object.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=3), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public CardholderPersonObject As ObrefenMISIntrfaceService.CardholderPersonObject

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=4), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for AddCardholder.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="AddCardholderResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class AddCardholderResponse

        ''' <summary>
        ''' AddCardholderResult is a single string, which is Nothing if the element is absent.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public AddCardholderResult As String
    End Class

    ''' <summary>
    ''' UnlockPINRequest has the smallest request that still carries authorization: two identifiers
    ''' and the SecurityAuthorizationObject.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="UnlockPIN", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class UnlockPINRequest

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public HouseholdID As String

        ''' <summary>
        ''' The card number is at Order 1, after HouseholdID, the same position it holds in every
        ''' request that has both.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=1), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public eWICCardNumber As String

        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=2), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public SecurityAuthorizationObject As ObrefenMISIntrfaceService.SecurityAuthorizationObject
    End Class

    ''' <summary>
    ''' This is the reply wrapper for UnlockPIN.
    ''' </summary>
    <System.ServiceModel.MessageContractAttribute(WrapperName:="UnlockPINResponse", WrapperNamespace:="ns2", IsWrapped:=True)> _
    Public Class UnlockPINResponse

        ''' <summary>
        ''' UnlockPINResult is a string, which is Nothing when the element is missing.
        ''' </summary>
        <System.ServiceModel.MessageBodyMemberAttribute([Namespace]:="", Order:=0), System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)> _
        Public UnlockPINResult As String
    End Class

End Namespace
