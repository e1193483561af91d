<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the program as Main does, against the test database, and answers its dialogs.
''' </summary>
Public Module TestHelper

    ''' <summary>
    ''' subSQL and pfcMsg each open a new connection from this string and close it before they
    ''' return.
    ''' </summary>
    Public Const gstrCnn As String = "Host=127.0.0.1;Port=55432;Username=postgres;Database=h7605dk"
    ''' <summary>
    ''' Texts of the message boxes shown.
    ''' </summary>
    Public glstMsg As New List(Of String)
    ''' <summary>
    ''' One answer a dialog: the file name, the input, the printer, or the code to untick; "" cancels.
    ''' </summary>
    Public gqueAnswer As New Queue(Of String)

    ''' <summary>
    ''' subNew creates this folder under the startup path and copies the shipped settings file into
    ''' it.
    ''' </summary>
    Public ReadOnly gstrINI As String = Application.StartupPath & "/INI/"
    Public ReadOnly gstr画面定義 As String = gstrINI & "H7605DK_品番売上明細.xml"
    ''' <summary>
    ''' pfcCSV reads the exported file with this encoding, so its Japanese text comes back as
    ''' written.
    ''' </summary>
    Public ReadOnly Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")

    ''' <summary>
    ''' Runs one or more semicolon-separated statements, as subNew passes them, and discards any
    ''' result; a server error reaches the caller as an exception.
    ''' </summary>
    Public Sub subSQL(ByVal strSQL As String)
        Using cnn As New NpgsqlConnection(gstrCnn)
            cnn.Open()
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    Public Function pfcMsg(ByVal intNo As Integer) As String
        Using cnn As New NpgsqlConnection(gstrCnn)
            cnn.Open()
            ' ExecuteScalar gives the first column of the first row, or Nothing when no message
            ' has that number.
            Return New NpgsqlCommand("SELECT msgnm FROM msg WHERE msgno = " & intNo, cnn).ExecuteScalar()
        End Using
    End Function

    ''' <summary>
    ''' A new start: fresh globals, the shipped settings, no screen definition unless kept, and the
    ''' sample rows.
    ''' </summary>
    Public Sub subNew(Optional ByVal blnKeep画面定義 As Boolean = False)
        ' Replaces every global the program keeps, so a test never sees objects, tables or forms
        ' left by the test before it.
        gobjCommDB = New clsCommDB.clsCommDB
        mcnnMate = New NpgsqlConnection
        gobjTenpo = New clsTenpo : gobjDbnri = New clsDbnri : gobjBunri = New clsBunri : gobjBumon = New clsBumon
        gobjTanto = New clsTanto : gobjSiire = New clsSiire : gobjMaker = New clsMaker : gobjRegmf = New clsRegmf
        gobjSystm = New clsSystm : gobjClass = New clsClass : gobjSyohn = New clsSyohn : gobjKmf = New clsKmf
        gFrmMs_Get = New FrmMs_Get : gFrm集計明細 = New Frm集計明細 : gFrmモニター明細 = New Frmモニター明細
        gFrmプリント範囲 = New Frmプリント範囲.Frmプリント範囲
        gdtbMain = New DataTable : gdtbHINBAN = New DataTable : gdtbBumonC = New DataTable : gdtbSyohn = New DataTable
        ' ReDim takes upper bounds, so (28) gives 29 elements, indices 0 to 28.
        ReDim gudt項目Data(28) : ReDim gudtチェックボックス項目Data(3) : ReDim gudtラジオボックス項目Data(3)
        ReDim gudtCommandData(5) : ReDim gudt帳票ヘッダー項目Data(4)
        Directory.CreateDirectory(gstrINI)
        ' Overwrite is True, so a settings file changed by an earlier test is replaced by the
        ' shipped copy.
        File.Copy(AppDomain.CurrentDomain.BaseDirectory & "/INI/初期設定.xml", gstrINI & "初期設定.xml", True)
        If blnKeep画面定義 = False Then
            ' File.Delete does nothing when the file is absent, and the folder exists from the
            ' line above.
            File.Delete(gstr画面定義)
        End If
        glstMsg.Clear()
        ' Answers that an earlier test queued but never used would otherwise reach this test's
        ' dialogs.
        gqueAnswer.Clear()
        ' The listed tables are emptied in one statement before the inserts, so every test starts
        ' from the same rows.
        subSQL("TRUNCATE systm, tenpo, bumon, maker, kisetu, tanto, tenpojan, urtzm, urmeisai;" &
            "INSERT INTO systm VALUES (1, 3, 20);" &
            "INSERT INTO tenpo VALUES (1, '本店'), (2, '駅前店'), (3, '郊外店');" &
            "INSERT INTO bumon VALUES (1, 10, '婦人', 1), (1, 20, '紳士', 2), (1, 50, '雑貨', 1);" &
            "INSERT INTO maker VALUES (100, 'ブランドA'), (200, 'ブランドB');" &
            "INSERT INTO kisetu VALUES (1, '春夏'), (2, '秋冬');" &
            "INSERT INTO tanto VALUES (1, '山田', 9), (42, '佐藤', 5);" &
            "INSERT INTO tenpojan VALUES (1, '4900000000011', 'H-001', 1, 'RED', 'M', 10, 100, 20261101), (2, '4900000000011', 'H-001', 1, 'RED', 'M', 10, 100, 20261105)," &
            " (1, '4900000000028', 'H-002', 2, 'BLU', 'L', 20, 200, 20261010), (3, '4900000000028', 'H-002', 2, 'BLU', 'L', 20, 200, 20261012);" &
            "INSERT INTO urtzm VALUES (20261201, 1, '4900000000011', 10, 5, 0, 0, 0, 3, 1), (20261201, 2, '4900000000011', 4, 0, 0, 0, 0, 1, 0)," &
            " (20261201, 1, '4900000000028', 8, 0, 0, 0, 0, 2, 0), (20261202, 3, '4900000000028', 6, 0, 0, 1, 0, 2, 0);" &
            "INSERT INTO urmeisai VALUES (20261201, 1, 1, 10, 100, 1, 0, 'H-001', 'RED', 'M', 3, 10000, 9000, 4500, 30000, 27000, 13500)," &
            " (20261201, 2, 1, 10, 100, 1, 0, 'H-001', 'RED', 'M', 1, 10000, 9000, 4500, 10000, 9000, 4500)," &
            " (20261201, 1, 1, 20, 200, 2, 1, 'H-002', 'BLU', 'L', 2, 8000, 8000, 4000, 16000, 16000, 8000)," &
            " (20261202, 3, 1, 20, 200, 2, 1, 'H-002', 'BLU', 'L', 2, 8000, 8000, 4000, 16000, 16000, 8000);")
    End Sub

    ''' <summary>
    ''' Runs the program; once the print-range form shows, runs the action and then F1. A failure
    ''' in the action is thrown here.
    ''' </summary>
    Public Sub subRun(ByVal action As Action, Optional ByVal frm As mFrmH7605DK = Nothing)
        ' The action runs on the UI thread inside Application.Run, so its failure is kept here and
        ' rethrown once the message loop ends.
        Dim exAction As Exception = Nothing
        ' Each Tick runs subAnswer on the UI thread, so dialogs opened by the action or by a
        ' function key are answered while their own modal loops run.
        Dim tmr As New Timer With {.Interval = 100}
        If frm Is Nothing Then
            frm = New mFrmH7605DK
        End If
        ' Held in a local so the handler below keeps pointing at this instance.
        Dim frmRange As Frmプリント範囲.Frmプリント範囲 = gFrmプリント範囲
        AddHandler tmr.Tick, AddressOf subAnswer
        ' BeginInvoke posts the work to run after Shown returns, so the form is fully displayed
        ' before the action touches its controls.
        AddHandler frmRange.Shown, Sub() frmRange.BeginInvoke(New MethodInvoker(
            Sub()
                Try
                    action()
                Catch ex As Exception
                    exAction = ex
                End Try
                ' F1 is sent whether or not the action failed.
                frmRange.subFkey_Out(1)
            End Sub))
        tmr.Start()
        ' Blocks until the main form closes; meanwhile the timer and the Shown handler do all the
        ' work.
        Application.Run(frm)
        tmr.Dispose()
        If exAction IsNot Nothing Then
            ' The wrapper keeps the same message for assertions and the original exception, with
            ' its stack, as InnerException.
            Throw New Exception(exAction.Message, exAction)
        End If
    End Sub

    ''' <summary>
    ''' The set dates and 印字対象, then F8 into the file; returns the file's lines.
    ''' </summary>
    Public Function pfcCSV(ByVal strFile As String) As String()
        ' Deleting first means a successful read reflects this export; if nothing is written,
        ' ReadAllLines throws.
        File.Delete(strFile)
        ' The save dialog that F8 opens takes this name from the queue in subAnswer.
        gqueAnswer.Enqueue(strFile)
        gFrmプリント範囲.subFkey_Out(8)
        Return File.ReadAllLines(strFile, Shift_JIS)
    End Function

    Public Sub subDate(ByVal strFrom As String, ByVal strTo As String)
        gFrmプリント範囲.txt日付From.Text = strFrom
        gFrmプリント範囲.txt日付To.Text = strTo
    End Sub

    ''' <summary>
    ''' Moves the focus to the selection button beside an entry box, as a click does.
    ''' </summary>
    Public Sub subFocus(ByVal txt As TextBox)
        ' Takes the first button whose top is one pixel above the box and that lies to its right;
        ' if there is none, First throws InvalidOperationException.
        gFrmプリント範囲.ActiveControl = gFrmプリント範囲.Controls.OfType(Of Button).First(Function(b) b.Top = txt.Top - 1 And b.Left > txt.Left)
    End Sub

    ''' <summary>
    ''' GetField does not return private fields declared in base types, so each base type is tried
    ''' in turn; if no type has the field, the search ends at Nothing and the lookup below throws.
    ''' </summary>
    Private Function pfcField(ByVal obj As Object, ByVal strName As String) As Object
        Dim t As Type = obj.GetType()
        Do Until t Is Nothing OrElse t.GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance) IsNot Nothing
            t = t.BaseType
        Loop
        Return t.GetField(strName, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(obj)
    End Function

    ''' <summary>
    ''' Answers whatever dialog is open: a message box is noted and closed; the others take the
    ''' next answer.
    ''' </summary>
    Private Sub subAnswer(ByVal sender As Object, ByVal e As EventArgs)
        ' ToArray takes a snapshot, because closing a form inside the loop changes OpenForms.
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToArray()
            If f.Visible = False Then
                Continue For
            End If
            ' Forms are matched by their class name alone.
            Select Case f.GetType().Name
                Case "MessageBoxForm"
                    glstMsg.Add(pfcField(f, "msgbox_text"))
                    f.Close()
                Case "mFrmRptPrint"
                    f.Close()
                Case "DialogForm"
                    Dim dlg As Object = pfcField(f, "owner")
                    ' Dequeue throws when the queue is empty, so a test must queue one answer for
                    ' each dialog it expects.
                    Dim strAnswer As String = gqueAnswer.Dequeue()
                    If strAnswer = "" Then
                        CType(pfcField(dlg, "cancelButton"), Button).PerformClick()
                    Else
                        CType(pfcField(dlg, "fileNameComboBox"), ComboBox).Text = strAnswer
                        CType(pfcField(dlg, "openSaveButton"), Button).PerformClick()
                    End If
                ' A text box gets the answer, a combo box selects the equal item, and a checked
                ' list unticks items starting with the answer and a space; answer "10" unticks "10
                ' 婦人" but not "100 x".
                Case "Form", "FrmH7605DK_設定", "Frm店舗選択"
                    Dim strAnswer As String = gqueAnswer.Dequeue()
                    For Each ctl As Control In f.Controls
                        If TypeOf ctl Is TextBox Then ctl.Text = strAnswer
                        If TypeOf ctl Is ComboBox Then CType(ctl, ComboBox).SelectedItem = strAnswer
                        If TypeOf ctl Is CheckedListBox Then
                            With CType(ctl, CheckedListBox)
                                For r As Integer = 0 To .Items.Count - 1
                                    If CStr(.Items(r)).StartsWith(strAnswer & " ") Then .SetItemChecked(r, False)
                                Next
                            End With
                        End If
                    Next
                    ' Each of these forms needs an AcceptButton; the click submits what was filled
                    ' in.
                    f.AcceptButton.PerformClick()
            End Select
        Next
    End Sub

End Module
