''' <summary>One test a job of ObrefenEBTHostService, against the EBT host stub.</summary>
Partial Public Class ServiceTests

    Private Shared Function ActiveCardMessage(ByVal card As String) As Object
        Return HostFixture.Execute("SELECT lastmessagetypecd FROM activecard WHERE ewiccardnumber = @p0", card)
    End Function

    ''' <summary>
    ''' Runs once for each client. The stub's SignOff answers whether it removed the session id from
    ''' its set of issued tokens, and a failed SignOn there yields an empty token, which is never in
    ''' that set. So True here means the stub accepted the sign-on credentials, even though empty
    ''' UserID and Password are passed.
    ''' </summary>
    <Theory, InlineData(True), InlineData(False)>
    Public Sub SignOff_EitherClient_TrueForATokenTheStubIssued(ByVal serviceReference As Boolean)
        HostFixture.WithClient(serviceReference, Sub()
            Dim token As String = service.SignOn(HostFixture.Session, 1, "", "").result

            Assert.True(service.SignOff(HostFixture.Session, token))
        End Sub)
    End Sub

    ''' <summary>
    ''' The plain and entity forms get separate household ids because the stub answers 0018 to a
    ''' CreateEBA for a household it already holds. Both creates must come before the updates
    ''' because it answers 0007 to an UpdateEBA for an unknown household. All four calls share one
    ''' incf so that the log query below finds exactly these messages.
    ''' </summary>
    <Fact>
    Public Sub CreateAndUpdateEBA_PlainAndEntity_TheStubHoldsTheHouseholdsAndTheLogTheRequests()
        Dim incf As Guid = Guid.NewGuid(), plain As String = NewId(), entity As String = NewId()

        Assert.Equal("0000", service.CreateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(plain, "Ann"), Security("1000")).result)
        Assert.Equal("0000", service.CreateEBA(HostFixture.Session, 1, New EBAEntity With {.IncfId = incf, .Household = NewHousehold(entity, "Bea"), .Security = Security("1000")}).result)
        Assert.Equal("0000", service.UpdateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(plain, "Cal"), Security("1100")).result)
        Assert.Equal("0000", service.UpdateEBA(HostFixture.Session, 1, New EBAEntity With {.IncfId = incf, .Household = NewHousehold(entity, "Dee"), .Security = Security("1100")}).result)

        ' The stub keeps the whole HouseholdObject element from the last create or update, so the
        ' later name replaces the earlier one. The Element lookups use unqualified names, so they
        ' find children only if the request sent them without a namespace.
        Dim stored = fixture.Stub.Households(plain)
        ' NewHousehold gives a birth date of #3/4/1990#, a VB month/day/year literal, so the
        ' expected text shows the date only as 1990-03-04. The ZIP code keeps its leading zero
        ' because it travels as text.
        Assert.Equal("Cal|1990-03-04|05401", stored.Element("HeadOfHouseholdPersonObject").Element("FirstName").Value & "|" &
                     stored.Element("HeadOfHouseholdPersonObject").Element("DateOfBirth").Value & "|" & stored.Element("HouseholdMailingAddressObject").Element("ZIPCode").Value)
        Assert.Equal("Dee", fixture.Stub.Households(entity).Element("HeadOfHouseholdPersonObject").Element("FirstName").Value)
        ' Security adds one second to the message time on each call, so ordering by ebtmessagedt
        ' gives the call order. The regex picks the first FirstName out of each logged request,
        ' for example 1000 with Ann for the first create.
        Assert.Equal("1000:Ann,1000:Bea,1100:Cal,1100:Dee", HostFixture.Execute(
            "SELECT string_agg(ebtmessagetypecd || ':' || substring(ebtmessagecontentsxml from 'FirstName>([A-Za-z]+)<'), ',' ORDER BY ebtmessagedt) FROM ebtmessagelog WHERE incf_id = @p0", incf))
    End Sub

    ''' <summary>
    ''' The first card is added with type P through the plain form and the second with type A
    ''' through the entity form. Both need the household created first, or the stub answers 0007.
    ''' </summary>
    <Fact>
    Public Sub AddAndUpdateCardHolder_PlainAndEntity_ReachTheStubAndMarkTheActiveCard()
        Dim id As String = NewId(), first As String = NewId(), second As String = NewId()
        Assert.Equal("0000", service.CreateEBA(HostFixture.Session, 1, "1", Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1000")).result)

        Assert.Equal("0000", service.AddCardHolder(HostFixture.Session, 1, "1", Guid.NewGuid(), id, first, "P", NewPerson("Ann"), Security("1300")).result)
        Assert.Equal("0000", service.AddCardHolder(HostFixture.Session, 1, New CardHolderAddEntity With {
            .IncfId = Guid.NewGuid(), .HouseholdId = id, .eWICCardNumber = second, .CardHolderTypeCd = "A", .CardHolder = NewPerson("Bob"), .Security = Security("1300")}).result)
        Assert.Equal("1300", ActiveCardMessage(second))
        Assert.Equal("0000", service.UpdateCardHolder(HostFixture.Session, 1, "1", Guid.NewGuid(), id, first, "L", "02", #2/1/2027#, "", "P", NewPerson("Amy"), Security("1400")).result)
        ' DisconnectedSession is not among the activesession rows the fixture inserts. The later
        ' assertions show this entity update still reaches the stub and marks the active card.
        Assert.Equal("0000", service.UpdateCardHolder(HostFixture.DisconnectedSession, 1, New CardHolderUpdateEntity With {
            .IncfId = Guid.NewGuid(), .HouseholdId = id, .eWICCardNumber = second, .CardStatusCode = "S", .CardStatusReasonCode = "05", .CardStatusDate = #2/2/2027#,
            .ReplacementWICCardNumber = "R" & second, .CardHolderTypeCode = "A", .CardHolder = NewPerson("Ben"), .Security = Security("1400")}).result)

        Assert.Equal("1400", ActiveCardMessage(second))
        Dim updated = fixture.Stub.Cards(first)
        ' In the stub, UpdateCardholder removes each status, type and person field and then adds
        ' the request's element. The card therefore ends up holding exactly the values of the last
        ' update, here L, 02 and Amy.
        Assert.Equal("L/02/Amy", updated.Element("CardStatusCode").Value & "/" & updated.Element("CardStatusReasonCode").Value & "/" & updated.Element("CardholderPersonObject").Element("FirstName").Value)
        Assert.Equal("R" & second, fixture.Stub.Cards(second).Element("ReplacementeWICCardNumber").Value)
        Assert.Equal("Ben", fixture.Stub.Cards(second).Element("CardholderPersonObject").Element("FirstName").Value)
    End Sub

    ''' <summary>
    ''' Runs once per client. The stub keys benefits by card number plus UniqueBenefitID, so ids 1
    ''' to 4 give four separate entries across the single, list and entity forms.
    ''' </summary>
    <Theory, InlineData(True), InlineData(False)>
    Public Sub AdjustBenefits_AllThreeForms_ThenGetBenefitBalanceReturnsWhatWasAdjusted(ByVal serviceReference As Boolean)
        HostFixture.WithClient(serviceReference, Sub()
            Dim id As String = NewId(), card As String = NewId()
            CreateHouseholdWithCard(service, id, card)

            Assert.Equal("0000", service.AdjustBenefits(HostFixture.Session, 1, "1", Guid.NewGuid(), NewBenefit(id, card, 1, #1/1/2027#, "01", 2), Security("2000")).result)
            Assert.Equal("0000", service.AdjustBenefits(HostFixture.Session, 1, "1", Guid.NewGuid(), New List(Of MonthlyFoodBenefit) From {
                NewBenefit(id, card, 2, #1/1/2027#, "01", 3), NewBenefit(id, card, 3, #2/1/2027#, "02", 4)}, Security("2000")).result)
            Assert.Equal("0000", service.AdjustBenefits(HostFixture.Session, 1, New BenefitEntity With {
                .IncfId = Guid.NewGuid(), .MonthlyFoodBenefit = NewBenefit(id, card, 4, #3/1/2027#, "03", 5), .Security = Security("2000")}).result)
            Assert.Equal("2000", ActiveCardMessage(card))

            ' The stub returns benefits whose start is on or after the search start and whose end
            ' is on or before the search end. NewBenefit ends each benefit 30 days after its start
            ' (Jan 31, Mar 3 and Mar 31), so all four lie inside 2027. The stub also takes at most
            ' the 10 asked for.
            Dim balances = service.GetBenefitBalance(HostFixture.Session, 1, Guid.NewGuid(), id, card, #1/1/2027#, #12/31/2027#, 10, Security("3000")).result
            ' Each row becomes its start month-day followed by category/subcategory=quantity. The
            ' stub copies BenefitQuantity into AvailableBenefitQuantity.
            Dim lines = balances.Select(Function(b) b.BenefitStartDate.ToString("MM-dd") & " " & String.Join("+", b.FoodBenefitBalances.Select(Function(f) f.CategoryCode & "/" & f.SubcategoryCode & "=" & f.AvailableBenefitQuantity)))
            ' Through the service reference, the two January benefits (ids 1 and 2) come back as
            ' separate rows with 2 and 3. The expectation for the ASMX proxy instead has one
            ' January row of 5, which equals 2 + 3.
            If serviceReference Then
                Assert.Equal({"01-01 01/001=2", "01-01 01/001=3", "02-01 02/001=4", "03-01 03/001=5"}, lines)
            Else
                Assert.Equal({"01-01 01/001=5", "02-01 02/001=4", "03-01 03/001=5"}, lines)
            End If
            ' The first benefit in the list names a card the stub has never seen, so the stub
            ' answers 0008 for it. The test expects that code as the result of the whole call.
            Assert.Equal("0008", service.AdjustBenefits(HostFixture.Session, 1, "1", Guid.NewGuid(), New List(Of MonthlyFoodBenefit) From {
                NewBenefit(id, NewId(), 5, #1/1/2028#, "01", 1), NewBenefit(id, card, 6, #1/1/2028#, "01", 1)}, Security("2000")).result)
        End Sub)
    End Sub

    <Fact>
    Public Sub GetCardHoldersCards_ReturnsTheHouseholdsCardsWithTheirHolders()
        Dim id As String = NewId(), first As String = NewId(), second As String = NewId()
        CreateHouseholdWithCard(service, id, first)
        Assert.Equal("0000", service.AddCardHolder(HostFixture.Session, 1, "1", Guid.NewGuid(), id, second, "A", NewPerson("Bob"), Security("1300")).result)

        ' Passing Nothing for the card number, status and type leaves those filters empty, and the
        ' stub's Matches lets any value through an empty filter. Cards added without a
        ' CardStatusDate skip the 2000 to 2099 date check, and MaximumRequestedCount is parsed as
        ' a Short.
        Dim cards = service.GetCardHoldersCards(HostFixture.Session, 1, Guid.NewGuid(), id, Nothing, #1/1/2000#, #12/31/2099#, Nothing, Nothing, 10, Security("1500")).result

        ' The stub's Cards also holds other tests' cards, but filtering on HouseholdID leaves only
        ' these two. They come back in the order they were added.
        Assert.Equal({"0000 " & first & " P Ann", "0000 " & second & " A Bob"},
                     cards.Select(Function(c) c.FunctionReturnCode & " " & c.eWICCardNumber & " " & c.CardholderTypeCode & " " & c.CardholderPerson.FirstName))
    End Sub

    <Fact>
    Public Sub UnlockPIN_PlainAndEntity_ReachTheStubForTheCard()
        Dim id As String = NewId(), card As String = NewId()
        CreateHouseholdWithCard(service, id, card)

        ' For a card it knows, the stub's UnlockPIN changes nothing and returns 0000.
        Assert.Equal("0000", service.UnlockPIN(HostFixture.Session, 1, Guid.NewGuid(), id, card, Security("1600")).result)
        Assert.Equal("0000", service.UnlockPIN(HostFixture.Session, 1, New UnlockPinEntity With {.IncfId = Guid.NewGuid(), .HouseholdId = id, .eWICCardNumber = card, .Security = Security("1600")}).result)
        ' A fresh card number fails the stub's card check before the operation is dispatched,
        ' giving 0008.
        Assert.Equal("0008", service.UnlockPIN(HostFixture.Session, 1, Guid.NewGuid(), id, NewId(), Security("1600")).result)
    End Sub

    <Fact>
    Public Sub Disconnected_UpdateEBAAddAndUpdateCardHolderAndAdjustBenefits_StoreDiffgramsWithoutCallingTheHost()
        ' The request count is taken before the calls so that the test can show none of them
        ' reached the stub.
        Dim id As String = NewId(), card As String = NewId(), version As String = NewId()
        Dim requests As Integer = fixture.Stub.Requests

        ' These calls pass 2 instead of 1 as the second argument, with a fresh version string. The
        ' household was never created in the stub, so an empty result rather than 0007 also shows
        ' no host call was made.
        Assert.Equal("", service.UpdateEBA(HostFixture.Session, 2, version, Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1100")).result)
        Assert.Equal("", service.AddCardHolder(HostFixture.Session, 2, version, Guid.NewGuid(), id, card, "P", NewPerson("Ann"), Security("1300")).result)
        Assert.Equal("", service.UpdateCardHolder(HostFixture.Session, 2, version, Guid.NewGuid(), id, card, "L", "02", #2/1/2027#, "", "P", NewPerson("Ann"), Security("1400")).result)
        Assert.Equal("", service.AdjustBenefits(HostFixture.Session, 2, version, Guid.NewGuid(), NewBenefit(id, card, 1, #1/1/2027#, "01", 2), Security("2000")).result)

        Assert.Equal(requests, fixture.Stub.Requests)
        ' The query expects one non-empty diffgram per operation under this version, listed in
        ' name order.
        Assert.Equal("AddCardHolder,AdjustBenefits,UpdateCardHolder,UpdateEBA", HostFixture.Execute(
            "SELECT string_agg(datasetnm, ',' ORDER BY datasetnm) FROM laptopdiffgram WHERE datasetversion = @p0 AND length(diffgram) > 0", version))
    End Sub

    <Fact>
    Public Sub GetSecurityToken_ReturnsItsFixedText()
        Dim response = service.GetSecurityToken(Guid.NewGuid())

        Assert.Equal("SecurityToken SecurityToken", response.result & " " & response.SecurityToken)
    End Sub

    <Fact>
    Public Sub ResendMessages_OnceTheHostIsUp_SendsTheFailedMessagesOldestFirst()
        ' Clearing both log tables leaves only this test's messages to be resent.
        HostFixture.Execute("DELETE FROM ebtmessagelogresponse; DELETE FROM ebtmessagelog")
        Dim incf As Guid = Guid.NewGuid(), id As String = NewId(), card As String = NewId()
        fixture.WhileHostDown(Sub()
            ' With the stub stopped, each call is expected to return 9999 while still being logged
            ' under the shared incf.
            Assert.Equal("9999", service.CreateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(id, "Ann"), Security("1000")).result)
            Assert.Equal("9999", service.AddCardHolder(HostFixture.Session, 1, "1", incf, id, card, "P", NewPerson("Ann"), Security("1300")).result)
            Assert.Equal("9999", service.AdjustBenefits(HostFixture.Session, 1, "1", incf, NewBenefit(id, card, 7, #1/1/2027#, "01", 2), Security("2000")).result)
        End Sub)

        Dim sent As Long = service.ResendMessages(HostFixture.DisconnectedSession)

        ' The expected value holds 3 in the upper 32 bits and 3 in the lower, giving 12884901891.
        Assert.Equal((3L << 32) + 3, sent)
        ' The stub rejects AddCardholder for an unknown household and AdjustBenefits for an
        ' unknown card. All three therefore landing in the stub means the create, add and
        ' adjustment were resent in that order, which follows their increasing message times.
        Assert.True(fixture.Stub.Households.ContainsKey(id) AndAlso fixture.Stub.Cards.ContainsKey(card) AndAlso fixture.Stub.Benefits.ContainsKey(card & "|7"))
        ' Responses are grouped per logged message and ordered by time, so each message type is
        ' expected to have exactly two responses, A then S.
        Assert.Equal("1000:A,S 1300:A,S 2000:A,S", HostFixture.Execute(
            "SELECT string_agg(codes, ' ' ORDER BY codes) FROM (SELECT l.ebtmessagetypecd || ':' || string_agg(trim(r.dispositioncd), ',' ORDER BY r.dispositiondt) AS codes " &
            "FROM ebtmessagelog l JOIN ebtmessagelogresponse r ON r.ebtml_id = l.id WHERE l.incf_id = @p0 GROUP BY l.id, l.ebtmessagetypecd) logs", incf))
        ' Once everything has been resent, a second resend finds nothing to send.
        Assert.Equal(0L, service.ResendMessages(HostFixture.DisconnectedSession))
    End Sub

    <Fact>
    Public Sub ResendMessagesForIncomeFamily_ResendsTheFamilysBenefitAdjustment()
        Dim incf As Guid = Guid.NewGuid(), id As String = NewId(), card As String = NewId()
        ' The household and card are created while the stub is up and under other incf ids, so the
        ' failed adjustment is the only message logged under this family's incf.
        CreateHouseholdWithCard(service, id, card)
        fixture.WhileHostDown(Sub()
            Assert.Equal("9999", service.AdjustBenefits(HostFixture.Session, 1, "1", incf, NewBenefit(id, card, 8, #1/1/2027#, "01", 2), Security("2000")).result)
        End Sub)

        Assert.Equal(1000L, service.ResendMessages(HostFixture.DisconnectedSession, incf))
        Assert.True(fixture.Stub.Benefits.ContainsKey(card & "|8"))
        ' A second resend for the same family is expected to return 1002 instead of 1000.
        Assert.Equal(1002L, service.ResendMessages(HostFixture.DisconnectedSession, incf))
        ' The same family resend, and the resend without a family, are expected to fault when
        ' called with Session, the session the fixture inserts into activesession.
        Assert.Throws(Of FaultException(Of TALMEBEXServiceException))(Function() service.ResendMessages(HostFixture.Session, incf))
        Assert.Throws(Of FaultException(Of TALMEBEXServiceException))(Function() service.ResendMessages(HostFixture.Session))
    End Sub

End Class
