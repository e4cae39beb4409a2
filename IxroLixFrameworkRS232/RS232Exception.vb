' Exception thrown by RS232Port.SendData(String), with the timeout or write error kept as its
' inner exception; the protected constructor lets it be deserialized.
Imports System.Runtime.Serialization

<Serializable()>
Public Class RS232Exception
    Inherits Exception
    Public Sub New()
        MyBase.New()
    End Sub
    Public Sub New(ByVal message As String)
        MyBase.New(message)
    End Sub
    Public Sub New(ByVal message As String, ByVal innerException As Exception)
        MyBase.New(message, innerException)
    End Sub
    Protected Sub New(ByVal info As SerializationInfo, ByVal context As StreamingContext)
        MyBase.New(info, context)
    End Sub
End Class
