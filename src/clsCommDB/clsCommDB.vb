Namespace Global.clsCommDB

    ''' <summary>
    ''' The common settings, one element a field. All values are text; the readers convert them.
    ''' </summary>
    Public Structure XmlCommData
        Dim Xml会社 As String
        Dim Xml店舗 As String
        Dim Xml名称 As String
        Dim Xml端末 As String
        Dim Xml端末名称 As String
        Dim Xml担当者 As String
        Dim Xml担当Level As String
        Dim Xml端末Level As String
        Dim XmlメンテMode As String
        Dim Xml実行チェック As String
        Dim XmlSuperPassWord As String
        Dim Xml複数起動 As String
        Dim Xmlオラクル As String
        Dim XmlCSV_READ_PATH As String
        Dim XmlCSV_READ_PATHLast As String
        Dim XmlCSV_READ_Last As String
        Dim XmlCSV_WRITE_PATH As String
        Dim XmlCSV_WRITE_PATHLast As String
        Dim XmlCSV_WRITE_Last As String
        Dim XmlEXCEL_PATH As String
        Dim XmlPDF_PATH As String
        Dim XmlLOG_PATH As String
        Dim XmlLOG As String
        Dim XmlPrintNo As String
        Dim Xml検索 As String
        Dim Xml処理店舗 As String
        Dim Xmlプリンター As String
        Dim Xml週開始曜日 As String
        Dim XmlTotalPage As String
        Dim Xml下代表示 As String
        Dim XmlSYS_TYPE As String
        Dim XmlSYSTEM_DIR As String
    End Structure

    ''' <summary>
    ''' Common start and end, the database connection, the server clock, messages and the CSV/PDF
    ''' file choice and writer.
    ''' </summary>
    Public Class clsCommDB

        Public mstrPATH As String
        Public gintSYS_TYPE As Integer
        Public mstrSYSTEM_DIR As String
        Public Xml初期設定 As XmlCommData
        Public mcnnMate As NpgsqlConnection

        Public mintSYSDATE As Integer
        Public mintSYSDATE_Time As Integer
        Public mstrMsg_1 As String

        Public mstrCSV_Write_Title As String
        Public mstrCSV_Write_Path As String
        Public mstrCSV_Write_Name As String
        Public mstrCSV_Write_Filter As String
        Public mstrCSV_Write_Filter_Chk As String
        Public mstrCSV_Write_File_Name As String
        Public mintCSV_Write_Status As Integer

        Private mstr初期設定_File As String = "\INI\初期設定.xml"
        Private Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Private serializer As New XmlSerializer(GetType(XmlCommData))

        ''' <summary>
        ''' Reads the common settings. False when the file is missing or cannot be parsed.
        ''' </summary>
        Public Function pfc共通開始() As Boolean
            Try
                Using objReader As New StreamReader(mstrPATH & mstr初期設定_File, Shift_JIS)
                    Xml初期設定 = CType(serializer.Deserialize(objReader), XmlCommData)
                End Using
                gintSYS_TYPE = Val(Xml初期設定.XmlSYS_TYPE)
                mstrSYSTEM_DIR = Xml初期設定.XmlSYSTEM_DIR
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' Writes the common settings back.
        ''' </summary>
        Public Sub psb共通終了()
            Using objWriter As New StreamWriter(mstrPATH & mstr初期設定_File, False, Shift_JIS)
                serializer.Serialize(objWriter, Xml初期設定)
            End Using
        End Sub

        ''' <summary>
        ''' Opens mcnnMate from the connection string in the settings. False on failure.
        ''' </summary>
        Public Function pfcDBOpen() As Boolean
            Try
                mcnnMate = New NpgsqlConnection(Xml初期設定.Xmlオラクル)
                mcnnMate.Open()
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>
        ''' The server's date (yyyymmdd) and time (hhmmss).
        ''' </summary>
        Public Sub pfcGetSysdate()
            With gFncTable_Get(mcnnMate, "SELECT CAST(to_char(now(), 'YYYYMMDD') AS integer), CAST(to_char(now(), 'HH24MISS') AS integer)")
                mintSYSDATE = .Rows(0)(0)
                mintSYSDATE_Time = .Rows(0)(1)
            End With
        End Sub

        ''' <summary>
        ''' Puts the first message numbered intFrom to intTo into mstrMsg_1. False when there is none.
        ''' </summary>
        Public Function FncGET_MSG(ByVal intFrom As Integer, ByVal intTo As Integer) As Boolean
            With gFncTable_Get(mcnnMate, "SELECT msgnm FROM msg WHERE msgno BETWEEN @p0 AND @p1 ORDER BY msgno", intFrom, intTo)
                If .Rows.Count = 0 Then
                    Return False
                End If
                mstrMsg_1 = .Rows(0)(0)
            End With
            Return True
        End Function

        ''' <summary>
        ''' Asks for the output file. Status 0 chosen, 1 cancelled, 2 the folder does not exist, 9
        ''' error.
        ''' </summary>
        Public Sub pfcCSV_Write_Main()
            Try
                Using dlg As New SaveFileDialog
                    dlg.Title = mstrCSV_Write_Title
                    dlg.InitialDirectory = mstrCSV_Write_Path
                    dlg.FileName = mstrCSV_Write_Name
                    dlg.Filter = mstrCSV_Write_Filter
                    If dlg.ShowDialog() <> DialogResult.OK Then
                        mintCSV_Write_Status = 1
                        Exit Sub
                    End If
                    mstrCSV_Write_File_Name = dlg.FileName
                End Using
                If UCase(mstrCSV_Write_File_Name).EndsWith(UCase(mstrCSV_Write_Filter_Chk)) = False Then
                    mstrCSV_Write_File_Name = mstrCSV_Write_File_Name & mstrCSV_Write_Filter_Chk
                End If
                mstrCSV_Write_Path = Path.GetDirectoryName(mstrCSV_Write_File_Name)
                If Directory.Exists(mstrCSV_Write_Path) Then
                    mintCSV_Write_Status = 0
                Else
                    mintCSV_Write_Status = 2
                End If
            Catch ex As Exception
                mintCSV_Write_Status = 9
            End Try
        End Sub

        ''' <summary>
        ''' Writes one Shift_JIS line to the chosen file: False starts the file, True appends. False
        ''' when the write fails.
        ''' </summary>
        Public Function pfcCSV_Write_Item(ByVal strPGMID As String, ByVal blnAppend As Boolean, ByVal strText As String) As Boolean
            Try
                Using objWriter As New StreamWriter(mstrCSV_Write_File_Name, blnAppend, Shift_JIS)
                    objWriter.WriteLine(strText)
                End Using
                Return True
            Catch ex As Exception
                Return False
            End Try
        End Function

    End Class

End Namespace
