Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization


''' <summary>
''' Carries one benefit issuance: household and card identifiers, agency and clinic, a start/end
''' date range, an action code and the food benefit lines. Serializable allows the runtime's
''' field-based serialization, DebuggerStepThrough makes the debugger step over the plain accessors,
''' and DesignerCategory("code") keeps the type out of the visual designer; the same four attributes
''' recur on every data class.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class MonthlyFoodBenefitObject
    
    ''' <summary>
    ''' Nothing by default; a string left as Nothing is left out of the XML, while an empty string
    ''' is written as an empty element.
    ''' </summary>
    Private householdIDField As String
    
    Private eWICCardNumberField As String
    
    ''' <summary>
    ''' Decimal maps to xs:decimal and holds whole identifiers exactly beyond the Long range, for
    ''' example 12345678901234567890, which is larger than Long's maximum of 9223372036854775807.
    ''' </summary>
    Private uniqueBenefitIDField As Decimal
    
    Private localAgencyIDField As String
    
    Private clinicIDField As String
    
    ''' <summary>
    ''' A Date left unset is Date.MinValue, and with no matching Specified flag it is still
    ''' serialized, as 0001-01-01.
    ''' </summary>
    Private benefitStartDateField As Date
    
    Private benefitEndDateField As Date
    
    Private benefitActionCodeField As String
    
    ''' <summary>
    ''' Starts as Nothing; callers must assign an array before indexing into it.
    ''' </summary>
    Private foodBenefitObjectField() As FoodBenefitObject
    
    ''' <summary>
    ''' The property name becomes the element name and XML is case-sensitive, so renaming a property
    ''' changes the message; Unqualified form writes the element without a namespace prefix.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HouseholdID() As String
        Get
            Return Me.householdIDField
        End Get
        Set
            Me.householdIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The lowercase first letter is part of the element name eWICCardNumber; renaming it to start
    ''' with a capital would emit a different element.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property eWICCardNumber() As String
        Get
            Return Me.eWICCardNumberField
        End Get
        Set
            Me.eWICCardNumberField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property UniqueBenefitID() As Decimal
        Get
            Return Me.uniqueBenefitIDField
        End Get
        Set
            Me.uniqueBenefitIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property LocalAgencyID() As String
        Get
            Return Me.localAgencyIDField
        End Get
        Set
            Me.localAgencyIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ClinicID() As String
        Get
            Return Me.clinicIDField
        End Get
        Set
            Me.clinicIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' DataType date writes only the day as xs:date, so a value with a time of 14:30 loses the time
    ''' part on the wire and reads back at midnight.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property BenefitStartDate() As Date
        Get
            Return Me.benefitStartDateField
        End Get
        Set
            Me.benefitStartDateField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property BenefitEndDate() As Date
        Get
            Return Me.benefitEndDateField
        End Get
        Set
            Me.benefitEndDateField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property BenefitActionCode() As String
        Get
            Return Me.benefitActionCodeField
        End Get
        Set
            Me.benefitActionCodeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Serializes as a wrapper element named FoodBenefitObject containing one FoodBenefitObject
    ''' element per entry. A Nothing array leaves the wrapper out, a zero-length array writes an
    ''' empty wrapper, and IsNullable false means Nothing entries are skipped instead of written as
    ''' nil elements.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property FoodBenefitObject() As FoodBenefitObject()
        Get
            Return Me.foodBenefitObjectField
        End Get
        Set
            Me.foodBenefitObjectField = value
        End Set
    End Property
End Class

''' <summary>
''' One benefit line inside a monthly issuance, identified by a category code plus subcategory code
''' and carrying the quantity issued for that pair.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class FoodBenefitObject
    
    Private categoryCodeField As String
    
    Private subcategoryCodeField As String
    
    ''' <summary>
    ''' Decimal keeps fractional quantities exact, so 1.5 is written and read back as 1.5 without
    ''' binary rounding.
    ''' </summary>
    Private benefitQuantityField As Decimal
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CategoryCode() As String
        Get
            Return Me.categoryCodeField
        End Get
        Set
            Me.categoryCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property SubcategoryCode() As String
        Get
            Return Me.subcategoryCodeField
        End Get
        Set
            Me.subcategoryCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property BenefitQuantity() As Decimal
        Get
            Return Me.benefitQuantityField
        End Get
        Set
            Me.benefitQuantityField = value
        End Set
    End Property
