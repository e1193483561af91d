''' <summary>
''' The print run: the two query forms, the merge and the CSV.
''' </summary>
Public Class PrintRunTests

    ''' <summary>
    ''' One temporary CSV path shared by the tests of this class; each test reads back the lines
    ''' pfcCSV returns.
    ''' </summary>
    Private ReadOnly mstrFile As String = Path.Combine(Path.GetTempPath(), "h7605dk_test.csv")

    <Fact>
    Public Sub F8_writes_every_line_with_store_selected_and_all_store_totals()
        Dim strLine() As String = Nothing
        subNew()
        subRun(Sub()
                   subDate("2026/12/01", "2026/12/02")
                   ' Ticking chk1_2 and chk1_3 adds the 99998 指定店合計 and 99999 店舗合計 blocks after
                   ' the store lines, as the expected output shows.
                   gFrmプリント範囲.chk1_2.Checked = True
                   gFrmプリント範囲.chk1_3.Checked = True
                   strLine = pfcCSV(mstrFile)
               End Sub)
        ' Total rows combine stores per item and sales date. H-001 on 20261201: 売価 27000 + 9000 =
        ' 36000, 売数 3 + 1 = 4, 在数 11 + 3 = 14, with the earlier 仕入日 20261101 kept. H-002 stays
        ' split by 売上日, 2 each, with 在数 6 + 5 = 11 on both rows. 掛率 45.00 is 4500 / 10000. 粗利率
        ' 50.00 is (27000 − 3 × 4500) / 27000.
        Assert.Equal({"品番別売上明細(H7605DK)",
            "",
            "売上日付 :,2026/12/01,",
            "店舗,店舗名称,ブランド,ブランド,委,品番,ｶﾗｰ,ｻｲｽﾞ,部門,仕入日,売上日,季,売価,上代,下代,売数,在数,掛率,粗利率,",
            "1,本店,100,ブランドA,0,H-001,RED,M,10,20261101,20261201,1,27000,10000,4500,3,11,45.00,50.00,",
            "1,本店,200,ブランドB,1,H-002,BLU,L,20,20261010,20261201,2,16000,8000,4000,2,6,50.00,50.00,",
            "2,駅前店,100,ブランドA,0,H-001,RED,M,10,20261105,20261201,1,9000,10000,4500,1,3,45.00,50.00,",
            "3,郊外店,200,ブランドB,1,H-002,BLU,L,20,20261012,20261202,2,16000,8000,4000,2,5,50.00,50.00,",
            "99998,指定店合計,100,ブランドA,0,H-001,RED,M,10,20261101,20261201,1,36000,10000,4500,4,14,45.00,50.00,",
            "99998,指定店合計,200,ブランドB,1,H-002,BLU,L,20,20261010,20261201,2,16000,8000,4000,2,11,50.00,50.00,",
            "99998,指定店合計,200,ブランドB,1,H-002,BLU,L,20,20261010,20261202,2,16000,8000,4000,2,11,50.00,50.00,",
            "99999,店舗合計,100,ブランドA,0,H-001,RED,M,10,20261101,20261201,1,36000,10000,4500,4,14,45.00,50.00,",
            "99999,店舗合計,200,ブランドB,1,H-002,BLU,L,20,20261010,20261201,2,16000,8000,4000,2,11,50.00,50.00,",
            "99999,店舗合計,200,ブランドB,1,H-002,BLU,L,20,20261010,20261202,2,16000,8000,4000,2,11,50.00,50.00,"}, strLine)
    End Sub

    <Fact>
    Public Sub CSV_headings_follow_the_output_choice()
        Dim strBrand() As String = Nothing
        Dim str部門() As String = Nothing
        subNew()
        subRun(Sub()
                   subDate("2026/12/01", "2026/12/01")
                   strBrand = pfcCSV(mstrFile)
                   ' With rbn3_2 the 部門 and brand swap places: 部門 code and name come third and
                   ' fourth, and brand code 100 moves to where 部門 stood.
                   gFrmプリント範囲.rbn3_2.Checked = True
                   str部門 = pfcCSV(mstrFile)
               End Sub)
        Assert.StartsWith("店舗,店舗名称,ブランド,ブランド,委,品番,ｶﾗｰ,ｻｲｽﾞ,部門,", strBrand(3))
        Assert.StartsWith("1,本店,100,ブランドA,0,H-001,RED,M,10,", strBrand(4))
        Assert.StartsWith("店舗,店舗名称,部門,部門,委,品番,ｶﾗｰ,ｻｲｽﾞ,ブランド,", str部門(3))
        Assert.StartsWith("1,本店,10,婦人,0,H-001,RED,M,100,", str部門(4))
    End Sub

    <Fact>
    Public Sub Date_部門_brand_and_season_filters_drop_what_they_exclude()
        Dim str日付() As String = Nothing
        Dim str部門() As String = Nothing
        Dim str部門２() As String = Nothing
        Dim strBrand() As String = Nothing
        subNew()
        subRun(Sub()
                   With gFrmプリント範囲
                       subDate("2026/12/02", "2026/12/02")
                       ' Only 2026/12/02 is in range here, which leaves a single line, store 3's.
                       str日付 = pfcCSV(mstrFile)
                       subDate("2026/12/01", "2026/12/02")
                       ' 部門 10 alone keeps the H-001 lines of stores 1 and 2.
                       .txt部門From.Text = "10" : .txt部門To.Text = "10"
                       str部門 = pfcCSV(mstrFile)
                       ' 部門 50 with 仕入先 20 leaves only H-002 lines. The length of 6 is the four
                       ' leading rows plus two lines.
                       .txt部門From.Text = "50" : .txt部門To.Text = "50"
                       .txt仕入先From.Text = "20" : .txt仕入先To.Text = "20"
                       str部門２ = pfcCSV(mstrFile)
                       .txt仕入先From.Text = "0" : .txt仕入先To.Text = "9999"
                       ' Focusing the maker box loads its selection list. Clearing entry 0 then
                       ' leaves only ブランドB lines.
                       subFocus(.txtメーカーFrom)
                       .gFrmメーカー選択.mudtmaker_SET(0).blnSEL = False
                       strBrand = pfcCSV(mstrFile)
                   End With
               End Sub)
        ' Only the first three fields of each line are compared: store code, store name and brand
        ' code.
        Assert.Equal({"3,郊外店,200"}, str日付.Skip(4).Select(Function(s) String.Join(",", s.Split(","c).Take(3))))
        Assert.Equal({"1,本店,100", "2,駅前店,100"}, str部門.Skip(4).Select(Function(s) s.Substring(0, s.IndexOf(",ブ"))))
        Assert.True(str部門２.Skip(4).All(Function(s) s.Contains(",H-002,")) And str部門２.Length = 6)
        Assert.True(strBrand.Skip(4).All(Function(s) s.Contains(",ブランドB,")) And strBrand.Length = 6)
    End Sub

    ''' <summary>
    ''' Frmモニター明細 runs on its own open connection, without the print-range form. gPara基本(8) first
    ''' limits to the range 100–100, giving the two brand-100 rows.
    ''' </summary>
    <Fact>
    Public Sub A_code_list_filters_instead_of_the_range()
        Dim cnn As New NpgsqlConnection(gstrCnn)
        cnn.Open()
        subNew()
        With New Frmモニター明細
            .gcnnMate = cnn
            .subPara_new()
            .gPara取得M(3).blnGetFlag = True
            .gPara基本(8).blnWhereFlag = True
            .gPara基本(8).lngFrom = 100
            .gPara基本(8).lngTo = 100
            .ShowDialog()
            Assert.Equal(2, .gdtbOutTableM.Rows.Count)
            ' With mblnMakerFree set, the one-entry list {200} is used while the range 100–100 is
            ' still set. The two rows are then stores 1 and 3, the brand-200 sales, so the list
            ' wins over the range.
            .mblnMakerFree = True
            .mudtMAKER_SET = {200}
            .mintMAKER_Free_MAX = 1
            .ShowDialog()
            Assert.Equal(2, .gdtbOutTableM.Rows.Count)
            Assert.Equal({1, 3}, .gdtbOutTableM.Rows.Cast(Of DataRow).Select(Function(r) CInt(r("TENPO"))).OrderBy(Function(i) i).ToArray())
        End With
        cnn.Close()
    End Sub

    <Fact>
    Public Sub A_failed_query_stops_the_run_with_nothing_written()
        Dim strFile As String = mstrFile & ".2"
        subNew()
        File.Delete(strFile)
        Try
            subRun(Sub()
                       subDate("2026/12/01", "2026/12/02")
                       ' A good run first; then urmeisai is renamed so that the F8 query fails.
                       pfcCSV(mstrFile)
                       subSQL("ALTER TABLE urmeisai RENAME TO urmeisai_x")
                       gqueAnswer.Enqueue(strFile)
                       gFrmプリント範囲.subFkey_Out(8)
                   End Sub)
        Finally
            ' Restored in Finally so that later tests find urmeisai even if the run throws.
            subSQL("ALTER TABLE urmeisai_x RENAME TO urmeisai")
        End Try
        ' The error text names urmeisai and no file is made. One answer is still queued, so the
        ' file name was not asked for before the query failed.
        Assert.Contains(glstMsg, Function(s) s.Contains("urmeisai"))
        Assert.False(File.Exists(strFile))
        Assert.Equal(1, gqueAnswer.Count)
    End Sub

End Class
