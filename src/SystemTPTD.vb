' Checks internet reachability and asks the income-tax status services whether a PAN is accepted
' for an assessment year. Both PAN checks turn a normal reply into True. Otherwise they read known
' fault texts from the raised error to choose between False, True and rethrowing.
Imports System.Net
Imports System.IO
Imports System.Windows.Forms

Public Class SystemTPTD

    Public Function IsConnectionAvailable() As Boolean

        ' The URL for a website that you know should be available. 
        ' PLEASE CHANGE THIS TO CREATE YOUR OWN CUSTOMIZED CONNECTIONAVAILABLE FUNCTION.
        Dim objUrl As New System.Uri("https://www.google.co.in")

        ' Setup WebRequest
        Dim objWebReq As System.Net.WebRequest
        objWebReq = System.Net.WebRequest.Create(objUrl)

        Dim objResp As System.Net.WebResponse
        ' Any exception, including a DNS failure, a timeout or an HTTP error status, yields False.
        ' objResp is still Nothing when GetResponse itself failed.
        Try

            ' Attempt to get response and return True 
            objResp = objWebReq.GetResponse
            objResp.Close()
            objWebReq = Nothing
            Return True

        Catch ex As Exception

            ' Error, exit and return False
            If objResp IsNot Nothing Then objResp.Close()
            objWebReq = Nothing
            Return False

        End Try

    End Function

    ''' <summary>
    ''' Uses the older status service, which takes no login; any successful reply means True,
    ''' whatever its result text.
    ''' </summary>
    Public Function CheckPANWithITDOld(ByVal strPAN As String, ByVal strAY As String) As Boolean
        Dim objstatusservice As New VALLEMEX.in.gov.incometaxindiaefiling.itrvstatusService()
        Dim objGetITRVStatus As New VALLEMEX.in.gov.incometaxindiaefiling.getITRVStatusRequest()
        Dim objgetITRVStatusResponse As VALLEMEX.in.gov.incometaxindiaefiling.getITRVStatusResponse
        Dim strresult As String
        On Error GoTo errlbl
        strresult = ""

        objGetITRVStatus.AssessmentYear = strAY
        ' The PAN is upper-cased and trimmed before sending; the assessment year is sent as given.
        objGetITRVStatus.PAN = strPAN.ToUpper.Trim
        objgetITRVStatusResponse = objstatusservice.getITRVStatus(objGetITRVStatus)

        CheckPANWithITDOld = True
        strresult = objgetITRVStatusResponse.result
        Exit Function
errlbl:
        ' Only the first 11 characters of the error text are compared, so "PAN does not exist"
        ' matches "PAN does no". Any other error, such as a connection failure, goes to the caller.
        Select Case Left(Err.Description, 11)
            Case "PAN does no"
                CheckPANWithITDOld = False
            Case "Invalid PAN"
                CheckPANWithITDOld = False
            Case "No e-Return"
                CheckPANWithITDOld = True
            Case Else
                Throw Err.GetException()
        End Select
    End Function


    ''' <summary>
    ''' Same contract as CheckPANWithITDOld, but it goes through the return-status service with
    ''' login data, and the PAN is sent unchanged.
    ''' </summary>
    Public Function CheckPANWithITD(ByVal strPAN As String, ByVal strAY As String) As Boolean
        Dim objstatusservice As New ReturnStatus.returnstatusService()
        Dim objGetReturnStatus As New ReturnStatus.getReturnStatusRequest()
        Dim objLoginInfoType As New ReturnStatus.LoginInfoType()
        Dim objReturnInputType As New ReturnStatus.ReturnInputType
        Dim objgetReturnStatusResponse As ReturnStatus.getReturnStatusResponse
        Dim strresult As String
        On Error GoTo errlbl
        strresult = ""

        objLoginInfoType.userName = "<ERI-USER-ID>"
        objLoginInfoType.password = "<ERI-PASSWORD>"
        objReturnInputType.asseessmentyear = strAY
        objReturnInputType.panNo = strPAN
        objGetReturnStatus.LoginInfo = objLoginInfoType
        objGetReturnStatus.ReturnInput = objReturnInputType
        ' A SOAP fault raised here jumps to errlbl, where its message decides the result.
        objgetReturnStatusResponse = objstatusservice.getReturnStatus(objGetReturnStatus)

        CheckPANWithITD = True
        strresult = objgetReturnStatusResponse.result
        Exit Function
errlbl:
        ' Compares the first 11 characters of the fault text. Both capitalizations of the
        ' invalid-PAN text are listed, and "No e-Return" still counts as a valid PAN.
        Select Case Left(Err.Description, 11)
            Case "PAN does no"
                CheckPANWithITD = False
            Case "Invalid PAN"
                CheckPANWithITD = False
            Case "Invalid Pan"
                CheckPANWithITD = False
            Case "No e-Return"
                CheckPANWithITD = True
            Case Else
                Throw Err.GetException()
        End Select
    End Function
End Class
