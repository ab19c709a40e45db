Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization

<Collection("Service")>
Partial Public Class ServiceTests

    ''' <summary>
    ''' Shared through the "Service" collection, so these tests run one at a time against one host,
    ''' database and stub.
    ''' </summary>
    Private ReadOnly fixture As HostFixture
    Private ReadOnly service As IObrefenEBTHostService

    ''' <summary>
    ''' xUnit passes the collection's fixture in, and the service proxy is read from it once for
    ''' each test class instance.
    ''' </summary>
    Public Sub New(ByVal fixture As HostFixture)
        Me.fixture = fixture
        service = fixture.Service
    End Sub

    <Fact>
    Public Sub CreateEBA_Disconnected_StoresTheHouseholdAsACompressedDiffgram()
        Dim id As String = NewId()
        ' Mode 2 takes the disconnected path: the household is saved locally under the third
        ' argument, and the host stub is never called.
        Dim response = service.CreateEBA(HostFixture.Session, 2, id, Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1000"))

        Assert.Equal("", response.result)
        ' The third CreateEBA argument comes back as datasetversion, which is why the lookup uses
        ' id.
        Dim diffgram = DirectCast(HostFixture.Execute("SELECT diffgram FROM laptopdiffgram WHERE datasetnm = 'CreateEBA' AND datasetversion = @p0", id), Byte())
        ' The stored bytes are a GZip stream wrapping DataContractSerializer XML of an EBAEntity,
        ' so the test reverses both layers to read the household.
        Using unzipped As New GZipStream(New MemoryStream(diffgram), CompressionMode.Decompress)
            Dim entity = DirectCast(New DataContractSerializer(GetType(EBAEntity)).ReadObject(unzipped), EBAEntity)
            Assert.Equal(id, entity.Household.HouseholdID)
            Assert.Equal("Ann", entity.Household.HeadOfHouseholdPerson.FirstName)
        End Using
        Assert.False(fixture.Stub.Households.ContainsKey(id))
    End Sub

    <Fact>
    Public Sub CreateEBA_UnknownSession_FaultsWithoutAnErrorRow()
        ' The count is taken first, so the test compares before and after rather than relying on
        ' an empty table.
        Dim errorRows = HostFixture.Execute("SELECT count(*) FROM errorlog")

        Dim fault = Assert.Throws(Of FaultException(Of TALMEBEXServiceException))(
            Function() service.CreateEBA(Guid.NewGuid(), 1, "1", Guid.NewGuid(), NewHousehold(NewId(), "Ann"), Security("1000")))

        Assert.Equal("Session does not exist", fault.Reason.ToString())
        ' An equal count means this unknown-session fault logs nothing, unlike SignOff in the last
        ' test.
        Assert.Equal(errorRows, HostFixture.Execute("SELECT count(*) FROM errorlog"))
    End Sub

    <Fact>
    Public Sub CreateEBA_HostUnreachable_Returns9999AndLogsTheRequestAndErrors()
        Dim id As String = NewId(), incf As Guid = Guid.NewGuid()
        ' coalesce yields 0 on an empty table, so "id > @p0" later selects only rows written by
        ' this call.
        Dim lastError = HostFixture.Execute("SELECT coalesce(max(id), 0) FROM errorlog")
        Dim response As EBTHostResponse(Of String) = Nothing
        ' The response is captured through the closure because WhileHostDown takes only an action.
        fixture.WhileHostDown(Sub()
            response = service.CreateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(id, "Ann"), Security("1000"))
        End Sub)

        Assert.Equal("9999", response.result)
        ' Exactly one message log row carries this incf and the household id in its XML, even
        ' though the call failed.
        Assert.Equal(1L, HostFixture.Execute("SELECT count(*) FROM ebtmessagelog WHERE incf_id = @p0 AND ebtmessagecontentsxml LIKE '%' || @p1 || '%'", incf, id))
        ' string_agg lists every response row for the message. "A" alone means one response,
        ' stored padded and hence trimmed.
        Assert.Equal("A", HostFixture.Execute("SELECT string_agg(trim(r.dispositioncd), ',') FROM ebtmessagelogresponse r JOIN ebtmessagelog l ON l.id = r.ebtml_id WHERE l.incf_id = @p0", incf))
        ' Every error row from the failure shares a single errorid, yet more than one row was
        ' written.
        Assert.Equal("1 error id, more than one row", HostFixture.Execute(
            "SELECT count(DISTINCT errorid) || ' error id, ' || CASE WHEN count(*) > 1 THEN 'more than one row' ELSE 'one row' END FROM errorlog WHERE id > @p0", lastError))
    End Sub

    ''' <summary>
    ''' Each InlineData value runs the whole body once with a different client kind chosen by
    ''' WithClient.
    ''' </summary>
    <Theory, InlineData(True), InlineData(False)>
    Public Sub CreateEBA_HostSlowerThanTheTimeout_EitherClient_AbortsEachUnfinishedCallBeforeTheRetry(ByVal serviceReference As Boolean)
        HostFixture.WithClient(serviceReference, Sub()
            Dim incf As Guid = Guid.NewGuid()
            Dim response As EBTHostResponse(Of String) = Nothing

            ' ConnectionsToASilentHost returns a summary of the connections opened while the
            ' action ran.
            Dim connections As String = fixture.ConnectionsToASilentHost(Sub()
                response = service.CreateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(NewId(), "Ann"), Security("1000"))
            End Sub)

            Assert.Equal("", response.result)
            ' Two connections with at most one open means the first timed-out call was closed
            ' before the single retry, and neither connection outlived the call.
            Assert.Equal("2 made, at most 1 open, 0 left open", connections)
            ' A single response row marked "T" is logged for the timed-out exchange.
            Assert.Equal("T", HostFixture.Execute("SELECT trim(r.dispositioncd) FROM ebtmessagelogresponse r JOIN ebtmessagelog l ON l.id = r.ebtml_id WHERE l.incf_id = @p0", incf))
        End Sub)
    End Sub

    <Theory, InlineData(True), InlineData(False)>
    Public Sub SignOnAndCreateEBA_EitherClient_UseTheStubsTokenAndSignOnAgainForOneItDidNotIssue(ByVal serviceReference As Boolean)
        HostFixture.WithClient(serviceReference, Sub()
            ' SignOn with empty credentials still returns a token in result, and the next calls
            ' use it.
            Dim token As String = service.SignOn(HostFixture.Session, 1, "", "").result
            Dim id As String = NewId(), other As String = NewId()

            Dim created = service.CreateEBA(HostFixture.Session, 1, "1", Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1000", token))
            ' A token the stub never issued makes the service sign on again. The call still
            ' succeeds and returns the new token.
            Dim renewed = service.CreateEBA(HostFixture.Session, 1, "1", Guid.NewGuid(), NewHousehold(other, "Bob"), Security("1000", "not-issued"))

            Assert.False(String.IsNullOrEmpty(token))
            Assert.Equal("0000", created.result)
            Assert.Equal(token, created.SecurityToken)
            Assert.Equal("0000", renewed.result)
            Assert.NotEqual("not-issued", renewed.SecurityToken)
            ' The stub keeps each household as XML keyed by id, so Bob's record proves the renewed
            ' request reached it.
            Assert.Equal("Bob", fixture.Stub.Households(other).Element("HeadOfHouseholdPersonObject").Element("FirstName").Value)
        End Sub)
    End Sub

    <Fact>
    Public Sub ReturnCodes_0018CountsAsSuccessAndAnyOtherCodeEndsTheTriesAtOnce()
        Dim incf As Guid = Guid.NewGuid(), id As String = NewId()
        Dim token As String = service.SignOn(HostFixture.Session, 1, "", "").result
        ' The first create of id makes the next create of the same id a duplicate.
        service.CreateEBA(HostFixture.Session, 1, "1", Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1000", token))

        Dim again = service.CreateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(id, "Ann"), Security("1000", token))
        ' The count is taken after the duplicate, so only the UpdateEBA request is counted from
        ' here.
        Dim requests As Integer = fixture.Stub.Requests
        Dim unknown = service.UpdateEBA(HostFixture.Session, 1, "1", incf, NewHousehold(NewId(), "Ann"), Security("1100", token))

        Assert.Equal("0018", again.result)
        Assert.Equal("0007", unknown.result)
        ' One extra request shows that code 0007 ended the tries without a retry.
        Assert.Equal(requests + 1, fixture.Stub.Requests)
        ' Ordered by message type, each entry is type:disposition:code. Code 0018 is logged as S,
        ' and 0007 as A.
        Assert.Equal("1000:S:0018,1100:A:0007", HostFixture.Execute(
            "SELECT string_agg(l.ebtmessagetypecd || ':' || trim(r.dispositioncd) || ':' || r.ebthostreturncd, ',' ORDER BY l.ebtmessagetypecd) " &
            "FROM ebtmessagelog l JOIN ebtmessagelogresponse r ON r.ebtml_id = l.id WHERE l.incf_id = @p0", incf))
    End Sub

    <Fact>
    Public Sub Reprocess_AcceptsOnlyTheDisconnectedSessionAndWritesNoMessageLog()
        Dim incf As Guid = Guid.NewGuid(), id As String = NewId()

        ' Mode 4 with the ordinary session is refused with the same "Session does not exist"
        ' fault.
        Dim fault = Assert.Throws(Of FaultException(Of TALMEBEXServiceException))(
            Function() service.CreateEBA(HostFixture.Session, 4, "1", incf, NewHousehold(id, "Ann"), Security("1000")))
        Dim reprocessed = service.CreateEBA(HostFixture.DisconnectedSession, 4, "1", incf, NewHousehold(id, "Ann"), Security("1000"))

        Assert.Equal("Session does not exist", fault.Reason.ToString())
        Assert.Equal("0000", reprocessed.result)
        Assert.True(fixture.Stub.Households.ContainsKey(id))
        ' The reprocessed call reached the stub but wrote no message log row for its incf.
        Assert.Equal(0L, HostFixture.Execute("SELECT count(*) FROM ebtmessagelog WHERE incf_id = @p0", incf))
    End Sub

    <Fact>
    Public Sub ReprocessAndResend_TakeTheDisconnectedSessionOfTheSettings()
        Dim id As String = NewId(), card As String = NewId(), configured As Guid = Guid.NewGuid()
        ' The household and card must exist so each reprocessing call below has something to act
        ' on.
        CreateHouseholdWithCard(service, id, card)
        ' Every delegate takes the session to pass: five mode-4 calls, two AdjustBenefits
        ' overloads counted among them, plus both ResendMessages overloads.
        Dim calls As New List(Of Func(Of Guid, Object)) From {
            Function(s) service.CreateEBA(s, 4, "1", Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1000")),
            Function(s) service.UpdateEBA(s, 4, "1", Guid.NewGuid(), NewHousehold(id, "Ann"), Security("1100")),
            Function(s) service.AddCardHolder(s, 4, "1", Guid.NewGuid(), id, card, "P", NewPerson("Ann"), Security("1300")),
            Function(s) service.UpdateCardHolder(s, 4, "1", Guid.NewGuid(), id, card, "L", "02", #2/1/2027#, "", "P", NewPerson("Ann"), Security("1400")),
            Function(s) service.AdjustBenefits(s, 4, "1", Guid.NewGuid(), NewBenefit(id, card, 9, #1/1/2027#, "01", 2), Security("2000")),
            Function(s) service.AdjustBenefits(s, 4, "1", Guid.NewGuid(), New List(Of MonthlyFoodBenefit) From {NewBenefit(id, card, 9, #1/1/2027#, "01", 2)}, Security("2000")),
            Function(s) service.ResendMessages(s),
            Function(s) service.ResendMessages(s, Guid.NewGuid())}

        ' A fresh configured id shows the service reads DisconnectedSessionID from settings when
        ' called. The fixture's own disconnected session must then fault.
        TALMEBEX.ObrefenEBTHost.Services.My.MySettings.Default("DisconnectedSessionID") = configured
        Try
            For Each reprocess In calls
                Assert.Throws(Of FaultException(Of TALMEBEXServiceException))(Function() reprocess(HostFixture.DisconnectedSession))
                Assert.NotNull(reprocess(configured))
            Next
        Finally
            ' The setting is restored in Finally so later tests in the collection see the
            ' fixture's value even after a failed assertion.
            TALMEBEX.ObrefenEBTHost.Services.My.MySettings.Default("DisconnectedSessionID") = HostFixture.DisconnectedSession
        End Try
    End Sub

    <Fact>
    Public Sub SignOff_UnknownSession_FaultCarriesTheLoggedErrorId()
        Dim fault = Assert.Throws(Of FaultException(Of TALMEBEXServiceException))(Function() service.SignOff(Guid.NewGuid(), "token"))

        ' The fault's ErrorId matches the errorlog row written under the SignOff description,
        ' tying the fault to its log entry.
        Assert.Equal("Session does not exist", HostFixture.Execute(
            "SELECT message FROM errorlog WHERE errorid = @p0 AND description = 'WCF Services - SignOff'", fault.Detail.ErrorId))
    End Sub

End Class
