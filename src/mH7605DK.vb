''' <summary>
''' Globals of this report program, read and written by the host form, the report and the
''' settings form.
''' </summary>
Public Module mH7605DK

    Public gstrPGMID As String = "H7605DK"
    Public gHeaderTitle As String
    Public gstrPrinterNm As String
    ''' <summary>
    ''' 1 preview, 2 print at once, 3 PDF.
    ''' </summary>
    Public gintPrintType As Integer

    Public gdtbMain As New DataTable
    Public gdtbHINBAN As New DataTable
    Public gdtbBumonC As New DataTable
    Public gdtbSyohn As New DataTable

    Public gintDateS As Integer
    Public gintDateE As Integer
    Public gint期首 As Integer
    Public gint締日 As Integer

    Public gblnItemTenpo As Boolean
    Public gblnSiteiTenpo As Boolean
    Public gblnAllTenpo As Boolean

    Public gintRbn1_Type As Integer
    Public gintRbn2_Type As Integer
    Public gintRbn3_Type As Integer

    Public gblnChk1_Flag1, gblnChk1_Flag2, gblnChk1_Flag3, gblnChk1_Flag4, gblnChk1_Flag5, gblnChk1_Flag6, gblnChk1_Flag7, gblnChk1_Flag8 As Boolean
    Public gblnChk2_Flag1, gblnChk2_Flag2, gblnChk2_Flag3, gblnChk2_Flag4, gblnChk2_Flag5, gblnChk2_Flag6, gblnChk2_Flag7, gblnChk2_Flag8 As Boolean
    Public gblnChk3_Flag1, gblnChk3_Flag2, gblnChk3_Flag3, gblnChk3_Flag4, gblnChk3_Flag5, gblnChk3_Flag6, gblnChk3_Flag7, gblnChk3_Flag8 As Boolean

End Module