End Class

''' <summary>
''' Postal address of a household, made only of strings so every part is optional in the XML: a
''' Nothing value is omitted and an empty string is written as an empty element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class HouseholdMailingAddressObject
    
    Private addressLine1Field As String
    
    Private addressLine2Field As String
    
    Private cityField As String
    
    Private stateAbbreviationField As String
    
    ''' <summary>
    ''' Held as text so leading zeros survive; 01234 stays 01234, whereas a numeric type would
    ''' reduce it to 1234.
    ''' </summary>
    Private zIPCodeField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property AddressLine1() As String
        Get
            Return Me.addressLine1Field
        End Get
        Set
            Me.addressLine1Field = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property AddressLine2() As String
        Get
            Return Me.addressLine2Field
        End Get
        Set
            Me.addressLine2Field = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property City() As String
        Get
            Return Me.cityField
        End Get
        Set
            Me.cityField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property StateAbbreviation() As String
        Get
            Return Me.stateAbbreviationField
        End Get
        Set
            Me.stateAbbreviationField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ZIPCode() As String
        Get
            Return Me.zIPCodeField
        End Get
        Set
            Me.zIPCodeField = value
        End Set
    End Property
End Class

''' <summary>
''' Household record joining identifiers and status/type codes with two nested objects, the
''' head-of-household person and the mailing address, each written as a child element with its own
''' members inside.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class HouseholdObject
    
    Private householdIDField As String
    
    Private householdStatusCodeField As String
    
    Private householdTypeCodeField As String
    
    ''' <summary>
    ''' Nothing by default; when Nothing the HeadOfHouseholdPersonObject element is omitted rather
    ''' than written empty.
    ''' </summary>
    Private headOfHouseholdPersonObjectField As HeadOfHouseholdPersonObject
    
    ''' <summary>
    ''' Same rule as the person field: a Nothing address produces no HouseholdMailingAddressObject
    ''' element.
    ''' </summary>
    Private householdMailingAddressObjectField As HouseholdMailingAddressObject
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HouseholdID() As String
        Get
            Return Me.householdIDField
        End Get
        Set
            Me.householdIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HouseholdStatusCode() As String
        Get
            Return Me.householdStatusCodeField
        End Get
        Set
            Me.householdStatusCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HouseholdTypeCode() As String
        Get
            Return Me.householdTypeCodeField
        End Get
        Set
            Me.householdTypeCodeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The element and the property share the type's name; the element content is the person's own
    ''' properties in turn.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HeadOfHouseholdPersonObject() As HeadOfHouseholdPersonObject
        Get
            Return Me.headOfHouseholdPersonObjectField
        End Get
        Set
            Me.headOfHouseholdPersonObjectField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HouseholdMailingAddressObject() As HouseholdMailingAddressObject
        Get
            Return Me.householdMailingAddressObjectField
        End Get
        Set
            Me.householdMailingAddressObjectField = value
        End Set
    End Property
End Class

