' Stand-in for iTextSharp 5's PdfReader, which no registry serves. It hands the reading on to
' the PdfReader of the iTextSharp.LGPLv2.Core package and rethrows its failures from this
' assembly (itextsharp), so that an exception's Source and Message read as iTextSharp 5's do.
Imports System.IO
Imports System.Reflection

Namespace iTextSharp.text.pdf
    Public Class PdfReader
        Implements IDisposable

        Private Const PortReader As String = "iTextSharp.text.pdf.PdfReader, iTextSharp.LGPLv2.Core"
        Private Const PortNoPageRoot As String = "This invalid PDF file doesn't have a page root."
        Private Const NoPageRoot As String = "The document has no page root (meaning: it's an invalid PDF)."

        Private reader As Object

        Public Sub New(ByVal filename As String)
            Try
                reader = Activator.CreateInstance(Type.GetType(PortReader, True), New Object() {filename})
            Catch ex As TargetInvocationException
                Dim message As String = ex.InnerException.Message
                If message = PortNoPageRoot Then message = NoPageRoot
                Throw New IOException(message, ex.InnerException)
            End Try
        End Sub

        Public Sub Close()
            reader.Close()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            reader.Dispose()
        End Sub
    End Class
End Namespace
