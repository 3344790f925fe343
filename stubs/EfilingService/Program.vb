' Stand-in for the income-tax e-filing service: not the real service, but a small local server for
' running and testing VALLEMEX on this machine. One process answers both SOAP 1.1 services, ITR-V
' status and return status, from a register of filed returns in a plain data file (returns.txt,
' a line a return: PAN|assessment year|status text|acknowledgement number). Sign-in is not rebuilt:
' login details must be sent to the return status service, but their values are not checked.
Imports System.IO
Imports System.Net
Imports System.Security
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Xml

Public Module Program

    ' The settings of VALLEMEX default to <Prefix>ITRVStatus and <Prefix>ReturnStatus.
    Public Const Prefix As String = "http://localhost:8642/ditws/"
    Private Const ServiceNamespace As String = "http://incometaxindiaefiling.gov.in/ditws/ITRVStatus/v_1_0"

    Sub Main(args As String())
        Dim registerPath As String = If(args.Length > 0, args(0), "returns.txt")
        Serve(registerPath)
        Console.WriteLine("E-filing stand-in at " & Prefix & "ITRVStatus and " & Prefix & "ReturnStatus, register " & registerPath)
        Threading.Thread.Sleep(Threading.Timeout.Infinite)
    End Sub

    ''' <summary>
    ''' Answers requests on a background thread until the returned listener is closed. The register
    ''' is read on each request, so an edit takes effect at once.
    ''' </summary>
    Public Function Serve(registerPath As String) As HttpListener
        Dim listener As New HttpListener()
        listener.Prefixes.Add(Prefix)
        listener.Start()
        Dim worker As New Threading.Thread(
            Sub()
                Do While listener.IsListening
                    Dim context As HttpListenerContext
                    Try
                        context = listener.GetContext()
                    Catch ex As Exception
                        Exit Do
                    End Try
                    Try
                        Answer(context, registerPath)
                    Catch ex As Exception
                        Reply(context, 500, Fault(ex.Message))
                    End Try
                Loop
            End Sub)
        worker.IsBackground = True
        worker.Start()
        Return listener
    End Function

    Private Sub Answer(context As HttpListenerContext, registerPath As String)
        Dim request As New XmlDocument()
        request.Load(context.Request.InputStream)
        Dim faultText As String = Nothing
        Dim filed As String()
        Dim itrv As XmlElement = CType(request.GetElementsByTagName("getITRVStatusRequest", ServiceNamespace)(0), XmlElement)
        If itrv IsNot Nothing Then
            filed = FindReturn(registerPath, itrv("PAN")?.InnerText, itrv("AssessmentYear")?.InnerText, "Invalid PAN", faultText)
            If filed IsNot Nothing Then
                Reply(context, 200, Element("getITRVStatusResponse", "<result>" & SecurityElement.Escape(filed(2)) & "</result>"))
            End If
        Else
            Dim status As XmlElement = CType(request.GetElementsByTagName("getReturnStatusRequest", ServiceNamespace)(0), XmlElement)
            If status Is Nothing OrElse status("LoginInfo") Is Nothing Then
                faultText = "Login details are required"
            Else
                Dim input As XmlElement = status("ReturnInput")
                filed = FindReturn(registerPath, input?("panNo")?.InnerText, input?("asseessmentyear")?.InnerText, "Invalid Pan", faultText)
                If filed IsNot Nothing Then
                    Reply(context, 200, Element("getReturnStatusResponse", "<result>" & SecurityElement.Escape(filed(2)) & "</result><ackNo>" & SecurityElement.Escape(filed(3)) & "</ackNo>"))
                End If
            End If
        End If
        If faultText IsNot Nothing Then Reply(context, 500, Fault(faultText))
    End Sub

    ''' <summary>
    ''' Gives the register's fields for the PAN and assessment year, or Nothing with the fault text
    ''' of the service: the PAN is malformed, unknown, or has no return for that year.
    ''' </summary>
    Private Function FindReturn(registerPath As String, pan As String, year As String, invalidText As String, ByRef faultText As String) As String()
        If pan Is Nothing OrElse Not Regex.IsMatch(pan, "^[A-Z]{5}[0-9]{4}[A-Z]\z") Then
            faultText = invalidText
            Return Nothing
        End If
        Dim returns = (From line In File.ReadAllLines(registerPath)
                       Select fields = line.Split("|"c)
                       Where fields.Length = 4 AndAlso fields(0).Trim() = pan).ToList()
        If returns.Count = 0 Then
            faultText = "PAN does not exist"
            Return Nothing
        End If
        Dim filed As String() = returns.FirstOrDefault(Function(fields) fields(1).Trim() = year)
        If filed Is Nothing Then faultText = "No e-Return filed for assessment year " & year
        Return filed
    End Function

    Private Function Element(name As String, children As String) As String
        Return "<s:" & name & " xmlns:s=""" & ServiceNamespace & """>" & children & "</s:" & name & ">"
    End Function

    Private Function Fault(text As String) As String
        Return "<soap:Fault><faultcode>soap:Client</faultcode><faultstring>" & SecurityElement.Escape(text) & "</faultstring></soap:Fault>"
    End Function

    Private Sub Reply(context As HttpListenerContext, status As Integer, body As String)
        Dim bytes As Byte() = Encoding.UTF8.GetBytes("<?xml version=""1.0"" encoding=""utf-8""?>" &
            "<soap:Envelope xmlns:soap=""http://schemas.xmlsoap.org/soap/envelope/""><soap:Body>" & body & "</soap:Body></soap:Envelope>")
        context.Response.StatusCode = status
        context.Response.ContentType = "text/xml; charset=utf-8"
        context.Response.OutputStream.Write(bytes, 0, bytes.Length)
        context.Response.Close()
    End Sub
End Module