''' <summary>
''' Person data for the head of a household, with an optional date of birth controlled by
''' DateOfBirthSpecified. CardholderSearchResultObject also uses this type for its person element.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class HeadOfHouseholdPersonObject
    
    Private firstNameField As String
    
    Private lastNameField As String
    
    Private middleInitialField As String
    
    Private emailAddressField As String
    
    ''' <summary>
    ''' Holds the birth date only; whether it reaches the XML depends on the Specified flag below,
    ''' not on its value.
    ''' </summary>
    Private dateOfBirthField As Date
    
    ''' <summary>
    ''' False on a new object, so DateOfBirth is omitted until a caller sets this True; assigning
    ''' DateOfBirth does not change it. When reading, the serializer sets it True if the element was
    ''' present.
    ''' </summary>
    Private dateOfBirthFieldSpecified As Boolean
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property FirstName() As String
        Get
            Return Me.firstNameField
        End Get
        Set
            Me.firstNameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property LastName() As String
        Get
            Return Me.lastNameField
        End Get
        Set
            Me.lastNameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property MiddleInitial() As String
        Get
            Return Me.middleInitialField
        End Get
        Set
            Me.middleInitialField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property EmailAddress() As String
        Get
            Return Me.emailAddressField
        End Get
        Set
            Me.emailAddressField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Written as xs:date, day only, and only when DateOfBirthSpecified is True.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property DateOfBirth() As Date
        Get
            Return Me.dateOfBirthField
        End Get
        Set
            Me.dateOfBirthField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore keeps the flag itself out of the XML; the serializer pairs it with DateOfBirth by
    ''' the name pattern MemberSpecified, so renaming either property breaks the pairing.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property DateOfBirthSpecified() As Boolean
        Get
            Return Me.dateOfBirthFieldSpecified
        End Get
        Set
            Me.dateOfBirthFieldSpecified = value
        End Set
    End Property
End Class

''' <summary>
''' Same person members as HeadOfHouseholdPersonObject but without a Specified flag, so DateOfBirth
''' is written every time, as 0001-01-01 when never set.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class CardholderPersonObject
    
    Private firstNameField As String
    
    Private lastNameField As String
    
    Private middleInitialField As String
    
    Private emailAddressField As String
    
    ''' <summary>
    ''' No Specified companion exists for this field, so there is no way to leave the date element
    ''' out.
    ''' </summary>
    Private dateOfBirthField As Date
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property FirstName() As String
        Get
            Return Me.firstNameField
        End Get
        Set
            Me.firstNameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property LastName() As String
        Get
            Return Me.lastNameField
        End Get
        Set
            Me.lastNameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property MiddleInitial() As String
        Get
            Return Me.middleInitialField
        End Get
        Set
            Me.middleInitialField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property EmailAddress() As String
        Get
            Return Me.emailAddressField
        End Get
        Set
            Me.emailAddressField = value
        End Set
    End Property
    
    ''' <summary>
    ''' xs:date on the wire, so any time of day is dropped.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property DateOfBirth() As Date
        Get
            Return Me.dateOfBirthField
        End Get
        Set
            Me.dateOfBirthField = value
        End Set
    End Property
End Class

''' <summary>
''' One row of a cardholder search result: a return code, household and card identifiers, cardholder
''' type, the person, and the card's status date, code and reason code.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class CardholderSearchResultObject
    
    ''' <summary>
    ''' Result code for this row as a string; nothing here interprets it, so callers must check it
    ''' themselves.
    ''' </summary>
    Private functionReturnCodeField As String
    
    Private householdIDField As String
    
    Private eWICCardNumberField As String
    
    Private cardholderTypeCodeField As String
    
    ''' <summary>
    ''' Typed as HeadOfHouseholdPersonObject, so this element takes that class's shape, including
    ''' the optional date of birth.
    ''' </summary>
    Private cardholderPersonObjectField As HeadOfHouseholdPersonObject
    
    ''' <summary>
    ''' No DataType is given, so this date serializes as a full xs:dateTime with its time part,
    ''' unlike the date-only fields elsewhere.
    ''' </summary>
    Private cardStatusDateField As Date
    
    ''' <summary>
    ''' Controls whether CardStatusDate is written; set True by the serializer when the element
    ''' arrives, False on a new object.
    ''' </summary>
    Private cardStatusDateFieldSpecified As Boolean
    
    Private cardStatusCodeField As String
    
    Private cardStatusReasonCodeField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property FunctionReturnCode() As String
        Get
            Return Me.functionReturnCodeField
        End Get
        Set
            Me.functionReturnCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property HouseholdID() As String
        Get
            Return Me.householdIDField
        End Get
        Set
            Me.householdIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property eWICCardNumber() As String
        Get
            Return Me.eWICCardNumberField
        End Get
        Set
            Me.eWICCardNumberField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CardholderTypeCode() As String
        Get
            Return Me.cardholderTypeCodeField
        End Get
        Set
            Me.cardholderTypeCodeField = value
        End Set
    End Property
    
    ''' <summary>
    ''' The element is named CardholderPersonObject while its content follows
    ''' HeadOfHouseholdPersonObject; changing the property type would change both the members read
    ''' and how DateOfBirth is handled.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CardholderPersonObject() As HeadOfHouseholdPersonObject
        Get
            Return Me.cardholderPersonObjectField
        End Get
        Set
            Me.cardholderPersonObjectField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Serialized as xs:dateTime; the Date's Kind decides the zone suffix, Utc giving Z, Local
    ''' giving the machine's offset and Unspecified giving none.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CardStatusDate() As Date
        Get
            Return Me.cardStatusDateField
        End Get
        Set
            Me.cardStatusDateField = value
        End Set
    End Property
    
    ''' <summary>
    ''' XmlIgnore hides the flag; the serializer finds it by the name CardStatusDateSpecified to
    ''' decide whether CardStatusDate is emitted.
    ''' </summary>
    <System.Xml.Serialization.XmlIgnoreAttribute()>  _
    Public Property CardStatusDateSpecified() As Boolean
        Get
            Return Me.cardStatusDateFieldSpecified
        End Get
        Set
            Me.cardStatusDateFieldSpecified = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CardStatusCode() As String
        Get
            Return Me.cardStatusCodeField
        End Get
        Set
            Me.cardStatusCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CardStatusReasonCode() As String
        Get
            Return Me.cardStatusReasonCodeField
        End Get
        Set
            Me.cardStatusReasonCodeField = value
        End Set
    End Property
