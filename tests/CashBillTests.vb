' Asks the running site (bash run.sh) for the cash bill of the bill in bill.sql.
Public Class CashBillTests

    ''' <summary>
    ''' Runs once before the first test, executing bill.sql on the local cas database so both tests
    ''' find their seeded bill; the path is resolved from the working directory.
    ''' </summary>
    Shared Sub New()
        Using con As New NpgsqlConnection("Host=localhost;Database=cas;Username=cas;Password=cas")
            con.Open()
            Dim cmd As New NpgsqlCommand(IO.File.ReadAllText("../../../bill.sql"), con)
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Returns the raw page body; an HTTP error status raises a WebException instead of returning
    ''' text.
    ''' </summary>
    Private Shared Function Fetch(ByVal query As String) As String
        Return New Net.WebClient().DownloadString("http://127.0.0.1:8080/OP/TestMatrixPrint.aspx?" & query)
    End Function

    <Fact>
    Public Sub PrintsTheBillOfTwoItems()
        Dim bill As String = Fetch("rpcslno=7001&ptno=3301")
        Assert.Contains("Token No. : 17          BILL NO. : OPB/2026/88", bill)
        Assert.Contains("Patient No. : P-0451          Date : 14/12/2026 03:05:09 PM", bill)
        Assert.Contains("Patient Name : ANITA RAO          Address : 12 Lake Road,Kochi", bill)
        Assert.Contains("CONSULTATION                    250.00" & Environment.NewLine, bill)
        Assert.Contains("BLOOD SUGAR                    120.50" & Environment.NewLine, bill)
        ' The net amount is the two item lines summed: 250.00 + 120.50 = 370.50.
        Assert.Contains("Net Amount :      370.50", bill)
    End Sub

    <Fact>
    Public Sub UnknownBillOrOtherVisitPrintsNothing()
        ' Changing either query value away from the seeded pair must give an empty body.
        Assert.Equal("", Fetch("rpcslno=7002&ptno=3301"))
        Assert.Equal("", Fetch("rpcslno=7001&ptno=3302"))
    End Sub

End Class
