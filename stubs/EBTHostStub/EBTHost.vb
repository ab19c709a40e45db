' Stand-in for the EBT host (see EBTHost below); not the real card processor.
Imports System.Net
Imports System.Threading
Imports System.Xml

''' <summary>
''' Stand-in for the EBT host, the card processor behind MISInterfaceService and
''' ObrefenMISIntrfaceService.MISInterfaceClient, which can't be had here. It answers the ten MIS
''' interface operations as SOAP 1.1 document/literal over HTTP and keeps households, cards and
''' benefits in memory while it runs.
''' Return codes: 0000 success, 0003 token not issued here or signed off, 0018 already there,
''' 0007 unknown household, 0008 unknown card.
''' </summary>
Public Class EBTHost

    Private Shared ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private Shared ReadOnly Ns2 As XNamespace = "ns2"

    Private ReadOnly userId As String
    Private ReadOnly password As String
    Private ReadOnly tokens As New HashSet(Of String)
    Private listener As HttpListener

    Public ReadOnly Property Url As String
    ''' <summary>HouseholdObject elements by household id.</summary>
    Public ReadOnly Property Households As New Dictionary(Of String, XElement)
    ''' <summary>Card elements (HouseholdID, CardholderTypeCode, status fields, person) by card number.</summary>
    Public ReadOnly Property Cards As New Dictionary(Of String, XElement)
    ''' <summary>MonthlyFoodBenefitObject elements by card number and UniqueBenefitID.</summary>
    Public ReadOnly Property Benefits As New Dictionary(Of String, XElement)
    ''' <summary>How many requests it has received.</summary>
    Public Property Requests As Integer

    Public Sub New(ByVal url As String, ByVal userId As String, ByVal password As String)
        Me.Url = url
        Me.userId = userId
        Me.password = password
    End Sub

    Public Sub Start()
        listener = New HttpListener
        listener.Prefixes.Add(Url)
        listener.Start()
        Dim serving As New Thread(AddressOf Serve) With {.IsBackground = True}
        serving.Start(listener)
    End Sub

    Public Sub [Stop]()
        listener.Close()
    End Sub

    Private Sub Serve(ByVal state As Object)
        Dim open As HttpListener = DirectCast(state, HttpListener)
        While open.IsListening
            Dim context As HttpListenerContext
            Try
                context = open.GetContext()
            Catch ex As Exception
                Return ' closed by Stop
            End Try
            Requests += 1
            Dim reply As XElement
            Try
                Dim body As XElement = XDocument.Load(context.Request.InputStream).Root.Element(Soap + "Body").Elements().First()
                reply = New XElement(Ns2 + (body.Name.LocalName & "Response"), New XElement(body.Name.LocalName & "Result", Answer(body)))
            Catch ex As Exception
                context.Response.StatusCode = 500
                reply = New XElement(Soap + "Fault", New XElement("faultcode", "soap:Server"), New XElement("faultstring", ex.Message))
            End Try
            context.Response.ContentType = "text/xml; charset=utf-8"
            Using writer As XmlWriter = XmlWriter.Create(context.Response.OutputStream, New XmlWriterSettings With {.Encoding = New Text.UTF8Encoding(False)})
                Dim envelope As New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap), New XElement(Soap + "Body", reply))
                envelope.WriteTo(writer)
            End Using
            context.Response.Close()
        End While
    End Sub

    ''' <summary>The content of the operation's Result element.</summary>
    Private Function Answer(ByVal request As XElement) As Object
        Select Case request.Name.LocalName
            Case "SignOn"
                If Text(request, "UserID") <> userId OrElse Text(request, "Password") <> password Then Return ""
                Dim token As String = Guid.NewGuid().ToString("N")
                tokens.Add(token)
                Return token
            Case "SignOff"
                Return XmlConvert.ToString(tokens.Remove(Text(request, "SessionID")))
        End Select

        Dim card As String = If(Text(request, "eWICCardNumber"), Text(Child(request, "MonthlyFoodBenefitObject"), "eWICCardNumber"))
        If Not tokens.Contains(Text(Child(request, "SecurityAuthorizationObject"), "SecurityToken")) Then
            If request.Name.LocalName.StartsWith("Get") Then Return Row(request, "0003")
            Return "0003"
        End If

        Select Case request.Name.LocalName
            Case "CreateEBA", "UpdateEBA"
                Dim household As XElement = Child(request, "HouseholdObject")
                Dim id As String = Text(household, "HouseholdID")
                If request.Name.LocalName = "CreateEBA" AndAlso Households.ContainsKey(id) Then Return "0018"
                If request.Name.LocalName = "UpdateEBA" AndAlso Not Households.ContainsKey(id) Then Return "0007"
                Households(id) = household
                Return "0000"
            Case "AddCardholder"
                If Not Households.ContainsKey(Text(request, "HouseholdID")) Then Return "0007"
                If Cards.ContainsKey(card) Then Return "0018"
                Cards(card) = New XElement("Card", Child(request, "HouseholdID"), Child(request, "CardholderTypeCode"), Child(request, "CardholderPersonObject"))
                Return "0000"
            Case "GetCardholdersCards"
                If Not Households.ContainsKey(Text(request, "HouseholdID")) Then Return Row(request, "0007")
                Return SearchCards(request)
            Case "GetBenefitBalance"
                If Not Cards.ContainsKey(card) Then Return Row(request, "0008")
                Return BenefitBalances(request, card)
        End Select

        If Not Cards.ContainsKey(card) Then Return "0008"
        Select Case request.Name.LocalName
            Case "UpdateCardholder"
                For Each name As String In {"CardStatusCode", "CardStatusReasonCode", "CardStatusDate", "ReplacementeWICCardNumber", "CardholderTypeCode", "CardholderPersonObject"}
                    Cards(card).SetElementValue(name, Nothing)
                    Cards(card).Add(Child(request, name))
                Next
            Case "AdjustBenefits"
                Dim benefit As XElement = Child(request, "MonthlyFoodBenefitObject")
                Benefits(card & "|" & Text(benefit, "UniqueBenefitID")) = benefit
            Case "UnlockPIN"
            Case Else
                Throw New InvalidOperationException("Unknown operation " & request.Name.LocalName)
        End Select
        Return "0000"
    End Function

    ''' <summary>The household's cards that match the card number, status and type given, at most the count asked.</summary>
    Private Function SearchCards(ByVal request As XElement) As IEnumerable(Of XElement)
        Dim first As Date = Day(request, "SearchStartDate"), last As Date = Day(request, "SearchEndDate")
        Return From entry In Cards
               Let card = entry.Value
               Where Text(card, "HouseholdID") = Text(request, "HouseholdID") AndAlso
                     Matches(request, "eWICCardNumber", entry.Key) AndAlso
                     Matches(request, "CardStatusCode", Text(card, "CardStatusCode")) AndAlso
                     Matches(request, "CardholderTypeCode", Text(card, "CardholderTypeCode")) AndAlso
                     (Child(card, "CardStatusDate") Is Nothing OrElse (Day(card, "CardStatusDate") >= first AndAlso Day(card, "CardStatusDate") <= last))
               Take Short.Parse(Text(request, "MaximumRequestedCount"))
               Select New XElement("CardholderSearchResultObject",
                   New XElement("FunctionReturnCode", "0000"),
                   Child(card, "HouseholdID"),
                   New XElement("eWICCardNumber", entry.Key),
                   Child(card, "CardholderTypeCode"),
                   Child(card, "CardholderPersonObject"),
                   If(Child(card, "CardStatusDate") Is Nothing, Nothing, New XElement("CardStatusDate", XmlConvert.ToString(Day(card, "CardStatusDate"), "yyyy-MM-dd"))),
                   Child(card, "CardStatusCode"),
                   Child(card, "CardStatusReasonCode"))
    End Function

    ''' <summary>The card's benefits that fall within the dates, at most the count asked.</summary>
    Private Function BenefitBalances(ByVal request As XElement, ByVal card As String) As IEnumerable(Of XElement)
        Return From entry In Benefits
               Let benefit = entry.Value
               Where entry.Key.StartsWith(card & "|") AndAlso
                     Day(benefit, "BenefitStartDate") >= Day(request, "SearchStartDate") AndAlso
                     Day(benefit, "BenefitEndDate") <= Day(request, "SearchEndDate")
               Take Short.Parse(Text(request, "MaximumRequestedCount"))
               Select New XElement("BenefitBalanceObject",
                   New XElement("FunctionReturnCode", "0000"),
                   Child(benefit, "UniqueBenefitID"),
                   Child(benefit, "BenefitStartDate"),
                   Child(benefit, "BenefitEndDate"),
                   New XElement("FoodBenefitObject",
                       From line In benefit.Elements().Where(Function(e) e.Name.LocalName = "FoodBenefitObject").Elements()
                       Select New XElement("FoodBenefitBalanceObject",
                           Child(line, "CategoryCode"),
                           Child(line, "SubcategoryCode"),
                           New XElement("AvailableBenefitQuantity", Text(line, "BenefitQuantity")),
                           New XElement("ActiveHoldQuantity", "0"))))
    End Function

    ''' <summary>A one-row result carrying only a return code.</summary>
    Private Shared Function Row(ByVal request As XElement, ByVal code As String) As XElement
        Return New XElement(If(request.Name.LocalName = "GetBenefitBalance", "BenefitBalanceObject", "CardholderSearchResultObject"),
                            New XElement("FunctionReturnCode", code))
    End Function

    ''' <summary>True when the request leaves the filter empty or the value equals it.</summary>
    Private Shared Function Matches(ByVal request As XElement, ByVal filter As String, ByVal value As String) As Boolean
        Return String.IsNullOrEmpty(Text(request, filter)) OrElse Text(request, filter) = value
    End Function

    Private Shared Function Child(ByVal parent As XElement, ByVal name As String) As XElement
        Return If(parent Is Nothing, Nothing, parent.Elements().FirstOrDefault(Function(e) e.Name.LocalName = name))
    End Function

    Private Shared Function Text(ByVal parent As XElement, ByVal name As String) As String
        Dim element As XElement = Child(parent, name)
        Return If(element Is Nothing, Nothing, element.Value)
    End Function

    Private Shared Function Day(ByVal parent As XElement, ByVal name As String) As Date
        Return XmlConvert.ToDateTime(Text(parent, name), XmlDateTimeSerializationMode.Unspecified).Date
    End Function

End Class
