Imports System.IO
Imports System.Net
Imports Xunit

Public Class ConnectionTests

    ' Hands requests for the fixed URL of IsConnectionAvailable to a file on this machine, so the
    ' test reaches no outside host.
    Private Class LocalFileRequests
        Implements IWebRequestCreate

        Public Shared Target As Uri

        Public Function Create(uri As Uri) As WebRequest Implements IWebRequestCreate.Create
            Return WebRequest.Create(Target)
        End Function
    End Class

    <Fact>
    Public Sub IsConnectionAvailableIsTrueOnlyWhenItsUrlAnswers()
        WebRequest.RegisterPrefix("https://www.google.co.in", New LocalFileRequests())
        Dim answering As String = Path.GetTempFileName()
        LocalFileRequests.Target = New Uri(answering)
        Assert.True(New SystemTPTD().IsConnectionAvailable())

        File.Delete(answering)
        Assert.False(New SystemTPTD().IsConnectionAvailable())
    End Sub
End Class
