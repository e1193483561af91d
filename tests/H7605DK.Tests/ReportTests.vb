''' <summary>
''' The report (preview, print, PDF) and the printer setting.
''' </summary>
Public Class ReportTests

    Private Function pfcText(ByVal strPDF As String) As String
        ' pdftotext with -layout keeps columns lined up, and "-" sends the text to standard output
        ' for reading here.
        Dim p As Process = Process.Start(New ProcessStartInfo("pdftotext", "-layout """ & strPDF & """ -") With {.UseShellExecute = False, .RedirectStandardOutput = True})
        ' All output is read before WaitForExit, so a full pipe cannot stall the child process.
        pfcText = p.StandardOutput.ReadToEnd()
        p.WaitForExit()
    End Function

    <Fact>
    Public Sub F7_writes_a_PDF_of_the_pages_with_headings_lines_and_subtotals()
        Dim strFile As String = Path.Combine(Path.GetTempPath(), "h7605dk_test.pdf")
        File.Delete(strFile)
        subNew()
        subRun(Sub()
                   subDate("2026/12/01", "2026/12/02")
                   ' An empty answer to the F7 file prompt writes no PDF; the second F7 gets the
                   ' path.
                   gqueAnswer.Enqueue("")
                   gFrmプリント範囲.subFkey_Out(7)
                   Assert.False(File.Exists(strFile))
                   gqueAnswer.Enqueue(strFile)
                   gFrmプリント範囲.subFkey_Out(7)
               End Sub)
        ' pdftotext ends each page with a form feed, ChrW(12). Splitting on it and dropping blank
        ' parts gives one entry per page.
        Dim strPage() As String = pfcText(strFile).Split(ChrW(12)).Where(Function(s) s.Trim() <> "").ToArray()
        Assert.Equal(3, strPage.Length)
        Assert.Contains("品番別売上明細", strPage(0))
        Assert.Contains("2026/12/01 ～ 2026/12/02", strPage(0))
        Assert.Contains("店舗: 1   店舗名称: 本店", strPage(0))
        Assert.Contains("粗利率", strPage(0))
        Assert.Matches("H-001 +RED +M +10 +20261101 +20261201 +1 +27000 +10000 +4500 +3 +11 +45.00 +50.00", strPage(0))
        ' Store 1's brand subtotal shows 売価 16000 and 売数 2, for its single brand-200 line. The
        ' store total is 27000 + 16000 = 43000 and 3 + 2 = 5, with 売価 to the left of 売数.
        Assert.Matches("【ブランド計】 +16000 +2", strPage(0))
        Assert.Matches("【店舗計】 +43000 +5", strPage(0))
        Assert.Contains("P.3", strPage(2))
    End Sub

    <Fact>
    Public Sub A_zero_quantity_line_prints_only_when_ticked()
        Dim strText(1) As String
        subNew()
        ' An extra store-2 sale of H-009 on 2026/12/01 with a zero quantity.
        subSQL("INSERT INTO urmeisai VALUES (20261201, 2, 1, 50, 200, 2, 0, 'H-009', 'GRN', 'S', 0, 5000, 5000, 2500, 0, 0, 0)")
        subRun(Sub()
                   subDate("2026/12/01", "2026/12/01")
                   ' F5 runs before pages are built from gdtbMain, once with gblnChk2_Flag1 clear
                   ' and once set.
                   gFrmプリント範囲.subFkey_Out(5)
                   For i As Integer = 0 To 1
                       gblnChk2_Flag1 = (i = 1)
                       ' Every text of every page is joined with "|" so that one Contains covers
                       ' the whole report.
                       strText(i) = String.Join("|", New mFrmRptPrint().pfc頁作成().SelectMany(Function(p) p).Select(Function(u) u.strText))
                   Next
               End Sub)
        Assert.DoesNotContain("H-009", strText(0))
        Assert.Contains("H-009", strText(1))
    End Sub

    <Fact>
    Public Sub F6_prints_on_the_printer()
        ' The count of files already in the user's PDF folder is the baseline for the check after
        ' printing.
        Dim strDir As String = Environment.GetFolderPath(Environment.SpecialFolder.UserProfile) & "/PDF"
        Dim intBefore As Integer = If(Directory.Exists(strDir), Directory.GetFiles(strDir).Length, 0)
        subNew()
        subRun(Sub()
                   subDate("2026/12/01", "2026/12/02")
                   gFrmプリント範囲.subFkey_Out(6)
               End Sub)
        ' Polls up to 60 times at 500 ms, about 30 seconds, for a new file to appear after F6
        ' returns.
        For i As Integer = 1 To 60
            If Directory.Exists(strDir) AndAlso Directory.GetFiles(strDir).Length > intBefore Then Exit For
            Threading.Thread.Sleep(500)
        Next
        Assert.True(Directory.GetFiles(strDir).Length > intBefore)
    End Sub

    <Fact>
    Public Sub The_printer_setting_is_saved_and_read_back_by_Load()
        subNew()
        subRun(Sub()
                   ' F17 takes the queued printer name. It shows in header slot 11, is saved in
                   ' the screen definition, and after the restart with subNew(True) is read back
                   ' into the header and gstrPrinterNm.
                   gqueAnswer.Enqueue("PDF")
                   gFrmプリント範囲.subFkey_Out(17)
                   Assert.Equal("PDF", gFrmプリント範囲.CntHP.mcntHP_NAME(11))
               End Sub)
        Assert.Contains("<Xmlプリンター>PDF</Xmlプリンター>", File.ReadAllText(gstr画面定義, Shift_JIS))
        subNew(True)
        subRun(Sub()
                   Assert.Equal("PDF", gFrmプリント範囲.CntHP.mcntHP_NAME(11))
               End Sub)
        Assert.Equal("PDF", gstrPrinterNm)
    End Sub

End Class
