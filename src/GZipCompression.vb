Imports System.IO
Imports System.IO.Compression
Imports System.Runtime.Serialization

Namespace Global.Microsoft.ServiceModel.Samples

    ''' <summary>
    ''' Compresses an entity's DataContractSerializer XML with gzip; the bytes are the diffgram
    ''' stored for disconnected (laptop) requests.
    ''' </summary>
    Public Class GZipCompression(Of T)
        Implements IDisposable

        Public Function Compress(ByVal entity As T) As Byte()
            Using buffer As New MemoryStream
                Using zip As New GZipStream(buffer, CompressionMode.Compress)
                    Dim serializer As New DataContractSerializer(GetType(T))
                    serializer.WriteObject(zip, entity)
                End Using
                Return buffer.ToArray()
            End Using
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
