Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports Cylaza.Mediware.CAS.Domain
Imports Cylaza.Mediware.CAS.Core


''' <summary>
''' Page that renders a cash bill as plain text. Header lines come from the first result row, then
''' one line per row with its net amount, then the summed net amount.
''' </summary>
Public Class OP_TestMatrixPrint
    Inherits System.Web.UI.Page


    ''' <summary>
    ''' Takes "rpcslno" and "ptno" from Request and loads the bill rows. When no rows come back,
    ''' nothing is written, so the response body is empty.
    ''' </summary>
    Protected Sub Page_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ser As New Cylaza.Mediware.CAS.Domain.RegistrationBLL
        Dim dtRegRpt As New DataTable
        Dim stbindent As New StringBuilder
        Dim lHospitalDto As New Cylaza.Mediware.CAS.Core.HospitalDto
        Dim gen As New GenFunction
        Dim hservice As New Cylaza.Mediware.CAS.Domain.HospitalBLL
        lHospitalDto = hservice.GetHospital()
        ' The hospital's decimal setting is the digit count passed to FormatNumber for every
        ' printed amount; a value of 2 prints 150 as "150.00".
        Dim NoDecimal As Decimal = Convert.ToDecimal(lHospitalDto.HospitalDecimal)
        Dim srno As Integer = 0
        Dim rp_slno As String = Request("rpcslno")
        Dim vsn_slno As String = Request("ptno")
        Dim grandtotal As Decimal
        Dim netamount As Decimal
        Dim grossamount As Decimal
        Dim discountamount As Decimal


        dtRegRpt = ser.OPRegistrationPrint(rp_slno, vsn_slno, "")

        If dtRegRpt.Rows.Count > 0 Then
            stbindent.AppendLine(Space(30) + "CASH BILL" + Space(30))
            ' Token, bill number, patient, date and address are read from row 0 only; later rows
            ' contribute just their description and amounts.
            stbindent.AppendLine(Space(10) & "Token No. : " & dtRegRpt.Rows(0)("VSN_serialno").ToString + Space(10) + "BILL NO. : " + dtRegRpt.Rows(0)("rp_no").ToString)
            ' The date is turned into text and parsed back with CDate under the current culture,
            ' then printed on a 12-hour clock with AM/PM.
            stbindent.AppendLine(Space(10) & "Patient No. : " & dtRegRpt.Rows(0)("PT_NO").ToString + Space(10) + "Date : " + CDate(dtRegRpt.Rows(0)("rpd_date").ToString).ToString("dd/MM/yyyy hh:mm:ss tt"))
            stbindent.AppendLine(Space(10) & "Patient Name : " & dtRegRpt.Rows(0)("PTC_NAME").ToString + Space(10) + "Address : " + dtRegRpt.Rows(0)("PTC_LOADD1").ToString + "," + dtRegRpt.Rows(0)("ptc_loadd3").ToString)
            stbindent.AppendLine("---------------------------------------------------")
            stbindent.AppendLine(Space(10) & "Description " + Space(20) & "Amount " + Space(10))
            grossamount = 0
            netamount = 0
            grandtotal = 0
            Dim rowToprint As DataRow
            ' Select() with no filter returns every row, so each bill line is printed and added to
            ' the totals.
            For Each rowToprint In dtRegRpt.Select()
                srno = srno + 1
                ' Description and amount are separated by fixed padding, so the amount column
                ' shifts with the description's length.
                stbindent.AppendLine(Space(10) + rowToprint("pdc_desc").ToString + Space(20) + FormatNumber(IIf(Convert.ToDouble(rowToprint("rpn_netamt")) <> 0, Convert.ToDouble(rowToprint("rpn_netamt").ToString), 0), NoDecimal))
                grossamount = grossamount + Convert.ToDecimal(IIf(Convert.ToDecimal(rowToprint("rpn_groamt")) <> 0, Convert.ToDecimal(rowToprint("rpn_groamt").ToString), 0))
                discountamount = discountamount + Convert.ToDecimal(IIf(Convert.ToDecimal(rowToprint("rpn_disamt")) <> 0, Convert.ToDecimal(rowToprint("rpn_disamt").ToString), 0))
                ' The net total adds rpn_netamt across all rows; net amounts of 100 and 50 give
                ' 150, the figure on the Net Amount line.
                netamount = netamount + Convert.ToDecimal(IIf(Convert.ToDecimal(rowToprint("rpn_netamt")) <> 0, Convert.ToDecimal(rowToprint("rpn_netamt").ToString), 0))
            Next
            stbindent.AppendLine("---------------------------------------------------")
            stbindent.AppendLine(Space(30) + "Net Amount : " + Space(5) + FormatNumber(netamount, NoDecimal))
            ' The plain text type plus nosniff makes the browser show the bill as text rather than
            ' interpret it as HTML.
            Response.ContentType = "text/plain"
            Response.AppendHeader("X-Content-Type-Options", "nosniff")
            Response.Write(stbindent)
        End If


    End Sub


End Class

Namespace ASP

    ''' <summary>
    ''' Page class bound to ~/OP/TestMatrixPrint.aspx that wraps the bill logic of its base class
    ''' with file dependencies and initialization.
    ''' </summary>
    <System.Runtime.CompilerServices.CompilerGlobalScope()>
    Public Class op_testmatrixprint_aspx
        Inherits Global.OP_TestMatrixPrint

        ''' <summary>
        ''' Shared by all instances; the first constructor fills the dependency list and later
        ''' instances reuse it.
        ''' </summary>
        Private Shared __initialized As Boolean
        Private Shared __fileDependencies As Object

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Sub New()
            MyBase.New()
            Me.AppRelativeVirtualPath = "~/OP/TestMatrixPrint.aspx"
            If Not __initialized Then
                Dim dependencies(1) As String
                dependencies(0) = "~/OP/TestMatrixPrint.aspx"
                dependencies(1) = "~/OP/TestMatrixPrint.aspx.vb"
                __fileDependencies = Me.GetWrappedFileDependencies(dependencies)
                __initialized = True
            End If
            Me.Server.ScriptTimeout = 30000000
        End Sub

        ''' <summary>
        ''' Returning False stops the framework from wiring Page_Load by name, so the Handles
        ''' Me.Load clause in the base class is what connects it.
        ''' </summary>
        Protected Overrides ReadOnly Property SupportAutoEvents() As Boolean
            Get
                Return False
            End Get
        End Property

        <System.Diagnostics.DebuggerNonUserCode()>
        Private Sub __BuildControlTree(ByVal __ctrl As op_testmatrixprint_aspx)
            Me.InitializeCulture()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Protected Overrides Sub FrameworkInitialize()
            MyBase.FrameworkInitialize()
            ' No child controls are built here; only the culture is initialized before the file
            ' dependencies are attached.
            Me.__BuildControlTree(Me)
            Me.AddWrappedFileDependencies(__fileDependencies)
            ' Turns on request validation, so values read later through Request, such as rpcslno
            ' and ptno, are checked when accessed.
            Me.Request.ValidateInput()
        End Sub

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Function GetTypeHashCode() As Integer
            Return 5381
        End Function

        <System.Diagnostics.DebuggerNonUserCode()>
        Public Overrides Sub ProcessRequest(ByVal context As System.Web.HttpContext)
            ' Runs the standard page lifecycle, which raises Load and so produces the bill.
            MyBase.ProcessRequest(context)
        End Sub

    End Class

End Namespace
