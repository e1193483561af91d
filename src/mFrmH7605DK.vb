' Runs the 品番 sales detail report program. Load opens or adopts the database connection, hands it
' and the common object to every helper, copies the saved settings into globals, and reads the
' screen definition XML (writing defaults when the file is absent) into the item, checkbox, radio
' and header arrays. Shown passes those arrays to the gFrmプリント範囲 dialog, wires its events to the
' handlers here and shows it modally; when the dialog returns, this form closes. Function keys
' arrive in gFrmプリント範囲_Out, where Fncプリント実行処理 fills gdtbHINBAN and gdtbMain through the gFrm集計明細
' and gFrmモニター明細 dialogs before the rows go to the report form, a PDF or a CSV file. Parsing must
' finish before Shown copies the arrays, and SubRBox_CBox_Set must run before the folds read
' gintRbn3_Type.
Option Explicit On

Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports clsCommDB
Imports Frmプリント範囲.mFrmプリント範囲

Partial Public Class mFrmH7605DK
    Inherits Form


    ''' <summary>
    ''' Holds the screen definition as one comma-separated string per field. XmlSerializer writes
    ''' and reads it by field name, so renaming a field changes its element name, and existing
    ''' definition files would then no longer fill that field. Element 0 of every string is a
    ''' placeholder that the parsers skip. Item strings follow the layout in the Japanese comment
    ''' inside subXML_NoFile and are read by sub各項目定義変換処理.
    ''' </summary>
    Structure XmlData
        Dim Xml名称 As String
        Dim Xmlタイトル As String
        Dim Xml店舗 As String

        Dim Xml年月 As String
        Dim Xml日付 As String
        Dim Xml大分類 As String
        Dim Xml分類 As String
        Dim Xml部門 As String
        Dim Xml仕入先 As String
        Dim Xmlメーカー As String
        Dim Xml商品 As String
        Dim Xml得意先 As String
        Dim Xml担当者 As String
        Dim Xmlクラス As String
        Dim Xml委託 As String
        Dim Xmlレポート As String
        Dim Xmlレジ As String
        Dim Xml品番 As String
        Dim Xmlカラー As String
        Dim Xmlサイズ As String
        Dim Xml季節 As String

        Dim Xml年月日 As String
        Dim Xml年月日２ As String
        Dim Xml年月日３ As String
        Dim Xml年月日４ As String
        Dim Xml年月日５ As String
        Dim Xml店舗１ As String
        Dim Xmlテンダー As String
        Dim Xmlカラー名称 As String
        Dim Xmlサイズ名称 As String

        ''' <summary>
        ''' Checkbox and radio strings share one layout. Part 1 is the group flag, part 2 the group
        ''' caption, and parts 3 to 6 the group location and size. Parts 7 to 38 hold eight blocks
        ''' of flag, X, Y and caption, one block per box. A string with fewer than 39 parts makes
        ''' the parser index past the array.
        ''' </summary>
        Dim Xmlチェック1 As String
        Dim Xmlチェック2 As String
        Dim Xmlチェック3 As String
        Dim Xmlラジオ1 As String
        Dim Xmlラジオ2 As String
        Dim Xmlラジオ3 As String
        ''' <summary>
        ''' Report header strings are split and parts 1 to 30 become mstrHeaderNm1 to
        ''' mstrHeaderNm30, so each string needs at least 31 comma-separated parts. That is why the
        ''' defaults carry long runs of empty fields.
        ''' </summary>
        Dim Xml帳票ヘッダーA As String
        Dim Xml帳票ヘッダーB As String
        Dim Xml帳票ヘッダーC As String
        Dim Xml帳票ヘッダーD As String
        ''' <summary>
        ''' When this holds more than blanks, Shown puts it in header slot 11, and subXml_to_項目Data
        ''' copies it unchanged to gstrPrinterNm.
        ''' </summary>
        Dim Xmlプリンター As String
    End Structure

    ''' <summary>
    ''' True only when Load opened the connection itself. FormClosed then closes it. A connection
    ''' that was already open before Load is left open.
    ''' </summary>
    Private mblnDBOpen As Boolean
    ''' <summary>
    ''' Relative path. subXml_画面定義_Read joins it to either the system directory or the startup path.
    ''' Shown also hands it unchanged to the dialog.
    ''' </summary>
    Private mstr画面定義_File As String = "\INI\H7605DK_品番売上明細.xml"
    ''' <summary>
    ''' Full path resolved by subXml_画面定義_Read. subXML_NoFile writes its defaults to the same path,
    ''' so the next start reads them back.
    ''' </summary>
    Friend Shared mstrXml画面定義_File As String
    ''' <summary>
    ''' Used for both reading and writing the definition file, so the Japanese captions round-trip
    ''' in one encoding.
    ''' </summary>
    Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
    Public mXml画面定義 As XmlData
    ''' <summary>
    ''' One serializer instance serves both the deserialization in subXml_画面定義_Read and the default
    ''' write in subXML_NoFile.
    ''' </summary>
    Dim serializer As New XmlSerializer(GetType(XmlData))

    ''' <summary>
    ''' Row count of gdtbMain after the last data build. Fncプリント実行処理 sets it to 0 first and to the
    ''' row count only at its final step, so a cancelled fetch leaves 0. The output keys F5 to F8
    ''' produce nothing while it is 0.
    ''' </summary>
    Private mdecRec_Cnt As Decimal = 0
    Private mdecRec_Cnt_M As Decimal = 0
    Private mdecRec_Cnt_T As Decimal = 0

    Private mTxtBox As NnsTextBox.NnsTextBox

    Private mintTag As Integer
    ''' <summary>
    ''' Raw command line from Command(). subXml_to_項目Data splits it on commas into
    ''' gudtCommandData(1) to (5).
    ''' </summary>
    Private mstrCommand As String

    ''' <summary>
    ''' Index of the last field reported by the Got event, so repeated focus on the same field is
    ''' ignored. Load sets it to 105, so a first focus landing on 105 does nothing until another
    ''' field has been focused in between.
    ''' </summary>
    Private mintBakGot_e As Integer

    Private mblnTenpoFree_Get As Boolean = False
    ''' <summary>
    ''' Set once the maker and season selection lists have been loaded in the Got handler, so later
    ''' visits to those fields do not load the lists again.
    ''' </summary>
    Private mblnMakerFree_Get As Boolean = False
    Private mblnkisetFree_Get As Boolean = False

    ''' <summary>
    ''' Program entry. Application.Run shows this form and keeps the message loop alive until the
    ''' form closes.
    ''' </summary>
    <STAThread()> _
    Shared Sub Main()

        Application.Run(New mFrmH7605DK)
    End Sub

    ''' <summary>
    ''' Copies the operator number, its level and the last CSV folder back into gobjCommDB.Xml初期設定
    ''' before psb共通終了, so that call sees values changed during the session. F1 updates glngIni担当者,
    ''' and a finished CSV write updates gstrIniCSV_WRITE_PATHLast. Format pads the operator, for
    ''' example 42 becomes "00042". Afterwards every shared helper and form reference is set to
    ''' Nothing.
    ''' </summary>
    Private Sub mFrmH7605DK_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        gobjCommDB.Xml初期設定.Xml担当者 = Format(glngIni担当者, "00000")
        gobjCommDB.Xml初期設定.Xml担当Level = Format(gintIni担当Level, "0")

        gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast = gstrIniCSV_WRITE_PATHLast

        gobjCommDB.psb共通終了()

        'データベースのクローズ
        If mblnDBOpen Then
            ' Closes the connection only if Load opened it. A connection adopted from outside is
            ' left for its owner.
            gobjCommDB.mcnnMate.Close()
        End If

        gobjCommDB = Nothing

        gobjTenpo = Nothing
        gobjDbnri = Nothing
        gobjBunri = Nothing
        gobjBumon = Nothing
        gobjTanto = Nothing
        gobjSiire = Nothing
        gobjMaker = Nothing
        gobjRegmf = Nothing
        gobjSystm = Nothing
        gobjClass = Nothing

        gFrmMs_Get = Nothing
        gFrm集計明細 = Nothing
        gFrmモニター明細 = Nothing

        gFrmプリント範囲 = Nothing

    End Sub

    ''' <summary>
    ''' The order of steps matters. First comes the common start, then the database connection, then
    ''' the connection and common object are handed to each helper, and the settings are copied into
    ''' globals. The definition file is read next, then the system master, and finally the data
    ''' table schemas are defined. A failed common start or connection shows a message and ends the
    ''' whole process with End.
    ''' </summary>
    Private Sub mFrmH7605DK_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load

        gstrVER = "Ver " & Me.ProductVersion

        'ｱﾌﾟﾘｹｰｼｮﾝの概ねのﾊﾟｽ取得
        gstrAPL_PATH = System.Windows.Forms.Application.StartupPath

        'CommDBへ初期のvirt_systemディレクトリ（開発用）をセット
        gobjCommDB.mstrPATH = gstrAPL_PATH

        '共通開始
        If gobjCommDB.pfc共通開始() = False Then
            MsgBox("プログラム開始できませんでした。強制終了いたします。")
            End
        End If

        'データベースが閉じている時のみデータベースをオープン
        If mcnnMate.State = ConnectionState.Closed Then
            '----DBオープン共通処理
            If gobjCommDB.pfcDBOpen() = False Then
                MsgBox("データベースに接続できませんでした。強制終了いたします。")
                End
            End If
            mcnnMate = gobjCommDB.mcnnMate
            mblnDBOpen = True
        Else
            gobjCommDB.mcnnMate = mcnnMate
            mblnDBOpen = False
        End If


        '----cls担当者など、DBを使うクラスにcnnを設定
        gobjTenpo.mcnnMate = gobjCommDB.mcnnMate
        ' Every master helper and both fetch dialogs get the same connection object, so all
        ' queries of one run share one session.
        gobjDbnri.mcnnMate = gobjCommDB.mcnnMate
        gobjBunri.mcnnMate = gobjCommDB.mcnnMate
        gobjBumon.mcnnMate = gobjCommDB.mcnnMate
        gobjTanto.mcnnMate = gobjCommDB.mcnnMate
        gobjSiire.mcnnMate = gobjCommDB.mcnnMate
        gobjMaker.mcnnMate = gobjCommDB.mcnnMate
        gobjSyohn.mcnnMate = gobjCommDB.mcnnMate
        gobjKmf.mcnnMate = gobjCommDB.mcnnMate
        gobjClass.mcnnMate = gobjCommDB.mcnnMate

        gobjRegmf.mcnnMate = gobjCommDB.mcnnMate        'ok
        gobjSystm.mcnnMate = gobjCommDB.mcnnMate        'ok

        gFrmMs_Get.mcnnMate = gobjCommDB.mcnnMate

        '集計・モニターフォーム
        gFrm集計明細.gcnnMate = gobjCommDB.mcnnMate
        gFrmモニター明細.gcnnMate = gobjCommDB.mcnnMate

        gFrmプリント範囲.mcnnMate = gobjCommDB.mcnnMate

        ' The helpers also receive the common object, which gives them access to the same settings
        ' and message lookups used here.
        gobjTenpo.mobjcommDB = gobjCommDB
        gobjDbnri.mobjcommDB = gobjCommDB
        gobjBunri.mobjcommDB = gobjCommDB
        gobjBumon.mobjcommDB = gobjCommDB
        gobjTanto.mobjcommDB = gobjCommDB
        gobjSiire.mobjcommDB = gobjCommDB
        gobjMaker.mobjcommDB = gobjCommDB

        gobjRegmf.mobjcommDB = gobjCommDB       'ok
        gobjSystm.mobjcommDB = gobjCommDB       'ok

        gobjSyohn.mobjcommDB = gobjCommDB
        gobjKmf.mobjcommDB = gobjCommDB

        gobjClass.mobjcommDB = gobjCommDB

        gFrmプリント範囲.gobjCommDB = gobjCommDB

        'システム日付の取得
        gobjCommDB.pfcGetSysdate()
        ' The start date and time are taken once from the system date that pfcGetSysdate has just
        ' read.
        gintSTART_Date = gobjCommDB.mintSYSDATE
        gintSTART_Time = gobjCommDB.mintSYSDATE_Time

        '共通開始:statusbar初期値設定
        gintIni会社 = gobjCommDB.Xml初期設定.Xml会社
        gintIni店舗 = gobjCommDB.Xml初期設定.Xml店舗
        gstrIni名称 = gobjCommDB.Xml初期設定.Xml名称
        gintIni端末 = gobjCommDB.Xml初期設定.Xml端末
        gstrIni端末名称 = gobjCommDB.Xml初期設定.Xml端末名称
        glngIni担当者 = gobjCommDB.Xml初期設定.Xml担当者
        gintInt複数起動 = gobjCommDB.Xml初期設定.Xml複数起動
        gstrIniオラクル = gobjCommDB.Xml初期設定.Xmlオラクル
        gstrIniCSV_READ_PATH = gobjCommDB.Xml初期設定.XmlCSV_READ_PATH
        gstrIniCSV_READ_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_READ_PATHLast
        gintIniCSV_READ_Last = gobjCommDB.Xml初期設定.XmlCSV_READ_Last
        gstrIniCSV_WRITE_PATH = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATH
        gstrIniCSV_WRITE_PATHLast = gobjCommDB.Xml初期設定.XmlCSV_WRITE_PATHLast
        gintIniCSV_WRITE_Last = gobjCommDB.Xml初期設定.XmlCSV_WRITE_Last
        gstrIniEXCEL_PATH = gobjCommDB.Xml初期設定.XmlEXCEL_PATH
        gstrIniPDF_PATH = gobjCommDB.Xml初期設定.XmlPDF_PATH
        gstrIniLOG_PATH = gobjCommDB.Xml初期設定.XmlLOG_PATH
        gstrIniLOG = gobjCommDB.Xml初期設定.XmlLOG

        gintIni端末Level = gobjCommDB.Xml初期設定.Xml端末Level
        gintIni担当Level = gobjCommDB.Xml初期設定.Xml担当Level              'e担当者変更で使用
        gintIniメンテMode = gobjCommDB.Xml初期設定.XmlメンテMode            'e担当者変更で使用
        gblnIni実行chk = gobjCommDB.Xml初期設定.Xml実行チェック
        gintIniSuperPassWord = gobjCommDB.Xml初期設定.XmlSuperPassWord     'e担当者変更で使用
        gintIniPrintNo = gobjCommDB.Xml初期設定.XmlPrintNo
        gintIni検索 = gobjCommDB.Xml初期設定.Xml検索
        gintIni処理店舗 = gobjCommDB.Xml初期設定.Xml処理店舗
        gstrIniプリンター = gobjCommDB.Xml初期設定.Xmlプリンター
        gintIni週開始曜日 = gobjCommDB.Xml初期設定.Xml週開始曜日

        gintIniTotalPage = gobjCommDB.Xml初期設定.XmlTotalPage
        gintini下代表示 = gobjCommDB.Xml初期設定.Xml下代表示

        ' Must be set before subXml_画面定義_Read, because subXml_to_項目Data splits mstrCommand at its
        ' end.
        mstrCommand = Command()

        ' On a failed read this call closes the form, and the IsDisposed check right after it
        ' stops the rest of Load.
        Call subXml_画面定義_Read()
        ' An unreadable definition has closed the form.
        If Me.IsDisposed Then Exit Sub

        ' Reads the system master row for the company. Its start-of-period and closing-day values
        ' go to gint期首 and gint締日, which Fncプリント実行処理 gives to the date manager.
        gobjSystm.subシステム_Clear_All()
        gobjSystm.mudtSYSTM(0).mintKAISYA = gintIni会社
        gobjSystm.fncシステム_get()

        gint期首 = gobjSystm.mudtSYSTM(0).mintHAJIME
        gint締日 = gobjSystm.mudtSYSTM(0).mintSIME

        ' The three methods add columns to the shared tables. Adding a column name that already
        ' exists raises an exception, so each schema may be defined only once per table object.
        Call subBumonCDataTable_set()
        Call subMainDataTable_Set()
        Call subHINBANDataTable_set()
        gdtbBumonC.Clear()

        '----①金額集計くん品番部門コードセット
        gobjBumon.mintKaisya = gintIni会社
        ' Fills the just-defined and cleared gdtbBumonC with the second 部門 classification rows for
        ' the company.
        gobjBumon.Fnc部門区分２_Get(gdtbBumonC)

        mintBakGot_e = 105
    End Sub

    ''' <summary>
    ''' Runs after Load. It wires the dialog's events, hands over the parsed definition arrays, sets
    ''' up the header and function-key panels, applies the command-line preset and shows the dialog
    ''' modally. When ShowDialog returns, this form closes, which ends Application.Run in Main.
    ''' </summary>
    Private Sub FrmH7605DK_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Mono raises Shown even after Load closed the form.
        If Me.IsDisposed Then Exit Sub

        With gFrmプリント範囲


            ' The dialog raises these events for its own lifecycle, focus, text, radio, checkbox
            ' and key actions. The handlers below do the report-specific work, and gFrmプリント範囲_Out
            ' is the one that builds and outputs data.
            AddHandler .Frmプリント範囲_ShownGo, AddressOf gFrmプリント範囲_ShownGo
            AddHandler .Frmプリント範囲_Disp_New_Go, AddressOf gFrmプリント範囲_Disp_New_Go
            AddHandler .Frmプリント範囲_Out, AddressOf gFrmプリント範囲_Out
            AddHandler .Frmプリント範囲_TxtIn, AddressOf gFrmプリント範囲_TxtIn
            AddHandler .Frmプリント範囲_Lost, AddressOf gFrmプリント範囲_Lost
            AddHandler .Frmプリント範囲_Got, AddressOf gFrmプリント範囲_Got
            AddHandler .Frmプリント範囲_Txtchg, AddressOf gFrmプリント範囲_TxtChg
            AddHandler .Frmプリント範囲_Rbn1Chg, AddressOf gFrmプリント範囲_Rbn1Chg
            AddHandler .Frmプリント範囲_Rbn2Chg, AddressOf gFrmプリント範囲_Rbn2Chg
            AddHandler .Frmプリント範囲_Rbn3Chg, AddressOf gFrmプリント範囲_Rbn3Chg
            AddHandler .Frmプリント範囲_Chk1Chg, AddressOf gFrmプリント範囲_Chk1Chg
            AddHandler .Frmプリント範囲_Chk2chg, AddressOf gFrmプリント範囲_Chk2Chg
            AddHandler .Frmプリント範囲_Chk3chg, AddressOf gFrmプリント範囲_Chk3Chg

            ' Lets the dialog locate the same definition file this form read.
            .mstr画面定義_File = mstr画面定義_File

            ' Arrays are reference types, so each assignment after a ReDim replaces the newly
            ' sized array with the one held here. Both names then point at one array, and a change
            ' made through either one is seen by both.
            ReDim .gudtCommandData(UBound(gudtCommandData) + 1)
            .gudtCommandData = gudtCommandData

            ReDim .gudtチェックボックス項目Data(UBound(gudtチェックボックス項目Data) + 1)
            .gudtチェックボックス項目Data = gudtチェックボックス項目Data

            ReDim .gudtラジオボックス項目Data(UBound(gudtラジオボックス項目Data) + 1)
            .gudtラジオボックス項目Data = gudtラジオボックス項目Data

            ReDim .gudt項目Data(UBound(gudt項目Data) + 1)
            .gudt項目Data = gudt項目Data

            ' Memo1 of item 0 comes from the title definition string. RTrim removes its padding,
            ' and the result names the report, the CSV title and the default CSV and PDF file
            ' names.
            gHeaderTitle = RTrim(gudt項目Data(0).mstrMemo1)

            ' Header slots 0 to 8 get the title, program ID, version, and labelled store, terminal
            ' and operator numbers. Format "####0" prints 7 as "7".
            .CntHP.mcntHP_Init()
            .CntHP.mcntHP_NAME(0) = gHeaderTitle
            .CntHP.mcntHP_NAME(1) = gstrPGMID
            .CntHP.mcntHP_NAME(2) = gstrVER
            .CntHP.mcntHP_NAME(3) = "店舗番号:"
            .CntHP.mcntHP_NAME(4) = Format(gintIni店舗, "####0")
            .CntHP.mcntHP_NAME(5) = "端末番号:"
            .CntHP.mcntHP_NAME(6) = Format(gintIni端末, "####0")
            .CntHP.mcntHP_NAME(7) = "担当者:"
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "####0")

            If Len(Trim(mXml画面定義.Xmlプリンター)) > 0 Then
                .CntHP.mcntHP_NAME(11) = mXml画面定義.Xmlプリンター
            End If

            .CntHP.mcntHP_Disp()

            ' Each panel slot has an enable flag, a label, a button caption and two colours. Slots
            ' 13 and 17 carry labels with a trailing space ("F1 ", "F5 "), which keeps them apart
            ' from slots 1 and 5.
            .CntFP.mcntFP_Init()

            .CntFP.mcntFPintF_FUNC(0) = True
            .CntFP.mcntFPintF_FUNC(1) = True
            .CntFP.mcntFPstrL_NAME(1) = "F1"
            .CntFP.mcntFPstrB_NAME(1) = "終了"
            .CntFP.mcntFPcolBColor(1) = Color.LightCoral
            .CntFP.mcntFPcolFColor(1) = Color.Black


            .CntFP.mcntFPintF_FUNC(3) = False
            .CntFP.mcntFPstrL_NAME(3) = "F3"
            .CntFP.mcntFPstrB_NAME(3) = "中止"
            .CntFP.mcntFPcolBColor(3) = Color.LightPink
            .CntFP.mcntFPcolFColor(3) = Color.Red

            .CntFP.mcntFPintF_FUNC(5) = True
            .CntFP.mcntFPstrL_NAME(5) = "F5"
            .CntFP.mcntFPstrB_NAME(5) = "表示"
            .CntFP.mcntFPcolBColor(5) = gcolB表示
            .CntFP.mcntFPcolFColor(5) = gcolF表示

            .CntFP.mcntFPintF_FUNC(6) = True
            .CntFP.mcntFPstrL_NAME(6) = "F6"
            .CntFP.mcntFPstrB_NAME(6) = "即印字"
            .CntFP.mcntFPcolBColor(6) = gcolB即印字
            .CntFP.mcntFPcolFColor(6) = gcolF即印字

            .CntFP.mcntFPintF_FUNC(7) = True
            .CntFP.mcntFPstrL_NAME(7) = "F7"
            .CntFP.mcntFPstrB_NAME(7) = "ＰＤＦ"
            .CntFP.mcntFPcolBColor(7) = gcolBＰＤＦ
            .CntFP.mcntFPcolFColor(7) = gcolFＰＤＦ

            .CntFP.mcntFPintF_FUNC(8) = True
            .CntFP.mcntFPstrL_NAME(8) = "F8"
            .CntFP.mcntFPstrB_NAME(8) = "ＣＳＶ"
            .CntFP.mcntFPcolBColor(8) = gcolBＣＳＶ
            .CntFP.mcntFPcolFColor(8) = gcolFＣＳＶ

            .CntFP.mcntFPintF_FUNC(13) = False
            .CntFP.mcntFPstrL_NAME(13) = "F1 "
            .CntFP.mcntFPstrB_NAME(13) = "担当者"
            .CntFP.mcntFPcolBColor(13) = Color.LightGray
            .CntFP.mcntFPcolFColor(13) = Color.Black

            .CntFP.mcntFPintF_FUNC(17) = False
            .CntFP.mcntFPstrL_NAME(17) = "F5 "
            .CntFP.mcntFPstrB_NAME(17) = "設定"
            .CntFP.mcntFPcolBColor(17) = Color.LightGray
            .CntFP.mcntFPcolFColor(17) = Color.Black

            ' Copies the enable flags of slots 1 to 24 into the dialog's Fkey array. Slots 3, 13
            ' and 17 start disabled here.
            For i As Integer = 1 To 24
                .Fkey(i) = .CntFP.mcntFPintF_FUNC(i)
            Next

            .CntFP.cntsubFP_Disp(1)

            .mblnChk_Cancel = False
            .CntHP.mcntHP_NAME(8) = Format(glngIni担当者, "00000")
            .CntHP.mcntHP_Disp()

            .PblnRbn2_Date_Syori = False
            ' Forces on the eight keys this program handles, including the three copied as False
            ' above, before subFkey_Function applies the Fkey array.
            .Fkey(1) = True
            .Fkey(3) = True
            .Fkey(5) = True
            .Fkey(6) = True
            .Fkey(7) = True
            .Fkey(8) = True
            .Fkey(13) = True
            .Fkey(17) = True
            .subFkey_Function()
            ' Must run before ShowDialog so the command-line choice is already set when the dialog
            ' builds its controls.
            Call subCommand_処理()

            .ShowDialog()
            ' Mono ignores Close on a disabled form.
            Me.Enabled = True
            Me.Close()
        End With

    End Sub

    ''' <summary>
    ''' Presets radio group 2 from the first command argument, and only when that group's flag is 1.
    ''' An empty argument, a non-number, 0, or any value outside 1 to 6 selects option 6; 1 to 5
    ''' select that option. CInt rounds, so "2.6" selects option 3. With the default definition,
    ''' group 2 has flag 0, so the argument is not used.
    ''' </summary>
    Private Sub subCommand_処理()
        With gFrmプリント範囲.gudtラジオボックス項目Data(2)
            If .mintFlag = 1 Then
                ' Comparing a String to Nothing with = is also true for "". With no command line,
                ' Split yields one empty part, so this branch applies.
                If gudtCommandData(1).mstrConnand = Nothing Then
                    .mblnchkNm6_Chk = True
                Else
                    If IsNumeric(gudtCommandData(1).mstrConnand) = False Then
                        .mblnchkNm6_Chk = True
                    Else
                        If CInt(gudtCommandData(1).mstrConnand) = 0 Then
                            .mblnchkNm6_Chk = True
                        Else
                            Select Case CInt(gudtCommandData(1).mstrConnand)

                                Case 1
                                    .mblnchkNm1_Chk = True
                                Case 2
                                    .mblnchkNm2_Chk = True
                                Case 3
                                    .mblnchkNm3_Chk = True
                                Case 4
                                    .mblnchkNm4_Chk = True
                                Case 5
                                    .mblnchkNm5_Chk = True
                                Case 6
                                    .mblnchkNm6_Chk = True
                                Case Else
                                    .mblnchkNm6_Chk = True
                            End Select
                        End If
                    End If
                End If
            End If
        End With
    End Sub

    ''' <summary>
    ''' When gintSYS_TYPE is 1, the file is looked for in the system directory first and then under
    ''' the startup path; otherwise only the startup path is used. If neither place has it, defaults
    ''' are written to the startup-path location. The parse into the item arrays runs inside the
    ''' Try, so a malformed string shows message 90 and closes the form.
    ''' </summary>
    Private Sub subXml_画面定義_Read()

        Dim objStreamReader As StreamReader

        ' ファイル名を決定する。(実行ファイルのパス\XMLファイル.xml)

        With gobjCommDB
            If .gintSYS_TYPE = 1 Then
                mstrXml画面定義_File = .mstrSYSTEM_DIR & mstr画面定義_File
                If File.Exists(mstrXml画面定義_File) = False Then
                    mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
                End If
            Else
                mstrXml画面定義_File = gstrAPL_PATH & mstr画面定義_File
            End If

        End With
        '-----------パラメータファイルが存在しない時の対応
        If File.Exists(mstrXml画面定義_File) Then
            objStreamReader = New StreamReader(mstrXml画面定義_File, Shift_JIS)
            Try
                ' XMLファイルを読込み､逆シリアル化してオブジェクトXmlDataを得る｡
                mXml画面定義 = CType(serializer.Deserialize(objStreamReader), XmlData)
                'この時点でreaderはXMLファイルにアクセスしているので閉じる。
                objStreamReader.Close()
                Call subXml_to_項目Data()
            Catch ex As Exception
                With gobjCommDB
                    If .FncGET_MSG(90, 90) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                objStreamReader.Close()
                Me.Enabled = True
                Me.Close()
            End Try
        Else
            '***2011/08/18追加
            Call subXML_NoFile()
            Call subXml_to_項目Data()
        End If

    End Sub

    ''' <summary>
    ''' Builds the default definition and saves it, so the next start finds a file. Fields are split
    ''' on commas only, so the padding spaces in captions are kept until the parsers Trim them.
    ''' </summary>
    Private Sub subXML_NoFile()
        '項目○項目属性,○項目座標,○フラグ,キー,ＸＹ座標,変更時Index,TABSTOP,Home,入力Order,注釈表示,注釈用Data,明細表示,変更件数Col数,From:chackDATAか主キー,To,MULTI LINE,コピーフラグ,MEMO１,

        mXml画面定義.Xml名称 = "Dummy,Name           ,Flag,Key,PosX,PosY,Inde,Tabs,Home,Order,Note,NoteContents          ,ToTxtFlag,InitFrom,     InitTo       ,NnsMaxByte,CopyFlag,Memo1                                                      ,Meno2             ,"
        ' The title string's Memo1 field holds the report title that becomes gHeaderTitle. Its
        ' Home field 0999 is stored as mintHome 999 for item 0.
        mXml画面定義.Xmlタイトル = "Dummy,           ,0000,000,0000,0000,0000,0000,0999,00000,0000,                      ,000000000,0000000000000,0000000000000,0000000000,00000000,品番別売上明細                                    　   ,                  ,"
        ' Flag 0010 is parsed as 10, so item 1 (店舗) takes the selection-list path. Its range is 0
        ' to 99999 with a 5-byte input limit.
        mXml画面定義.Xml店舗 = "Dummy,店舗*:　　　　 ,0010,003,0220,0125,0001,0001,0003,00001,0000,店舗                  ,000000000,0000000000000,0000000099999,0000000005,00000001,店舗を設定してください。　０－９９９９９                   ,                  ,"

        mXml画面定義.Xml年月 = "Dummy,基準年月*:     ,0000,000,0220,0160,0000,0000,0900,00000,0002,年月                  ,000000001,0000000000000,0000000999999,0000000008,00000000,年月を設定してください。                                   ,                  ,"
        mXml画面定義.Xml日付 = "Dummy,売上日付*:     ,0001,001,0220,0175,0002,0001,0900,00000,0002,日付                  ,000000001,0000000000000,0000099999999,0000000010,00000000,適用日付を設定してください。                                   ,                  ,"
        mXml画面定義.Xml大分類 = "Dummy,大分類*:     ,0000,004,0220,0265,0000,0000,0007,00000,0000,大分類                ,000000001,0000000000000,0000000009999,0000000004,00000001,大分類を設定してください。　０－９９９９                   ,                  ,"
        mXml画面定義.Xml分類 = "Dummy,分類*:         ,0000,005,0220,0265,0000,0000,0006,00000,0000,分類                  ,000000001,0000000000000,0000000009999,0000000004,00000001,分類を設定してください。　０－９９９９                     ,                  ,"
        ' 部門 has flag 1 here, but Fnc部門範囲_変換 sets item 6's flag to 10 before each fetch, so the
        ' fetches always use the 部門 selection list.
        mXml画面定義.Xml部門 = "Dummy,部門１*:    　 ,0001,006,0220,0225,0003,0001,0005,00001,0000,部門                  ,000000001,0000000000000,0000000009999,0000000004,00000001,部門を設定してください。　０－９９９９                     ,                  ,"
        ' Item 7 is captioned 部門２ because Fnc部門範囲_変換 reads the txt仕入先 boxes as a second 部門 range.
        mXml画面定義.Xml仕入先 = "Dummy,部門２*:     ,0001,007,0220,0275,0004,0001,0005,00001,0000,仕入先                ,000000001,0000000000000,0000000000000,0000000004,00000001,部門を設定してください。　０－９９９９                ,                  ,"
        ' Flag 0010 routes メーカー to the selection-list copy. The range upper bound 999999999
        ' matches the full-range test in the fetch builders.
        mXml画面定義.Xmlメーカー = "Dummy,ブランド*: ,0010,008,0220,0325,0005,0001,0009,00001,0000,メーカー              ,000000001,0000000000000,0000999999999,0000000009,00000001,ブランドを設定してください。　０－９９９９９９９９９       ,                  ,"
        mXml画面定義.Xml商品 = "Dummy,商品*:         ,0000,010,0220,0415,0000,0000,0101,00001,0000,商品　　              ,000000001,0000000000000,9999999999999,0000000013,00000001,商品を設定してください。　０－９９９９９９９９９           ,                  ,"
        mXml画面定義.Xml得意先 = "Dummy,得意先*:     ,0000,012,0220,0554,0000,0000,0022,00001,0000,得意先　              ,000000001,0000000000000,0000000999999,0000000005,00000001,得意先を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xml担当者 = "Dummy,担当者*:   　,0000,011,0220,0234,0000,0000,0014,00001,0000,担当者　　            ,000000001,0000000000000,0000000099999,0000000005,00000001,担当者を設定してください。　０－９９９９９９９９９         ,                  ,"
        mXml画面定義.Xmlクラス = "Dummy,   端数切上 :,0000,000,0220,0455,0000,0000,0000,00001,0001,1=なし 2=10円単位 3=100円単位     ,000000000,0000000000001,0000000009999,0000000001,00000001,端数切上げを設定してください。　１，２，３     ,                  ,"
        mXml画面定義.Xml委託 = "Dummy,割引率％ : 　　,0000,000,0220,0430,0000,0000,0999,00001,0000,　　                  ,000000000,0000000000000,0000000000000,0000000005,00000000,割引率を設定してください。　             　　　,                  ,"
        mXml画面定義.Xmlレポート = "Dummy,売単価 : 　,0000,015,0220,0505,0000,0000,0000,00001,0000,レポート　            ,000000000,0000000000000,0000000009999,0000000007,00000001,売単価を設定してください。　０－９９９９  　　       ,                  ,"
        mXml画面定義.Xmlレジ = "Dummy,レジ番号 :     ,0000,020,0220,0430,0000,0000,0999,00001,0000,レジ番号　            ,000000001,0000000000000,0000000009999,0000000004,00000001,レジ番号を設定してください。　０－９９９９  　　      　　 ,                  ,"
        ' Item 16 keeps its range bounds as strings (blank to "zzzzzzzzzzzzzzz"), because
        ' sub各項目定義変換処理 treats index 16 as text. A numeric conversion of "zzz…" would fail.
        mXml画面定義.Xml品番 = "Dummy,品番*: 　　　　,0000,021,0220,0436,0000,0000,0030,00001,0000,品番番号　            ,000000001,           ,zzzzzzzzzzzzzzz,0000000015,00000001,品番を設定してください。　　　　　　　　　　　　     　　  ,                  ,"

        mXml画面定義.Xmlカラー = "Dummy,カラー*: 　　,0000,021,0220,0436,0000,0000,1308,00001,0000,カラー　　            ,000000001,0000000000000,0000000000999,0000000003,00000001,カラー番号を設定してください。　　　　　　　　　　　　     ,                  ,"
        mXml画面定義.Xmlサイズ = "Dummy,サイズ*: 　　,0000,021,0220,0486,0000,0000,1306,00001,0000,サイズ                ,000000001,0000000000000,0000000009999,0000000003,00000001,サイズ番号を設定してください。　　　　　　　　　　　　     ,                  ,"

        ' Season also uses flag 10, so both fetch builders pass the season selection list rather
        ' than a From–To range.
        mXml画面定義.Xml季節 = "Dummy,季節*: 　　　  ,0010,021,0220,0375,0006,0001,1303,00001,0000,シーズン              ,000000001,0000000000000,0000000009999,0000000004,00000001,季節番号を設定してください。　　　　　　　　　　　　   ,                  ,"

        mXml画面定義.Xml年月日 = "Dummy,  仕入期間*: ,0000,001,0220,0280,0000,0000,0900,00001,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,仕入対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日２ = "Dummy,売上期間*: ,0000,001,0220,0265,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,売上対象期間を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日３ = "Dummy,年月日３*: ,0000,001,0220,0486,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日４ = "Dummy,年月日４*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml年月日５ = "Dummy,年月日５*: ,0000,001,0220,0536,0000,0000,0900,00000,0002,年月日                ,000000001,0000000000000,0000099999999,0000000008,00000000,年月日を設定してください。                                 ,                  ,"
        mXml画面定義.Xml店舗１ = "Dummy,店舗ｸﾞﾙｰﾌﾟ : ,0000,000,0220,0130,0000,0000,0000,00001,0001,0=個店 1=ｸﾞﾙｰﾌﾟA 2=ｸﾞﾙｰﾌﾟB 3=ｸﾞﾙｰﾌﾟC 4=全店         ,000000000,0000000000000,0000000099999,0000000005,00000001,店舗グループを設定してください。　０－４                   ,                  ,"
        mXml画面定義.Xmlテンダー = "Dummy,テンダー*: ,0000,003,0220,0450,0000,0000,1307,00001,0000,テンダー              ,000000001,0000000000000,0000000000999,0000000003,00000000,テンダーを設定してください。　０－９９９                   ,                  ,"

        ' Items 25 and 26 are parsed like item 16, keeping " " and "zzzzzzzzzz" as string bounds.
        mXml画面定義.Xmlカラー名称 = "Dummy,カラー名称 :,0000,012,0270,0353,0000,0000,0000,00000,0000,                   ,000000000, ,zzzzzzzzzz,0000000010,00000001,カラー名称を設定してください。　                               ,                  ,"
        mXml画面定義.Xmlサイズ名称 = "Dummy,サイズ名称 :,0000,013,0270,0378,0000,0000,0000,00000,0000,                   ,000000000, ,zzzzzzzzzz,0000000010,00000001,サイズ名称を設定してください。　                               ,                  ,"

        ' Group 1 (印字対象) has flag 1 and three live boxes: 店別, 指定店計 and 全店計. Box 1 has flag 2, so
        ' it starts checked. These boxes become chk1_1 to chk1_3, which choose whether the folds
        ' write per-store, 99998 or 99999 rows.
        mXml画面定義.Xmlチェック1 = "Dummy,1,印字対象    ,220,520,590,062,2,150,024,店別    ,1,300,024,指定店計,1,450,024,全店計  ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6            ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック2 = "Dummy,0,０を印字する,220,500,590,062,1,152,024,数量０を印字する,0,388,024,店舗合計,0,588,024,box3    ,0,788,024,box4    ,0,588,024,box5    ,0,588,024,box6    ,0,588,014,box7,0,588,014,box8,"
        mXml画面定義.Xmlチェック3 = "Dummy,0,０を印字する,220,440,900,062,0,010,024,box1    ,1,110,024,box2    ,0,210,024,box3    ,1,310,024,box4    ,1,410,024,box5    ,1,510,024,box6    ,1,610,024,box7,1,710,024,box8,"

        ' Element 0 starts with a full-width space, which does not matter because parsers skip
        ' element 0. Groups 1 and 2 have flag 0, so SubRBox_CBox_Set leaves their types at 0.
        ' Group 3 has flag 1, and its first option (ブランド) is flagged 2, so it starts selected.
        mXml画面定義.Xmlラジオ1 = "　Dummy,0,対象累計　　,220,300,590,062,2,150,024,週　　　,1,300,024,月　　　,0,040,080,仕入数  ,0,040,105,仕入額  ,0,040,130,在庫数　,0,040,155,在庫額　        ,0,040,180,粗利益率,0,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ2 = "　Dummy,0,横軸項目    ,220,370,590,062,2,040,030,売上数  ,1,040,055,売上額  ,1,040,080,仕入数  ,1,040,105,仕入額  ,1,040,130,在庫数　,1,040,155,在庫額　        ,1,040,180,粗利益率,1,040,205,粗利益額,"
        mXml画面定義.Xmlラジオ3 = "　Dummy,1,出力指定    ,220,450,590,062,2,150,024,ブランド,1,300,024,部門　　,0,040,120,月　次  ,0,040,160,４半期  ,0,040,200,年　次  ,0,040,240,期間指定        ,0,588,014,box7,0,588,014,box8,"

        ' Sets A and B differ only in their first and sixth headers, which swap ブランド and 部門. This
        ' matches how gintRbn3_Type swaps SUB1 and SUB2 in the detail fold.
        mXml画面定義.Xml帳票ヘッダーA = "Dummy,ブランド,委,品番,ｶﾗｰ,ｻｲｽﾞ,部門,仕入日,売上日,季,売価,上代,下代,売数,在数,掛率,粗利率,,,,,,,,,,,,,,,,,,,,"
        mXml画面定義.Xml帳票ヘッダーB = "Dummy,部門,委,品番,ｶﾗｰ,ｻｲｽﾞ,ブランド,仕入日,売上日,季,売価,上代,下代,売数,在数,掛率,粗利率,,,,,,,,,,,,,,,,,,,,"
        ' Set C supplies the 店舗 and 店舗名称 headers placed before set A or B. Set D labels total rows
        ' and is not read by the CSV code here.
        mXml画面定義.Xml帳票ヘッダーC = "Dummy,店舗,店舗名称,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        mXml画面定義.Xml帳票ヘッダーD = "Dummy,ブランド計,部門計,店舗計,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,,"

        ' Empty, so Shown leaves header slot 11 alone and gstrPrinterNm becomes "".
        mXml画面定義.Xmlプリンター = ""

        Dim objStreamwrite As StreamWriter
        ' Append is False, so any file already at the path is overwritten.
        objStreamwrite = New StreamWriter(mstrXml画面定義_File, False, Shift_JIS)
        serializer.Serialize(objStreamwrite, mXml画面定義)
        objStreamwrite.Close()


    End Sub

    ''' <summary>
    ''' Maps each XmlData string to a fixed slot. Items go to gudt項目Data 0 to 28; the slot order
    ''' differs from the field order from 25 onward. Checkboxes and radios go to slots 1 to 3, and
    ''' headers to slots 1 to 4. The slot numbers are what the rest of the code uses, for example 6
    ''' for 部門, 8 for メーカー and 19 for 季節.
    ''' </summary>
    Private Sub subXml_to_項目Data()

        Dim strData() As String

        '初期起動時の項目
        gudt項目Data(0).mintHome = 14

        strData = Split(mXml画面定義.Xmlタイトル, ",")
        Call sub各項目定義変換処理(strData, 0)

        strData = Split(mXml画面定義.Xml店舗, ",")
        Call sub各項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml年月, ",")
        Call sub各項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml日付, ",")
        Call sub各項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml大分類, ",")
        Call sub各項目定義変換処理(strData, 4)

        strData = Split(mXml画面定義.Xml分類, ",")
        Call sub各項目定義変換処理(strData, 5)

        strData = Split(mXml画面定義.Xml部門, ",")
        Call sub各項目定義変換処理(strData, 6)

        strData = Split(mXml画面定義.Xml仕入先, ",")
        Call sub各項目定義変換処理(strData, 7)

        strData = Split(mXml画面定義.Xmlメーカー, ",")
        Call sub各項目定義変換処理(strData, 8)

        strData = Split(mXml画面定義.Xml商品, ",")
        Call sub各項目定義変換処理(strData, 9)

        strData = Split(mXml画面定義.Xml得意先, ",")
        Call sub各項目定義変換処理(strData, 10)

        strData = Split(mXml画面定義.Xml担当者, ",")
        Call sub各項目定義変換処理(strData, 11)

        strData = Split(mXml画面定義.Xmlクラス, ",")
        Call sub各項目定義変換処理(strData, 12)

        strData = Split(mXml画面定義.Xml委託, ",")
        Call sub各項目定義変換処理(strData, 13)

        strData = Split(mXml画面定義.Xmlレポート, ",")
        Call sub各項目定義変換処理(strData, 14)

        strData = Split(mXml画面定義.Xmlレジ, ",")
        Call sub各項目定義変換処理(strData, 15)


        strData = Split(mXml画面定義.Xml品番, ",")
        Call sub各項目定義変換処理(strData, 16)

        strData = Split(mXml画面定義.Xmlカラー, ",")
        Call sub各項目定義変換処理(strData, 17)

        strData = Split(mXml画面定義.Xmlサイズ, ",")
        Call sub各項目定義変換処理(strData, 18)

        strData = Split(mXml画面定義.Xml季節, ",")
        Call sub各項目定義変換処理(strData, 19)

        strData = Split(mXml画面定義.Xml年月日, ",")
        Call sub各項目定義変換処理(strData, 20)

        strData = Split(mXml画面定義.Xml年月日２, ",")
        Call sub各項目定義変換処理(strData, 21)

        strData = Split(mXml画面定義.Xml年月日３, ",")
        Call sub各項目定義変換処理(strData, 22)

        strData = Split(mXml画面定義.Xml年月日４, ",")
        Call sub各項目定義変換処理(strData, 23)

        strData = Split(mXml画面定義.Xml年月日５, ",")
        Call sub各項目定義変換処理(strData, 24)


        strData = Split(mXml画面定義.Xmlカラー名称, ",")
        Call sub各項目定義変換処理(strData, 25)

        strData = Split(mXml画面定義.Xmlサイズ名称, ",")
        Call sub各項目定義変換処理(strData, 26)

        strData = Split(mXml画面定義.Xml店舗１, ",")
        Call sub各項目定義変換処理(strData, 27)

        strData = Split(mXml画面定義.Xmlテンダー, ",")
        Call sub各項目定義変換処理(strData, 28)

        strData = Split(mXml画面定義.Xmlチェック1, ",")
        Call subチェックボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlチェック2, ",")
        Call subチェックボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlチェック3, ",")
        Call subチェックボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xmlラジオ1, ",")
        Call subラジオボックス定義変換処理(strData, 1)
        strData = Split(mXml画面定義.Xmlラジオ2, ",")
        Call subラジオボックス定義変換処理(strData, 2)
        strData = Split(mXml画面定義.Xmlラジオ3, ",")
        Call subラジオボックス定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーA, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 1)

        strData = Split(mXml画面定義.Xml帳票ヘッダーB, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 2)

        strData = Split(mXml画面定義.Xml帳票ヘッダーC, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 3)

        strData = Split(mXml画面定義.Xml帳票ヘッダーD, ",")
        Call sub帳票ヘッダー項目定義変換処理(strData, 4)

        gstrPrinterNm = mXml画面定義.Xmlプリンター

        ' Split on an empty command line gives one empty part, so gudtCommandData(1) becomes ""
        ' and subCommand_処理 then selects option 6.
        strData = Split(mstrCommand, ",")
        Call subＣｏｍｍａｎｄ項目定義変換処理(strData)

    End Sub

    ''' <summary>
    ''' Fills one checkbox group. Captions are Trimmed and numeric fields are converted implicitly.
    ''' Each box whose flag part equals 2 also gets its _Chk set, independently of the others, so
    ''' several boxes can start checked. Default group 1 has "2,1,1,0,…", so only box 1 starts
    ''' checked.
    ''' </summary>
    Private Sub subチェックボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtチェックボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = Trim(strData(10))
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = Trim(strData(14))

            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = Trim(strData(18))

            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = Trim(strData(22))

            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = Trim(strData(26))
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = Trim(strData(30))
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = Trim(strData(34))
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = Trim(strData(38))

            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            End If
            If CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            End If
            If CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            End If
            If CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            End If
            If CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            End If
            If CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            End If
            If CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            End If
            If CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With
    End Sub
    ''' <summary>
    ''' Same layout as the checkbox parser, but the ElseIf chain marks only the first option whose
    ''' flag is 2, so at most one radio starts selected. For default group 3, option 1 is selected.
    ''' </summary>
    Private Sub subラジオボックス定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudtラジオボックス項目Data(intI)
            .mintFlag = strData(1)
            .mstrGbxNm = strData(2)
            .mintLocationX = strData(3)
            .mintLocationY = strData(4)
            .mintSizeWidth = strData(5)
            .mintSizeHeight = strData(6)

            .mblnchkNm1Flag = strData(7)
            .mintchkNm1_X = strData(8)
            .mintchkNm1_Y = strData(9)
            .mstrchkNm1 = Trim(strData(10))
            .mblnchkNm2Flag = strData(11)
            .mintchkNm2_X = strData(12)
            .mintchkNm2_Y = strData(13)
            .mstrchkNm2 = Trim(strData(14))

            .mblnchkNm3Flag = strData(15)
            .mintchkNm3_X = strData(16)
            .mintchkNm3_Y = strData(17)
            .mstrchkNm3 = Trim(strData(18))

            .mblnchkNm4Flag = strData(19)
            .mintchkNm4_X = strData(20)
            .mintchkNm4_Y = strData(21)
            .mstrchkNm4 = Trim(strData(22))

            .mblnchkNm5Flag = strData(23)
            .mintchkNm5_X = strData(24)
            .mintchkNm5_Y = strData(25)
            .mstrchkNm5 = Trim(strData(26))
            .mblnchkNm6Flag = strData(27)
            .mintchkNm6_X = strData(28)
            .mintchkNm6_Y = strData(29)
            .mstrchkNm6 = Trim(strData(30))
            .mblnchkNm7Flag = strData(31)
            .mintchkNm7_X = strData(32)
            .mintchkNm7_Y = strData(33)
            .mstrchkNm7 = Trim(strData(34))
            .mblnchkNm8Flag = strData(35)
            .mintchkNm8_X = strData(36)
            .mintchkNm8_Y = strData(37)
            .mstrchkNm8 = Trim(strData(38))
            If CInt(strData(7)) = 2 Then
                .mblnchkNm1_Chk = True
            ElseIf CInt(strData(11)) = 2 Then
                .mblnchkNm2_Chk = True
            ElseIf CInt(strData(15)) = 2 Then
                .mblnchkNm3_Chk = True
            ElseIf CInt(strData(19)) = 2 Then
                .mblnchkNm4_Chk = True
            ElseIf CInt(strData(23)) = 2 Then
                .mblnchkNm5_Chk = True
            ElseIf CInt(strData(27)) = 2 Then
                .mblnchkNm6_Chk = True
            ElseIf CInt(strData(31)) = 2 Then
                .mblnchkNm7_Chk = True
            ElseIf CInt(strData(35)) = 2 Then
                .mblnchkNm8_Chk = True
            End If

        End With
    End Sub

    ''' <summary>
    ''' Converts one item string. Part 1 is the name (Trimmed), 2 the flag, 3 the key, 4 and 5 the
    ''' position, 6 the index, 7 the tab stop, 8 home, 9 order, 10 the note flag and 11 the note
    ''' text. Parts 13 and 14 are range bounds, 15 the byte limit, 16 the copy flag, and 17 and 18
    ''' the memos. Note text and memos are not trimmed.
    ''' </summary>
    Private Sub sub各項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)

        With gudt項目Data(intI)
            .mstrName = Trim(strData(1))
            .mintFlag = strData(2)
            .mintKey = strData(3)
            .mintPosX = strData(4)
            .mintPosY = strData(5)
            .mintIndex = strData(6)
            .mintTabStop = strData(7)
            .mintHome = strData(8)
            .mintOrder = strData(9)
            .mintNoteFlag = strData(10)
            .mstrNoteContents = strData(11)
            ' Part 12 is kept only when the flag is exactly 1; other flags force it to 0. For 店舗
            ' (flag 10) the result is 0, and for 部門 (flag 1, part 12 "000000001") it is 1. The
            ' range filters send a From–To pair only when this is 1, otherwise From..From.
            If .mintFlag = 1 Then
                .mintToTxtFlag = CInt(strData(12))
            Else
                .mintToTxtFlag = 0
            End If
            ' Indices 16, 25 and 26 hold text codes, so their bounds stay trimmed strings. All
            ' other items convert their bounds to numbers, for example "0000000099999" becomes
            ' 99999.
            Select Case intI
                Case 16, 25 To 26
                    .mstrInitFrom = Trim(strData(13))
                    .mstrInitTo = Trim(strData(14))
                Case Else
                    .mlngInitFrom = strData(13)
                    .mlngInitTo = strData(14)
            End Select
            .mintNnsMaxByte = strData(15)
            .mintCopyFlag = strData(16)

            .mstrMemo1 = strData(17)
            .mstrMemo2 = strData(18)


        End With

    End Sub

    ''' <summary>
    ''' Copies up to five comma-separated arguments into gudtCommandData(1) to (5), one slot higher
    ''' than the part index; parts beyond the fifth are ignored. "2,ABC" puts "2" in slot 1 and
    ''' "ABC" in slot 2.
    ''' </summary>
    Private Sub subＣｏｍｍａｎｄ項目定義変換処理(ByVal strData() As String)
        Dim i As Integer
        For i = 0 To strData.GetUpperBound(0)
            Select Case i
                Case 0
                    gudtCommandData(1).mstrConnand = strData(0)
                Case 1
                    gudtCommandData(2).mstrConnand = strData(1)
                Case 2
                    gudtCommandData(3).mstrConnand = strData(2)
                Case 3
                    gudtCommandData(4).mstrConnand = strData(3)
                Case 4
                    gudtCommandData(5).mstrConnand = strData(4)
            End Select

        Next

    End Sub

    ''' <summary>
    ''' Copies parts 1 to 30 into mstrHeaderNm1 to 30 without trimming, so the padding in a
    ''' definition header reaches the CSV header as written.
    ''' </summary>
    Private Sub sub帳票ヘッダー項目定義変換処理(ByVal strData() As String, ByVal intI As Integer)
        With gudt帳票ヘッダー項目Data(intI)
            .mstrHeaderNm1 = strData(1)
            .mstrHeaderNm2 = strData(2)
            .mstrHeaderNm3 = strData(3)
            .mstrHeaderNm4 = strData(4)
            .mstrHeaderNm5 = strData(5)
            .mstrHeaderNm6 = strData(6)
            .mstrHeaderNm7 = strData(7)
            .mstrHeaderNm8 = strData(8)
            .mstrHeaderNm9 = strData(9)
            .mstrHeaderNm10 = strData(10)
            .mstrHeaderNm11 = strData(11)
            .mstrHeaderNm12 = strData(12)
            .mstrHeaderNm13 = strData(13)
            .mstrHeaderNm14 = strData(14)
            .mstrHeaderNm15 = strData(15)
            .mstrHeaderNm16 = strData(16)
            .mstrHeaderNm17 = strData(17)
            .mstrHeaderNm18 = strData(18)
            .mstrHeaderNm19 = strData(19)
            .mstrHeaderNm20 = strData(20)
            .mstrHeaderNm21 = strData(21)
            .mstrHeaderNm22 = strData(22)
            .mstrHeaderNm23 = strData(23)
            .mstrHeaderNm24 = strData(24)
            .mstrHeaderNm25 = strData(25)
            .mstrHeaderNm26 = strData(26)
            .mstrHeaderNm27 = strData(27)
            .mstrHeaderNm28 = strData(28)
            .mstrHeaderNm29 = strData(29)
            .mstrHeaderNm30 = strData(30)
        End With
    End Sub

    ''' <summary>
    ''' Prepares gFrm集計明細 to find each item's first date. Groups are store (基本 3) then 基本 10, with
    ''' filters from sub集計明細_共通項目作成. The dialog runs modally. A cancel returns False, which stops
    ''' Fncプリント実行処理. Otherwise gudtOutTable_1 is folded into gdtbHINBAN.ESDATE by type 1.
    ''' </summary>
    Private Function Fncデーター取得_商品() As Boolean

        Fncデーター取得_商品 = True

        With gFrm集計明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True

            .gintTanaDate = 0

            Call sub集計明細_共通項目作成()

            .gPara基本(3).intGroup = 0
            .gPara基本(10).intGroup = 1

            .gPara取得(68).blnGetFlag = True
            .gPara明細(16).blnGetFlag = True
            .gPara明細(19).blnGetFlag = True
            .gPara明細(21).blnGetFlag = True
            .gPara明細(22).blnGetFlag = True

            '--------（販売分析）
            .ShowDialog()

            If .gblnCancel Then
                Fncデーター取得_商品 = False
                Exit Function
            End If
            Call subdtbData_To_dtbMain_Syori(1)

        End With

    End Function


    ''' <summary>
    ''' Prepares gFrm集計明細 for stock. It groups by 基本 3, 26, 32 and 33 and sets 基本 1 to gintDateE for
    ''' both bounds with its where flag off. Seven 取得 columns are requested: five with intTotal41 1
    ''' and two with −1. The result is folded into gdtbHINBAN.ZAIKO by summing TOT1_KOSU.
    ''' </summary>
    Private Function Fncデーター取得_在庫() As Boolean
        Fncデーター取得_在庫 = True

        With gFrm集計明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True


            .gintTanaDate = 0

            Call sub集計明細_共通項目作成()


            .gPara基本(3).intGroup = 0
            .gPara基本(26).intGroup = 1
            .gPara基本(32).intGroup = 2
            .gPara基本(33).intGroup = 3

            .gPara基本(1).blnWhereFlag = False
            .gPara基本(1).lngFrom = gintDateE
            .gPara基本(1).lngTo = gintDateE

            .gPara取得(41).blnGetFlag = True

            .gPara取得(1).blnGetFlag = True
            .gPara取得(1).intTotal41 = 1
            .gPara取得(7).blnGetFlag = True
            .gPara取得(7).intTotal41 = 1
            .gPara取得(8).blnGetFlag = True
            .gPara取得(8).intTotal41 = 1
            .gPara取得(9).blnGetFlag = True
            .gPara取得(9).intTotal41 = 1
            .gPara取得(10).blnGetFlag = True
            .gPara取得(10).intTotal41 = 1
            .gPara取得(11).blnGetFlag = True
            .gPara取得(11).intTotal41 = -1

            .gPara取得(12).blnGetFlag = True
            .gPara取得(12).intTotal41 = -1

            .gPara明細(1).blnGetFlag = True


            '--------（在庫チェック）

            .ShowDialog()

            If .gblnCancel Then
                Fncデーター取得_在庫 = False
                Exit Function
            End If

            Call subdtbData_To_dtbMain_Syori(2)

        End With

    End Function

    ''' <summary>
    ''' Prepares gFrmモニター明細 for detail rows on table 34, with detail on, totals off and sorting off.
    ''' A where range covers gintDateS to gintDateE, 17 gPara取得M columns are requested, and the 部門,
    ''' メーカー and 季節 filters come from subモニター明細_共通項目作成. The rows are folded into gdtbMain by type 3.
    ''' </summary>
    Private Function Fncデーター取得_明細() As Boolean
        Fncデーター取得_明細 = True
        With gFrmモニター明細
            .subPara_new()

            .gintBaraType = 0
            .gintTABLE = 34
            .gblnGeT明細 = True
            .gblnGet合計 = False
            .gblnFrmDisp = True
            .gblnSort = False

            Call subモニター明細_共通項目作成()

            .gPara基本(1).blnWhereFlag = True
            .gPara基本(1).lngFrom = gintDateS
            .gPara基本(1).lngTo = gintDateE

            .gPara取得M(2).blnGetFlag = True
            .gPara取得M(3).blnGetFlag = True
            .gPara取得M(5).blnGetFlag = True
            .gPara取得M(15).blnGetFlag = True
            .gPara取得M(16).blnGetFlag = True
            .gPara取得M(20).blnGetFlag = True
            .gPara取得M(23).blnGetFlag = True
            .gPara取得M(24).blnGetFlag = True
            .gPara取得M(26).blnGetFlag = True
            .gPara取得M(28).blnGetFlag = True
            .gPara取得M(30).blnGetFlag = True
            .gPara取得M(32).blnGetFlag = True
            .gPara取得M(34).blnGetFlag = True
            .gPara取得M(53).blnGetFlag = True
            .gPara取得M(56).blnGetFlag = True
            .gPara取得M(57).blnGetFlag = True
            .gPara取得M(58).blnGetFlag = True

            '--------（販売分析）
            .ShowDialog()


            If .gblnCancel Then
                Fncデーター取得_明細 = False
                Exit Function
            End If

            Call subdtbData_To_dtbMain_Syori(3)

        End With

    End Function

    ''' <summary>
    ''' Fetches for the single start date (type 1), the week range (2) or the month range (3) taken
    ''' from gobj日付管理; any other type leaves the dates that subPara_new set. The dialog is
    ''' minimised. Only the cancel result is returned, and the output remains in gFrm集計明細.
    ''' </summary>
    Private Function Fncデーター取得_客数(ByVal intType As Integer) As Boolean

        Fncデーター取得_客数 = True

        With gFrm集計明細
            .subPara_new()

            .gintDataTableNo = 1
            .gintBaraType = 0
            .gblnFrmDisp = True


            .gintTanaDate = 0


            .WindowState = FormWindowState.Minimized

            Call sub集計明細_共通項目作成()
            .gPara基本(3).intGroup = 0
            .gPara基本(1).blnWhereFlag = True

            Select Case intType
                Case 1
                    .gPara基本(1).lngFrom = gobj日付管理.mintStartDate
                    .gPara基本(1).lngTo = gobj日付管理.mintStartDate
                Case 2
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart週日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd週日付
                Case 3
                    .gPara基本(1).lngFrom = gobj日付管理.mintStart月日付
                    .gPara基本(1).lngTo = gobj日付管理.mintEnd月日付
            End Select

            .gPara取得(39).blnGetFlag = True
            .gPara明細(6).blnGetFlag = True


            '--------（販売分析）
            .ShowDialog()

            If .gblnCancel Then
                Fncデーター取得_客数 = False
                Exit Function
            End If

        End With

    End Function

    ''' <summary>
    ''' Runs when the dialog first shows. Both date boxes are set to today in yyyy/MM/dd form. The
    ''' 仕入先 combos and gdtbSiire are bound to the 部門 table, showing column NM, which matches item 7
    ''' serving as a second 部門 range.
    ''' </summary>
    Private Sub gFrmプリント範囲_ShownGo()
        With gFrmプリント範囲

            .txt日付From.Text = Format(Now, "yyyy/MM/dd")
            .txt日付To.Text = Format(Now, "yyyy/MM/dd")

            .gdtbSiire.Clear()
            .gdtbSiire = .gdtbBumon

            .cbo仕入先from.DataSource = .gdtbBumon
            .cbo仕入先from.DisplayMember = "NM"

            .cbo仕入先To.DataSource = .gdtbBumon
            .cbo仕入先To.DisplayMember = "NM"

        End With

    End Sub
    Private Sub gFrmプリント範囲_Disp_New_Go()
        With gFrmプリント範囲
            ' Loads the store selection list that FncTenpo_Check and the store list copies read
            ' later.
            .Sub店舗自由選択()
        End With

    End Sub

    Public Sub gFrmプリント範囲_TxtIn(ByVal e As Integer)

    End Sub

    Public Sub gFrmプリント範囲_TxtChg(ByVal e As Integer)
        With gFrmプリント範囲

        End With

    End Sub

    ''' <summary>
    ''' The dialog sets mblnChk_Cancel to skip a lost-focus check. It is cleared after every event,
    ''' so one cancel suppresses at most one check.
    ''' </summary>
    Public Sub gFrmプリント範囲_Lost(ByVal e As Integer)
        If gFrmプリント範囲 Is Nothing Then
            Exit Sub
        End If
        With gFrmプリント範囲
            If .mblnChk_Cancel Then

            Else
                Select Case e
                    Case 0

                End Select
            End If
            .mblnChk_Cancel = False
        End With
    End Sub

    Public Sub gFrmプリント範囲_Rbn1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

        End Select
    End Sub
    Public Sub gFrmプリント範囲_Rbn3Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6

            Case 7

            Case 8

        End Select

    End Sub

    Public Sub gFrmプリント範囲_Chk1Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6

            Case 7

            Case 8
        End Select

    End Sub
    Public Sub gFrmプリント範囲_Chk2Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6

            Case 7

            Case 8
        End Select
    End Sub
    Public Sub gFrmプリント範囲_Chk3Chg(ByVal e As Integer)
        Select Case e
            Case 1

            Case 2

            Case 3

            Case 4

            Case 5

            Case 6

            Case 7

            Case 8
        End Select
    End Sub

    ''' <summary>
    ''' Loads a selection list the first time its field gains focus: 104 for makers and 105 for
    ''' seasons. The Get flags keep later visits from loading again. A repeat of the last reported
    ''' index is ignored before either check.
    ''' </summary>
    Public Sub gFrmプリント範囲_Got(ByVal e As Integer)

        If mintBakGot_e = e Then

        Else
            mintBakGot_e = e
            With gFrmプリント範囲

                Select Case e

                    Case 104
                        If mblnMakerFree_Get = False Then
                            .Subメーカー自由選択()
                            mblnMakerFree_Get = True
                        End If

                    Case 105
                        If mblnkisetFree_Get = False Then
                            .Sub季節自由選択()
                            mblnkisetFree_Get = True
                        End If

                End Select
            End With
        End If

    End Sub

    ''' <summary>
    ''' Dispatches a function key from the dialog: 17 opens the settings form, 1 ends, 3 selects the
    ''' date box, 5 and 6 show or print the report, 7 writes a PDF and 8 writes a CSV. The progress
    ''' bar (area 6) and the message line (area 5) are cleared first, so no earlier message stays on
    ''' screen.
    ''' </summary>
    Private Sub gFrmプリント範囲_Out(ByVal e As Integer)
        Rem 処理区分:input,print,work
        Rem 処理Ｆワード:F1,F2,F3...

        Dim result As Integer
        ' One report form is created per key press and disposed after it has been shown once.
        Dim objRptPrint As New mFrmRptPrint()

        Dim objFrmSet As FrmH7605DK_設定
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)

            Select Case e

                Case 17

                    objFrmSet = New FrmH7605DK_設定
                    objFrmSet.ShowDialog()
                    objFrmSet.Dispose()

                    .CntFP.cntsubFP_Disp(1)


                Case 1      '終了処理
                    ' Copies the operator the dialog may have changed back to the global, which
                    ' FormClosed then stores in the settings.
                    glngIni担当者 = .glngIni担当者

                    .Close()
                    Me.Close()

                Case 3

                    .txt日付From.SelectAll()

                Case 5      '表示処理
                    ' Keys 5, 6 and 7 differ only in gintPrintType (1, 2 or 3), which the report
                    ' form reads. All three rebuild the data and open the report only when at
                    ' least one row came out.
                    If fnc実行条件チェック() Then

                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 1
                            objRptPrint.ShowDialog()
                            objRptPrint.Dispose()
                        End If
                    End If

                Case 6      '即印字処理
                    If fnc実行条件チェック() Then

                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then
                            gintPrintType = 2
                            objRptPrint.ShowDialog()
                            objRptPrint.Dispose()
                        End If
                    End If

                Case 7
                    If fnc実行条件チェック() Then

                        Call Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then

                            With gobjCommDB
                                ' Message 28 is shown while the PDF file dialog is open;
                                ' fncPDFFile_Out replaces it with its own result message.
                                If .FncGET_MSG(28, 28) Then
                                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                                End If
                            End With
                            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                            result = fncPDFFile_Out()
                            ' Status 0 means a file was chosen without cancelling. Only then does
                            ' the report form run with type 3 to produce the PDF.
                            If result = 0 Then
                                gintPrintType = 3
                                objRptPrint.ShowDialog()
                                objRptPrint.Dispose()
                            End If
                        Else
                            With gobjCommDB
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = ""
                            End With
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

                Case 8
                    If fnc実行条件チェック() Then

                        Fncプリント実行処理()

                        If mdecRec_Cnt > 0 Then
                            Call subＣＳＶ書出処理()
                        Else
                            .CntFP.mcntFPstrMsg = ""
                            .CntFP.cntsubFP_Disp(5)
                        End If
                    End If

            End Select
        End With
        e = 0
    End Sub
    ''' <summary>
    ''' Blocks output with message 17 in two cases: the dialog has an input error flagged
    ''' (mblnERR_On), or none of the three 印字対象 boxes is checked. Without one of those boxes the
    ''' folds would write no rows at all. Returns True when neither case holds.
    ''' </summary>
    Private Function fnc実行条件チェック() As Boolean
        fnc実行条件チェック = True

        With gFrmプリント範囲
            If .mblnERR_On Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

            If .chk1_1.Checked = False And .chk1_2.Checked = False And .chk1_3.Checked = False Then
                With gobjCommDB
                    If .FncGET_MSG(17, 17) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                .CntFP.cntsubFP_Disp(5)
                fnc実行条件チェック = False
                Exit Function
            End If

        End With

    End Function

    ''' <summary>
    ''' Resets every radio type to 0 and every checkbox flag to False. It then reads controls only
    ''' for groups whose flag is 1, so a disabled group keeps 0 or False. A radio type is the number
    ''' of the first checked option. With default flags, only gintRbn3_Type and the group 1 checkbox
    ''' flags can change; choosing 部門 gives gintRbn3_Type 2.
    ''' </summary>
    Private Sub SubRBox_CBox_Set()

        gintRbn1_Type = 0
        gintRbn2_Type = 0
        gintRbn3_Type = 0

        gblnChk1_Flag1 = False
        gblnChk1_Flag2 = False
        gblnChk1_Flag3 = False
        gblnChk1_Flag4 = False
        gblnChk1_Flag5 = False
        gblnChk1_Flag6 = False
        gblnChk1_Flag7 = False
        gblnChk1_Flag8 = False

        gblnChk2_Flag1 = False
        gblnChk2_Flag2 = False
        gblnChk2_Flag3 = False
        gblnChk2_Flag4 = False
        gblnChk2_Flag5 = False
        gblnChk2_Flag6 = False
        gblnChk2_Flag7 = False
        gblnChk2_Flag8 = False

        gblnChk3_Flag1 = False
        gblnChk3_Flag2 = False
        gblnChk3_Flag3 = False
        gblnChk3_Flag4 = False
        gblnChk3_Flag5 = False
        gblnChk3_Flag6 = False
        gblnChk3_Flag7 = False
        gblnChk3_Flag8 = False

        With gFrmプリント範囲


            If .gudtラジオボックス項目Data(1).mintFlag = 1 Then
                If .rbn1_1.Checked Then
                    gintRbn1_Type = 1

                ElseIf .rbn1_2.Checked Then
                    gintRbn1_Type = 2

                ElseIf .rbn1_3.Checked Then
                    gintRbn1_Type = 3

                ElseIf .rbn1_4.Checked Then
                    gintRbn1_Type = 4

                ElseIf .rbn1_5.Checked Then
                    gintRbn1_Type = 5
                ElseIf .rbn1_6.Checked Then
                    gintRbn1_Type = 6
                ElseIf .rbn1_7.Checked Then
                    gintRbn1_Type = 7
                ElseIf .rbn1_8.Checked Then
                    gintRbn1_Type = 8
                End If
            End If
            If .gudtラジオボックス項目Data(2).mintFlag = 1 Then

                If .rbn2_1.Checked Then
                    gintRbn2_Type = 1

                ElseIf .rbn2_2.Checked Then
                    gintRbn2_Type = 2

                ElseIf .rbn2_3.Checked Then
                    gintRbn2_Type = 3

                ElseIf .rbn2_4.Checked Then
                    gintRbn2_Type = 4

                ElseIf .rbn2_5.Checked Then
                    gintRbn2_Type = 5
                ElseIf .rbn2_6.Checked Then
                    gintRbn2_Type = 6
                ElseIf .rbn2_7.Checked Then
                    gintRbn2_Type = 7
                ElseIf .rbn2_8.Checked Then
                    gintRbn2_Type = 8
                End If
            End If

            If .gudtラジオボックス項目Data(3).mintFlag = 1 Then
                If .rbn3_1.Checked Then
                    gintRbn3_Type = 1

                ElseIf .rbn3_2.Checked Then
                    gintRbn3_Type = 2

                ElseIf .rbn3_3.Checked Then
                    gintRbn3_Type = 3

                ElseIf .rbn3_4.Checked Then
                    gintRbn3_Type = 4

                ElseIf .rbn3_5.Checked Then
                    gintRbn3_Type = 5
                ElseIf .rbn3_6.Checked Then
                    gintRbn3_Type = 6
                ElseIf .rbn3_7.Checked Then
                    gintRbn3_Type = 7
                ElseIf .rbn3_8.Checked Then
                    gintRbn3_Type = 8
                End If
            End If


            If .gudtチェックボックス項目Data(1).mintFlag = 1 Then
                If .chk1_1.Checked Then
                    gblnChk1_Flag1 = True
                End If

                If .chk1_2.Checked Then
                    gblnChk1_Flag2 = True
                End If

                If .chk1_3.Checked Then
                    gblnChk1_Flag3 = True
                End If

                If .chk1_4.Checked Then
                    gblnChk1_Flag4 = True
                End If

                If .chk1_5.Checked Then
                    gblnChk1_Flag5 = True
                End If
                If .chk1_6.Checked Then
                    gblnChk1_Flag6 = True
                End If
                If .chk1_7.Checked Then
                    gblnChk1_Flag7 = True
                End If
                If .chk1_8.Checked Then
                    gblnChk1_Flag8 = True
                End If
            End If


            If .gudtチェックボックス項目Data(2).mintFlag = 1 Then
                If .chk2_1.Checked Then
                    gblnChk2_Flag1 = True
                End If

                If .chk2_2.Checked Then
                    gblnChk2_Flag2 = True
                End If

                If .chk2_3.Checked Then
                    gblnChk2_Flag3 = True
                End If

                If .chk2_4.Checked Then
                    gblnChk2_Flag4 = True
                End If

                If .chk2_5.Checked Then
                    gblnChk2_Flag5 = True
                End If
                If .chk2_6.Checked Then
                    gblnChk2_Flag6 = True
                End If
                If .chk2_7.Checked Then
                    gblnChk2_Flag7 = True
                End If
                If .chk2_8.Checked Then
                    gblnChk2_Flag8 = True
                End If
            End If

            If .gudtチェックボックス項目Data(3).mintFlag = 1 Then
                If .chk3_1.Checked Then
                    gblnChk3_Flag1 = True
                End If

                If .chk3_2.Checked Then
                    gblnChk3_Flag2 = True
                End If

                If .chk3_3.Checked Then
                    gblnChk3_Flag3 = True
                End If

                If .chk3_4.Checked Then
                    gblnChk3_Flag4 = True
                End If

                If .chk3_5.Checked Then
                    gblnChk3_Flag5 = True
                End If
                If .chk3_6.Checked Then
                    gblnChk3_Flag6 = True
                End If
                If .chk3_7.Checked Then
                    gblnChk3_Flag7 = True
                End If
                If .chk3_8.Checked Then
                    gblnChk3_Flag8 = True
                End If

            End If

        End With
    End Sub


    ''' <summary>
    ''' Sets filters on the detail dialog for 部門 (item 6), メーカー (8) and 季節 (19). Flag 0 means no
    ''' filter. Flags 10 and 11 pass the code lists. Any other flag passes a range, unless From is 0
    ''' and To is at or above the full-range value. For example, 部門 0 to 9999 adds no filter, while
    ''' 10 to 20 adds one.
    ''' </summary>
    Private Sub subモニター明細_共通項目作成()

        With gFrmモニター明細

            If gudt項目Data(6).mintFlag = 0 Then

            Else
                If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then

                    Call sub部門_範囲_To_集計_M()

                Else
                    If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then

                    Else
                        .gPara基本(6).blnWhereFlag = True
                        '----出荷部門：namejanが部門のName
                        If gudt項目Data(6).mintToTxtFlag = 1 Then
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text
                        Else
                            .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                            .gPara基本(6).lngTo = gFrmプリント範囲.txt部門From.Text
                        End If
                    End If
                End If
            End If

            '----メーカー
            If gudt項目Data(8).mintFlag = 0 Then

            Else
                If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then

                    Call subメーカー_範囲_To_集計_M()

                Else
                    If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then

                    Else
                        .gPara基本(8).blnWhereFlag = True
                        If gudt項目Data(8).mintToTxtFlag = 1 Then
                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text
                        Else
                            .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                            .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーFrom.Text
                        End If
                    End If
                End If
            End If



            ' Season goes to 基本 30 here, with a full-range test at 9999. The 集計明細 builder uses 基本
            ' 29 with 999.
            If gudt項目Data(19).mintFlag = 0 Then

            Else
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then

                    Call sub季節_範囲_To_集計_M()

                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 9999 Then

                    Else
                        .gPara基本(30).blnWhereFlag = True

                        '----季節：codeが季節のCODE
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(30).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(30).lngTo = gFrmプリント範囲.txt季節To.Text
                        Else
                            .gPara基本(30).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(30).lngTo = gFrmプリント範囲.txt季節From.Text
                        End If
                    End If
                End If
            End If

        End With
    End Sub


    ''' <summary>
    ''' Copies the codes of selected stores into a dense list on the detail dialog, turns on store
    ''' filter 3 and sets the count. ReDim to -1 makes an empty array first. With codes 1, 2, 3 and
    ''' only 1 and 3 selected, the list becomes 1, 3 and the count 2.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計_M()
        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrmモニター明細

            intI = -1

            .gPara基本(3).blnWhereFlag = True

            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0

            .mblnTenpoFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(r).blnTSEL Then
                    intI = intI + 1
                    .mintTENPO_Free_MAX = intI + 1

                    ReDim Preserve .mudtTENPO_SET(intI)
                    .mudtTENPO_SET(intI) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(r).intCd

                End If

            Next

        End With
    End Sub
    ''' <summary>
    ''' The same dense copy for 部門, using blnBSEL and filter 6. Fnc部門範囲_変換 fills the source list
    ''' just before the fetches.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計_M()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrmモニター明細

            intI = -1

            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0

            .mblnBumonFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(r).blnBSEL Then
                    intI = intI + 1
                    .mintBUMON_Free_MAX = intI + 1

                    ReDim Preserve .mudtBUMON_SET(intI)
                    .mudtBUMON_SET(intI) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' The same dense copy for the 仕入先 list, using blnSEL and filter 7.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計_M()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrmモニター明細

            intI = -1

            .gPara基本(7).blnWhereFlag = True

            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0

            .mblnSiireFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintSIIRE_Free_MAX = intI + 1

                    ReDim Preserve .mudtSIIRE_SET(intI)
                    .mudtSIIRE_SET(intI) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' The same dense copy for makers into the detail dialog, using filter 8. The source list is
    ''' the one the Got handler loads on field 104.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計_M()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrmモニター明細

            intI = -1

            .gPara基本(8).blnWhereFlag = True

            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0

            .mblnMakerFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintMAKER_Free_MAX = intI + 1

                    ReDim Preserve .mudtMAKER_SET(intI)
                    .mudtMAKER_SET(intI) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' The same dense copy for seasons into the detail dialog, using filter 30 to match the range
    ''' path above.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計_M()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrmモニター明細

            intI = -1

            .gPara基本(30).blnWhereFlag = True

            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0

            .mblnKisetuFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintKISETU_Free_MAX = intI + 1

                    ReDim Preserve .mudtKISETU_SET(intI)
                    .mudtKISETU_SET(intI) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Writes gdtbMain as CSV after pfcCSV_Write_Main asks for a file. The title and default name
    ''' are gHeaderTitle with all half- and full-width spaces removed, for example "品番別 売上" becomes
    ''' "品番別売上", followed by "_", gstrPGMID and ".csv". The start folder is the last used one when
    ''' gintIniCSV_WRITE_Last is 1.
    ''' </summary>
    Private Sub subＣＳＶ書出処理()
        Dim intCSVStatus As Integer

        With gobjCommDB

            If .FncGET_MSG(26, 26) Then
                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
            End If
        End With

        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＣＳＶ書出し"
        If gintIniCSV_WRITE_Last = 1 Then
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATHLast
        Else
            gobjCommDB.mstrCSV_Write_Path = gstrIniCSV_WRITE_PATH
        End If
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".csv"
        '===================================================================
        'ファイルフィルター
        gobjCommDB.mstrCSV_Write_Filter = "CSVファイル(*.csv)|*.CSV"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".CSV"
        '===================================================================

        gobjCommDB.pfcCSV_Write_Main()

        intCSVStatus = gobjCommDB.mintCSV_Write_Status

        '-----------------------------------------------------------------------------
        ' 機能          :CSVファイル書出状態チェック
        ' 返り値        :なし
        ' 機能説明      : 
        '               : gobjCommDB.mintCSVstatus
        '                   0:キャンセルなし
        '                   1:キャンセル
        '                   2:ファイルは存在しません
        '-----------------------------------------------------------------------------
        Select Case intCSVStatus
            Case 0
                ' The head is written before the item lines; a failure in either stops the rest.
                ' Only a fully written file stores its folder as the last path.
                If (fncCSV_Write_Head()) Then
                    If (fncCSV_Write_Item()) Then
                        '書出完了
                        With gobjCommDB
                            If .FncGET_MSG(27, 27) Then
                                gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                            End If
                        End With
                        gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

                        '書き出し完了後、ディレクトリ情報を更新
                        gstrIniCSV_WRITE_PATHLast = gobjCommDB.mstrCSV_Write_Path
                    End If
                End If
            Case 1
                'キャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2
                'ファイルが存在しません
                With gobjCommDB
                    If .FncGET_MSG(23, 23) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                ' xxxは取得できませんでした
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select
    End Sub

    ''' <summary>
    ''' Writes the first line, the title and program ID in parentheses. This is the only write that
    ''' passes False; every later write passes True. It then writes the title rows, and the result
    ''' is True only if every write succeeded.
    ''' </summary>
    Private Function fncCSV_Write_Head() As Boolean
        Dim strMSG As String
        strMSG = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "(" & gstrPGMID & ")" & vbNewLine
        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, False, strMSG) = True Then
            If fncCSV_Write_Title() Then
                Return True
            Else
                Return False
            End If
        Else
            'データがありません
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With

            Return False
        End If


    End Function
    '-----------------------------------------------------------------------------
    ' 機能          :CSV書込タイトル作成
    ' 返り値        :なし
    ' 機能説明      : CSVタイトル項目
    '                 年月
    '
    '-----------------------------------------------------------------------------
    Private Function fncCSV_Write_Title() As Boolean
        ' Writes two lines. The first holds the date item's name with '*' turned into a space, so
        ' "売上日付*:" becomes "売上日付 :", followed by the From date text. The second is the column
        ' header. The second write runs only if the first succeeded, so the returned value
        ' reflects the last write attempted.
        Dim strMsg As String

        '-----------------------------------------------------------------------------
        strMsg = ""
        '===================================================================

        With gFrmプリント範囲

            strMsg = strMsg & Replace(.gudt項目Data(3).mstrName, "*", " ") & ","

            strMsg = strMsg & .txt日付From.Text & ","

        End With


        If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg) Then
            fncCSV_Write_Title = True
        Else
            'データがありません
            With gobjCommDB
                If .FncGET_MSG(20, 20) Then
                    MsgBox(.mstrMsg_1)
                End If
            End With
            fncCSV_Write_Title = False
        End If


        If fncCSV_Write_Title = True Then


            strMsg = ""

            ' The column header starts with 店舗 and 店舗名称 from set C, followed by set B when
            ' radio group 3 selects 部門 (type 2), else set A.
            With gudt帳票ヘッダー項目Data(3)


                strMsg = strMsg & .mstrHeaderNm1 & ","
                strMsg = strMsg & .mstrHeaderNm2 & ","

            End With

            With gudt帳票ヘッダー項目Data(If(gintRbn3_Type = 2, 2, 1))


                strMsg = strMsg & .mstrHeaderNm1 & ","
                ' mstrHeaderNm1 is written twice because SUB1 takes two columns, code and name.
                ' With set A or B the header has 19 columns, matching the 19 values a data line
                ' writes when the name column is present. Keep the two in step.
                strMsg = strMsg & .mstrHeaderNm1 & ","
                strMsg = strMsg & .mstrHeaderNm2 & ","
                strMsg = strMsg & .mstrHeaderNm3 & ","
                strMsg = strMsg & .mstrHeaderNm4 & ","
                strMsg = strMsg & .mstrHeaderNm5 & ","
                strMsg = strMsg & .mstrHeaderNm6 & ","
                strMsg = strMsg & .mstrHeaderNm7 & ","
                strMsg = strMsg & .mstrHeaderNm8 & ","
                strMsg = strMsg & .mstrHeaderNm9 & ","
                strMsg = strMsg & .mstrHeaderNm10 & ","
                strMsg = strMsg & .mstrHeaderNm11 & ","
                strMsg = strMsg & .mstrHeaderNm12 & ","
                strMsg = strMsg & .mstrHeaderNm13 & ","

                strMsg = strMsg & .mstrHeaderNm14 & ","
                strMsg = strMsg & .mstrHeaderNm15 & ","
                strMsg = strMsg & .mstrHeaderNm16 & ","

                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg) Then
                    fncCSV_Write_Title = True
                Else
                    'データがありません
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    fncCSV_Write_Title = False
                End If
            End With

        End If
    End Function


    '''''-----------------------------------------------------------------------------
    '''''' 機能          :CSV書込みデータの作成
    '''''' 返り値        :なし
    '''''' 機能説明      : CSV書込みデータの作成
    '''''' 備考          : 
    '''''-----------------------------------------------------------------------------
    Private Function fncCSV_Write_Item() As Boolean
        ' Writes one line per gdtbMain row in table order, which Fncプリント実行処理 has already sorted by
        ' the ten key columns. The first failed write shows message 20 and stops the loop with
        ' False.
        Dim intI As Integer
        Dim RowMain As DataRow
        Dim strMsg As String = ""
        fncCSV_Write_Item = True
        With gdtbMain

            For intI = 0 To .Rows.Count - 1
                RowMain = .Rows(intI)

                strMsg = fncCSV_Line作成(RowMain)

                If gobjCommDB.pfcCSV_Write_Item(gstrPGMID, True, strMsg) Then

                Else
                    'データがありません
                    With gobjCommDB
                        If .FncGET_MSG(20, 20) Then
                            MsgBox(.mstrMsg_1)
                        End If
                    End With
                    fncCSV_Write_Item = False
                    Exit For
                End If
            Next
        End With
    End Function

    ''' <summary>
    ''' One CSV line of a gdtbMain row, with the first date and stock from gdtbHINBAN. The report
    ''' prints the same values.
    ''' </summary>
    Friend Shared Function fncCSV_Line作成(ByVal RowMain As DataRow) As String
        Dim dec粗利額 As Decimal
        Dim Row As DataRow
        Dim strMsg As String
        Dim WorkKey(3) As Object

        ' gdtbHINBAN is keyed by store, 品番, color and size only, so every detail row of one item
        ' at one store gets the same first date and stock.
        WorkKey(0) = CInt(RowMain.Item("TENPO"))
        WorkKey(1) = CStr(RowMain.Item("HINBAN"))
        WorkKey(2) = CStr(RowMain.Item("COLOR"))
        WorkKey(3) = CStr(RowMain.Item("SSIZE"))
        Row = gdtbHINBAN.Rows.Find(WorkKey)
        If Row Is Nothing Then
            ' A detached new row carries the column defaults, so an item with no first-date or
            ' stock data prints 0 for both.
            Row = gdtbHINBAN.NewRow()
        End If

        strMsg = ""
        strMsg = strMsg & Format(CInt(RowMain.Item("TENPO")), "0") & ","

        ' 99998 and 99999 are the store codes the fold methods give to the 指定店計 and 全店計 rows; any
        ' other code is looked up as a real store name.
        Select Case CInt(RowMain.Item("TENPO"))


            Case 99998
                strMsg = strMsg & "指定店合計" & ","
            Case 99999
                strMsg = strMsg & "店舗合計" & ","
            Case Else
                strMsg = strMsg & gFnc店舗名称取得(CInt(RowMain.Item("TENPO"))) & ","
        End Select


        strMsg = strMsg & CInt(RowMain.Item("SUB1")) & ","
        ' Types 1 and 2 add the brand or 部門 name after the SUB1 code. With type 0 no name is
        ' written, and the line has one column fewer than the header.
        Select Case gintRbn3_Type

            Case 1
                strMsg = strMsg & gFncメーカー名称取得(CInt(RowMain.Item("SUB1"))) & ","

            Case 2
                strMsg = strMsg & gFnc部門名称取得(CInt(RowMain.Item("SUB1"))) & ","

        End Select
        strMsg = strMsg & CInt(RowMain.Item("ITAK")) & ","
        strMsg = strMsg & CStr(RowMain.Item("HINBAN")) & ","
        strMsg = strMsg & CStr(RowMain.Item("COLOR")) & ","
        strMsg = strMsg & CStr(RowMain.Item("SSIZE")) & ","
        strMsg = strMsg & CInt(RowMain.Item("SUB2")) & ","
        ' Column order follows header A/B: 仕入日 is ESDATE, 売上日 SDATE, 売価 URKEI, 上代 UKIN, 下代 DKIN,
        ' 売数 KOSU and 在数 ZAIKO. Amounts are rounded to whole numbers by Format "0".
        strMsg = strMsg & Format(CInt(Row.Item("ESDATE")), "0") & ","
        strMsg = strMsg & Format(CInt(RowMain.Item("SDATE")), "0") & ","
        strMsg = strMsg & CInt(RowMain.Item("KISETU")) & ","
        strMsg = strMsg & Format(CDec(RowMain.Item("URKEI")), "0") & ","
        strMsg = strMsg & Format(CDec(RowMain.Item("UKIN")), "0") & ","
        strMsg = strMsg & Format(CDec(RowMain.Item("DKIN")), "0") & ","
        strMsg = strMsg & Format(CDec(RowMain.Item("KOSU")), "0") & ","
        strMsg = strMsg & Format(CDec(Row.Item("ZAIKO")), "0") & ","
        ' 掛率 is DKIN divided by UKIN times 100, written to two decimals, and left blank when
        ' either is 0. DKIN 600 and UKIN 1000 give "60.00".
        If CDec(RowMain.Item("DKIN")) = 0 Or CDec(RowMain.Item("UKIN")) = 0 Then
            strMsg = strMsg & ","
        Else
            strMsg = strMsg & Format(CDec(RowMain.Item("DKIN")) / CDec(RowMain.Item("UKIN")) * 100, "0.00") & ","
        End If
        ' 粗利率 is (URKEI − DKEI) divided by URKEI times 100. It is blank when the profit or URKEI
        ' is 0. URKEI 5000 and DKEI 3000 give "40.00"; a loss prints with a minus sign.
        dec粗利額 = CDec(RowMain.Item("URKEI")) - CDec(RowMain.Item("DKEI"))
        If dec粗利額 = 0 Or CDec(RowMain.Item("URKEI")) = 0 Then
            strMsg = strMsg & ","
        Else
            strMsg = strMsg & Format(dec粗利額 / CDec(RowMain.Item("URKEI")) * 100, "0.00") & ","
        End If

        Return strMsg
    End Function

    ''' <summary>
    ''' Defines gdtbMain. Its primary key is all ten columns from TENPO to URKIN, so the same item
    ''' at one store stays on separate rows when its 区分, sales date or either unit price differs.
    ''' Only KOSU, DKEI, UKEI and URKEI accumulate across source rows with an equal key.
    ''' </summary>
    Private Sub subMainDataTable_Set()
        With gdtbMain
            .Clear()
            Dim dc(9) As DataColumn
            dc(0) = .Columns.Add("TENPO", GetType(Integer))
            .Columns("TENPO").DefaultValue = 0
            dc(1) = .Columns.Add("SUB1", GetType(Integer))
            .Columns("SUB1").DefaultValue = 0
            dc(2) = .Columns.Add("SUB2", GetType(Integer))
            .Columns("SUB2").DefaultValue = 0
            dc(3) = .Columns.Add("HINBAN", GetType(String))
            .Columns("HINBAN").DefaultValue = ""
            dc(4) = .Columns.Add("COLOR", GetType(String))
            .Columns("COLOR").DefaultValue = ""
            dc(5) = .Columns.Add("SSIZE", GetType(String))
            .Columns("SSIZE").DefaultValue = ""

            dc(6) = .Columns.Add("KUBN", GetType(Integer))
            .Columns("KUBN").DefaultValue = 0
            dc(7) = .Columns.Add("SDATE", GetType(Integer))
            .Columns("SDATE").DefaultValue = 0

            dc(8) = .Columns.Add("DKIN", GetType(Integer))
            .Columns("DKIN").DefaultValue = 0
            dc(9) = .Columns.Add("URKIN", GetType(Integer))
            .Columns("URKIN").DefaultValue = 0
            .PrimaryKey = dc
            .Columns.Add("BUMON", GetType(Integer))
            .Columns("BUMON").DefaultValue = 0
            .Columns.Add("MAKER", GetType(Integer))
            .Columns("MAKER").DefaultValue = 0
            .Columns.Add("ITAK", GetType(Integer))
            .Columns("ITAK").DefaultValue = 0
            .Columns.Add("KISETU", GetType(Integer))
            .Columns("KISETU").DefaultValue = 0

            .Columns.Add("URKEI", GetType(Decimal))
            .Columns("URKEI").DefaultValue = 0

            .Columns.Add("UKIN", GetType(Decimal))
            .Columns("UKIN").DefaultValue = 0

            .Columns.Add("UKEI", GetType(Decimal))
            .Columns("UKEI").DefaultValue = 0

            .Columns.Add("DKEI", GetType(Decimal))
            .Columns("DKEI").DefaultValue = 0

            .Columns.Add("KOSU", GetType(Decimal))
            .Columns("KOSU").DefaultValue = 0

        End With

    End Sub

    ''' <summary>
    ''' Defines gdtbHINBAN, keyed by store, 品番, color and size. It holds the smallest first date
    ''' seen and the summed stock for each key.
    ''' </summary>
    Private Sub subHINBANDataTable_set()

        With gdtbHINBAN
            .Clear()
            Dim dc(3) As DataColumn

            dc(0) = .Columns.Add("TENPO", GetType(Integer))
            .Columns("TENPO").DefaultValue = 0
            dc(1) = .Columns.Add("HINBAN", GetType(String))
            .Columns("HINBAN").DefaultValue = ""
            dc(2) = .Columns.Add("COLOR", GetType(String))
            .Columns("COLOR").DefaultValue = ""
            dc(3) = .Columns.Add("SSIZE", GetType(String))
            .Columns("SSIZE").DefaultValue = ""
            .PrimaryKey = dc

            .Columns.Add("ESDATE", GetType(Decimal))
            .Columns("ESDATE").DefaultValue = 0

            .Columns.Add("ZAIKO", GetType(Decimal))
            .Columns("ZAIKO").DefaultValue = 0

        End With

    End Sub

    ''' <summary>
    ''' Defines gdtbBumonC with BUMON as its single key and BKUBN2 as its value, which Load fills
    ''' from the 部門 master.
    ''' </summary>
    Private Sub subBumonCDataTable_set()

        With gdtbBumonC
            .Clear()


            Dim dc(0) As DataColumn

            dc(0) = .Columns.Add("BUMON", GetType(Integer))
            .Columns("BUMON").DefaultValue = 0

            .PrimaryKey = dc

            .Columns.Add("BKUBN2", GetType(Decimal))
            .Columns("BKUBN2").DefaultValue = 0

        End With

    End Sub

    ''' <summary>
    ''' Routes a fetch result to its fold: 1 first dates and 2 stock (both from gudtOutTable_1 into
    ''' gdtbHINBAN), and 3 detail rows from gdtbOutTableM into gdtbMain. Any other type does
    ''' nothing.
    ''' </summary>
    Private Sub subdtbData_To_dtbMain_Syori(ByVal intType As Integer)
        Dim r As Integer
        Dim intDataCount As Integer

        Select Case intType
            Case 1
                With gFrm集計明細

                    intDataCount = .gudtOutTable_1.Rows.Count()

                    For r = 0 To intDataCount - 1

                        Call subData_Syori_品番_ESDATE(.gudtOutTable_1.Rows(r))

                    Next
                End With
            Case 2
                With gFrm集計明細

                    intDataCount = .gudtOutTable_1.Rows.Count()

                    For r = 0 To intDataCount - 1

                        Call subData_Syori_品番_ZAIKO(.gudtOutTable_1.Rows(r))

                    Next
                End With

            Case 3
                With gFrmモニター明細

                    intDataCount = .gdtbOutTableM.Rows.Count

                    For r = 0 To intDataCount - 1

                        Call subData_Syori_明細(.gdtbOutTableM.Rows(r))

                    Next
                End With

        End Select

    End Sub

    ''' <summary>
    ''' Each source row can update up to three rows. The store's own row is updated when 店別 is
    ''' checked and the store is selected. Row 99998 is updated when 指定店計 is checked and the store
    ''' is selected. Row 99999 is updated when 全店計 is checked, whether the store is selected or not.
    ''' A new row takes the date, and an existing row keeps the smaller one: values 150 then 120
    ''' leave 120.
    ''' </summary>
    Private Sub subData_Syori_品番_ESDATE(ByVal dROW As DataRow)

        Dim WorkKey(3) As Object

        Dim row As DataRow

        Dim intTenpo As Integer
        Dim strHINBAN As String
        Dim strSsize As String
        Dim strColor As String
        Dim intESDATE As Integer
        intTenpo = dROW("GTENPO")
        strHINBAN = dROW("TENPOJAN_HINBAN")
        intESDATE = dROW("TENPOJAN_URKEI_S")
        strColor = dROW("TENPOJAN_COLOR")
        strSsize = dROW("TENPOJAN_SSIZE")

        If gblnItemTenpo Then
            If FncTenpo_Check(intTenpo) Then

                WorkKey(0) = intTenpo
                WorkKey(1) = strHINBAN
                WorkKey(2) = strColor
                WorkKey(3) = strSsize

                row = gdtbHINBAN.Rows.Find(WorkKey)

                If row Is Nothing Then
                    row = gdtbHINBAN.NewRow()
                    row("TENPO") = intTenpo
                    row("HINBAN") = strHINBAN
                    row("COLOR") = strColor
                    row("SSIZE") = strSsize
                    row("ESDATE") = intESDATE

                    gdtbHINBAN.Rows.Add(row)

                Else
                    If intESDATE < CInt(row.Item("ESDATE")) Then
                        row("ESDATE") = intESDATE
                    End If
                End If
            End If
        End If

        ' The 99998 row combines only selected stores, so it matches the stores printed
        ' individually.
        If gblnSiteiTenpo Then
            If FncTenpo_Check(intTenpo) Then
                WorkKey(0) = 99998
                WorkKey(1) = strHINBAN
                WorkKey(2) = strColor
                WorkKey(3) = strSsize

                row = gdtbHINBAN.Rows.Find(WorkKey)

                If row Is Nothing Then
                    row = gdtbHINBAN.NewRow()
                    row("TENPO") = 99998
                    row("HINBAN") = strHINBAN
                    row("COLOR") = strColor
                    row("SSIZE") = strSsize
                    row("ESDATE") = intESDATE

                    gdtbHINBAN.Rows.Add(row)

                Else
                    If intESDATE < CInt(row.Item("ESDATE")) Then
                        row("ESDATE") = intESDATE
                    End If
                End If
            End If
        End If

        ' 全店計 skips FncTenpo_Check, so it totals every store the fetch returned.
        If gblnAllTenpo Then


            WorkKey(0) = 99999
            WorkKey(1) = strHINBAN
            WorkKey(2) = strColor
            WorkKey(3) = strSsize

            row = gdtbHINBAN.Rows.Find(WorkKey)

            If row Is Nothing Then
                row = gdtbHINBAN.NewRow()
                row("TENPO") = 99999
                row("HINBAN") = strHINBAN
                row("COLOR") = strColor
                row("SSIZE") = strSsize
                row("ESDATE") = intESDATE

                gdtbHINBAN.Rows.Add(row)

            Else
                If intESDATE < CInt(row.Item("ESDATE")) Then
                    row("ESDATE") = intESDATE
                End If
            End If

        End If

    End Sub


    ''' <summary>
    ''' Uses the same three targets and conditions as the first-date fold, but adds stock instead of
    ''' keeping a minimum. Stock 3 at store 1 and 5 at store 2, both selected, gives 8 on the 99998
    ''' and 99999 rows.
    ''' </summary>
    Private Sub subData_Syori_品番_ZAIKO(ByVal dROW As DataRow)

        Dim WorkKey(3) As Object

        Dim row As DataRow

        Dim intTenpo As Integer
        Dim strHINBAN As String
        Dim strSsize As String
        Dim strColor As String
        Dim decZAIKO As Decimal
        intTenpo = dROW("GTENPO")
        strHINBAN = dROW("GHINBAN")
        decZAIKO = dROW("TOT1_KOSU")
        strColor = dROW("GCOLORNM")
        strSsize = dROW("GSIZENM")

        If gblnItemTenpo Then
            If FncTenpo_Check(intTenpo) Then

                WorkKey(0) = intTenpo
                WorkKey(1) = strHINBAN
                WorkKey(2) = strColor
                WorkKey(3) = strSsize

                row = gdtbHINBAN.Rows.Find(WorkKey)

                If row Is Nothing Then
                    row = gdtbHINBAN.NewRow()
                    row("TENPO") = intTenpo
                    row("HINBAN") = strHINBAN
                    row("COLOR") = strColor
                    row("SSIZE") = strSsize
                    row("ZAIKO") = decZAIKO

                    gdtbHINBAN.Rows.Add(row)

                Else

                    row("ZAIKO") = CDec(row.Item("ZAIKO")) + decZAIKO


                End If
            End If
        End If

        If gblnSiteiTenpo Then
            If FncTenpo_Check(intTenpo) Then
                WorkKey(0) = 99998
                WorkKey(1) = strHINBAN
                WorkKey(2) = strColor
                WorkKey(3) = strSsize

                row = gdtbHINBAN.Rows.Find(WorkKey)

                If row Is Nothing Then
                    row = gdtbHINBAN.NewRow()
                    row("TENPO") = 99998
                    row("HINBAN") = strHINBAN
                    row("COLOR") = strColor
                    row("SSIZE") = strSsize
                    row("ZAIKO") = decZAIKO

                    gdtbHINBAN.Rows.Add(row)

                Else

                    row("ZAIKO") = CDec(row.Item("ZAIKO")) + decZAIKO

                End If
            End If
        End If

        If gblnAllTenpo Then


            WorkKey(0) = 99999
            WorkKey(1) = strHINBAN
            WorkKey(2) = strColor
            WorkKey(3) = strSsize

            row = gdtbHINBAN.Rows.Find(WorkKey)

            If row Is Nothing Then
                row = gdtbHINBAN.NewRow()
                row("TENPO") = 99999
                row("HINBAN") = strHINBAN
                row("COLOR") = strColor
                row("SSIZE") = strSsize
                row("ZAIKO") = decZAIKO

                gdtbHINBAN.Rows.Add(row)

            Else

                row("ZAIKO") = CDec(row.Item("ZAIKO")) + decZAIKO

            End If
        End If

    End Sub
    ''' <summary>
    ''' Folds one detail row into gdtbMain under the same three target rules. gintRbn3_Type 1 puts
    ''' the maker in SUB1 and the 部門 in SUB2, 2 swaps them, and any other value leaves both 0. The
    ''' key includes SDATE and both unit prices, so only rows equal on all ten parts merge.
    ''' </summary>
    Private Sub subData_Syori_明細(ByVal dROW As DataRow)

        Dim WorkKey(9) As Object

        Dim row As DataRow

        Dim intTenpo As Integer
        Dim intBumon As Integer
        Dim intMaker As Integer
        Dim intSub1 As Integer
        Dim intSub2 As Integer
        Dim strHINBAN As String
        Dim strSsize As String
        Dim strColor As String
        Dim intKubn As Integer
        Dim intSDATE As Integer
        Dim decDKIN As Decimal
        Dim decURKIN As Decimal
        intTenpo = dROW("TENPO")
        intBumon = dROW("BUMON")
        intMaker = dROW("MAKER")
        Select Case gintRbn3_Type
            Case 1
                intSub1 = intMaker
                intSub2 = intBumon
            Case 2
                intSub1 = intBumon
                intSub2 = intMaker
        End Select
        strHINBAN = dROW("HINBAN")
        strColor = dROW("COLOR")
        strSsize = dROW("SSIZE")
        intKubn = dROW("KUBN")
        intSDATE = dROW("S_DATE")
        decDKIN = dROW("DKIN")
        decURKIN = dROW("URKIN")

        If gblnItemTenpo Then
            If FncTenpo_Check(intTenpo) Then

                WorkKey(0) = intTenpo
                WorkKey(1) = intSub1
                WorkKey(2) = intSub2
                WorkKey(3) = strHINBAN
                WorkKey(4) = strColor
                WorkKey(5) = strSsize
                WorkKey(6) = intKubn
                WorkKey(7) = intSDATE
                WorkKey(8) = decDKIN
                WorkKey(9) = decURKIN

                row = gdtbMain.Rows.Find(WorkKey)

                ' A new row takes UKIN, ITAK and KISETU from the first source row. It starts its
                ' four sums from the column defaults of 0 before it is added, so the update gives
                ' the first row's own values.
                If row Is Nothing Then
                    row = gdtbMain.NewRow()
                    row("TENPO") = intTenpo
                    row("SUB1") = intSub1
                    row("SUB2") = intSub2
                    row("HINBAN") = strHINBAN
                    row("COLOR") = strColor
                    row("SSIZE") = strSsize
                    row("KUBN") = intKubn
                    row("SDATE") = intSDATE
                    row("DKIN") = decDKIN
                    row("URKIN") = decURKIN
                    row("BUMON") = intBumon
                    row("MAKER") = intMaker
                    row("UKIN") = CDec(dROW("UKIN"))
                    row("ITAK") = CInt(dROW("ITAK"))
                    row("KISETU") = CInt(dROW("KISETU"))


                    Call subMain_Update_明細(row, dROW)

                    gdtbMain.Rows.Add(row)

                Else
                    Call subMain_Update_明細(row, dROW)
                End If
            End If
        End If


        If gblnSiteiTenpo Then
            If FncTenpo_Check(intTenpo) Then
                WorkKey(0) = 99998
                WorkKey(1) = intSub1
                WorkKey(2) = intSub2
                WorkKey(3) = strHINBAN
                WorkKey(4) = strColor
                WorkKey(5) = strSsize
                WorkKey(6) = intKubn
                WorkKey(7) = intSDATE
                WorkKey(8) = decDKIN
                WorkKey(9) = decURKIN

                row = gdtbMain.Rows.Find(WorkKey)

                If row Is Nothing Then
                    row = gdtbMain.NewRow()
                    row("TENPO") = 99998
                    row("SUB1") = intSub1
                    row("SUB2") = intSub2
                    row("HINBAN") = strHINBAN
                    row("COLOR") = strColor
                    row("SSIZE") = strSsize
                    row("KUBN") = intKubn
                    row("SDATE") = intSDATE
                    row("DKIN") = decDKIN
                    row("URKIN") = decURKIN
                    row("BUMON") = intBumon
                    row("MAKER") = intMaker
                    row("UKIN") = CDec(dROW("UKIN"))
                    row("ITAK") = CInt(dROW("ITAK"))
                    row("KISETU") = CInt(dROW("KISETU"))

                    Call subMain_Update_明細(row, dROW)

                    gdtbMain.Rows.Add(row)


                Else
                    Call subMain_Update_明細(row, dROW)
                End If
            End If
        End If

        If gblnAllTenpo Then


            WorkKey(0) = 99999
            WorkKey(1) = intSub1
            WorkKey(2) = intSub2
            WorkKey(3) = strHINBAN
            WorkKey(4) = strColor
            WorkKey(5) = strSsize
            WorkKey(6) = intKubn
            WorkKey(7) = intSDATE
            WorkKey(8) = decDKIN
            WorkKey(9) = decURKIN

            row = gdtbMain.Rows.Find(WorkKey)

            If row Is Nothing Then
                row = gdtbMain.NewRow()
                row("TENPO") = 99999
                row("SUB1") = intSub1
                row("SUB2") = intSub2
                row("HINBAN") = strHINBAN
                row("COLOR") = strColor
                row("SSIZE") = strSsize
                row("KUBN") = intKubn
                row("SDATE") = intSDATE
                row("DKIN") = decDKIN
                row("URKIN") = decURKIN
                row("BUMON") = intBumon
                row("MAKER") = intMaker
                row("UKIN") = CDec(dROW("UKIN"))
                row("ITAK") = CInt(dROW("ITAK"))
                row("KISETU") = CInt(dROW("KISETU"))

                Call subMain_Update_明細(row, dROW)

                gdtbMain.Rows.Add(row)

            Else
                Call subMain_Update_明細(row, dROW)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Adds the source row's quantity and three amounts to the target. This is the only way the
    ''' measure columns of gdtbMain grow.
    ''' </summary>
    Private Sub subMain_Update_明細(ByRef RowM As DataRow, ByVal dROW As DataRow)
        RowM("KOSU") = CDec(RowM("KOSU")) + CDec(dROW("KOSU"))
        RowM("DKEI") = CDec(RowM("DKEI")) + CDec(dROW("DKEI"))
        RowM("UKEI") = CDec(RowM("UKEI")) + CDec(dROW("UKEI"))
        RowM("URKEI") = CDec(RowM("URKEI")) + CDec(dROW("URKEI"))
    End Sub


    ''' <summary>
    ''' Returns the selection flag of the store whose code matches, or False when no entry matches.
    ''' If a code appears twice, the last entry decides.
    ''' </summary>
    Private Function FncTenpo_Check(ByVal intTenpo As Integer) As Boolean

        FncTenpo_Check = False

        With gFrmプリント範囲
            For r As Integer = 0 To .gFrm店舗選択.mintTenpo_Max - 1
                If .gFrm店舗選択.mudtTENPO_SET(r).intCd = intTenpo Then
                    FncTenpo_Check = .gFrm店舗選択.mudtTENPO_SET(r).blnTSEL
                End If
            Next

        End With


    End Function

    ''' <summary>
    ''' Runs the whole data build. It reads the options and dates, widens the 部門 ranges, fetches
    ''' first dates, stock and detail rows, sorts, and then counts. Each step runs only if the one
    ''' before returned True. Cancelling a fetch dialog stops the chain with mdecRec_Cnt at 0, so
    ''' nothing is output.
    ''' </summary>
    Private Function Fncプリント実行処理() As Boolean
        ' The progress bar has 7 steps (Pbar 0), and Pbar 1 advances as each step starts.
        Fncプリント実行処理 = True
        mdecRec_Cnt = 0

        Dim strOrder As String

        strOrder = " TENPO ,SUB1 ,SUB2 ,HINBAN ,COLOR ,SSIZE ,KUBN ,SDATE ,DKIN ,URKIN "


        '--------------------------------------------------------
        '------部門範囲　変換処理

        Dim outTable As DataTable


        Dim view As DataView
        Dim row As DataRowView



        With gFrmプリント範囲

            .CntFP.mcntFPintPbar(0) = 7
            .CntFP.mcntFPintPbar(1) = 1

            .CntFP.cntsubFP_Disp(6)


            With gobjCommDB
                If .FncGET_MSG(37, 37) Then
                    gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                End If
            End With
            gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            ' Must run before any fold, because the detail fold reads gintRbn3_Type to build SUB1
            ' and SUB2.
            Call SubRBox_CBox_Set()

            ' These three checkboxes decide which of the per-store, 99998 and 99999 rows every
            ' fold writes.
            gblnItemTenpo = .chk1_1.Checked
            gblnSiteiTenpo = .chk1_2.Checked
            gblnAllTenpo = .chk1_3.Checked

            ' Clears earlier results so a second run does not add onto the first.
            gdtbMain.Clear()
            gdtbSyohn.Clear()
            gdtbHINBAN.Clear()

            ' Removing the slashes turns a "yyyy/MM/dd" date into its eight-digit yyyyMMdd number,
            ' which the fetch date ranges use.
            gintDateS = Replace(gFrmプリント範囲.txt日付From.Text, "/", "")
            gintDateE = Replace(gFrmプリント範囲.txt日付To.Text, "/", "")
            gobj日付管理.mint週開始 = gintIni週開始曜日


            gobj日付管理.mint期首 = gint期首
            gobj日付管理.mint締日 = gint締日

            gobj日付管理.mintStartDate = Replace(.txt日付From.Text, "/", "")

            gobj日付管理.mintEndDate = Replace(.txt日付From.Text, "/", "")

            gobj日付管理.Fnc日付範囲取得()
            gobj日付管理.Fnc年月範囲取得()
        End With

        If Fncプリント実行処理 Then
            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 2
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
            End With
            ' Fills the 部門 selection list and sets item 6 to list mode before the fetches use it.
            Fncプリント実行処理 = Fnc部門範囲_変換()

        End If
        If Fncプリント実行処理 Then
            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 3
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
            End With
            Fncプリント実行処理 = Fncデーター取得_商品()
        End If

        If Fncプリント実行処理 Then
            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 4
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
            End With
            Fncプリント実行処理 = Fncデーター取得_在庫()
        End If

        If Fncプリント実行処理 Then
            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 5
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
            End With
            Fncプリント実行処理 = Fncデーター取得_明細()
        End If

        If Fncプリント実行処理 Then
            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 6
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
            End With

            ' Sorting through DefaultView changes only the view. The rows are imported into a
            ' schema clone in view order, and gdtbMain is then pointed at that clone. ImportRow
            ' copies the values, so clearing the old table first does not empty the new one.
            view = gdtbMain.DefaultView
            outTable = gdtbMain.Clone()
            view.Sort = strOrder

            For Each row In view
                outTable.ImportRow(row.Row)
            Next
            gdtbMain.Clear()
            gdtbMain = outTable

        End If

        If Fncプリント実行処理 Then
            With gFrmプリント範囲
                .CntFP.mcntFPintPbar(1) = 7
                .CntFP.cntsubFP_Disp(6)
                .CntFP.Refresh()
            End With
            ' A zero count shows message 15 and puts focus back on the store box, or on the date
            ' box when the store box is disabled. mdecRec_Cnt stays 0, so no output follows.
            mdecRec_Cnt = gdtbMain.Rows.Count()

            If mdecRec_Cnt = 0 Then
                With gobjCommDB
                    If .FncGET_MSG(15, 15) Then
                        MsgBox(.mstrMsg_1)
                    End If
                End With
                With gFrmプリント範囲
                    If .txt店舗From.Enabled Then
                        .txt店舗From.Focus()
                    Else
                        .txt日付From.Focus()
                    End If
                    .CntFP.mcntFPintPbar(1) = 0
                    .CntFP.cntsubFP_Disp(6)
                End With

            End If

        End If

        ' Runs on every path, including after a cancel, so the progress bar and message line are
        ' always cleared.
        With gFrmプリント範囲
            .CntFP.mcntFPintPbar(1) = 0
            .CntFP.cntsubFP_Disp(6)

            .CntFP.mcntFPstrMsg = ""
            .CntFP.cntsubFP_Disp(5)
            .CntFP.Refresh()
        End With


    End Function

    ''' <summary>
    ''' Sets item 6 to list mode (10) and marks each row of gdtbBumon as selected when its code lies
    ''' in either the 部門 range or the second range from the 仕入先 boxes. With ranges 10–20 and 50–50,
    ''' codes 5, 15 and 50 select 15 and 50. Returns True unless a conversion throws.
    ''' </summary>
    Private Function Fnc部門範囲_変換() As Boolean
        Fnc部門範囲_変換 = True

        gudt項目Data(6).mintFlag = 10
        Dim intTS As Integer
        Dim intTE As Integer
        Dim intSS As Integer
        Dim intSE As Integer
        Dim intMax As Integer
        Dim intI As Integer
        Dim intBumon As Integer
        Dim row As DataRow
        With gFrmプリント範囲
            intTS = gFrmプリント範囲.txt部門From.Text
            intTE = gFrmプリント範囲.txt部門To.Text

            intSS = gFrmプリント範囲.txt仕入先From.Text
            intSE = gFrmプリント範囲.txt仕入先To.Text

            intMax = gFrmプリント範囲.gdtbBumon.Rows.Count
            ' ReDim to intMax gives intMax + 1 slots. Only the first intMax are filled, and
            ' mintBumon_Max limits the list copies to those.
            ReDim gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intMax)
            gFrmプリント範囲.gFrm部門選択.mintBumon_Max = intMax

            For intI = 0 To intMax - 1
                row = gFrmプリント範囲.gdtbBumon.Rows(intI)
                intBumon = row("CD")
                gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).intCd = intBumon

                If (intBumon >= intTS And intBumon <= intTE) Or (intBumon >= intSS And intBumon <= intSE) Then
                    gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = True
                Else
                    gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(intI).blnBSEL = False
                End If
            Next

        End With
    End Function


    ''' <summary>
    ''' Sets filters on the 集計明細 dialog. Hint 4 is an Oracle optimizer index hint string. 部門 and
    ''' メーカー pass their lists for flags 10 and 11 and a From–To range for flag 1 (skipped when it
    ''' covers the full range); other flags add no filter. Season uses 基本 29 with the same rules as
    ''' the detail builder.
    ''' </summary>
    Private Sub sub集計明細_共通項目作成()

        With gFrm集計明細

            .gParaヒント(4).strHinto = " /*+ INDEX(urtzm urtzm_idx_1) */ "
            If gudt項目Data(6).mintFlag = 10 Or gudt項目Data(6).mintFlag = 11 Then
                Call sub部門_範囲_To_集計()
            ElseIf gudt項目Data(6).mintFlag = 1 Then

                If CLng(gFrmプリント範囲.txt部門From.Text) = 0 And CLng(gFrmプリント範囲.txt部門To.Text) >= 9999 Then

                Else
                    ' Unlike the detail builder, this range always uses From..To and does not
                    ' check ToTxtFlag.
                    .gPara基本(6).blnWhereFlag = True
                    .gPara基本(6).lngFrom = gFrmプリント範囲.txt部門From.Text
                    .gPara基本(6).lngTo = gFrmプリント範囲.txt部門To.Text

                End If

            End If

            If gudt項目Data(8).mintFlag = 10 Or gudt項目Data(8).mintFlag = 11 Then
                Call subメーカー_範囲_To_集計()
            ElseIf gudt項目Data(8).mintFlag = 1 Then
                If CLng(gFrmプリント範囲.txtメーカーFrom.Text) = 0 And CLng(gFrmプリント範囲.txtメーカーTo.Text) >= 999999999 Then

                Else
                    .gPara基本(8).blnWhereFlag = True
                    .gPara基本(8).lngFrom = gFrmプリント範囲.txtメーカーFrom.Text
                    .gPara基本(8).lngTo = gFrmプリント範囲.txtメーカーTo.Text
                End If
            End If
            If gudt項目Data(19).mintFlag = 0 Then

            Else
                If gudt項目Data(19).mintFlag = 10 Or gudt項目Data(19).mintFlag = 11 Then

                    Call sub季節_範囲_To_集計()

                Else
                    If CLng(gFrmプリント範囲.txt季節From.Text) = 0 And CLng(gFrmプリント範囲.txt季節To.Text) >= 999 Then

                    Else
                        .gPara基本(29).blnWhereFlag = True

                        '----季節：codeが季節のCODE
                        If gudt項目Data(19).mintToTxtFlag = 1 Then
                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節To.Text
                        Else
                            .gPara基本(29).lngFrom = gFrmプリント範囲.txt季節From.Text
                            .gPara基本(29).lngTo = gFrmプリント範囲.txt季節From.Text
                        End If
                    End If
                End If
            End If

        End With
    End Sub


    ''' <summary>
    ''' Copies selected store codes into the 集計明細 dialog's list the same way as the detail version,
    ''' turning on filter 3.
    ''' </summary>
    Private Sub sub店舗_範囲_To_集計()
        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm店舗選択.mintTenpo_Max

        With gFrm集計明細

            intI = -1

            .gPara基本(3).blnWhereFlag = True

            ReDim .mudtTENPO_SET(-1)
            .mintTENPO_Free_MAX = 0

            .mblnTenpoFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(r).blnTSEL Then
                    intI = intI + 1
                    .mintTENPO_Free_MAX = intI + 1

                    ReDim Preserve .mudtTENPO_SET(intI)
                    .mudtTENPO_SET(intI) = gFrmプリント範囲.gFrm店舗選択.mudtTENPO_SET(r).intCd

                End If

            Next

        End With
    End Sub
    ''' <summary>
    ''' Copies selected 部門 codes into the 集計明細 list and filter 6. Both fetches that run before the
    ''' detail fetch use this list.
    ''' </summary>
    Private Sub sub部門_範囲_To_集計()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm部門選択.mintBumon_Max

        With gFrm集計明細

            intI = -1

            .gPara基本(6).blnWhereFlag = True

            ReDim .mudtBUMON_SET(-1)
            .mintBUMON_Free_MAX = 0

            .mblnBumonFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(r).blnBSEL Then
                    intI = intI + 1
                    .mintBUMON_Free_MAX = intI + 1

                    ReDim Preserve .mudtBUMON_SET(intI)
                    .mudtBUMON_SET(intI) = gFrmプリント範囲.gFrm部門選択.mudtBUMON_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Copies selected 仕入先 codes into the 集計明細 list and filter 7.
    ''' </summary>
    Private Sub sub仕入先_範囲_To_集計()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm仕入選択.mintSiire_Max

        With gFrm集計明細

            intI = -1

            .gPara基本(7).blnWhereFlag = True

            ReDim .mudtSIIRE_SET(-1)
            .mintSIIRE_Free_MAX = 0

            .mblnSiireFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintSIIRE_Free_MAX = intI + 1

                    ReDim Preserve .mudtSIIRE_SET(intI)
                    .mudtSIIRE_SET(intI) = gFrmプリント範囲.gFrm仕入選択.mudtSiire_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Copies selected maker codes into the 集計明細 list and filter 8.
    ''' </summary>
    Private Sub subメーカー_範囲_To_集計()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrmメーカー選択.mintmaker_Max

        With gFrm集計明細

            intI = -1

            .gPara基本(8).blnWhereFlag = True

            ReDim .mudtMAKER_SET(-1)
            .mintMAKER_Free_MAX = 0

            .mblnMakerFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintMAKER_Free_MAX = intI + 1

                    ReDim Preserve .mudtMAKER_SET(intI)
                    .mudtMAKER_SET(intI) = gFrmプリント範囲.gFrmメーカー選択.mudtmaker_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Copies selected season codes into the 集計明細 list using filter 29, matching that builder's
    ''' range path.
    ''' </summary>
    Private Sub sub季節_範囲_To_集計()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm季節選択.mintKisetu_Max

        With gFrm集計明細

            intI = -1

            .gPara基本(29).blnWhereFlag = True

            ReDim .mudtKISETU_SET(-1)
            .mintKISETU_Free_MAX = 0

            .mblnKisetuFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintKISETU_Free_MAX = intI + 1

                    ReDim Preserve .mudtKISETU_SET(intI)
                    .mudtKISETU_SET(intI) = gFrmプリント範囲.gFrm季節選択.mudtKISETU_SET(r).intCd

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Copies selected operator codes (lngCD) into the 集計明細 list and filter 11.
    ''' </summary>
    Private Sub sub担当者_範囲_To_集計()

        Dim r As Integer
        Dim intI As Integer
        Dim intCount As Integer = gFrmプリント範囲.gFrm担当選択.mintTanto_Max

        With gFrm集計明細

            intI = -1

            .gPara基本(11).blnWhereFlag = True

            ReDim .mudtTanto_SET(-1)
            .mintTanto_Free_MAX = 0

            .mblnTantoFree = True

            For r = 0 To intCount - 1
                If gFrmプリント範囲.gFrm担当選択.mudtTanto_SET(r).blnSEL Then
                    intI = intI + 1
                    .mintTanto_Free_MAX = intI + 1

                    ReDim Preserve .mudtTanto_SET(intI)
                    .mudtTanto_SET(intI) = gFrmプリント範囲.gFrm担当選択.mudtTanto_SET(r).lngCD

                End If

            Next

        End With

    End Sub
    ''' <summary>
    ''' Reuses the common file dialog properties with a PDF filter, starting in gstrIniPDF_PATH; no
    ''' last-used folder is applied. The title and name follow the CSV rule with ".PDF". Each status
    ''' shows its own message: 29 written, 21 cancelled, 22 missing, 20 anything else. The status is
    ''' returned so the caller prints only on 0.
    ''' </summary>
    Private Function fncPDFFile_Out() As Integer

        Dim intCSVStatus As Integer

        gobjCommDB.mstrCSV_Write_Title = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "ＰＤＦ書出し"  'ＰＤＦ書出し

        gobjCommDB.mstrCSV_Write_Path = gstrIniPDF_PATH
        gobjCommDB.mstrCSV_Write_Name = Replace(Replace(gHeaderTitle, "　", ""), " ", "") & "_" & gstrPGMID & ".PDF"

        gobjCommDB.mstrCSV_Write_Filter = "PDFファイル(*.pdf)|*.PDF"
        gobjCommDB.mstrCSV_Write_Filter_Chk = ".PDF"

        gobjCommDB.pfcCSV_Write_Main()

        intCSVStatus = gobjCommDB.mintCSV_Write_Status

        '-----------------------------------------------------------------------------
        ' 機能          :PDFファイル書出状態チェック
        ' 返り値        :なし
        ' 機能説明      : 
        '               : gobjCommDB.mintCSVstatus
        '                   0:キャンセルなし
        '                   1:キャンセル
        '                   2:ファイルは存在しません
        '-----------------------------------------------------------------------------
        Select Case intCSVStatus
            Case 0
                '書出完了
                With gobjCommDB
                    If .FncGET_MSG(29, 29) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
            Case 1
                'キャンセル
                With gobjCommDB
                    If .FncGET_MSG(21, 21) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case 2
                'ファイルが存在しません
                With gobjCommDB
                    If .FncGET_MSG(22, 22) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)

            Case Else
                ' xxxは取得できませんでした
                With gobjCommDB
                    If .FncGET_MSG(20, 20) Then
                        gFrmプリント範囲.CntFP.mcntFPstrMsg = .mstrMsg_1
                    End If
                End With
                gFrmプリント範囲.CntFP.cntsubFP_Disp(5)
        End Select

        Return intCSVStatus

    End Function

End Class
