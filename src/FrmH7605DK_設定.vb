''' <summary>
''' F17 設定: picks the printer of this report and saves it as Xmlプリンター in the screen
''' definition file that Load read.
''' </summary>
Public Class FrmH7605DK_設定
    Inherits Form

    Private cboプリンター As New ComboBox With {.DropDownStyle = ComboBoxStyle.DropDownList, .Location = New Point(10, 10), .Width = 280}

    Public Sub New()
        Dim btnOK As New Button With {.Text = "OK", .Location = New Point(130, 45)}
        ' The Cancel button closes the dialog through its DialogResult when it is shown modally.
        ' OK has no DialogResult, so the dialog stays open until subOK closes it.
        Dim btnCancel As New Button With {.Text = "キャンセル", .Location = New Point(215, 45), .DialogResult = DialogResult.Cancel}
        Me.Text = "設定"
        Me.ClientSize = New Size(300, 80)
        Me.StartPosition = FormStartPosition.CenterParent
        Me.ShowInTaskbar = False
        Me.Controls.AddRange({cboプリンター, btnOK, btnCancel})
        Me.AcceptButton = btnOK
        Me.CancelButton = btnCancel
        AddHandler btnOK.Click, AddressOf subOK
        For Each strName As String In PrinterSettings.InstalledPrinters
            cboプリンター.Items.Add(strName)
        Next
        ' When the saved printer is not among the installed ones, nothing is preselected, and OK
        ' does nothing until a printer is picked.
        If cboプリンター.Items.Contains(gstrPrinterNm) Then
            cboプリンター.SelectedItem = gstrPrinterNm
        End If
    End Sub

    Private Sub subOK()
        Dim serializer As New XmlSerializer(GetType(mFrmH7605DK.XmlData))
        Dim Shift_JIS As System.Text.Encoding = System.Text.Encoding.GetEncoding("Shift_JIS")
        Dim udtXml As mFrmH7605DK.XmlData
        If cboプリンター.SelectedItem Is Nothing Then
            Exit Sub
        End If
        ' The whole definition file is read back and only Xmlプリンター is changed, so every other
        ' saved setting survives the rewrite. Both the read and the write use Shift_JIS.
        Using objReader As New StreamReader(mFrmH7605DK.mstrXml画面定義_File, Shift_JIS)
            udtXml = CType(serializer.Deserialize(objReader), mFrmH7605DK.XmlData)
        End Using
        udtXml.Xmlプリンター = cboプリンター.SelectedItem
        Using objWriter As New StreamWriter(mFrmH7605DK.mstrXml画面定義_File, False, Shift_JIS)
            serializer.Serialize(objWriter, udtXml)
        End Using
        ' The print-range header shows the printer in slot 11, so that slot takes the new name and
        ' the header is redrawn.
        gstrPrinterNm = udtXml.Xmlプリンター
        With gFrmプリント範囲.CntHP
            .mcntHP_NAME(11) = gstrPrinterNm
            .mcntHP_Disp()
        End With
        Me.Close()
    End Sub

End Class
