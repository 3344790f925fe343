Imports System.IO
Imports System.Net
Imports System.Threading
Imports Xunit

' Starts the stand-in e-filing service from stubs/ at the URLs the settings default to, with a
' register of one filed return.
Public Class StandInService
    Implements IDisposable

    Private ReadOnly register As String = Path.GetTempFileName()
    Private ReadOnly listener As HttpListener

    Public Sub New()
        ' Rows are PAN|year|status|acknowledgement; the 2023-24 test row hits this PAN with no
        ' return for that year, and both checks still expect True.
        File.WriteAllLines(register, {"ABCDE1234F|2024-25|ITR-V Received|123456789012345"})
        listener = EfilingService.Program.Serve(register)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        listener.Close()
        File.Delete(register)
    End Sub
End Class

''' <summary>
''' Sharing this collection name with UnreachableServiceTests keeps xUnit from running the two
''' classes at the same time.
''' </summary>
<Collection("localhost:8642")>
Public Class PanCheckTests
    Implements IClassFixture(Of StandInService)

    ' The old check upper-cases and trims the PAN; the new one sends it unchanged.
    <Theory>
    <InlineData("ABCDE1234F", "2024-25", True, True)>
    <InlineData("ABCDE1234F", "2023-24", True, True)>
    <InlineData("PQRST6789K", "2024-25", False, False)>
    <InlineData("ABCDE12345", "2024-25", False, False)>
    <InlineData(" abcde1234f ", "2024-25", True, False)>
    Public Sub PanChecksTellWhetherTheServiceKnowsThePAN(pan As String, year As String, knownToOld As Boolean, knownToNew As Boolean)
        Dim tptd As New SystemTPTD()
        Assert.Equal(knownToOld, tptd.CheckPANWithITDOld(pan, year))
        Assert.Equal(knownToNew, tptd.CheckPANWithITD(pan, year))
    End Sub

    <Fact>
    Public Sub GetReturnStatusAsyncRaisesCompletedWithTheStatusAndAcknowledgement()
        Dim service As New ReturnStatus.returnstatusService()
        Dim completed As ReturnStatus.getReturnStatusCompletedEventArgs = Nothing
        Dim done As New ManualResetEventSlim()
        AddHandler service.getReturnStatusCompleted, Sub(sender, e)
                                                         completed = e
                                                         done.Set()
                                                     End Sub
        Dim request As New ReturnStatus.getReturnStatusRequest()
        request.LoginInfo = New ReturnStatus.LoginInfoType()
        request.ReturnInput = New ReturnStatus.ReturnInputType()
        request.ReturnInput.panNo = "ABCDE1234F"
        request.ReturnInput.asseessmentyear = "2024-25"
        service.getReturnStatusAsync(request)

        ' Times out after 30 seconds and fails the test if the completed event is never raised.
        Assert.True(done.Wait(TimeSpan.FromSeconds(30)))
        Assert.Equal("ITR-V Received", completed.Result.result)
        Assert.Equal("123456789012345", completed.Result.ackNo)
    End Sub
End Class

' In the PAN tests' collection, so it never runs while their stand-in is listening.
<Collection("localhost:8642")>
Public Class UnreachableServiceTests

    <Fact>
    Public Sub PanChecksFailWhenTheServiceCannotBeReached()
        Dim tptd As New SystemTPTD()
        ' Nothing listens on the port here, so each call's request fails with a WebException.
        Assert.Throws(Of WebException)(Function() tptd.CheckPANWithITDOld("ABCDE1234F", "2024-25"))
        Assert.Throws(Of WebException)(Function() tptd.CheckPANWithITD("ABCDE1234F", "2024-25"))
    End Sub
End Class
