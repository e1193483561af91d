''' <summary>
''' The print-range form through the host's handlers: the input check, the selections, the
''' operator change and the command-line default.
''' </summary>
Public Class PrintRangeTests

    <Fact>
    Public Sub Bad_entries_show_the_prompt_and_F5_then_shows_message_17()
        Dim strMsg As New List(Of String)
        subNew()
        subRun(Sub()
                   With gFrmプリント範囲
                       ' Month 13, day 45 fails the check: mblnERR_On is set and the prompt shows
                       ' the trimmed Memo1 of item 3.
                       .txt日付From.Text = "2026/13/45"
                       .subInput_Check()
                       Assert.True(.mblnERR_On)
                       Assert.Equal(Trim(gudt項目Data(3).mstrMemo1), .CntFP.mcntFPstrMsg)
                       ' Each F5 in a bad state should leave message 17 in the key bar: a bad date
                       ' here, then 部門 From above To (50 > 10), then a non-numeric 仕入先 To, then
                       ' chk1_1 cleared.
                       .subFkey_Out(5)
                       strMsg.Add(.CntFP.mcntFPstrMsg)
                       ' 2026/12/1 is a valid date; the later check rewrites it as 2026/12/01.
                       .txt日付From.Text = "2026/12/1"
                       .txt部門From.Text = "50"
                       .txt部門To.Text = "10"
                       .subFkey_Out(5)
                       strMsg.Add(.CntFP.mcntFPstrMsg)
                       .txt部門From.Text = "0"
                       .txt仕入先To.Text = "x"
                       .subFkey_Out(5)
                       strMsg.Add(.CntFP.mcntFPstrMsg)
                       .txt仕入先To.Text = "0"
                       .subInput_Check()
                       Assert.False(.mblnERR_On)
                       Assert.Equal("2026/12/01", .txt日付From.Text)
                       .chk1_1.Checked = False
                       .subFkey_Out(5)
                       strMsg.Add(.CntFP.mcntFPstrMsg)
                   End With
               End Sub)
        ' All four refused F5 presses end on message 17, and nothing was added to glstMsg.
        Assert.Equal(Enumerable.Repeat(pfcMsg(17), 4), strMsg)
        Assert.Empty(glstMsg)
    End Sub

    <Fact>
    Public Sub Selection_lists_load_on_focus_all_ticked_and_an_unticked_store_drops_its_lines()
        Dim strLine() As String = Nothing
        subNew()
        subRun(Sub()
                   With gFrmプリント範囲
                       ' Focusing the season From box loads the season selection, which holds two
                       ' entries, both selected.
                       subFocus(.txt季節From)
                       Assert.Equal(2, .gFrm季節選択.mintKisetu_Max)
                       Assert.True(.gFrm季節選択.mudtKISETU_SET(0).blnSEL And .gFrm季節選択.mudtKISETU_SET(1).blnSEL)
                       ' The answer 2 goes to the store selection dialog. The lines checked below
                       ' then lack store 2, 駅前店.
                       gqueAnswer.Enqueue("2")
                       .gFrm店舗選択.ShowDialog()
                       subDate("2026/12/01", "2026/12/02")
                       strLine = pfcCSV(Path.Combine(Path.GetTempPath(), "h7605dk_store.csv"))
                   End With
               End Sub)
        ' Skip(4) passes the title, blank, date and heading rows. Each line is cut just after the
        ' first "店," so only the store code and name remain, e.g. "1,本店".
        Assert.Equal({"1,本店", "1,本店", "3,郊外店"}, strLine.Skip(4).Select(Function(s) s.Substring(0, s.IndexOf("店,") + 1)))
    End Sub

    <Fact>
    Public Sub An_unknown_operator_changes_nothing()
        subNew()
        subRun(Sub()
                   ' 99 is not a known operator: the header keeps 00001, the key bar shows message
                   ' 30, and the saved settings still hold 00001.
                   gqueAnswer.Enqueue("99")
                   gFrmプリント範囲.subFkey_Out(13)
                   Assert.Equal("00001", gFrmプリント範囲.CntHP.mcntHP_NAME(8))
                   Assert.Equal(pfcMsg(30), gFrmプリント範囲.CntFP.mcntFPstrMsg)
               End Sub)
        Assert.Contains("<Xml担当者>00001</Xml担当者>", File.ReadAllText(gstrINI & "初期設定.xml", Shift_JIS))
    End Sub

    ''' <summary>
    ''' Command "3" ticks the third button of radio group 2; the unrecognised "x" ends on the sixth.
    ''' </summary>
    <Theory>
    <InlineData("3", 3)>
    <InlineData("x", 6)>
    Public Sub The_command_line_picks_the_default_of_radio_group_2(ByVal strCommand As String, ByVal intButton As Integer)
        Dim intChecked As Integer
        subNew()
        ' An empty run first, so that the screen definition file exists to be edited below.
        subRun(Sub()
               End Sub)
        ' The definition is edited in place, turning "Dummy,0" before 横軸項目 into "Dummy,1", and
        ' saved back as Shift_JIS before the form starts again with subNew(True).
        File.WriteAllText(gstr画面定義, File.ReadAllText(gstr画面定義, Shift_JIS).Replace("Dummy,0,横軸項目", "Dummy,1,横軸項目"), Shift_JIS)
        subNew(True)
        Dim frm As New mFrmH7605DK
        ' The command text is put into gudtCommandData(1) when this form raises Load.
        AddHandler frm.Load, Sub() gudtCommandData(1).mstrConnand = strCommand
        subRun(Sub()
                   With gFrmプリント範囲
                       ' FindIndex is zero-based and returns -1 when no button is checked. Adding
                       ' 1 gives the button number 1 to 6, or 0 for none.
                       intChecked = Array.FindIndex({ .rbn2_1, .rbn2_2, .rbn2_3, .rbn2_4, .rbn2_5, .rbn2_6}, Function(r) r.Checked) + 1
                   End With
               End Sub, frm)
        Assert.Equal(intButton, intChecked)
    End Sub

End Class
