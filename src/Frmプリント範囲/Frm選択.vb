Namespace Global.Frmプリント範囲

    ''' <summary>
    ''' A selection list: one tick a code. The subclasses hold the codes under their own names.
    ''' </summary>
    Public MustInherit Class Frm選択
        Inherits Form

        ''' <summary>
        ''' Rows are indexed 0 to pintMax - 1. pstrItem is the list text of a row, and pblnSEL its
        ''' tick, read when the list opens and written back when it closes.
        ''' </summary>
        Protected MustOverride ReadOnly Property pintMax As Integer
        Protected MustOverride ReadOnly Property pstrItem(ByVal r As Integer) As String
        Protected MustOverride Property pblnSEL(ByVal r As Integer) As Boolean

        Private mlst As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}

        Public Sub New()
            ' OK closes the form through DialogResult. There is no cancel path, so every way of
            ' closing keeps the ticks.
            Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
            Me.ClientSize = New Size(300, 400)
            Me.StartPosition = FormStartPosition.CenterParent
            Me.ShowInTaskbar = False
            Me.Controls.Add(mlst)
            Me.Controls.Add(btnOK)
            Me.AcceptButton = btnOK
        End Sub

        Protected Overrides Sub OnLoad(ByVal e As EventArgs)
            ' The list is rebuilt from the subclass rows on each opening, so a new subMaster_Set
            ' shows the next time the list opens.
            mlst.Items.Clear()
            For r As Integer = 0 To pintMax - 1
                mlst.Items.Add(pstrItem(r), pblnSEL(r))
            Next
            MyBase.OnLoad(e)
        End Sub

        Protected Overrides Sub OnFormClosed(ByVal e As FormClosedEventArgs)
            ' Tick states are written back row by row, in the same order OnLoad added them.
            For r As Integer = 0 To pintMax - 1
                pblnSEL(r) = mlst.GetItemChecked(r)
            Next
            MyBase.OnFormClosed(e)
        End Sub

        ''' <summary>
        ''' Code and name of each master row, all selected.
        ''' </summary>
        Protected Function pfcMaster(ByVal strSQL As String) As DataTable
            ' The SQL runs without parameters on the print-range form's connection.
            Return gFncTable_Get(gFrmプリント範囲.mcnnMate, strSQL)
        End Function

    End Class

    Public Class Frm店舗選択
        Inherits Frm選択
        ''' <summary>
        ''' One row of the 店舗 list. blnTSEL holds its tick.
        ''' </summary>
        Public Structure udtTENPO_SET
            Dim intCd As Integer
            Dim strNm As String
            Dim blnTSEL As Boolean
        End Structure
        Public mudtTENPO_SET() As udtTENPO_SET
        ''' <summary>
        ''' The number of loaded rows. Rows sit at indexes 0 to mintTenpo_Max - 1.
        ''' </summary>
        Public mintTenpo_Max As Integer

        Public Sub New()
            Me.Text = "店舗選択"
        End Sub
        Protected Overrides ReadOnly Property pintMax As Integer
            Get
                Return mintTenpo_Max
            End Get
        End Property
        Protected Overrides ReadOnly Property pstrItem(ByVal r As Integer) As String
            Get
                ' The list text is the code, a space, then the name; code 3 shows as "3 " followed
                ' by its name.
                Return mudtTENPO_SET(r).intCd & " " & mudtTENPO_SET(r).strNm
            End Get
        End Property
        Protected Overrides Property pblnSEL(ByVal r As Integer) As Boolean
            Get
                Return mudtTENPO_SET(r).blnTSEL
            End Get
            Set(ByVal value As Boolean)
                mudtTENPO_SET(r).blnTSEL = value
            End Set
        End Property

        ''' <summary>
        ''' Loads the 店舗 master, all selected.
        ''' </summary>
        Public Sub subMaster_Set()
            Dim dtb As DataTable = pfcMaster("SELECT tenpo, tenponm FROM tenpo ORDER BY tenpo")
            ' Columns are read by position, so the query must return the code first and the name
            ' second. The code is converted to Integer.
            mintTenpo_Max = dtb.Rows.Count
            ' ReDim gives indexes 0 to the row count. Only 0 to count - 1 are filled and listed.
            ReDim mudtTENPO_SET(mintTenpo_Max)
            For r As Integer = 0 To mintTenpo_Max - 1
                mudtTENPO_SET(r).intCd = dtb.Rows(r)(0)
                mudtTENPO_SET(r).strNm = dtb.Rows(r)(1)
                ' A fresh load selects every row.
                mudtTENPO_SET(r).blnTSEL = True
            Next
        End Sub
    End Class

    Public Class Frm部門選択
        Inherits Frm選択
        Public Structure udtBUMON_SET
            Dim intCd As Integer
            Dim strNm As String
            Dim blnBSEL As Boolean
        End Structure
        ''' <summary>
        ''' The list shows mintBumon_Max rows of mudtBUMON_SET, so both must be set before it opens.
        ''' </summary>
        Public mudtBUMON_SET() As udtBUMON_SET
        Public mintBumon_Max As Integer

        Public Sub New()
            Me.Text = "部門選択"
        End Sub
        Protected Overrides ReadOnly Property pintMax As Integer
            Get
                Return mintBumon_Max
            End Get
        End Property
        Protected Overrides ReadOnly Property pstrItem(ByVal r As Integer) As String
            Get
                Return mudtBUMON_SET(r).intCd & " " & mudtBUMON_SET(r).strNm
            End Get
        End Property
        Protected Overrides Property pblnSEL(ByVal r As Integer) As Boolean
            Get
                Return mudtBUMON_SET(r).blnBSEL
            End Get
            Set(ByVal value As Boolean)
                mudtBUMON_SET(r).blnBSEL = value
            End Set
        End Property
    End Class

    ''' <summary>
    ''' The selection lists whose rows have intCd and blnSEL: 仕入先, ブランド and 季節.
    ''' </summary>
    Public Class Frmコード選択
        Inherits Frm選択
        ''' <summary>
        ''' This one row type serves the 仕入先, ブランド and 季節 lists.
        ''' </summary>
        Public Structure udtCODE_SET
            Dim intCd As Integer
            Dim strNm As String
            Dim blnSEL As Boolean
        End Structure
        ''' <summary>
        ''' These are Protected so each subclass below can expose them read-only under its own name.
        ''' </summary>
        Protected mudtCODE_SET() As udtCODE_SET
        Protected mintCODE_Max As Integer

        Protected Overrides ReadOnly Property pintMax As Integer
            Get
                Return mintCODE_Max
            End Get
        End Property
        Protected Overrides ReadOnly Property pstrItem(ByVal r As Integer) As String
            Get
                Return mudtCODE_SET(r).intCd & " " & mudtCODE_SET(r).strNm
            End Get
        End Property
        Protected Overrides Property pblnSEL(ByVal r As Integer) As Boolean
            Get
                Return mudtCODE_SET(r).blnSEL
            End Get
            Set(ByVal value As Boolean)
                mudtCODE_SET(r).blnSEL = value
            End Set
        End Property

        ''' <summary>
        ''' Loads a master (code, name), all selected.
        ''' </summary>
        Public Sub subMaster_Set(ByVal strSQL As String)
            ' The query must return the code first and the name second. Sub季節自由選択, for example,
            ' passes kisetu and kisetunm.
            Dim dtb As DataTable = pfcMaster(strSQL)
            mintCODE_Max = dtb.Rows.Count
            ReDim mudtCODE_SET(mintCODE_Max)
            For r As Integer = 0 To mintCODE_Max - 1
                mudtCODE_SET(r).intCd = dtb.Rows(r)(0)
                mudtCODE_SET(r).strNm = dtb.Rows(r)(1)
                mudtCODE_SET(r).blnSEL = True
            Next
        End Sub
    End Class

    Public Class Frm仕入選択
        Inherits Frmコード選択
        Public Sub New()
            Me.Text = "仕入先選択"
        End Sub
        ''' <summary>
        ''' The property returns the array itself, so the caller sees the ticks written back when
        ''' the list closes.
        ''' </summary>
        Public ReadOnly Property mudtSiire_SET As udtCODE_SET()
            Get
                Return mudtCODE_SET
            End Get
        End Property
        Public ReadOnly Property mintSiire_Max As Integer
            Get
                Return mintCODE_Max
            End Get
        End Property
    End Class

    Public Class Frmメーカー選択
        Inherits Frmコード選択
        Public Sub New()
            Me.Text = "ブランド選択"
        End Sub
        ''' <summary>
        ''' Same storage as mudtSiire_SET, holding the ブランド rows.
        ''' </summary>
        Public ReadOnly Property mudtmaker_SET As udtCODE_SET()
            Get
                Return mudtCODE_SET
            End Get
        End Property
        Public ReadOnly Property mintmaker_Max As Integer
            Get
                Return mintCODE_Max
            End Get
        End Property
    End Class

    Public Class Frm季節選択
        Inherits Frmコード選択
        Public Sub New()
            Me.Text = "季節選択"
        End Sub
        ''' <summary>
        ''' Same storage as mudtSiire_SET, holding the 季節 rows.
        ''' </summary>
        Public ReadOnly Property mudtKISETU_SET As udtCODE_SET()
            Get
                Return mudtCODE_SET
            End Get
        End Property
        Public ReadOnly Property mintKisetu_Max As Integer
            Get
                Return mintCODE_Max
            End Get
        End Property
    End Class

    Public Class Frm担当選択
        Inherits Frm選択
        Public Structure udtTanto_SET
            Dim lngCD As Long
            Dim strNm As String
            Dim blnSEL As Boolean
        End Structure
        ''' <summary>
        ''' As with 部門, the list shows mintTanto_Max rows of mudtTanto_SET. Here the code is a Long.
        ''' </summary>
        Public mudtTanto_SET() As udtTanto_SET
        Public mintTanto_Max As Integer

        Public Sub New()
            Me.Text = "担当者選択"
        End Sub
        Protected Overrides ReadOnly Property pintMax As Integer
            Get
                Return mintTanto_Max
            End Get
        End Property
        Protected Overrides ReadOnly Property pstrItem(ByVal r As Integer) As String
            Get
                Return mudtTanto_SET(r).lngCD & " " & mudtTanto_SET(r).strNm
            End Get
        End Property
        Protected Overrides Property pblnSEL(ByVal r As Integer) As Boolean
            Get
                Return mudtTanto_SET(r).blnSEL
            End Get
            Set(ByVal value As Boolean)
                mudtTanto_SET(r).blnSEL = value
            End Set
        End Property
    End Class

End Namespace