End Class

''' <summary>
''' Balance for one category and subcategory pair, split into the quantity still available and the
''' quantity currently held; both are stored as received and no total is computed here.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class FoodBenefitBalanceObject
    
    Private categoryCodeField As String
    
    Private subcategoryCodeField As String
    
    ''' <summary>
    ''' Decimal so part quantities such as 0.5 stay exact.
    ''' </summary>
    Private availableBenefitQuantityField As Decimal
    
    ''' <summary>
    ''' Kept separate from the available quantity; nothing in this class adds or subtracts the two.
    ''' </summary>
    Private activeHoldQuantityField As Decimal
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property CategoryCode() As String
        Get
            Return Me.categoryCodeField
        End Get
        Set
            Me.categoryCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property SubcategoryCode() As String
        Get
            Return Me.subcategoryCodeField
        End Get
        Set
            Me.subcategoryCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property AvailableBenefitQuantity() As Decimal
        Get
            Return Me.availableBenefitQuantityField
        End Get
        Set
            Me.availableBenefitQuantityField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property ActiveHoldQuantity() As Decimal
        Get
            Return Me.activeHoldQuantityField
        End Get
        Set
            Me.activeHoldQuantityField = value
        End Set
    End Property
End Class

''' <summary>
''' Balance result for one benefit issuance: a return code, the issuance identifier, its date range
''' and the per-category balance lines.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class BenefitBalanceObject
    
    Private functionReturnCodeField As String
    
    Private uniqueBenefitIDField As Decimal
    
    Private benefitStartDateField As Date
    
    Private benefitEndDateField As Date
    
    ''' <summary>
    ''' Although the property is named FoodBenefitObject, its items are FoodBenefitBalanceObject, so
    ''' both the member type and the item element name differ from MonthlyFoodBenefitObject's list.
    ''' </summary>
    Private foodBenefitObjectField() As FoodBenefitBalanceObject
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property FunctionReturnCode() As String
        Get
            Return Me.functionReturnCodeField
        End Get
        Set
            Me.functionReturnCodeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property UniqueBenefitID() As Decimal
        Get
            Return Me.uniqueBenefitIDField
        End Get
        Set
            Me.uniqueBenefitIDField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Date only on the wire; a Date left unset is still written as 0001-01-01 because there is no
    ''' Specified flag.
    ''' </summary>
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property BenefitStartDate() As Date
        Get
            Return Me.benefitStartDateField
        End Get
        Set
            Me.benefitStartDateField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date")>  _
    Public Property BenefitEndDate() As Date
        Get
            Return Me.benefitEndDateField
        End Get
        Set
            Me.benefitEndDateField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Wrapper element FoodBenefitObject with one item element per balance line, item names coming
    ''' from the FoodBenefitBalanceObject type; Nothing entries are skipped and a Nothing array
    ''' writes no wrapper.
    ''' </summary>
    <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified),  _
     System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=false)>  _
    Public Property FoodBenefitObject() As FoodBenefitBalanceObject()
        Get
            Return Me.foodBenefitObjectField
        End Get
        Set
            Me.foodBenefitObjectField = value
        End Set
    End Property
End Class

''' <summary>
''' Identification and authorization values sent with a message: system identifiers, message type
''' and version, agency, workstation, user name, a timestamp and a security token, all plain
''' properties with no validation.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.SerializableAttribute(),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code"),  _
 System.Xml.Serialization.XmlTypeAttribute([Namespace]:="ns2")>  _
Public Class SecurityAuthorizationObject
    
    ''' <summary>
    ''' Short maps to xs:short, range -32768 to 32767; with Option Strict Off an Integer 40000
    ''' assigned here compiles but throws OverflowException at run time.
    ''' </summary>
    Private eWICSystemIDField As Short
    
    Private messageTypeField As String
    
    Private messageVersionField As String
    
    Private wICStateAgencyIDField As String
    
    ''' <summary>
    ''' Same Short range as eWICSystemID; values read from XML outside that range fail
    ''' deserialization.
    ''' </summary>
    Private wICMISSystemIDField As Short
    
    Private workstationIDField As String
    
    Private usernameField As String
    
    ''' <summary>
    ''' No DataType, so this serializes as xs:dateTime including time and a zone suffix that follows
    ''' the Date's Kind.
    ''' </summary>
    Private messageDateAndTimeField As Date
    
    ''' <summary>
    ''' Held and written as the string given; nothing in this class formats, checks or clears it.
    ''' </summary>
    Private securityTokenField As String
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property eWICSystemID() As Short
        Get
            Return Me.eWICSystemIDField
        End Get
        Set
            Me.eWICSystemIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property MessageType() As String
        Get
            Return Me.messageTypeField
        End Get
        Set
            Me.messageTypeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property MessageVersion() As String
        Get
            Return Me.messageVersionField
        End Get
        Set
            Me.messageVersionField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property WICStateAgencyID() As String
        Get
            Return Me.wICStateAgencyIDField
        End Get
        Set
            Me.wICStateAgencyIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property WICMISSystemID() As Short
        Get
            Return Me.wICMISSystemIDField
        End Get
        Set
            Me.wICMISSystemIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property WorkstationID() As String
        Get
            Return Me.workstationIDField
        End Get
        Set
            Me.workstationIDField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property Username() As String
        Get
            Return Me.usernameField
        End Get
        Set
            Me.usernameField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property MessageDateAndTime() As Date
        Get
            Return Me.messageDateAndTimeField
        End Get
        Set
            Me.messageDateAndTimeField = value
        End Set
    End Property
    
    <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified)>  _
    Public Property SecurityToken() As String
        Get
            Return Me.securityTokenField
        End Get
        Set
            Me.securityTokenField = value
        End Set
    End Property
