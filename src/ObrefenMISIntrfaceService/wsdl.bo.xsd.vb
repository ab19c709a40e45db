Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Xml.Serialization

Namespace ObrefenMISIntrfaceService

    ''' <summary>
    ''' One monthly food benefit issuance for a household's card, with its food items in
    ''' FoodBenefitObject. The GeneratedCode attribute marks this class as schema tool output, and
    ''' changes made here are not carried back into the schema. DebuggerStepThrough makes the
    ''' debugger step over these members.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class MonthlyFoodBenefitObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Backing store for HouseholdID. XmlSerializer ignores private fields and reads and writes
        ''' only through the public properties. Each value therefore reaches the XML through its
        ''' getter, and on reading it arrives through its setter, which also raises PropertyChanged
        ''' while an instance is being deserialized.
        ''' </summary>
        Private householdIDField As String

        ''' <summary>
        ''' Kept as a String, so a card number is written character for character. Any leading zeros
        ''' or embedded spaces are kept, whereas a numeric type would have dropped leading zeros.
        ''' </summary>
        Private eWICCardNumberField As String

        ''' <summary>
        ''' A Decimal keeps up to 28 significant digits exactly, and XmlSerializer writes it in
        ''' invariant form with no group separators. For example, 1234567 is written as 1234567
        ''' whatever the machine culture is.
        ''' </summary>
        Private uniqueBenefitIDField As Decimal

        ''' <summary>
        ''' LocalAgencyID and ClinicID are two independent strings. Nothing in this class checks
        ''' that a clinic belongs to the agency, or that either one is set.
        ''' </summary>
        Private localAgencyIDField As String

        Private clinicIDField As String

        Private benefitStartDateField As Date

        ''' <summary>
        ''' Like BenefitStartDate, this has no Specified flag, so an unassigned end date is written
        ''' as 0001-01-01. Nothing here checks that the end date falls on or after the start date.
        ''' </summary>
        Private benefitEndDateField As Date

        Private benefitActionCodeField As String

        ''' <summary>
        ''' The field starts as Nothing, so a newly built instance writes no FoodBenefitObject
        ''' wrapper at all until an array, even an empty one, is assigned.
        ''' </summary>
        Private foodBenefitObjectField() As FoodBenefitObject

        ''' <summary>
        ''' Order fixes the position of each element in the serialized sequence and must follow the
        ''' schema's element order. Once one member uses Order, XmlSerializer requires it on every
        ''' serialized member of the type, so any new property needs one too. Form Unqualified
        ''' writes child elements without a namespace, although the type itself is in the wic
        ''' namespace.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property HouseholdID() As String
            Get
                Return Me.householdIDField
            End Get
            Set
                ' Stored exactly as given, with no trimming or length check. Assigning Nothing
                ' leaves the HouseholdID element out of the output, while an empty string writes
                ' an empty element.
                Me.householdIDField = value
                Me.RaisePropertyChanged("HouseholdID")
            End Set
        End Property

        ''' <summary>
        ''' No ElementName is given, so the element is named after the property exactly, with its
        ''' lowercase first letter. XML names are case-sensitive, so renaming this property changes
        ''' the wire format.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property eWICCardNumber() As String
            Get
                Return Me.eWICCardNumberField
            End Get
            Set
                Me.eWICCardNumberField = value
                Me.RaisePropertyChanged("eWICCardNumber")
            End Set
        End Property

        ''' <summary>
        ''' UniqueBenefitID is a Decimal, never Nothing, so an unset value is written as 0 rather
        ''' than being left out.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property UniqueBenefitID() As Decimal
            Get
                Return Me.uniqueBenefitIDField
            End Get
            Set
                Me.uniqueBenefitIDField = value
                Me.RaisePropertyChanged("UniqueBenefitID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property LocalAgencyID() As String
            Get
                Return Me.localAgencyIDField
            End Get
            Set
                Me.localAgencyIDField = value
                Me.RaisePropertyChanged("LocalAgencyID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property ClinicID() As String
            Get
                Return Me.clinicIDField
            End Get
            Set
                Me.clinicIDField = value
                Me.RaisePropertyChanged("ClinicID")
            End Set
        End Property

        ''' <summary>
        ''' BenefitStartDate has no Specified companion, so it is always written. An unset value
        ''' goes out as Date.MinValue rather than being omitted.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=5)>  _
        Public Property BenefitStartDate() As Date
            Get
                Return Me.benefitStartDateField
            End Get
            Set
                Me.benefitStartDateField = value
                Me.RaisePropertyChanged("BenefitStartDate")
            End Set
        End Property

        ''' <summary>
        ''' Written as year-month-day only. A value holding 14:30 goes out with just its calendar
        ''' day, and when read back it comes in at midnight, so the time cannot survive a round
        ''' trip.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=6)>  _
        Public Property BenefitEndDate() As Date
            Get
                Return Me.benefitEndDateField
            End Get
            Set
                Me.benefitEndDateField = value
                Me.RaisePropertyChanged("BenefitEndDate")
            End Set
        End Property

        ''' <summary>
        ''' Nothing here limits BenefitActionCode to a set of codes. Any string, including Nothing,
        ''' is stored and written as given.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property BenefitActionCode() As String
            Get
                Return Me.benefitActionCodeField
            End Get
            Set
                Me.benefitActionCodeField = value
                Me.RaisePropertyChanged("BenefitActionCode")
            End Set
        End Property

        ''' <summary>
        ''' The wrapper element takes its name from the property, and each child element takes the
        ''' item type's name, so both are FoodBenefitObject here. A Nothing array leaves the wrapper
        ''' out, while an empty array writes an empty wrapper. With IsNullable False, Nothing
        ''' entries are not written as nil elements.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>  _
        Public Property FoodBenefitObject() As FoodBenefitObject()
            Get
                Return Me.foodBenefitObjectField
            End Get
            Set
                ' The getter hands back the stored array itself, not a copy. Changing its elements
                ' in place raises no PropertyChanged; only assigning a new array does.
                Me.foodBenefitObjectField = value
                ' PropertyName is "FoodBenefitObject" here, which is also the name of a class.
                ' Handlers see this same name whether the new array is longer, shorter, empty or
                ' Nothing.
                Me.RaisePropertyChanged("FoodBenefitObject")
            End Set
        End Property

        ''' <summary>
        ''' This event is raised by every setter of the class, including the setter of the XmlIgnore
        ''' flag, which is not itself serialized.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        ''' <summary>
        ''' Every setter calls this after storing the value, so handlers already see the new value.
        ''' It fires even when the assigned value equals the old one. The name passed must match the
        ''' property name exactly or bound controls will not refresh. With no subscribers,
        ''' RaiseEvent does nothing.
        ''' </summary>
        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Each call builds a new PropertyChangedEventArgs and passes Me as the sender.
            ' Handlers run synchronously inside the setter, so an exception thrown by a handler
            ' leaves the setter after the field has already been updated.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Personal details of a cardholder. DateOfBirth has no Specified companion, so it is always
    ''' written, as Date.MinValue when unset.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class CardholderPersonObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' The name fields are plain strings with no length or format checks. MiddleInitial, for
        ''' example, is not limited to one character by this class.
        ''' </summary>
        Private firstNameField As String

        Private lastNameField As String

        Private middleInitialField As String

        ''' <summary>
        ''' EmailAddress is stored as given, and no address format is checked here.
        ''' </summary>
        Private emailAddressField As String

        ''' <summary>
        ''' HeadOfHouseholdPersonObject has a DateOfBirthSpecified flag and this class does not.
        ''' Copying a person with no date of birth from that type into this one makes the output
        ''' carry 0001-01-01 instead of leaving the element out.
        ''' </summary>
        Private dateOfBirthField As Date

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
                Me.RaisePropertyChanged("FirstName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
                Me.RaisePropertyChanged("LastName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property MiddleInitial() As String
            Get
                Return Me.middleInitialField
            End Get
            Set
                Me.middleInitialField = value
                Me.RaisePropertyChanged("MiddleInitial")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
                Me.RaisePropertyChanged("EmailAddress")
            End Set
        End Property

        ''' <summary>
        ''' The date-only DataType drops any time of day on writing. A value read back always holds
        ''' its day at midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=4)>  _
        Public Property DateOfBirth() As Date
            Get
                Return Me.dateOfBirthField
            End Get
            Set
                Me.dateOfBirthField = value
                Me.RaisePropertyChanged("DateOfBirth")
            End Set
        End Property

        ''' <summary>
        ''' Every class in this file declares its own event and there is no shared base type. Code
        ''' that listens to several of these objects must subscribe to each instance separately.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Follows the same pattern as the other classes: a new args object on each call, Me as
            ' the sender, and handlers running inside the setter after the store.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Result of a cardholder search. CardStatusDate is the only member here that can be left out
    ''' through a Specified flag; the other value-type member is always present.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class CardholderSearchResultObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Nothing in this class reads FunctionReturnCode or checks the other members against it. A
        ''' result can carry a return code together with any mix of filled or empty search fields.
        ''' </summary>
        Private functionReturnCodeField As String

        Private householdIDField As String

        Private eWICCardNumberField As String

        Private cardholderTypeCodeField As String

        ''' <summary>
        ''' This field holds a HeadOfHouseholdPersonObject, not the CardholderPersonObject class.
        ''' The nested date of birth therefore follows that type's DateOfBirthSpecified rule and can
        ''' be left out of the XML.
        ''' </summary>
        Private cardholderPersonObjectField As HeadOfHouseholdPersonObject

        ''' <summary>
        ''' Defaults to Date.MinValue. When the element is absent on reading, this field keeps that
        ''' default and CardStatusDateSpecified stays False, so check the flag before trusting the
        ''' date.
        ''' </summary>
        Private cardStatusDateField As Date

        Private cardStatusDateFieldSpecified As Boolean

        ''' <summary>
        ''' CardStatusCode and CardStatusReasonCode are independent strings. Nothing here requires a
        ''' reason code when a status code is set, or the other way round.
        ''' </summary>
        Private cardStatusCodeField As String

        Private cardStatusReasonCodeField As String

        ''' <summary>
        ''' FunctionReturnCode is written first, as Order 0, ahead of the search data.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property FunctionReturnCode() As String
            Get
                Return Me.functionReturnCodeField
            End Get
            Set
                Me.functionReturnCodeField = value
                Me.RaisePropertyChanged("FunctionReturnCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property HouseholdID() As String
            Get
                Return Me.householdIDField
            End Get
            Set
                Me.householdIDField = value
                Me.RaisePropertyChanged("HouseholdID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property eWICCardNumber() As String
            Get
                Return Me.eWICCardNumberField
            End Get
            Set
                Me.eWICCardNumberField = value
                Me.RaisePropertyChanged("eWICCardNumber")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property CardholderTypeCode() As String
            Get
                Return Me.cardholderTypeCodeField
            End Get
            Set
                Me.cardholderTypeCodeField = value
                Me.RaisePropertyChanged("CardholderTypeCode")
            End Set
        End Property

        ''' <summary>
        ''' The element name comes from the property, CardholderPersonObject. The declared type only
        ''' decides what is written inside it.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property CardholderPersonObject() As HeadOfHouseholdPersonObject
            Get
                Return Me.cardholderPersonObjectField
            End Get
            Set
                Me.cardholderPersonObjectField = value
                ' Assigning a new person object raises this event on the search result. Later
                ' changes made inside that person object raise only the person's own
                ' PropertyChanged, and nothing here forwards them.
                Me.RaisePropertyChanged("CardholderPersonObject")
            End Set
        End Property

        ''' <summary>
        ''' DataType "date" writes only the calendar date. Any time of day is dropped, and a value
        ''' read back always has midnight as its time.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=5)>  _
        Public Property CardStatusDate() As Date
            Get
                Return Me.cardStatusDateField
            End Get
            Set
                Me.cardStatusDateField = value
                Me.RaisePropertyChanged("CardStatusDate")
            End Set
        End Property

        ''' <summary>
        ''' CardStatusDateSpecified is the companion flag that XmlSerializer reads for
        ''' CardStatusDate. While it is False the CardStatusDate element is left out entirely. On
        ''' reading, it becomes True only when that element is present. Assigning CardStatusDate
        ''' does not set it, so a caller that sets a date must also set this to True or the date is
        ''' never written.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property CardStatusDateSpecified() As Boolean
            Get
                Return Me.cardStatusDateFieldSpecified
            End Get
            Set
                Me.cardStatusDateFieldSpecified = value
                ' Setting the flag raises its own notification, separate from the one for
                ' CardStatusDate. A caller that sets both the date and the flag therefore produces
                ' two PropertyChanged events.
                Me.RaisePropertyChanged("CardStatusDateSpecified")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
        Public Property CardStatusCode() As String
            Get
                Return Me.cardStatusCodeField
            End Get
            Set
                Me.cardStatusCodeField = value
                Me.RaisePropertyChanged("CardStatusCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property CardStatusReasonCode() As String
            Get
                Return Me.cardStatusReasonCodeField
            End Get
            Set
                Me.cardStatusReasonCodeField = value
                Me.RaisePropertyChanged("CardStatusReasonCode")
            End Set
        End Property

        ''' <summary>
        ''' A subscriber here hears only changes to this result's own members. It does not hear
        ''' changes made inside CardholderPersonObject.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Sender is always Me, and a fresh args object is created for each notification.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Balance for one food category and subcategory. AvailableBenefitQuantity and
    ''' ActiveHoldQuantity are stored separately, and nothing here nets one against the other.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class FoodBenefitBalanceObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Nothing here keeps category and subcategory pairs unique within a FoodBenefitObject
        ''' array. Two entries with the same pair are both serialized as separate elements.
        ''' </summary>
        Private categoryCodeField As String

        Private subcategoryCodeField As String

        ''' <summary>
        ''' An unset quantity is written as 0, so a zero in the output does not show whether the
        ''' value was ever assigned.
        ''' </summary>
        Private availableBenefitQuantityField As Decimal

        ''' <summary>
        ''' Neither quantity is checked for sign or range. A negative Decimal is stored and written
        ''' with its minus sign, for example -1.5 as -1.5.
        ''' </summary>
        Private activeHoldQuantityField As Decimal

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property CategoryCode() As String
            Get
                Return Me.categoryCodeField
            End Get
            Set
                Me.categoryCodeField = value
                Me.RaisePropertyChanged("CategoryCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property SubcategoryCode() As String
            Get
                Return Me.subcategoryCodeField
            End Get
            Set
                Me.subcategoryCodeField = value
                Me.RaisePropertyChanged("SubcategoryCode")
            End Set
        End Property

        ''' <summary>
        ''' Written in invariant culture with a period as the decimal separator. For example, 2.5
        ''' goes out as 2.5 even on a machine whose culture uses a comma.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property AvailableBenefitQuantity() As Decimal
            Get
                Return Me.availableBenefitQuantityField
            End Get
            Set
                Me.availableBenefitQuantityField = value
                Me.RaisePropertyChanged("AvailableBenefitQuantity")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property ActiveHoldQuantity() As Decimal
            Get
                Return Me.activeHoldQuantityField
            End Get
            Set
                Me.activeHoldQuantityField = value
                Me.RaisePropertyChanged("ActiveHoldQuantity")
            End Set
        End Property

        ''' <summary>
        ''' Assigning a new quantity raises this event even when it equals the old one, so a handler
        ''' cannot treat each notification as a real change.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: Me as the sender and a new args object on each
            ' call.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Balance for one benefit issuance, with a FoodBenefitBalanceObject entry per category in
    ''' FoodBenefitObject. Both dates are always written.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class BenefitBalanceObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' Nothing in this class reads FunctionReturnCode. Callers decide for themselves whether
        ''' the remaining members are meaningful for a given code.
        ''' </summary>
        Private functionReturnCodeField As String

        ''' <summary>
        ''' Uses the same Decimal type as MonthlyFoodBenefitObject.UniqueBenefitID, so a balance and
        ''' an issuance can be matched on this value without any conversion.
        ''' </summary>
        Private uniqueBenefitIDField As Decimal

        ''' <summary>
        ''' Neither date has a Specified flag. An unset start or end date is written as 0001-01-01,
        ''' and nothing checks their order.
        ''' </summary>
        Private benefitStartDateField As Date

        Private benefitEndDateField As Date

        ''' <summary>
        ''' The element type is FoodBenefitBalanceObject even though the field and property carry
        ''' the FoodBenefitObject name. Code that walks this array gets balance entries, each with
        ''' AvailableBenefitQuantity and ActiveHoldQuantity, not issued quantities.
        ''' </summary>
        Private foodBenefitObjectField() As FoodBenefitBalanceObject

        ''' <summary>
        ''' FunctionReturnCode is written first here as well, ahead of the benefit identifier and
        ''' dates.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property FunctionReturnCode() As String
            Get
                Return Me.functionReturnCodeField
            End Get
            Set
                Me.functionReturnCodeField = value
                Me.RaisePropertyChanged("FunctionReturnCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property UniqueBenefitID() As Decimal
            Get
                Return Me.uniqueBenefitIDField
            End Get
            Set
                Me.uniqueBenefitIDField = value
                Me.RaisePropertyChanged("UniqueBenefitID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=2)>  _
        Public Property BenefitStartDate() As Date
            Get
                Return Me.benefitStartDateField
            End Get
            Set
                Me.benefitStartDateField = value
                Me.RaisePropertyChanged("BenefitStartDate")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=3)>  _
        Public Property BenefitEndDate() As Date
            Get
                Return Me.benefitEndDateField
            End Get
            Set
                Me.benefitEndDateField = value
                Me.RaisePropertyChanged("BenefitEndDate")
            End Set
        End Property

        ''' <summary>
        ''' Here the children are named FoodBenefitBalanceObject after the item type, while the
        ''' wrapper keeps the FoodBenefitObject name from the property.
        ''' </summary>
        <System.Xml.Serialization.XmlArrayAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4),  _
         System.Xml.Serialization.XmlArrayItemAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, IsNullable:=False)>  _
        Public Property FoodBenefitObject() As FoodBenefitBalanceObject()
            Get
                Return Me.foodBenefitObjectField
            End Get
            Set
                Me.foodBenefitObjectField = value
                ' Replacing the array raises this event, but editing entries of the current array
                ' in place does not.
                Me.RaisePropertyChanged("FoodBenefitObject")
            End Set
        End Property

        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: a new args object on each call, with Me as the
            ' sender.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' One food category and subcategory with an issued quantity. It is the item type of
    ''' MonthlyFoodBenefitObject.FoodBenefitObject, so each array entry becomes a FoodBenefitObject
    ''' element holding these three children in Order 0 to 2.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class FoodBenefitObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' CategoryCode and SubcategoryCode are written in that order, ahead of the quantity.
        ''' Nothing here checks that a subcategory belongs to its category.
        ''' </summary>
        Private categoryCodeField As String

        Private subcategoryCodeField As String

        ''' <summary>
        ''' Defaults to 0 and has no Specified flag, so a zero quantity and an unset quantity look
        ''' the same in the output.
        ''' </summary>
        Private benefitQuantityField As Decimal

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property CategoryCode() As String
            Get
                Return Me.categoryCodeField
            End Get
            Set
                Me.categoryCodeField = value
                Me.RaisePropertyChanged("CategoryCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property SubcategoryCode() As String
            Get
                Return Me.subcategoryCodeField
            End Get
            Set
                Me.subcategoryCodeField = value
                Me.RaisePropertyChanged("SubcategoryCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property BenefitQuantity() As Decimal
            Get
                Return Me.benefitQuantityField
            End Get
            Set
                Me.benefitQuantityField = value
                Me.RaisePropertyChanged("BenefitQuantity")
            End Set
        End Property

        ''' <summary>
        ''' Handlers attached to an entry here are not told when MonthlyFoodBenefitObject swaps its
        ''' array. That change is raised only by the parent object.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: Me as the sender and a new args object for each
            ' call.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Person details used as the head of household in HouseholdObject and as the cardholder in
    ''' CardholderSearchResultObject. It has the same five elements, in the same order, as
    ''' CardholderPersonObject, but DateOfBirth can be left out through DateOfBirthSpecified.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class HeadOfHouseholdPersonObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private firstNameField As String

        Private lastNameField As String

        Private middleInitialField As String

        Private emailAddressField As String

        ''' <summary>
        ''' Defaults to Date.MinValue, and the DateOfBirth element is written only while
        ''' DateOfBirthSpecified is True.
        ''' </summary>
        Private dateOfBirthField As Date

        ''' <summary>
        ''' Starts False, so by default DateOfBirth is omitted. On reading, XmlSerializer sets it to
        ''' True only when a DateOfBirth element is present.
        ''' </summary>
        Private dateOfBirthFieldSpecified As Boolean

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property FirstName() As String
            Get
                Return Me.firstNameField
            End Get
            Set
                Me.firstNameField = value
                Me.RaisePropertyChanged("FirstName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property LastName() As String
            Get
                Return Me.lastNameField
            End Get
            Set
                Me.lastNameField = value
                Me.RaisePropertyChanged("LastName")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property MiddleInitial() As String
            Get
                Return Me.middleInitialField
            End Get
            Set
                Me.middleInitialField = value
                Me.RaisePropertyChanged("MiddleInitial")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property EmailAddress() As String
            Get
                Return Me.emailAddressField
            End Get
            Set
                Me.emailAddressField = value
                Me.RaisePropertyChanged("EmailAddress")
            End Set
        End Property

        ''' <summary>
        ''' Date only: any time of day is dropped on writing, and a value read back comes in at
        ''' midnight.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, DataType:="date", Order:=4)>  _
        Public Property DateOfBirth() As Date
            Get
                Return Me.dateOfBirthField
            End Get
            Set
                ' Setting DateOfBirth leaves DateOfBirthSpecified unchanged. To send a date,
                ' assign the date and also set DateOfBirthSpecified to True, otherwise the element
                ' is never written.
                Me.dateOfBirthField = value
                Me.RaisePropertyChanged("DateOfBirth")
            End Set
        End Property

        ''' <summary>
        ''' XmlIgnore keeps the flag from being written as an element of its own. The serializer
        ''' pairs it with DateOfBirth purely by name, DateOfBirth plus Specified, so renaming either
        ''' property breaks that link silently.
        ''' </summary>
        <System.Xml.Serialization.XmlIgnoreAttribute()>  _
        Public Property DateOfBirthSpecified() As Boolean
            Get
                Return Me.dateOfBirthFieldSpecified
            End Get
            Set
                Me.dateOfBirthFieldSpecified = value
                Me.RaisePropertyChanged("DateOfBirthSpecified")
            End Set
        End Property

        ''' <summary>
        ''' Raised for the flag as well as for the five data properties, because the setter of every
        ''' property calls RaisePropertyChanged.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: a new args object on each call, Me as the sender,
            ' and handlers running after the store.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Mailing address of a household, nested under HouseholdObject. Its five strings are written
    ''' in Order 0 to 4, and each one is left out while it is Nothing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class HouseholdMailingAddressObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' AddressLine1 and AddressLine2 are independent strings. Nothing here requires the first
        ''' one to be filled before the second.
        ''' </summary>
        Private addressLine1Field As String

        Private addressLine2Field As String

        Private cityField As String

        ''' <summary>
        ''' StateAbbreviation has no length or case check, so a two-letter code and a full state
        ''' name are both accepted.
        ''' </summary>
        Private stateAbbreviationField As String

        ''' <summary>
        ''' Stored as a String, so leading zeros and any extension with a hyphen stay exactly as
        ''' written. The element name, ZIPCode, comes from the property and not from this field.
        ''' </summary>
        Private zIPCodeField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property AddressLine1() As String
            Get
                Return Me.addressLine1Field
            End Get
            Set
                Me.addressLine1Field = value
                Me.RaisePropertyChanged("AddressLine1")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property AddressLine2() As String
            Get
                Return Me.addressLine2Field
            End Get
            Set
                Me.addressLine2Field = value
                Me.RaisePropertyChanged("AddressLine2")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property City() As String
            Get
                Return Me.cityField
            End Get
            Set
                Me.cityField = value
                Me.RaisePropertyChanged("City")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property StateAbbreviation() As String
            Get
                Return Me.stateAbbreviationField
            End Get
            Set
                Me.stateAbbreviationField = value
                Me.RaisePropertyChanged("StateAbbreviation")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property ZIPCode() As String
            Get
                Return Me.zIPCodeField
            End Get
            Set
                Me.zIPCodeField = value
                Me.RaisePropertyChanged("ZIPCode")
            End Set
        End Property

        ''' <summary>
        ''' A listener on HouseholdObject is not told about edits made to this address. It must
        ''' subscribe here separately.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: Me as the sender and a new args object for each
            ' call.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Household record that links HouseholdID and its status and type codes to a head-of-household
    ''' person and a mailing address. The two nested objects are written inline as child elements in
    ''' Order 3 and 4, with their own members nested inside them.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class HouseholdObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        Private householdIDField As String

        Private householdStatusCodeField As String

        Private householdTypeCodeField As String

        ''' <summary>
        ''' Starts as Nothing, and the HeadOfHouseholdPersonObject element is left out while it
        ''' stays Nothing. Edits made later inside the person object raise only that object's own
        ''' event.
        ''' </summary>
        Private headOfHouseholdPersonObjectField As HeadOfHouseholdPersonObject

        ''' <summary>
        ''' Also Nothing until assigned. A household with no address serializes without the
        ''' HouseholdMailingAddressObject element.
        ''' </summary>
        Private householdMailingAddressObjectField As HouseholdMailingAddressObject

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property HouseholdID() As String
            Get
                Return Me.householdIDField
            End Get
            Set
                Me.householdIDField = value
                Me.RaisePropertyChanged("HouseholdID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property HouseholdStatusCode() As String
            Get
                Return Me.householdStatusCodeField
            End Get
            Set
                Me.householdStatusCodeField = value
                Me.RaisePropertyChanged("HouseholdStatusCode")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property HouseholdTypeCode() As String
            Get
                Return Me.householdTypeCodeField
            End Get
            Set
                Me.householdTypeCodeField = value
                Me.RaisePropertyChanged("HouseholdTypeCode")
            End Set
        End Property

        ''' <summary>
        ''' The element name comes from the property, which here matches its type name.
        ''' </summary>
        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property HeadOfHouseholdPersonObject() As HeadOfHouseholdPersonObject
            Get
                Return Me.headOfHouseholdPersonObjectField
            End Get
            Set
                Me.headOfHouseholdPersonObjectField = value
                Me.RaisePropertyChanged("HeadOfHouseholdPersonObject")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property HouseholdMailingAddressObject() As HouseholdMailingAddressObject
            Get
                Return Me.householdMailingAddressObjectField
            End Get
            Set
                Me.householdMailingAddressObjectField = value
                Me.RaisePropertyChanged("HouseholdMailingAddressObject")
            End Set
        End Property

        ''' <summary>
        ''' This event covers only the five direct members. Nested person and address changes are
        ''' not forwarded.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: a new args object on each call, with Me as the
            ' sender.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

    ''' <summary>
    ''' Message header carrying system and agency identifiers, message type and version, workstation
    ''' and user, a timestamp and SecurityToken, written in Order 0 to 8. Nothing here fills these
    ''' values in, so the caller must set each one before serializing.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Xml", "4.0.30319.34283"),  _
     System.SerializableAttribute(),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code"),  _
     System.Xml.Serialization.XmlTypeAttribute([Namespace]:="http://www.fns.usda.gov/wic")>  _
    Public Class SecurityAuthorizationObject
        Inherits Object
        Implements System.ComponentModel.INotifyPropertyChanged

        ''' <summary>
        ''' A Short holds -32768 to 32767. An unassigned ID is written as 0, and reading a value
        ''' outside that range makes deserialization fail.
        ''' </summary>
        Private eWICSystemIDField As Short

        Private messageTypeField As String

        Private messageVersionField As String

        Private wICStateAgencyIDField As String

        ''' <summary>
        ''' Same Short rules as eWICSystemID: unset values are written as 0, and out-of-range input
        ''' fails when read.
        ''' </summary>
        Private wICMISSystemIDField As Short

        Private workstationIDField As String

        Private usernameField As String

        ''' <summary>
        ''' Has no DataType, unlike the date-only properties elsewhere in this file. It is written
        ''' as a full dateTime that includes the time of day, and a value that was never set goes
        ''' out as Date.MinValue.
        ''' </summary>
        Private messageDateAndTimeField As Date

        ''' <summary>
        ''' SecurityToken is stored as given and is written as the last element, Order 8. Nothing in
        ''' this class creates it or checks it.
        ''' </summary>
        Private securityTokenField As String

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=0)>  _
        Public Property eWICSystemID() As Short
            Get
                Return Me.eWICSystemIDField
            End Get
            Set
                Me.eWICSystemIDField = value
                Me.RaisePropertyChanged("eWICSystemID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=1)>  _
        Public Property MessageType() As String
            Get
                Return Me.messageTypeField
            End Get
            Set
                Me.messageTypeField = value
                Me.RaisePropertyChanged("MessageType")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=2)>  _
        Public Property MessageVersion() As String
            Get
                Return Me.messageVersionField
            End Get
            Set
                Me.messageVersionField = value
                Me.RaisePropertyChanged("MessageVersion")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=3)>  _
        Public Property WICStateAgencyID() As String
            Get
                Return Me.wICStateAgencyIDField
            End Get
            Set
                Me.wICStateAgencyIDField = value
                Me.RaisePropertyChanged("WICStateAgencyID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=4)>  _
        Public Property WICMISSystemID() As Short
            Get
                Return Me.wICMISSystemIDField
            End Get
            Set
                Me.wICMISSystemIDField = value
                Me.RaisePropertyChanged("WICMISSystemID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=5)>  _
        Public Property WorkstationID() As String
            Get
                Return Me.workstationIDField
            End Get
            Set
                Me.workstationIDField = value
                Me.RaisePropertyChanged("WorkstationID")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=6)>  _
        Public Property Username() As String
            Get
                Return Me.usernameField
            End Get
            Set
                Me.usernameField = value
                Me.RaisePropertyChanged("Username")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=7)>  _
        Public Property MessageDateAndTime() As Date
            Get
                Return Me.messageDateAndTimeField
            End Get
            Set
                ' Storing the time raises PropertyChanged like every other setter. Nothing here
                ' stamps the current time automatically.
                Me.messageDateAndTimeField = value
                Me.RaisePropertyChanged("MessageDateAndTime")
            End Set
        End Property

        <System.Xml.Serialization.XmlElementAttribute(Form:=System.Xml.Schema.XmlSchemaForm.Unqualified, Order:=8)>  _
        Public Property SecurityToken() As String
            Get
                Return Me.securityTokenField
            End Get
            Set
                Me.securityTokenField = value
                Me.RaisePropertyChanged("SecurityToken")
            End Set
        End Property

        ''' <summary>
        ''' Raised for each of the nine members, so setting up a full header fires nine
        ''' notifications.
        ''' </summary>
        Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged

        Protected Sub RaisePropertyChanged(ByVal propertyName As String)
            ' Same pattern as the other classes: Me as the sender and a new args object for each
            ' call.
            RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs(propertyName))
        End Sub
    End Class

End Namespace
