Imports System.ServiceModel
Imports System.Threading

''' <summary>
''' Hosts ObrefenEBTHostService outside IIS: the endpoint (basicHttpBinding on 127.0.0.1) comes
''' from the config file's system.serviceModel section.
''' </summary>
Public Module Program

    Public Function StartHost() As ServiceHost
        Dim host As New ServiceHost(GetType(ObrefenEBTHostService))
        host.Open()
        Return host
    End Function

    Public Sub Main()
        Dim host As ServiceHost = StartHost()
        For Each endpoint In host.Description.Endpoints
            Console.WriteLine("ObrefenEBTHostService listening at " & endpoint.Address.Uri.ToString())
        Next
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
