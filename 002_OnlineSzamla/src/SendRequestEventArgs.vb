''' <summary>
''' One call of the service: the request classes set uri (the operation) and xmldata; Utils.Send fills
''' response on a success status, errorresponse otherwise.
''' </summary>
Public Class SendRequestEventArgs
    Inherits EventArgs

    Public Property uri As String
    Public Property xmldata As String
    Public Property response As String
    Public Property errorresponse As String
End Class
