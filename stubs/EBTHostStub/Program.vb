' Stand-in for the EBT host: starts EBTHost from the command line.
Imports System.Configuration
Imports System.Threading

''' <summary>
''' Starts the EBT host stand-in: arguments URL USERID PASSWORD, else the config file's
''' appSettings Url, UserID and Password.
''' </summary>
Module Program

    Sub Main(ByVal args() As String)
        Dim settings = ConfigurationManager.AppSettings
        Dim host As New EBTHost(If(args.Length > 0, args(0), settings("Url")),
                                If(args.Length > 1, args(1), settings("UserID")),
                                If(args.Length > 2, args(2), settings("Password")))
        host.Start()
        Console.WriteLine("EBT host stub listening at " & host.Url)
        Thread.Sleep(Timeout.Infinite)
    End Sub

End Module
