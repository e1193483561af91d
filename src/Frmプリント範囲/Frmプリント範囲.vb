Namespace Global.Frmプリント範囲

    Public Module mFrmプリント範囲
        ''' <summary>
        ''' This is the single instance that the 設定 dialog and the selection lists reach through
        ''' this module.
        ''' </summary>
        Public gFrmプリント範囲 As New Frmプリント範囲
    End Module

    ''' <summary>
    ''' The common print-range form. It lays out the items and groups the host hands in, checks
    ''' the entries, and raises an event for each focus, change and function key.
    ''' </summary>
    Public Class Frmプリント範囲
        Inherits Form

        Public Event Frmプリント範囲_ShownGo()
        Public Event Frmプリント範囲_Disp_New_Go()
        Public Event Frmプリント範囲_Out(ByVal e As Integer)
        Public Event Frmプリント範囲_TxtIn(ByVal e As Integer)
        Public Event Frmプリント範囲_Lost(ByVal e As Integer)
        Public Event Frmプリント範囲_Got(ByVal e As Integer)
        Public Event Frmプリント範囲_Txtchg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk1Chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk2chg(ByVal e As Integer)
        Public Event Frmプリント範囲_Chk3chg(ByVal e As Integer)

        Public mcnnMate As NpgsqlConnection
        Public gobjCommDB As clsCommDB.clsCommDB
        Public mstr画面定義_File As String
        Public gudtCommandData() As udtCommandData
        Public gudtチェックボックス項目Data() As udtボックス項目Data
        Public gudtラジオボックス項目Data() As udtボックス項目Data
        Public gudt項目Data() As udt項目Data

        ''' <summary>
        ''' Fkey is indexed by key slot 1 to 24. A False slot makes subFkey_Out ignore the key, and
        ''' subFkey_Function draws it greyed.
        ''' </summary>
        Public Fkey(24) As Boolean
        ''' <summary>
        ''' While mblnChk_Cancel is True, leaving a box or pressing a key does not run
        ''' subInput_Check.
        ''' </summary>
        Public mblnChk_Cancel As Boolean
        ''' <summary>
        ''' subInput_Check clears mblnERR_On at its start and sets it when a box fails. It keeps
        ''' that value until the next check.
        ''' </summary>
        Public mblnERR_On As Boolean
        Public PblnRbn2_Date_Syori As Boolean
        Public glngIni担当者 As Long
        ''' <summary>
        ''' OnLoad fills gdtbBumon with the 部門 codes and names of the current company.
        ''' </summary>
        Public gdtbBumon As New DataTable
        Public gdtbSiire As New DataTable

        Public CntHP As New CntHP
        Public WithEvents CntFP As New CntFP

        Public gFrm店舗選択 As New Frm店舗選択
        Public gFrm部門選択 As New Frm部門選択
        Public gFrm仕入選択 As New Frm仕入選択
        Public gFrmメーカー選択 As New Frmメーカー選択
        Public gFrm季節選択 As New Frm季節選択
        Public gFrm担当選択 As New Frm担当選択

        Public txt店舗From As New NnsTextBox.NnsTextBox
        Public txt日付From As New NnsTextBox.NnsTextBox
        Public txt日付To As New NnsTextBox.NnsTextBox
        Public txt部門From As New NnsTextBox.NnsTextBox
        Public txt部門To As New NnsTextBox.NnsTextBox
        Public txt仕入先From As New NnsTextBox.NnsTextBox
        Public txt仕入先To As New NnsTextBox.NnsTextBox
        Public txtメーカーFrom As New NnsTextBox.NnsTextBox
        Public txtメーカーTo As New NnsTextBox.NnsTextBox
        Public txt季節From As New NnsTextBox.NnsTextBox
        Public txt季節To As New NnsTextBox.NnsTextBox
        ''' <summary>
        ''' These combos sit beside the 仕入先 boxes of item 7 and write the chosen code into them.
        ''' </summary>
        Public cbo仕入先from As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}
        Public cbo仕入先To As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Width = 120}

        Public chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8 As New CheckBox
        Public chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8 As New CheckBox
        Public chk3_1, chk3_2, chk3_3, chk3_4, chk3_5, chk3_6, chk3_7, chk3_8 As New CheckBox
        Public rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8 As New RadioButton
        Public rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8 As New RadioButton
        Public rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8 As New RadioButton

        ' Entry boxes by item index. Items the host does not read get boxes of their own.
        Private mtxtFrom(28) As TextBox
        Private mtxtTo(28) As TextBox

        Public Sub New()
            Me.Text = "プリント範囲"
            Me.ClientSize = New Size(900, 820)
            Me.KeyPreview = True
            Me.ControlBox = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Controls.Add(CntHP)
            Me.Controls.Add(CntFP)
            ' Items 1, 3, 6, 7, 8 and 19 use the public boxes, so the host can read them by name.
            ' Item 1 gets only a From box here; sub項目_Set creates its To box.
            mtxtFrom(1) = txt店舗From
            mtxtFrom(3) = txt日付From : mtxtTo(3) = txt日付To
            mtxtFrom(6) = txt部門From : mtxtTo(6) = txt部門To
            mtxtFrom(7) = txt仕入先From : mtxtTo(7) = txt仕入先To
            mtxtFrom(8) = txtメーカーFrom : mtxtTo(8) = txtメーカーTo
            mtxtFrom(19) = txt季節From : mtxtTo(19) = txt季節To
        End Sub

        ''' <summary>
        ''' Lays out the items and groups from the definitions and loads the 部門 table.
        ''' </summary>
        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' The form starts from the operator held in the common module. sub担当者変更 can replace it
            ' later.
            glngIni担当者 = Global.clsCommDB.mCommDB.glngIni担当者
            ' Items 1 to 28 of gudt項目Data and groups 1 to 3 of both box definitions must be filled
            ' before the form loads. An item with flag 0 gets no controls.
            For i As Integer = 1 To 28
                If gudt項目Data(i).mintFlag <> 0 Then
                    sub項目_Set(i)
                End If
            Next
            ' Check groups pass 1 to 3 and radio groups pass 11 to 13. sub群_Chg turns these
            ' numbers into the matching event.
            sub群_Set(gudtチェックボックス項目Data(1), {chk1_1, chk1_2, chk1_3, chk1_4, chk1_5, chk1_6, chk1_7, chk1_8}, 1)
            sub群_Set(gudtチェックボックス項目Data(2), {chk2_1, chk2_2, chk2_3, chk2_4, chk2_5, chk2_6, chk2_7, chk2_8}, 2)
            sub群_Set(gudtチェックボックス項目Data(3), {chk3_1, chk3_2, chk3_3, chk3_4, chk3_5, chk3_6, chk3_7, chk3_8}, 3)
            sub群_Set(gudtラジオボックス項目Data(1), {rbn1_1, rbn1_2, rbn1_3, rbn1_4, rbn1_5, rbn1_6, rbn1_7, rbn1_8}, 11)
            sub群_Set(gudtラジオボックス項目Data(2), {rbn2_1, rbn2_2, rbn2_3, rbn2_4, rbn2_5, rbn2_6, rbn2_7, rbn2_8}, 12)
            sub群_Set(gudtラジオボックス項目Data(3), {rbn3_1, rbn3_2, rbn3_3, rbn3_4, rbn3_5, rbn3_6, rbn3_7, rbn3_8}, 13)
            ' The query returns columns CD and NM, filtered on gintIni会社 as @p0.
            gdtbBumon = gFncTable_Get(mcnnMate, "SELECT bumon AS ""CD"", bumonnm AS ""NM"" FROM bumon WHERE kaisya = @p0 ORDER BY bumon", gintIni会社)
            ' The base OnLoad raises Load after the layout, so Load handlers find every control in
            ' place.
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnShown(ByVal e As EventArgs)
            MyBase.OnShown(e)
            ' The host first handles Shown, then fills the screen for a new entry. Only after both
            ' does the date From box take the focus.
            RaiseEvent Frmプリント範囲_ShownGo()
            RaiseEvent Frmプリント範囲_Disp_New_Go()
            txt日付From.Focus()
        End Sub

        ''' <summary>
        ''' Label and entry boxes of one item; a To box when ToTxtFlag is 1; a list button for flag
        ''' 10 or 11, whose boxes are then disabled.
        ''' </summary>
        Private Sub sub項目_Set(ByVal intI As Integer)
            With gudt項目Data(intI)
                Dim lbl As New Label With {.AutoSize = True}
                lbl.Text = .mstrName
                ' The label sits 140 px left of the box and 3 px lower, to line up with the box
                ' text.
                lbl.Location = New Point(.mintPosX - 140, .mintPosY + 3)
                Me.Controls.Add(lbl)
                If mtxtFrom(intI) Is Nothing Then
                    mtxtFrom(intI) = New NnsTextBox.NnsTextBox
                End If
                If mtxtTo(intI) Is Nothing Then
                    mtxtTo(intI) = New NnsTextBox.NnsTextBox
                End If
                Dim intX As Integer = .mintPosX
                ' The To box is always created but only placed when ToTxtFlag is 1. Otherwise the
                ' loop stops after the From box.
                For Each txt As TextBox In {mtxtFrom(intI), mtxtTo(intI)}
                    If txt Is mtxtTo(intI) And .mintToTxtFlag <> 1 Then
                        Exit For
                    End If
                    txt.Location = New Point(intX, .mintPosY)
                    ' Width grows by 8 px per allowed character, so MaxByte 6 gives 20 + 48 = 68
                    ' px.
                    txt.Width = 20 + 8 * .mintNnsMaxByte
                    txt.MaxLength = .mintNnsMaxByte
                    ' Items with a list button (flag 10 or 11) take no typing, because the list
                    ' fills them.
                    txt.Enabled = (.mintFlag <> 10 And .mintFlag <> 11)
                    ' Items 16, 25 and 26 start from the text defaults and are skipped by
                    ' subInput_Check. All other items start from the Long defaults, shown as
                    ' digits.
                    If intI = 16 Or intI = 25 Or intI = 26 Then
                        txt.Text = If(txt Is mtxtFrom(intI), .mstrInitFrom, .mstrInitTo)
                    Else
                        txt.Text = If(txt Is mtxtFrom(intI), .mlngInitFrom, .mlngInitTo)
                    End If
                    ' intI is a parameter, so each handler keeps its own item number. Got, Lost,
                    ' Txtchg and TxtIn all carry that number to the host.
                    AddHandler txt.Enter, Sub() RaiseEvent Frmプリント範囲_Got(intI)
                    AddHandler txt.Leave, Sub() subLost(intI)
                    AddHandler txt.TextChanged, Sub() RaiseEvent Frmプリント範囲_Txtchg(intI)
                    AddHandler txt.KeyDown, Sub(s, ke) subKeyEnter(intI, ke)
                    Me.Controls.Add(txt)
                    ' The next control starts 10 px to the right of this one.
                    intX = txt.Right + 10
                Next
                If intI = 7 Then
                    For Each cbo As ComboBox In {cbo仕入先from, cbo仕入先To}
                        Dim txt As TextBox = If(cbo Is cbo仕入先from, txt仕入先From, txt仕入先To)
                        cbo.Location = New Point(intX, .mintPosY)
                        ' The selected item is read as a DataRowView, so these combos must list
                        ' rows of a table with a CD column. The code lands in the From or To box,
                        ' which in turn raises Txtchg.
                        AddHandler cbo.SelectionChangeCommitted, Sub() txt.Text = CType(cbo.SelectedItem, DataRowView)("CD")
                        Me.Controls.Add(cbo)
                        intX = cbo.Right + 10
                    Next
                End If
                If .mintFlag = 10 Or .mintFlag = 11 Then
                    ' Focus on the button raises Got with the list code 101 to 106 instead of an
                    ' item number, so the host can tell the button from the boxes.
                    Dim intCode As Integer = pfc選択Code(intI)
                    Dim btn As New Button With {.Text = "選択", .Width = 60}
                    btn.Location = New Point(intX, .mintPosY - 1)
                    AddHandler btn.Enter, Sub() RaiseEvent Frmプリント範囲_Got(intCode)
                    ' The list opens modally over this form. The chosen codes stay in the list
                    ' form's own rows.
                    AddHandler btn.Click, Sub() pfc選択Form(intCode).ShowDialog(Me)
                    Me.Controls.Add(btn)
                End If
            End With
        End Sub

        ''' <summary>
        ''' The code a selection button raises: 101 店舗, 102 部門, 103 仕入先, 104 ブランド, 105 季節,
        ''' 106 担当者.
        ''' </summary>
        Private Function pfc選択Code(ByVal intI As Integer) As Integer
            Select Case intI
                Case 1 : Return 101
                Case 6 : Return 102
                Case 7 : Return 103
                Case 8 : Return 104
                Case 19 : Return 105
                Case 11 : Return 106
            End Select
            ' Any other item gives 0, which pfc選択Form maps to the 担当者 list.
            Return 0
        End Function

        Private Function pfc選択Form(ByVal intCode As Integer) As Form
            Select Case intCode
                Case 101 : Return gFrm店舗選択
                Case 102 : Return gFrm部門選択
                Case 103 : Return gFrm仕入選択
                Case 104 : Return gFrmメーカー選択
                Case 105 : Return gFrm季節選択
            End Select
            ' Code 106 and any unmatched code, 0 included, give the 担当者 list.
            Return gFrm担当選択
        End Function

        ''' <summary>
        ''' One check box or radio group: shown when its flag is 1, each box when its flag is set.
        ''' intGroup 1 to 3 are check groups, 11 to 13 radio groups.
        ''' </summary>
        Private Sub sub群_Set(ByVal udt As udtボックス項目Data, ByVal ctl() As ButtonBase, ByVal intGroup As Integer)
            Dim gbx As New GroupBox
            With udt
                gbx.Text = Trim(.mstrGbxNm)
                gbx.Location = New Point(.mintLocationX, .mintLocationY)
                gbx.Size = New Size(.mintSizeWidth, .mintSizeHeight)
                ' The group is hidden unless its flag is 1. Each box's visibility follows its own
                ' flag, separately from the group's.
                gbx.Visible = (.mintFlag = 1)
                ' The eight numbered fields are gathered into arrays, so one loop handles boxes 1
                ' to 8 in order.
                Dim blnFlag() As Boolean = {.mblnchkNm1Flag, .mblnchkNm2Flag, .mblnchkNm3Flag, .mblnchkNm4Flag, .mblnchkNm5Flag, .mblnchkNm6Flag, .mblnchkNm7Flag, .mblnchkNm8Flag}
                Dim intX() As Integer = {.mintchkNm1_X, .mintchkNm2_X, .mintchkNm3_X, .mintchkNm4_X, .mintchkNm5_X, .mintchkNm6_X, .mintchkNm7_X, .mintchkNm8_X}
                Dim intY() As Integer = {.mintchkNm1_Y, .mintchkNm2_Y, .mintchkNm3_Y, .mintchkNm4_Y, .mintchkNm5_Y, .mintchkNm6_Y, .mintchkNm7_Y, .mintchkNm8_Y}
                Dim strNm() As String = {.mstrchkNm1, .mstrchkNm2, .mstrchkNm3, .mstrchkNm4, .mstrchkNm5, .mstrchkNm6, .mstrchkNm7, .mstrchkNm8}
                Dim blnChk() As Boolean = {.mblnchkNm1_Chk, .mblnchkNm2_Chk, .mblnchkNm3_Chk, .mblnchkNm4_Chk, .mblnchkNm5_Chk, .mblnchkNm6_Chk, .mblnchkNm7_Chk, .mblnchkNm8_Chk}
                For n As Integer = 0 To 7
                    Dim intNo As Integer = n + 1
                    ctl(n).Text = strNm(n)
                    ' The definition's Y is moved 6 px up inside the group box.
                    ctl(n).Location = New Point(intX(n), intY(n) - 6)
                    ctl(n).AutoSize = True
                    ctl(n).Visible = blnFlag(n)
                    gbx.Controls.Add(ctl(n))
                    If TypeOf ctl(n) Is CheckBox Then
                        ' Initial states are set before the handlers are added, so the layout
                        ' itself raises no change events.
                        CType(ctl(n), CheckBox).Checked = blnChk(n)
                        AddHandler CType(ctl(n), CheckBox).CheckedChanged, Sub() sub群_Chg(intGroup, intNo)
                    Else
                        ' Checking one radio button clears the others in the same group box, so
                        ' only the True state is applied.
                        If blnChk(n) Then
                            CType(ctl(n), RadioButton).Checked = True
                        End If
                        ' Both the cleared button and the newly checked one raise CheckedChanged.
                        ' Only the checked one reports, so one change gives one event carrying its
                        ' box number 1 to 8.
                        AddHandler CType(ctl(n), RadioButton).CheckedChanged, Sub(s, ev) If CType(s, RadioButton).Checked Then sub群_Chg(intGroup, intNo)
                    End If
                Next
            End With
            Me.Controls.Add(gbx)
        End Sub

        ''' <summary>
        ''' Group numbers without a case raise nothing.
        ''' </summary>
        Private Sub sub群_Chg(ByVal intGroup As Integer, ByVal intNo As Integer)
            Select Case intGroup
                Case 1 : RaiseEvent Frmプリント範囲_Chk1Chg(intNo)
                Case 2 : RaiseEvent Frmプリント範囲_Chk2chg(intNo)
                Case 3 : RaiseEvent Frmプリント範囲_Chk3chg(intNo)
                Case 11 : RaiseEvent Frmプリント範囲_Rbn1Chg(intNo)
                Case 12 : RaiseEvent Frmプリント範囲_Rbn2Chg(intNo)
                Case 13 : RaiseEvent Frmプリント範囲_Rbn3Chg(intNo)
            End Select
        End Sub

        Private Sub subLost(ByVal intI As Integer)
            ' Leaving any box runs the full check unless checking is switched off. The host then
            ' receives Lost, with mblnERR_On already up to date.
            If mblnChk_Cancel = False Then
                subInput_Check()
            End If
            RaiseEvent Frmプリント範囲_Lost(intI)
        End Sub

        Private Sub subKeyEnter(ByVal intI As Integer, ByVal e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                RaiseEvent Frmプリント範囲_TxtIn(intI)
                ' After the host has handled TxtIn, Enter moves to the next tab stop, wrapping at
                ' the end. Handled keeps the key from going further.
                Me.SelectNextControl(Me.ActiveControl, True, True, True, True)
                e.Handled = True
            End If
        End Sub

        ''' <summary>
        ''' Checks every enabled entry: a date item (key 1) holds a date, written back as yyyy/MM/dd,
        ''' a code item a whole number, and From is not above To. The first failure sets mblnERR_On
        ''' and shows the item's prompt.
        ''' </summary>
        Public Sub subInput_Check()
            ' The previous state is kept so that the message line is cleared only when the last
            ' check failed and this one passes.
            Dim blnERR As Boolean = mblnERR_On
            mblnERR_On = False
            For i As Integer = 1 To 28
                ' Skipped: items without a box, items with flag 0, disabled boxes (list items),
                ' and the text items 16, 25 and 26.
                If mtxtFrom(i) Is Nothing OrElse gudt項目Data(i).mintFlag = 0 OrElse mtxtFrom(i).Enabled = False OrElse i = 16 OrElse i = 25 OrElse i = 26 Then
                    Continue For
                End If
                Dim blnTo As Boolean = (gudt項目Data(i).mintToTxtFlag = 1)
                Dim objFrom As Object = pfc入力値(i, mtxtFrom(i))
                ' Without a To box, the From value is compared with itself, so only its format is
                ' checked.
                Dim objTo As Object = If(blnTo, pfc入力値(i, mtxtTo(i)), objFrom)
                ' This is a late-bound comparison of two Dates or two Longs. From 200 and To 100
                ' fail, and so does an empty or non-numeric box, which gives Nothing. Only the
                ' first failing item is reported, through its mstrMemo1 prompt.
                If objFrom Is Nothing OrElse objTo Is Nothing OrElse objFrom > objTo Then
                    mblnERR_On = True
                    CntFP.mcntFPstrMsg = Trim(gudt項目Data(i).mstrMemo1)
                    CntFP.cntsubFP_Disp(5)
                    Exit Sub
                End If
            Next
            If blnERR Then
                CntFP.mcntFPstrMsg = ""
                CntFP.cntsubFP_Disp(5)
            End If
        End Sub

        ''' <summary>
        ''' The value of one box as a Date or a Long, or Nothing when it does not hold one.
        ''' </summary>
        Private Function pfc入力値(ByVal intI As Integer, ByVal txt As TextBox) As Object
            Dim lngValue As Long
            If gudt項目Data(intI).mintKey = 1 Then
                If IsDate(txt.Text) = False Then
                    Return Nothing
                End If
                ' A valid date is rewritten as yyyy/MM/dd, which raises Txtchg. The returned value
                ' is read back from that text.
                txt.Text = Format(CDate(txt.Text), "yyyy/MM/dd")
                Return CDate(txt.Text)
            End If
            If Long.TryParse(txt.Text, lngValue) = False Then
                Return Nothing
            End If
            Return lngValue
        End Function

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If e.KeyCode >= Keys.F1 And e.KeyCode <= Keys.F12 Then
                ' F1 to F12 have consecutive key codes, so F5 gives 5 and Shift+F5 gives 17.
                ' KeyPreview lets this run whichever control has the focus.
                subFkey_Out(e.KeyCode - Keys.F1 + 1 + If(e.Shift, 12, 0))
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        Private Sub CntFP_cntFP_Click(ByVal e As Integer) Handles CntFP.cntFP_Click
            subFkey_Out(e)
        End Sub

        ''' <summary>
        ''' Acts on function key slot intNo (Shift+Fn is n + 12) when Fkey allows it. Slot 13 is the
        ''' operator change; the others go to the host, checked first except slot 1.
        ''' </summary>
        Public Sub subFkey_Out(ByVal intNo As Integer)
            If Fkey(intNo) = False Then
                Exit Sub
            End If
            ' Slot 13 (Shift+F1) is handled here and never reaches the host.
            If intNo = 13 Then
                sub担当者変更()
                Exit Sub
            End If
            ' F1 goes to the host unchecked, and every other slot is checked first. Out is raised
            ' whatever the outcome, and the outcome is left in mblnERR_On.
            If intNo <> 1 And mblnChk_Cancel = False Then
                subInput_Check()
            End If
            RaiseEvent Frmプリント範囲_Out(intNo)
        End Sub

        ''' <summary>
        ''' Shows Fkey on the key bar.
        ''' </summary>
        Public Sub subFkey_Function()
            For i As Integer = 1 To 24
                ' Slots 1 to 24 are copied one for one, and the whole bar is then redrawn.
                CntFP.mcntFPintF_FUNC(i) = Fkey(i)
            Next
            CntFP.cntsubFP_Disp(1)
        End Sub

        ''' <summary>
        ''' Asks an operator code and takes it with its level when the 担当者 master holds it.
        ''' </summary>
        Private Sub sub担当者変更()
            Dim strCd As String = InputBox("担当者コードを入力してください。", "担当者")
            Dim lngCd As Long
            ' Cancel or a non-numeric entry ends without any message.
            If Long.TryParse(strCd, lngCd) = False Then
                Exit Sub
            End If
            With gFncTable_Get(mcnnMate, "SELECT tanto, tlevel FROM tanto WHERE tanto = @p0", lngCd)
                If .Rows.Count = 0 Then
                    ' An unknown code shows message 30/30 when FncGET_MSG returns True, and the
                    ' operator stays unchanged.
                    If gobjCommDB.FncGET_MSG(30, 30) Then
                        CntFP.mcntFPstrMsg = gobjCommDB.mstrMsg_1
                        CntFP.cntsubFP_Disp(5)
                    End If
                    Exit Sub
                End If
                glngIni担当者 = .Rows(0)("tanto")
                gintIni担当Level = .Rows(0)("tlevel")
            End With
            ' Header slot 8 shows the code padded to five digits, so 42 becomes 00042.
            CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            CntHP.mcntHP_Disp()
        End Sub

        Public Sub Sub店舗自由選択()
            ' Each of these three reloads its master with every row selected, which drops any
            ' earlier ticks.
            gFrm店舗選択.subMaster_Set()
        End Sub

        Public Sub Subメーカー自由選択()
            gFrmメーカー選択.subMaster_Set("SELECT maker, makernm FROM maker ORDER BY maker")
        End Sub

        Public Sub Sub季節自由選択()
            gFrm季節選択.subMaster_Set("SELECT kisetu, kisetunm FROM kisetu ORDER BY kisetu")
        End Sub

    End Class

End Namespace
