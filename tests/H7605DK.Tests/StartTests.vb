''' <summary>
''' The start: settings, database, screen definition, header and key bar.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub Missing_definition_is_written_with_defaults_and_read_back()
        subNew()
        subRun(Sub()
                   With gFrmプリント範囲
                       Assert.Equal("品番別売上明細", .CntHP.mcntHP_NAME(0))
                       Assert.Equal("H7605DK", .CntHP.mcntHP_NAME(1))
                       Assert.Equal("00001", .CntHP.mcntHP_NAME(8))
                       ' Keys 1, 3, 5, 6, 7, 8, 13 and 17 are checked; each must carry its default
                       ' name and be enabled.
                       Assert.Equal({"終了", "中止", "表示", "即印字", "ＰＤＦ", "ＣＳＶ", "担当者", "設定"},
                                    {1, 3, 5, 6, 7, 8, 13, 17}.Select(Function(i) .CntFP.mcntFPstrB_NAME(i)).ToArray())
                       Assert.True({1, 3, 5, 6, 7, 8, 13, 17}.All(Function(i) .Fkey(i)))
                       Assert.Equal(Format(Now, "yyyy/MM/dd"), .txt日付From.Text)
                       Assert.True(.chk1_1.Checked)
                       Assert.True(.rbn3_1.Checked)
                   End With
               End Sub)
        ' The defaults were also written to the definition file, and gint締日 starts at 20.
        Assert.Contains("品番別売上明細", File.ReadAllText(gstr画面定義, Shift_JIS))
        Assert.Equal("品番別売上明細", gHeaderTitle)
        Assert.Equal(20, gint締日)
    End Sub

    <Fact>
    Public Sub Unreadable_definition_shows_message_90_and_closes()
        subNew()
        ' Broken XML in the definition stops start-up: message 90 is listed, item data stays
        ' unset, the run body is not entered and gobjCommDB stays Nothing.
        File.WriteAllText(gstr画面定義, "<broken", Shift_JIS)
        Dim blnShown As Boolean = False
        subRun(Sub() blnShown = True)
        Assert.Contains(pfcMsg(90), glstMsg)
        Assert.Null(gudt項目Data(0).mstrMemo1)
        Assert.False(blnShown)
        Assert.Null(gobjCommDB)
    End Sub

End Class
