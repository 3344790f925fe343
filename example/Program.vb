' Prints the three answers of SystemTPTD for a PAN and an assessment year.
' Usage: Example PAN ASSESSMENT-YEAR, e.g. Example ABCDE1234F 2024-25
Module Program
    Sub Main(args As String())
        Dim tptd As New VALLEMEX.SystemTPTD()
        Console.WriteLine("Internet reachable: " & tptd.IsConnectionAvailable())
        Console.WriteLine("PAN known to the ITR-V status service: " & tptd.CheckPANWithITDOld(args(0), args(1)))
        Console.WriteLine("PAN known to the return status service: " & tptd.CheckPANWithITD(args(0), args(1)))
    End Sub
End Module
