''' <summary>
''' The common library: settings, messages, CSV writer, date ranges.
''' </summary>
Public Class CommDBTests

    <Fact>
    Public Sub Settings_round_trip_through_Load_and_FormClosed()
        subNew()
        Dim strDir As String = Path.Combine(Path.GetTempPath(), "h7605dk_last")
        Directory.CreateDirectory(strDir)
        subRun(Sub()
                   subDate("2026/12/01", "2026/12/02")
                   gqueAnswer.Enqueue("42")
                   ' F13 takes the queued answer 42 as the operator, and header slot 8 shows it
                   ' padded to five digits, 00042.
                   gFrmプリント範囲.subFkey_Out(13)
                   Assert.Equal("00042", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
                   ' The CSV goes into strDir so that the last-write-path entry checked below has
                   ' a known value to match.
                   pfcCSV(strDir & "/out.csv")
               End Sub)
        ' The settings file is read after subRun returns, so the checks see what was saved by
        ' then; it is Shift_JIS encoded.
        Dim strXml As String = File.ReadAllText(gstrINI & "初期設定.xml", Shift_JIS)
        Assert.Contains("<Xml担当者>00042</Xml担当者>", strXml)
        Assert.Contains("<Xml担当Level>5</Xml担当Level>", strXml)
        Assert.Contains("<XmlCSV_WRITE_PATHLast>" & strDir & "</XmlCSV_WRITE_PATHLast>", strXml)
    End Sub

    <Fact>
    Public Sub Message_found_and_not_found()
        Dim obj As New clsCommDB.clsCommDB With {.mcnnMate = New NpgsqlConnection(gstrCnn)}
        obj.mcnnMate.Open()
        ' Message 17 is found, so the call returns True and mstrMsg_1 holds the same text pfcMsg
        ' gives for 17; the pair 98, 99 finds nothing and returns False.
        Assert.True(obj.FncGET_MSG(17, 17))
        Assert.Equal(pfcMsg(17), obj.mstrMsg_1)
        Assert.False(obj.FncGET_MSG(98, 99))
        obj.mcnnMate.Close()
    End Sub

    <Fact>
    Public Sub CSV_line_started_then_appended_and_missing_folder_fails()
        Dim obj As New clsCommDB.clsCommDB With {.mstrCSV_Write_File_Name = Path.GetTempFileName()}
        ' The flag chooses whether to append: True adds to the file and False starts it over. So
        ' "old" is wiped by the False write, and "2" lands after "店舗,1".
        Assert.True(obj.pfcCSV_Write_Item("H7605DK", True, "old"))
        Assert.True(obj.pfcCSV_Write_Item("H7605DK", False, "店舗,1"))
        Assert.True(obj.pfcCSV_Write_Item("H7605DK", True, "2"))
        Assert.Equal({"店舗,1", "2"}, File.ReadAllLines(obj.mstrCSV_Write_File_Name, Shift_JIS))
        obj.mstrCSV_Write_File_Name = "/nonexistent/folder/x.csv"
        ' A folder that does not exist makes the write return False rather than throw.
        Assert.False(obj.pfcCSV_Write_Item("H7605DK", False, "x"))
    End Sub

    ''' <summary>
    ''' With 2026/12/13 a Sunday, 週開始 1 starts weeks on Sunday and 2 on Monday. 締日 0 gives the
    ''' calendar month. 締日 20 runs from the 21st to the 20th: 20261215 falls in 1121–1220 and
    ''' 20261221 in 1221–0120. 締日 30 in February 2027 ends on the 28th, and the period starts on
    ''' 0131, the day after the 30th.
    ''' </summary>
    <Theory>
    <InlineData(20261215, 1, 0, 20261213, 20261219, 20261201, 20261231)>
    <InlineData(20261215, 2, 20, 20261214, 20261220, 20261121, 20261220)>
    <InlineData(20261221, 2, 20, 20261221, 20261227, 20261221, 20270120)>
    <InlineData(20270215, 2, 30, 20270215, 20270221, 20270131, 20270228)>
    Public Sub Week_and_closing_month_ranges(ByVal intDate As Integer, ByVal int週開始 As Integer, ByVal int締日 As Integer,
                                             ByVal intWS As Integer, ByVal intWE As Integer, ByVal intMS As Integer, ByVal intME As Integer)
        Dim obj As New cls日付管理 With {.mintStartDate = intDate, .mint週開始 = int週開始, .mint締日 = int締日}
        obj.Fnc日付範囲取得()
        obj.Fnc年月範囲取得()
        Assert.Equal({intWS, intWE, intMS, intME}, {obj.mintStart週日付, obj.mintEnd週日付, obj.mintStart月日付, obj.mintEnd月日付})
    End Sub

End Class
