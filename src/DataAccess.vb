Imports System.Configuration
Imports Npgsql
Imports TALMEBEX.ObrefenEBTHost.Services
Imports TALMEBEX.Services.Disconnected.BusinessObjects
Imports TALMEBEX.Services.ObrefenEBTHost.BusinessObjects

''' <summary>
''' Commands on the service's PostgreSQL database, named by the "TALMEBEX" connection string.
''' Values are passed as parameters @p0, @p1, ... in the order given.
''' </summary>
Friend Module DataConnection

    Friend Function Open() As NpgsqlConnection
        Dim connection As New NpgsqlConnection(ConfigurationManager.ConnectionStrings("TALMEBEX").ConnectionString)
        connection.Open()
        Return connection
    End Function

    Friend Function Command(ByVal connection As NpgsqlConnection, ByVal sql As String, ByVal ParamArray values() As Object) As NpgsqlCommand
        Dim cmd As New NpgsqlCommand(sql, connection)
        For i As Integer = 0 To values.Length - 1
            cmd.Parameters.AddWithValue("p" & i, If(values(i), DBNull.Value))
        Next
        Return cmd
    End Function

    Friend Function Execute(ByVal sql As String, ByVal ParamArray values() As Object) As Object
        Using connection As NpgsqlConnection = Open(), cmd As NpgsqlCommand = Command(connection, sql, values)
            Return cmd.ExecuteScalar()
        End Using
    End Function

End Module

Namespace Global.TALMEBEX.ActiveSessionService.Services

    Public Class ActiveSessionService
        Implements IDisposable

        Public Function IsSessionExist(ByVal sessionId As Guid) As Boolean
            Return CLng(Execute("SELECT count(*) FROM activesession WHERE sessionid = @p0", sessionId)) > 0
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace

Namespace Global.TALMEBEX.ErrorLoggingServices.Services

    Public Class ErrorLoggingService

        ''' <summary>Writes the error under a new error id and returns that id.</summary>
        Public Function SaveErrorLog(ByVal ex As Exception, ByVal sessionId As Guid, ByVal description As String) As Integer
            Return SaveErrorLog(CInt(Execute("SELECT nextval('errorlog_errorid_seq')")), ex, sessionId, description)
        End Function

        ''' <summary>Writes another row under an existing error id and returns that id.</summary>
        Public Function SaveErrorLog(ByVal errorId As Integer, ByVal ex As Exception, ByVal sessionId As Guid, ByVal description As String) As Integer
            Execute("INSERT INTO errorlog (errorid, message, stacktrace, source, description, sessionid, errordt) VALUES (@p0, @p1, @p2, @p3, @p4, @p5, now())",
                    errorId, ex.Message, ex.StackTrace, ex.Source, description, sessionId)
            Return errorId
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.Disconnected.Services

    Public Class DisconnectedDiffgramService
        Implements IDisposable

        Public Sub SaveDiffgrams(ByVal entity As DisconnectedDiffgramDatasetEntity)
            For Each diffgram As LaptopDiffgram In entity.LaptopDiffgramList.Where(Function(d) d.isNew)
                Execute("INSERT INTO laptopdiffgram (id, datasetnm, datasetversion, diffgram, insertdt, updatedt) VALUES (@p0, @p1, @p2, @p3, @p4, @p5)",
                        diffgram.ID, diffgram.DatasetNm, diffgram.DatasetVersion, diffgram.Diffgram, diffgram.InsertDt, diffgram.UpdateDt)
            Next
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace

