''' <summary>
''' String codes for message outcomes; the protected constructor allows only derived instances.
''' </summary>
Public Class EBTMessageDisposition

    Public Const Abnormal As String = "A"
    Public Const Timeout As String = "T"
    Public Const Success As String = "S"

    Protected Sub New()

    End Sub


End Class