End Class

''' <summary>
''' Delivers the outcome of an asynchronous call whose single result is a string. The base class
''' carries Error, Cancelled and UserState; this class only adds typed access to the first entry of
''' the results array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AdjustBenefitsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    ''' <summary>
    ''' Object array filled by the code that completes the call; index 0 holds the return value, and
    ''' the array reference is kept as passed.
    ''' </summary>
    Private results() As Object
    
    ''' <summary>
    ''' Friend, so only code in this assembly can build these arguments; userState is passed through
    ''' so a handler can match the completion to the call that started it.
    ''' </summary>
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            ' Throws before the array is touched: a TargetInvocationException wrapping Error when
            ' the call failed, or InvalidOperationException when it was cancelled. Reading Result
            ' on a failed call therefore reports the real error instead of a
            ' NullReferenceException on a missing array.
            Me.RaiseExceptionIfNecessary
            ' CType leaves Nothing as Nothing and throws InvalidCastException if index 0 holds
            ' something other than a string.
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call that returns an array of balance records, one
''' BenefitBalanceObject per returned issuance.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetBenefitBalanceCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' Each returned entry has its own FunctionReturnCode, so callers need to check per entry as
    ''' well as checking the call as a whole; the array may be Nothing or zero-length.
    ''' </summary>
    Public ReadOnly Property Result() As BenefitBalanceObject()
        Get
            Me.RaiseExceptionIfNecessary
            ' The cast succeeds only if index 0 already holds a BenefitBalanceObject array; an
            ' array of another element type throws InvalidCastException.
            Return CType(Me.results(0),BenefitBalanceObject())
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call returning cardholder search rows as CardholderSearchResultObject
''' entries.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class GetCardholdersCardsCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As CardholderSearchResultObject()
        Get
            Me.RaiseExceptionIfNecessary
            ' Returns the stored array itself, so changes a handler makes to its elements are seen
            ' by anything else reading Result from the same arguments.
            Return CType(Me.results(0),CardholderSearchResultObject())
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call whose string result is read from index 0 after the error and
''' cancel check.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateCardholderCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call returning a string at index 0; Result throws on failure or
''' cancel like the other classes.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SignOnCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call returning two values, a Boolean result and its Specified flag,
''' stored at index 0 and index 1 of the results array.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class SignOffCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    ''' <summary>
    ''' CType converts Nothing to False, so an absent value reads as False; check
    ''' SignOffResultSpecified before treating False as a real answer.
    ''' </summary>
    Public ReadOnly Property SignOffResult() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),Boolean)
        End Get
    End Property
    
    ''' <summary>
    ''' Index 1 must exist; a results array with one entry makes this property throw
    ''' IndexOutOfRangeException after the error check passes.
    ''' </summary>
    Public ReadOnly Property SignOffResultSpecified() As Boolean
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(1),Boolean)
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call with a single string result at index 0.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class CreateEBACompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Same pattern: typed string access to index 0, guarded by the error and cancel check.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UpdateEBACompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments for a call whose outcome is one string at index 0.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class AddCardholderCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Completion arguments whose Result is the string at index 0, available only when the call neither
''' failed nor was cancelled.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1"),  _
 System.Diagnostics.DebuggerStepThroughAttribute(),  _
 System.ComponentModel.DesignerCategoryAttribute("code")>  _
