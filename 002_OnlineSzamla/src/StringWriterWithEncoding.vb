Imports System.IO
Imports System.Text

''' <summary>
''' A StringWriter that reports the given encoding, so XmlSerializer writes it into the XML declaration.
''' </summary>
Public Class StringWriterWithEncoding
    Inherits StringWriter

    Private ReadOnly encodingField As Encoding

    Public Sub New(ByVal encoding As Encoding)
        encodingField = encoding
    End Sub

    Public Overrides ReadOnly Property Encoding As Encoding
        Get
            Return encodingField
        End Get
    End Property
End Class