Namespace Global.TALMEBEX.Services.ObrefenEBTHost.Datasets

    Public Class ObrefenEBTHostDataUtility

        ''' <summary>
        ''' Row 0 of table 0: EBT host user id, password, retry count, timeout in seconds, host URL.
        ''' </summary>
        Public Function GetSystemParameters() As DataSet
            Dim parameters As New DataSet
            Using connection As NpgsqlConnection = Open(), adapter As New NpgsqlDataAdapter("SELECT ebthostuserid, ebthostpassword, retrycount, timeoutseconds, ebthosturl FROM systemparameter", connection)
                adapter.Fill(parameters)
            End Using
            Return parameters
        End Function

        ''' <summary>Records on the card's active-card row the message type last sent for it.</summary>
        Public Sub UpdateAfterResend(ByVal messageTypeCd As String, ByVal eWICCardNumber As String)
            Execute("INSERT INTO activecard (ewiccardnumber, lastmessagetypecd, lastmessagedt) VALUES (@p0, @p1, now()) " &
                    "ON CONFLICT (ewiccardnumber) DO UPDATE SET lastmessagetypecd = excluded.lastmessagetypecd, lastmessagedt = excluded.lastmessagedt",
                    eWICCardNumber, messageTypeCd)
        End Sub

    End Class

    ''' <summary>
    ''' The EBTMessageLog and EBTMessageLogResponse tables: the messages sent to the EBT host and
    ''' each response to them.
    ''' </summary>
    Public Class MessageLogDataset
        Inherits DataSet

        ''' <summary>Logs whose latest response is not a success (S).</summary>
        Private Const NotSucceeded As String = "(SELECT trim(r.dispositioncd) FROM ebtmessagelogresponse r WHERE r.ebtml_id = l.id ORDER BY r.dispositiondt DESC, r.insertdt DESC LIMIT 1) IS DISTINCT FROM 'S'"

        Public Sub New()
            Fill("FALSE")
        End Sub

        Public Sub FillMessageLog(ByVal logId As Guid)
            Fill("l.id = @p0", logId)
        End Sub

        Public Sub GetMessagesToResend()
            Fill(NotSucceeded)
        End Sub

        Public Sub GetEUMessagesToResend(ByVal incomeFamilyId As Guid)
            Fill(NotSucceeded & " AND l.incf_id = @p0", incomeFamilyId)
        End Sub

        Private Sub Fill(ByVal condition As String, ByVal ParamArray values() As Object)
            Using connection As NpgsqlConnection = Open()
                For Each query As KeyValuePair(Of String, String) In {
                    New KeyValuePair(Of String, String)("EBTMessageLog", "SELECT l.* FROM ebtmessagelog l WHERE " & condition),
                    New KeyValuePair(Of String, String)("EBTMessageLogResponse", "SELECT * FROM ebtmessagelogresponse WHERE ebtml_id IN (SELECT l.id FROM ebtmessagelog l WHERE " & condition & ")")}
                    Using adapter As New NpgsqlDataAdapter(Command(connection, query.Value, values))
                        adapter.MissingSchemaAction = MissingSchemaAction.AddWithKey
                        adapter.Fill(Me, query.Key)
                    End Using
                Next
            End Using
        End Sub

        ''' <summary>Writes the added and changed rows, logs before their responses.</summary>
        Public Sub SaveMessageLogDataset()
            Using connection As NpgsqlConnection = Open()
                For Each table As String In {"EBTMessageLog", "EBTMessageLogResponse"}
                    Using adapter As New NpgsqlDataAdapter("SELECT * FROM " & table, connection), builder As New NpgsqlCommandBuilder(adapter)
                        builder.ConflictOption = ConflictOption.OverwriteChanges
                        adapter.Update(Tables(table))
                    End Using
                Next
            End Using
        End Sub

    End Class

    Public Class MessageLogConvertor

        ''' <summary>
        ''' Puts the logs and their responses into the dataset: a new row for each item whose isNew
        ''' is set, the filled row updated for the others.
        ''' </summary>
        Public Sub LoadCollectionIntoDataset(ByVal dataset As MessageLogDataset, ByVal entity As MessageLogDatasetEntity)
            For Each log As EBTMessageLog In entity.EBTMessageLogList
                Dim row As DataRow = RowFor(dataset.Tables("EBTMessageLog"), log.ID, log.isNew)
                row("incf_id") = log.Incf_ID
                row("ebtmessagetypecd") = log.EBTMessageTypeCd
                row("ebtmessagedt") = log.EBTMessageDt.UtcDateTime
                row("ebtmessagecontentsxml") = log.EBTMessageContentsXML
                row("insertstfpid") = log.InsertStfpID
                row("insertdt") = log.InsertDt
                AddIfNew(row)
                For Each response As EBTMessageLogResponse In log.EBTMessageLogResponseList
                    row = RowFor(dataset.Tables("EBTMessageLogResponse"), response.ID, response.isNew)
                    row("ebtml_id") = response.EBTML_ID
                    row("resenddt") = If(response.ResendDt.HasValue, CObj(response.ResendDt.Value.UtcDateTime), DBNull.Value)
                    row("dispositiondt") = response.DispositionDt.UtcDateTime
                    row("dispositioncd") = response.DispositionCd
                    row("ebthostreturncd") = response.EBTHostReturnCd
                    row("ebtmessageresponsecontentsxml") = response.EBTMessageResponseContentsXML
                    row("insertstfpid") = response.InsertStfpID
                    row("insertdt") = response.InsertDt
                    AddIfNew(row)
                Next
            Next
        End Sub

        ''' <summary>Gives the dataset's logs back, each with its responses.</summary>
        Public Function LoadDatasetIntoCollection(ByVal dataset As MessageLogDataset) As MessageLogDatasetEntity
            Dim entity As New MessageLogDatasetEntity
            For Each row As DataRow In dataset.Tables("EBTMessageLog").Rows
                Dim log As New EBTMessageLog With {
                    .ID = row.Field(Of Guid)("id"),
                    .Incf_ID = row.Field(Of Guid)("incf_id"),
                    .EBTMessageTypeCd = row.Field(Of String)("ebtmessagetypecd"),
                    .EBTMessageDt = New DateTimeOffset(row.Field(Of Date)("ebtmessagedt")),
                    .EBTMessageContentsXML = row.Field(Of String)("ebtmessagecontentsxml"),
                    .InsertStfpID = row.Field(Of Guid?)("insertstfpid").GetValueOrDefault(),
                    .InsertDt = row.Field(Of Date)("insertdt")}
                For Each responseRow As DataRow In dataset.Tables("EBTMessageLogResponse").Rows
                    If Not log.ID.Equals(responseRow("ebtml_id")) Then Continue For
                    Dim resendDt As Date? = responseRow.Field(Of Date?)("resenddt")
                    log.EBTMessageLogResponseList.Add(New EBTMessageLogResponse With {
                        .ID = responseRow.Field(Of Guid)("id"),
                        .EBTML_ID = log.ID,
                        .ResendDt = If(resendDt.HasValue, New DateTimeOffset(resendDt.Value), CType(Nothing, DateTimeOffset?)),
                        .DispositionDt = New DateTimeOffset(responseRow.Field(Of Date)("dispositiondt")),
                        .DispositionCd = responseRow.Field(Of String)("dispositioncd"),
                        .EBTHostReturnCd = responseRow.Field(Of String)("ebthostreturncd"),
                        .EBTMessageResponseContentsXML = responseRow.Field(Of String)("ebtmessageresponsecontentsxml"),
                        .InsertStfpID = responseRow.Field(Of Guid?)("insertstfpid").GetValueOrDefault(),
                        .InsertDt = responseRow.Field(Of Date)("insertdt")})
                Next
                entity.EBTMessageLogList.Add(log)
            Next
            Return entity
        End Function

        Private Shared Function RowFor(ByVal table As DataTable, ByVal id As Guid, ByVal isNew As Boolean) As DataRow
            If Not isNew Then Return table.Rows.Find(id)
            Dim row As DataRow = table.NewRow()
            row("id") = id
            Return row
        End Function

        Private Shared Sub AddIfNew(ByVal row As DataRow)
            If row.RowState = DataRowState.Detached Then row.Table.Rows.Add(row)
        End Sub

    End Class

End Namespace