Public Class UnlockPINCompletedEventArgs
    Inherits System.ComponentModel.AsyncCompletedEventArgs
    
    Private results() As Object
    
    Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
        MyBase.New(exception, cancelled, userState)
        Me.results = results
    End Sub
    
    Public ReadOnly Property Result() As String
        Get
            Me.RaiseExceptionIfNecessary
            Return CType(Me.results(0),String)
        End Get
    End Property
End Class

''' <summary>
''' Handler signature for completion of the AddCardholder call; read e.Error or e.Cancelled before
''' e.Result, since Result throws in those cases.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub AddCardholderCompletedEventHandler(ByVal sender As Object, ByVal e As AddCardholderCompletedEventArgs)

''' <summary>
''' Handler signature receiving AdjustBenefitsCompletedEventArgs; sender is the object that raised
''' the completion.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub AdjustBenefitsCompletedEventHandler(ByVal sender As Object, ByVal e As AdjustBenefitsCompletedEventArgs)

''' <summary>
''' Handler signature receiving CreateEBACompletedEventArgs, whose Result is a string.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub CreateEBACompletedEventHandler(ByVal sender As Object, ByVal e As CreateEBACompletedEventArgs)

''' <summary>
''' Handler signature receiving GetBenefitBalanceCompletedEventArgs, whose Result is an array of
''' BenefitBalanceObject.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetBenefitBalanceCompletedEventHandler(ByVal sender As Object, ByVal e As GetBenefitBalanceCompletedEventArgs)

''' <summary>
''' Handler signature receiving GetCardholdersCardsCompletedEventArgs, whose Result is an array of
''' CardholderSearchResultObject.
''' </summary>
<System.CodeDom.Compiler.GeneratedCodeAttribute("wsdl", "4.0.30319.1")>  _
Public Delegate Sub GetCardholdersCardsCompletedEventHandler(ByVal sender As Object, ByVal e As GetCardholdersCardsCompletedEventArgs)
