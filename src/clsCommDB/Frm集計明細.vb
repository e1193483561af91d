Namespace Global.clsCommDB

    ''' <summary>
    ''' One filter and grouping slot. blnWhereFlag switches on its WHERE condition in pfcWhere.
    ''' intGroup is the slot's position in the grouping, and -1 keeps it out of the grouping.
    ''' lngFrom and lngTo are the BETWEEN bounds, which apply when no code list covers the slot.
    ''' </summary>
    Public Structure udtPara基本
        Dim blnWhereFlag As Boolean
        Dim intGroup As Integer
        Dim lngFrom As Long
        Dim lngTo As Long
    End Structure

    ''' <summary>
    ''' blnGetFlag selects the slot's column. In Frm集計明細, intTotal41 is the factor that multiplies
    ''' the slot's column inside the TOT1_KOSU sum.
    ''' </summary>
    Public Structure udtPara取得
        Dim blnGetFlag As Boolean
        Dim intTotal41 As Integer
    End Structure

    Public Structure udtParaヒント
        ''' <summary>
        ''' Text added as it stands, with no separator, right after "SELECT " and before the column
        ''' list.
        ''' </summary>
        Dim strHinto As String
    End Structure

    ''' <summary>
    ''' What the two query forms share: the 基本 filters and groups, the code lists, and a small
    ''' 集計中 window that runs one SELECT once shown and then closes itself.
    ''' </summary>
    Public MustInherit Class Frm集計共通
        Inherits Form

        Public gcnnMate As NpgsqlConnection
        ''' <summary>
        ''' Slots 0 to 40. Only the slots that a subclass's pfc基本 maps to a column reach the SQL.
        ''' </summary>
        Public gPara基本(40) As udtPara基本
        ''' <summary>
        ''' Set to True when the query throws, and cleared by subPara_new, so callers can check it
        ''' after the window has closed.
        ''' </summary>
        Public gblnCancel As Boolean
        Public gblnFrmDisp As Boolean
        Public gintBaraType As Integer

        ''' <summary>
        ''' Each list works only while its Free flag is True and its _MAX count is above 0. The
        ''' array is then bound whole, so its length decides which codes match, whatever the count
        ''' says.
        ''' </summary>
        Public mblnTenpoFree As Boolean
        Public mintTENPO_Free_MAX As Integer
        Public mudtTENPO_SET() As Long
        Public mblnBumonFree As Boolean
        Public mintBUMON_Free_MAX As Integer
        Public mudtBUMON_SET() As Long
        Public mblnSiireFree As Boolean
        Public mintSIIRE_Free_MAX As Integer
        Public mudtSIIRE_SET() As Long
        Public mblnMakerFree As Boolean
        Public mintMAKER_Free_MAX As Integer
        Public mudtMAKER_SET() As Long
        Public mblnKisetuFree As Boolean
        Public mintKISETU_Free_MAX As Integer
        Public mudtKISETU_SET() As Long
        Public mblnTantoFree As Boolean
        Public mintTanto_Free_MAX As Integer
        Public mudtTanto_SET() As Long

        Protected mcmd As NpgsqlCommand

        Public Sub New()
            Me.Text = "集計中"
            Me.ClientSize = New Size(220, 60)
            Me.FormBorderStyle = FormBorderStyle.FixedDialog
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = FormStartPosition.CenterScreen
            Me.Controls.Add(New Label With {.Text = "集計中...", .Dock = DockStyle.Fill, .TextAlign = ContentAlignment.MiddleCenter})
        End Sub

        ''' <summary>
        ''' Resets every parameter: filters off over the full range, not grouped, lists empty.
        ''' </summary>
        Public Overridable Sub subPara_new()
            ' ReDim clears every field, which turns all blnWhereFlag values off. The loop then
            ' sets the values that are not zero.
            ReDim gPara基本(40)
            For i As Integer = 0 To 40
                gPara基本(i).intGroup = -1
                ' With lngFrom left at 0, each slot starts with the range 0 to 999999999999. That
                ' value needs a Long.
                gPara基本(i).lngTo = 999999999999
            Next
            ' ReDim to -1 leaves empty arrays rather than Nothing.
            mblnTenpoFree = False : mintTENPO_Free_MAX = 0 : ReDim mudtTENPO_SET(-1)
            mblnBumonFree = False : mintBUMON_Free_MAX = 0 : ReDim mudtBUMON_SET(-1)
            mblnSiireFree = False : mintSIIRE_Free_MAX = 0 : ReDim mudtSIIRE_SET(-1)
            mblnMakerFree = False : mintMAKER_Free_MAX = 0 : ReDim mudtMAKER_SET(-1)
            mblnKisetuFree = False : mintKISETU_Free_MAX = 0 : ReDim mudtKISETU_SET(-1)
            mblnTantoFree = False : mintTanto_Free_MAX = 0 : ReDim mudtTanto_SET(-1)
            gblnCancel = False
        End Sub

        ''' <summary>
        ''' Binds a value and returns its placeholder.
        ''' </summary>
        Protected Function pfcPara(ByVal objValue As Object) As String
            ' The name comes from the current count: the first call returns "@p0", the next "@p1".
            ' The parameter itself is stored as "p0", without the "@". Every call binds a new
            ' parameter, even when the value repeats.
            pfcPara = "@p" & mcmd.Parameters.Count
            mcmd.Parameters.AddWithValue(pfcPara.Substring(1), objValue)
        End Function

        ''' <summary>
        ''' The code list that filters a 基本 slot, or Nothing when it holds no code.
        ''' </summary>
        Private Function pfcList(ByVal intSlot As Integer) As Long()
            ' Slots 29 and 30 share the KISETU list. Any other slot returns Nothing, so pfcWhere
            ' falls back to its range.
            Select Case intSlot
                Case 3
                    If mblnTenpoFree And mintTENPO_Free_MAX > 0 Then Return mudtTENPO_SET
                Case 6
                    If mblnBumonFree And mintBUMON_Free_MAX > 0 Then Return mudtBUMON_SET
                Case 7
                    If mblnSiireFree And mintSIIRE_Free_MAX > 0 Then Return mudtSIIRE_SET
                Case 8
                    If mblnMakerFree And mintMAKER_Free_MAX > 0 Then Return mudtMAKER_SET
                Case 11
                    If mblnTantoFree And mintTanto_Free_MAX > 0 Then Return mudtTanto_SET
                Case 29, 30
                    If mblnKisetuFree And mintKISETU_Free_MAX > 0 Then Return mudtKISETU_SET
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' The WHERE condition of one 基本 slot on its column: its code list, else its range.
        ''' </summary>
        Protected Function pfcWhere(ByVal intSlot As Integer, ByVal strCol As String) As String
            With gPara基本(intSlot)
                If .blnWhereFlag = False Then
                    Return ""
                End If
                ' A code list wins over the range, and lngFrom and lngTo are then ignored. For
                ' example, slot 3 with TENPO list {1, 5} gives " AND u.tenpo = ANY(@p0)", with the
                ' whole Long array bound as the single value of p0.
                If pfcList(intSlot) IsNot Nothing Then
                    Return " AND " & strCol & " = ANY(" & pfcPara(pfcList(intSlot)) & ")"
                End If
                ' This binds two parameters. For example, slot 1 with the default range as the
                ' first binding gives " AND u.hiduke BETWEEN @p0 AND @p1", with p0 = 0 and p1 =
                ' 999999999999.
                Return " AND " & strCol & " BETWEEN " & pfcPara(.lngFrom) & " AND " & pfcPara(.lngTo)
            End With
        End Function

        ''' <summary>
        ''' Builds the SELECT, binding its values through pfcPara.
        ''' </summary>
        Protected MustOverride Function pfcSQL() As String

        ''' <summary>
        ''' Takes the result table.
        ''' </summary>
        Protected MustOverride Sub psbOut(ByVal dtb As DataTable)

        ''' <summary>
        ''' Each time the window shows, the query runs once it has painted.
        ''' </summary>
        Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
            MyBase.OnVisibleChanged(e)
            ' The check on Visible means hiding the window does not run the query.
            If Me.Visible Then
                ' BeginInvoke queues sub集計 until the current message has been handled, so the
                ' window shows before the query blocks the thread.
                Me.BeginInvoke(New MethodInvoker(AddressOf sub集計))
            End If
        End Sub

        Private Sub sub集計()
            ' Refresh paints the label now, because Fill blocks message handling until the query
            ' ends.
            Me.Refresh()
            Try
                ' The command must exist before pfcSQL runs, because pfcSQL binds its values into
                ' this command.
                mcmd = New NpgsqlCommand("", gcnnMate)
                mcmd.CommandText = pfcSQL()
                Dim dtb As New DataTable
                Using da As New NpgsqlDataAdapter(mcmd)
                    da.Fill(dtb)
                End Using
                ' psbOut runs only on success, so after an error the subclass's output table keeps
                ' whatever it held before.
                psbOut(dtb)
            Catch ex As Exception
                ' Any failure, whether in building the SQL, opening the query or in psbOut, ends
                ' up here. The message is shown and the run is marked as cancelled.
                MsgBox(ex.Message)
                gblnCancel = True
            End Try
            ' The window closes after success and after failure alike.
            Me.Close()
        End Sub

    End Class

    ''' <summary>
    ''' Movements per store and JAN (urtzm joined to tenpojan), grouped and summed.
    ''' </summary>
    Public Class Frm集計明細
        Inherits Frm集計共通

        Public gintDataTableNo As Integer
        Public gintTanaDate As Integer
        ''' <summary>
        ''' Slots 0 to 70. Slot 41 switches on the TOT1_KOSU total and slot 68 switches on the
        ''' MIN(t.urkei_s) column. Neither is mapped by pfc取得.
        ''' </summary>
        Public gPara取得(70) As udtPara取得
        Public gPara明細(30) As udtPara取得
        Public gParaヒント(10) As udtParaヒント
        Public gudtOutTable_1 As New DataTable

        ''' <summary>
        ''' Clears every select flag and total factor, and every hint text.
        ''' </summary>
        Public Overrides Sub subPara_new()
            MyBase.subPara_new()
            ReDim gPara取得(70)
            ReDim gPara明細(30)
            ReDim gParaヒント(10)
        End Sub

        ''' <summary>
        ''' Column and output name of a 基本 slot.
        ''' </summary>
        Private Function pfc基本(ByVal intSlot As Integer) As String()
            ' Returns the column expression and the output name. Slots that are not listed return
            ' Nothing and are skipped both in the grouping and in the WHERE clause.
            Select Case intSlot
                Case 1 : Return {"u.hiduke", "GHIDUKE"}
                Case 3 : Return {"u.tenpo", "GTENPO"}
                Case 6 : Return {"t.bumon", "GBUMON"}
                Case 8 : Return {"t.maker", "GMAKER"}
                Case 10 : Return {"u.jan", "GSYOHN"}
                Case 26 : Return {"t.hinban", "GHINBAN"}
                Case 29 : Return {"t.kisetu", "GKISETU"}
                Case 32 : Return {"t.color", "GCOLORNM"}
                Case 33 : Return {"t.ssize", "GSIZENM"}
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Movement column of a 取得 slot.
        ''' </summary>
        Private Function pfc取得(ByVal intSlot As Integer) As String
            Select Case intSlot
                Case 1 : Return "zensu"
                Case 7 : Return "nyuka"
                Case 8 : Return "idoin"
                Case 9 : Return "henpin"
                Case 10 : Return "chosei"
                Case 11 : Return "urisu"
                Case 12 : Return "idoout"
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Column of a 明細 slot in tenpojan.
        ''' </summary>
        Private Function pfc明細(ByVal intSlot As Integer) As String
            Select Case intSlot
                Case 1 : Return "jan"
                Case 16 : Return "hinban"
                Case 19 : Return "kisetu"
                Case 21 : Return "color"
                Case 22 : Return "ssize"
            End Select
            Return Nothing
        End Function

        Protected Overrides Function pfcSQL() As String
            Dim lstCol As New List(Of String)
            Dim lstGroup As New List(Of String)
            Dim strWhere As String = ""
            Dim strTotal As String = "0"

            ' The outer loop walks the grouping positions 0 to 40 and the inner loop walks the
            ' slots, so columns follow intGroup order, and slots with the same position follow
            ' slot order. For example, slot 3 with intGroup 0 and slot 1 with intGroup 1 give
            ' u.tenpo first and u.hiduke second.
            For intOrder As Integer = 0 To 40
                For i As Integer = 0 To 40
                    If gPara基本(i).intGroup = intOrder And pfc基本(i) IsNot Nothing Then
                        lstCol.Add(pfc基本(i)(0) & " AS """ & pfc基本(i)(1) & """")
                        lstGroup.Add(pfc基本(i)(0))
                    End If
                Next
            Next
            ' Each selected movement adds a SUM column and a term of the total. For example, slots
            ' 7 and 11 with factors 1 and -1 give strTotal "0 + u.nyuka * @p0 + u.urisu * @p1".
            ' The factors are bound before the WHERE values, so they take the lowest numbers.
            For i As Integer = 0 To 70
                If gPara取得(i).blnGetFlag And pfc取得(i) IsNot Nothing Then
                    lstCol.Add("SUM(u." & pfc取得(i) & ") AS ""URTZM_" & UCase(pfc取得(i)) & """")
                    strTotal = strTotal & " + u." & pfc取得(i) & " * " & pfcPara(gPara取得(i).intTotal41)
                End If
            Next
            ' When no movement is selected, the total is SUM(0). The factors are bound even while
            ' slot 41 is off.
            If gPara取得(41).blnGetFlag Then
                lstCol.Add("SUM(" & strTotal & ") AS ""TOT1_KOSU""")
            End If
            If gPara取得(68).blnGetFlag Then
                ' MIN is an aggregate, so this column stays out of the GROUP BY.
                lstCol.Add("MIN(t.urkei_s) AS ""TENPOJAN_URKEI_S""")
            End If
            ' The 明細 columns are selected and grouped as plain columns, after the 基本 grouping
            ' columns.
            For i As Integer = 0 To 30
                If gPara明細(i).blnGetFlag And pfc明細(i) IsNot Nothing Then
                    lstCol.Add("t." & pfc明細(i) & " AS ""TENPOJAN_" & UCase(pfc明細(i)) & """")
                    lstGroup.Add("t." & pfc明細(i))
                End If
            Next
            ' Filters apply to every mapped slot, whether or not that slot is grouped.
            For i As Integer = 0 To 40
                If pfc基本(i) IsNot Nothing Then
                    strWhere = strWhere & pfcWhere(i, pfc基本(i)(0))
                End If
            Next

            pfcSQL = "SELECT "
            For i As Integer = 0 To 10
                pfcSQL = pfcSQL & gParaヒント(i).strHinto
            Next
            ' "WHERE 1 = 1" lets every condition from pfcWhere start with " AND ".
            pfcSQL = pfcSQL & String.Join(", ", lstCol) & " FROM urtzm u JOIN tenpojan t ON t.tenpo = u.tenpo AND t.jan = u.jan WHERE 1 = 1" & strWhere
            ' Sorting uses the same columns as the grouping. With no grouping columns, the SUM
            ' columns fold every matching row into one.
            If lstGroup.Count > 0 Then
                pfcSQL = pfcSQL & " GROUP BY " & String.Join(", ", lstGroup) & " ORDER BY " & String.Join(", ", lstGroup)
            End If
        End Function

        Protected Overrides Sub psbOut(ByVal dtb As DataTable)
            ' The reference to the new table replaces the old one on each successful run.
            gudtOutTable_1 = dtb
        End Sub

    End Class

    ''' <summary>
    ''' Sales detail lines (table 34, urmeisai).
    ''' </summary>
    Public Class Frmモニター明細
        Inherits Frm集計共通

        Public gintTABLE As Integer
        Public gblnGeT明細 As Boolean
        Public gblnGet合計 As Boolean
        Public gblnSort As Boolean
        ''' <summary>
        ''' Slots 0 to 60. Each selected slot adds one column, in slot order.
        ''' </summary>
        Public gPara取得M(60) As udtPara取得
        Public gdtbOutTableM As New DataTable

        Public Overrides Sub subPara_new()
            MyBase.subPara_new()
            ReDim gPara取得M(60)
        End Sub

        ''' <summary>
        ''' Only the column name is returned. Slot 29 is not mapped here, so the KISETU list filters
        ''' through slot 30.
        ''' </summary>
        Private Function pfc基本(ByVal intSlot As Integer) As String
            Select Case intSlot
                Case 1 : Return "s_date"
                Case 3 : Return "tenpo"
                Case 6 : Return "bumon"
                Case 8 : Return "maker"
                Case 30 : Return "kisetu"
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' For example, slot 30 becomes kosu AS "KOSU".
        ''' </summary>
        Private Function pfc取得M(ByVal intSlot As Integer) As String
            Select Case intSlot
                Case 2 : Return "s_date"
                Case 3 : Return "tenpo"
                Case 5 : Return "kubn"
                Case 15 : Return "bumon"
                Case 16 : Return "maker"
                Case 20 : Return "kisetu"
                Case 23 : Return "itak"
                Case 24 : Return "hinban"
                Case 26 : Return "color"
                Case 28 : Return "ssize"
                Case 30 : Return "kosu"
                Case 32 : Return "ukin"
                Case 34 : Return "urkin"
                Case 53 : Return "dkin"
                Case 56 : Return "ukei"
                Case 57 : Return "urkei"
                Case 58 : Return "dkei"
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' There is no grouping, no ordering and no hint text, so rows come back one per urmeisai
        ''' line.
        ''' </summary>
        Protected Overrides Function pfcSQL() As String
            Dim lstCol As New List(Of String)
            For i As Integer = 0 To 60
                If gPara取得M(i).blnGetFlag And pfc取得M(i) IsNot Nothing Then
                    lstCol.Add(pfc取得M(i) & " AS """ & UCase(pfc取得M(i)) & """")
                End If
            Next
            pfcSQL = "SELECT " & String.Join(", ", lstCol) & " FROM urmeisai WHERE 1 = 1"
            For i As Integer = 0 To 40
                If pfc基本(i) IsNot Nothing Then
                    pfcSQL = pfcSQL & pfcWhere(i, pfc基本(i))
                End If
            Next
        End Function

        Protected Overrides Sub psbOut(ByVal dtb As DataTable)
            gdtbOutTableM = dtb
        End Sub

    End Class

End Namespace
