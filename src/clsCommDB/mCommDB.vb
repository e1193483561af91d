Namespace Global.clsCommDB

    ''' <summary>
    ''' One item of the screen definition: label, position, flags, initial range and prompt.
    ''' </summary>
    Public Structure udt項目Data
        Dim mstrName As String
        Dim mintFlag As Integer
        Dim mintKey As Integer
        Dim mintPosX As Integer
        Dim mintPosY As Integer
        Dim mintIndex As Integer
        Dim mintTabStop As Integer
        Dim mintHome As Integer
        Dim mintOrder As Integer
        Dim mintNoteFlag As Integer
        Dim mstrNoteContents As String
        Dim mintToTxtFlag As Integer
        Dim mstrInitFrom As String
        Dim mstrInitTo As String
        Dim mlngInitFrom As Long
        Dim mlngInitTo As Long
        Dim mintNnsMaxByte As Integer
        Dim mintCopyFlag As Integer
        Dim mstrMemo1 As String
        Dim mstrMemo2 As String
    End Structure

    ''' <summary>
    ''' One check box or radio group: the frame, then eight boxes with flag, position, caption and
    ''' starting state.
    ''' </summary>
    Public Structure udtボックス項目Data
        Dim mintFlag As Integer
        Dim mstrGbxNm As String
        Dim mintLocationX As Integer
        Dim mintLocationY As Integer
        Dim mintSizeWidth As Integer
        Dim mintSizeHeight As Integer
        Dim mblnchkNm1Flag As Boolean
        Dim mblnchkNm2Flag As Boolean
        Dim mblnchkNm3Flag As Boolean
        Dim mblnchkNm4Flag As Boolean
        Dim mblnchkNm5Flag As Boolean
        Dim mblnchkNm6Flag As Boolean
        Dim mblnchkNm7Flag As Boolean
        Dim mblnchkNm8Flag As Boolean
        Dim mintchkNm1_X As Integer
        Dim mintchkNm2_X As Integer
        Dim mintchkNm3_X As Integer
        Dim mintchkNm4_X As Integer
        Dim mintchkNm5_X As Integer
        Dim mintchkNm6_X As Integer
        Dim mintchkNm7_X As Integer
        Dim mintchkNm8_X As Integer
        Dim mintchkNm1_Y As Integer
        Dim mintchkNm2_Y As Integer
        Dim mintchkNm3_Y As Integer
        Dim mintchkNm4_Y As Integer
        Dim mintchkNm5_Y As Integer
        Dim mintchkNm6_Y As Integer
        Dim mintchkNm7_Y As Integer
        Dim mintchkNm8_Y As Integer
        Dim mstrchkNm1 As String
        Dim mstrchkNm2 As String
        Dim mstrchkNm3 As String
        Dim mstrchkNm4 As String
        Dim mstrchkNm5 As String
        Dim mstrchkNm6 As String
        Dim mstrchkNm7 As String
        Dim mstrchkNm8 As String
        Dim mblnchkNm1_Chk As Boolean
        Dim mblnchkNm2_Chk As Boolean
        Dim mblnchkNm3_Chk As Boolean
        Dim mblnchkNm4_Chk As Boolean
        Dim mblnchkNm5_Chk As Boolean
        Dim mblnchkNm6_Chk As Boolean
        Dim mblnchkNm7_Chk As Boolean
        Dim mblnchkNm8_Chk As Boolean
    End Structure

    ''' <summary>
    ''' One command-line field.
    ''' </summary>
    Public Structure udtCommandData
        Dim mstrConnand As String
    End Structure

    ''' <summary>
    ''' One report header set, 30 captions.
    ''' </summary>
    Public Structure udt帳票ヘッダー項目Data
        Dim mstrHeaderNm1 As String
        Dim mstrHeaderNm2 As String
        Dim mstrHeaderNm3 As String
        Dim mstrHeaderNm4 As String
        Dim mstrHeaderNm5 As String
        Dim mstrHeaderNm6 As String
        Dim mstrHeaderNm7 As String
        Dim mstrHeaderNm8 As String
        Dim mstrHeaderNm9 As String
        Dim mstrHeaderNm10 As String
        Dim mstrHeaderNm11 As String
        Dim mstrHeaderNm12 As String
        Dim mstrHeaderNm13 As String
        Dim mstrHeaderNm14 As String
        Dim mstrHeaderNm15 As String
        Dim mstrHeaderNm16 As String
        Dim mstrHeaderNm17 As String
        Dim mstrHeaderNm18 As String
        Dim mstrHeaderNm19 As String
        Dim mstrHeaderNm20 As String
        Dim mstrHeaderNm21 As String
        Dim mstrHeaderNm22 As String
        Dim mstrHeaderNm23 As String
        Dim mstrHeaderNm24 As String
        Dim mstrHeaderNm25 As String
        Dim mstrHeaderNm26 As String
        Dim mstrHeaderNm27 As String
        Dim mstrHeaderNm28 As String
        Dim mstrHeaderNm29 As String
        Dim mstrHeaderNm30 As String
    End Structure

    ''' <summary>
    ''' Globals shared by the report programs and the common parts.
    ''' </summary>
    Public Module mCommDB

        ''' <summary>
        ''' gFnc名称取得 runs its look-ups on gobjCommDB.mcnnMate, not on this module's mcnnMate.
        ''' </summary>
        Public gobjCommDB As New clsCommDB
        ''' <summary>
        ''' Created without a connection string, so it cannot open until one is given.
        ''' </summary>
        Public mcnnMate As New NpgsqlConnection

        ''' <summary>
        ''' Each master object has its own mcnnMate field, and its queries use that field. Each
        ''' field is Nothing until it is assigned.
        ''' </summary>
        Public gobjTenpo As New clsTenpo
        Public gobjDbnri As New clsDbnri
        Public gobjBunri As New clsBunri
        Public gobjBumon As New clsBumon
        Public gobjTanto As New clsTanto
        Public gobjSiire As New clsSiire
        Public gobjMaker As New clsMaker
        Public gobjRegmf As New clsRegmf
        Public gobjSystm As New clsSystm
        Public gobjClass As New clsClass
        Public gobjSyohn As New clsSyohn
        Public gobjKmf As New clsKmf

        ''' <summary>
        ''' One instance of each form is made for the whole run. The parameters of gFrm集計明細 and
        ''' gFrmモニター明細 persist between queries until subPara_new resets them.
        ''' </summary>
        Public gFrmMs_Get As New FrmMs_Get
        Public gFrm集計明細 As New Frm集計明細
        Public gFrmモニター明細 As New Frmモニター明細
        Public gobj日付管理 As New cls日付管理

        Public gstrVER As String
        Public gstrAPL_PATH As String
        Public gintSTART_Date As Integer
        Public gintSTART_Time As Integer

        ''' <summary>
        ''' gFnc部門名称取得 uses this as the company key.
        ''' </summary>
        Public gintIni会社 As Integer
        Public gintIni店舗 As Integer
        Public gstrIni名称 As String
        Public gintIni端末 As Integer
        Public gstrIni端末名称 As String
        Public glngIni担当者 As Long
        Public gintInt複数起動 As Integer
        Public gstrIniオラクル As String
        Public gstrIniCSV_READ_PATH As String
        Public gstrIniCSV_READ_PATHLast As String
        Public gintIniCSV_READ_Last As Integer
        Public gstrIniCSV_WRITE_PATH As String
        Public gstrIniCSV_WRITE_PATHLast As String
        Public gintIniCSV_WRITE_Last As Integer
        Public gstrIniEXCEL_PATH As String
        Public gstrIniPDF_PATH As String
        Public gstrIniLOG_PATH As String
        Public gstrIniLOG As String
        Public gintIni端末Level As Integer
        Public gintIni担当Level As Integer
        Public gintIniメンテMode As Integer
        Public gblnIni実行chk As Boolean
        Public gintIniSuperPassWord As Integer
        Public gintIniPrintNo As Integer
        Public gintIni検索 As Integer
        Public gintIni処理店舗 As Integer
        Public gstrIniプリンター As String
        Public gintIni週開始曜日 As Integer
        Public gintIniTotalPage As Integer
        Public gintini下代表示 As Integer

        Public gcolB表示 As Color = Color.LightSkyBlue
        Public gcolF表示 As Color = Color.Black
        Public gcolB即印字 As Color = Color.LightGreen
        Public gcolF即印字 As Color = Color.Black
        Public gcolBＰＤＦ As Color = Color.Khaki
        Public gcolFＰＤＦ As Color = Color.Black
        Public gcolBＣＳＶ As Color = Color.Plum
        Public gcolFＣＳＶ As Color = Color.Black

        ''' <summary>
        ''' VB array sizes give the upper index, so (28) holds 29 items, indexed 0 to 28.
        ''' </summary>
        Public gudt項目Data(28) As udt項目Data
        Public gudtチェックボックス項目Data(3) As udtボックス項目Data
        Public gudtラジオボックス項目Data(3) As udtボックス項目Data
        Public gudtCommandData(5) As udtCommandData
        Public gudt帳票ヘッダー項目Data(4) As udt帳票ヘッダー項目Data

        ''' <summary>
        ''' Runs one SELECT on the connection, binding the values as @p0, @p1 and so on.
        ''' </summary>
        Public Function gFncTable_Get(ByVal cnn As NpgsqlConnection, ByVal strSQL As String, ByVal ParamArray objPara() As Object) As DataTable
            ' The table is always new. A query with no rows returns it empty, never Nothing.
            gFncTable_Get = New DataTable
            Using cmd As New NpgsqlCommand(strSQL, cnn)
                ' With no values passed, UBound returns -1 and no parameter is bound. Names run
                ' "p0", "p1" and so on in argument order, so placeholders in the SQL must be
                ' numbered from @p0 in that same order. For example, FncGET_MSG binds intFrom as
                ' p0 and intTo as p1.
                For i As Integer = 0 To UBound(objPara)
                    cmd.Parameters.AddWithValue("p" & i, objPara(i))
                Next
                Using da As New NpgsqlDataAdapter(cmd)
                    ' There is no Catch, so a failed query throws to the caller.
                    da.Fill(gFncTable_Get)
                End Using
            End Using
        End Function

        ''' <summary>
        ''' The first column of the first row, or "" when there is none.
        ''' </summary>
        Private Function gFnc名称取得(ByVal strSQL As String, ByVal ParamArray objPara() As Object) As String
            ' The ParamArray array is passed on as a single array, so the caller's values keep
            ' their positions as p0, p1 and so on.
            With gFncTable_Get(gobjCommDB.mcnnMate, strSQL, objPara)
                If .Rows.Count = 0 Then
                    Return ""
                End If
                ' Only the first column of the first row is read, even when the query returns more
                ' rows.
                Return CStr(.Rows(0)(0))
            End With
        End Function

        Public Function gFnc店舗名称取得(ByVal intCd As Integer) As String
            Return gFnc名称取得("SELECT tenponm FROM tenpo WHERE tenpo = @p0", intCd)
        End Function

        Public Function gFncメーカー名称取得(ByVal intCd As Integer) As String
            Return gFnc名称取得("SELECT makernm FROM maker WHERE maker = @p0", intCd)
        End Function

        Public Function gFnc部門名称取得(ByVal intCd As Integer) As String
            ' Department codes are looked up per company. gintIni会社 is bound as p0 and the code as
            ' p1, matching the order of the placeholders.
            Return gFnc名称取得("SELECT bumonnm FROM bumon WHERE kaisya = @p0 AND bumon = @p1", gintIni会社, intCd)
        End Function

    End Module

End Namespace
