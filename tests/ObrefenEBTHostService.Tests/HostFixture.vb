Imports System.Configuration
Imports Npgsql

''' <summary>
''' The service as the start joins it: hosted from the test config, on the throwaway PostgreSQL
''' that test.sh starts, calling the EBT host stub. Tests call it through a WCF channel.
''' </summary>
Public Class HostFixture
    Implements IDisposable

    Public Shared ReadOnly Session As New Guid("6f1c2a9e-3b7d-4e15-9a0c-2d8e5f4b7a11")
    Public Shared ReadOnly DisconnectedSession As New Guid("02565710-22F4-41E3-961B-72445852E401")

    Public ReadOnly Stub As New EBTHostStub.EBTHost("http://127.0.0.1:58632/", "ebtstub", "ebtstub-secret")
    Public ReadOnly Service As IObrefenEBTHostService
    Private ReadOnly host As ServiceHost

    Public Sub New()
        Execute("TRUNCATE systemparameter, activesession, errorlog, laptopdiffgram, activecard, ebtmessagelogresponse, ebtmessagelog")
        Execute("INSERT INTO systemparameter VALUES ('ebtstub', 'ebtstub-secret', 1, 10, 'http://127.0.0.1:58632/vtwicmanage/MISInterface')")
        Execute("INSERT INTO activesession (sessionid) VALUES (@p0)", Session)
        Stub.Start()
        host = Program.StartHost()
        Service = New ChannelFactory(Of IObrefenEBTHostService)(New BasicHttpBinding(), host.Description.Endpoints(0).Address).CreateChannel()
    End Sub

    ''' <summary>
    ''' Runs a test through one host client: True the WCF service reference, False the ASMX proxy,
    ''' which is the default again afterwards.
    ''' </summary>
    Public Shared Sub WithClient(ByVal serviceReference As Boolean, ByVal test As Action)
        TALMEBEX.ObrefenEBTHost.Services.My.MySettings.Default("UseServiceReference") = serviceReference
        Try
            test()
        Finally
            TALMEBEX.ObrefenEBTHost.Services.My.MySettings.Default("UseServiceReference") = False
        End Try
    End Sub

    ''' <summary>Makes the calls while the EBT host is down, then brings it back up.</summary>
    Public Sub WhileHostDown(ByVal calls As Action)
        Stub.Stop()
        Try
            calls()
        Finally
            Stub.Start()
        End Try
    End Sub

    ''' <summary>
    ''' Makes the calls with a one-second timeout while a silent host, which takes each request
    ''' and never answers, stands in for the EBT host; returns "N made, at most P open, M left
    ''' open": how many connections the calls made to it, the most open at once (counted a moment
    ''' after each one is made) and how many the calls left open.
    ''' </summary>
    Public Function ConnectionsToASilentHost(ByVal calls As Action) As String
        Dim made As Integer = 0, open As Integer = 0, most As Integer = 0
        Dim silent As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 58632)
        Execute("UPDATE systemparameter SET timeoutseconds = 1")
        WhileHostDown(Sub()
            silent.Start()
            Dim accepting As New Threading.Thread(
                Sub()
                    Try
                        Do
                            Dim connection As Net.Sockets.Socket = silent.AcceptSocket()
                            Threading.Interlocked.Increment(made)
                            Threading.Interlocked.Increment(open)
                            Threading.ThreadPool.QueueUserWorkItem(
                                Sub()
                                    Threading.Thread.Sleep(300)
                                    most = Math.Max(most, open)
                                End Sub)
                            Threading.ThreadPool.QueueUserWorkItem(
                                Sub()
                                    Try
                                        Dim buffer(4095) As Byte
                                        Do While connection.Receive(buffer) > 0
                                        Loop
                                    Catch ex As Net.Sockets.SocketException ' reset by the caller
                                    End Try
                                    connection.Close()
                                    Threading.Interlocked.Decrement(open)
                                End Sub)
                        Loop
                    Catch ex As Net.Sockets.SocketException ' the listener stopped
                    End Try
                End Sub) With {.IsBackground = True}
            accepting.Start()
            Try
                calls()
                Threading.Thread.Sleep(800)
            Finally
                silent.Stop()
                Execute("UPDATE systemparameter SET timeoutseconds = 10")
            End Try
        End Sub)
        Return made & " made, at most " & most & " open, " & open & " left open"
    End Function

    Public Shared Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("TALMEBEX").ConnectionString)
            connection.Open()
            Using command As New NpgsqlCommand(sql, connection)
                For i As Integer = 0 To values.Length - 1
                    command.Parameters.AddWithValue("p" & i, values(i))
                Next
                Return command.ExecuteScalar()
            End Using
        End Using
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        host.Close()
        Stub.Stop()
    End Sub

End Class

<CollectionDefinition("Service")>
Public Class ServiceCollection
    Implements ICollectionFixture(Of HostFixture)
End Class

''' <summary>Requests as the agency's applications build them.</summary>
Public Module Requests

    Private lastMessageDt As Date = Date.Now

    Public Function NewId() As String
        Return Guid.NewGuid().ToString("N").Substring(0, 12)
    End Function

    ''' <summary>Each call's message time is later than the one before, so messages resend in call order.</summary>
    Public Function Security(ByVal messageType As String, Optional ByVal token As String = "not-issued") As SecurityAuthorization
        lastMessageDt = lastMessageDt.AddSeconds(1)
        Return New SecurityAuthorization With {.eWICSystemID = 1, .MessageType = messageType, .MessageVersion = "1", .WICStateAgencyID = "VT",
                                               .WICMISSystemID = 2, .WorkstationID = "WS1", .Username = "clerk", .MessageDateAndTime = lastMessageDt,
                                               .SecurityToken = token, .StaffPersonId = Guid.NewGuid()}
    End Function

    Public Function NewHousehold(ByVal id As String, ByVal firstName As String) As Household
        Return New Household With {.HouseholdID = id, .HouseholdStatusCode = "A", .HouseholdTypeCode = "F",
            .HeadOfHouseholdPerson = New HeadOfHouseholdPerson With {.FirstName = firstName, .LastName = "Doe", .MiddleInitial = "Q", .EmailAddress = "doe@example.org", .DateOfBirth = #3/4/1990#},
            .HouseholdMailingAddress = New HouseholdMailingAddress With {.AddressLine1 = "1 Main St", .City = "Burlington", .StateAbbreviation = "VT", .ZIPCode = "05401"}}
    End Function

    Public Function NewPerson(ByVal firstName As String) As CardholderPerson
        Return New CardholderPerson With {.FirstName = firstName, .LastName = "Doe", .DateOfBirth = #5/6/2015#}
    End Function

    Public Function NewBenefit(ByVal householdId As String, ByVal card As String, ByVal uniqueId As Decimal, ByVal start As Date, ByVal category As String, ByVal quantity As Decimal) As MonthlyFoodBenefit
        Dim benefit As New MonthlyFoodBenefit With {.HouseholdID = householdId, .eWICCardNumber = card, .UniqueBenefitID = uniqueId, .LocalAgencyID = "01",
                                                   .ClinicID = "001", .BenefitStartDate = start, .BenefitEndDate = start.AddDays(30), .BenefitActionCode = "A"}
        benefit.FoodBenefits.Add(New FoodBenefit With {.CategoryCode = category, .SubCategoryCode = "001", .BenefitQuantity = quantity})
        Return benefit
    End Function

    ''' <summary>A household in the stub with one card, made through the service.</summary>
    Public Sub CreateHouseholdWithCard(ByVal service As IObrefenEBTHostService, ByVal householdId As String, ByVal card As String)
        Assert.Equal("0000", service.CreateEBA(HostFixture.Session, 1, "1", Guid.NewGuid(), NewHousehold(householdId, "Ann"), Security("1000")).result)
        Assert.Equal("0000", service.AddCardHolder(HostFixture.Session, 1, "1", Guid.NewGuid(), householdId, card, "P", NewPerson("Ann"), Security("1300")).result)
    End Sub

End Module
