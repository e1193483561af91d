
''' <summary>
''' The report of gdtbMain. pfc頁作成 lays out every page once; the preview, the print and the
''' PDF draw those pages. gintPrintType 1 previews, 2 prints on gstrPrinterNm (else the default
''' printer), 3 writes the PDF to gobjCommDB.mstrCSV_Write_File_Name.
''' </summary>
Public Class mFrmRptPrint
    Inherits PrintPreviewDialog

    ''' <summary>
    ''' One text on a page, in points from the top left; blnRight aligns its right end at sngX.
    ''' </summary>
    Public Structure udt印字
        Dim sngX As Single
        Dim sngY As Single
        Dim strText As String
        Dim blnRight As Boolean
    End Structure

    Private Const mstrFont As String = "IPAGothic"
    Private Const mstrFontFile As String = "/usr/share/fonts/opentype/ipafont-gothic/ipag.ttf"
    Private Const msng行 As Single = 11
    Private Const msng下端 As Single = 560
    ' Left end of each line column: SUB1, its name, 委, 品番, ｶﾗｰ, ｻｲｽﾞ, SUB2, 仕入日, 売上日, 季,
    ' 売価, 上代, 下代, 売数, 在数, 掛率, 粗利率, and the right end of the last.
    Private msngCol() As Single = {20, 55, 135, 153, 223, 268, 303, 338, 388, 438, 460, 515, 565, 615, 655, 695, 733, 773}
    Private Const mintCol売価 As Integer = 10
    Private Const mintCol売数 As Integer = 13

    Private WithEvents mdoc As New PrintDocument
    Private mlst頁 As List(Of List(Of udt印字))
    Private mint頁 As Integer

    Public Shadows Function ShowDialog() As DialogResult
        mlst頁 = pfc頁作成()
        mdoc.DefaultPageSettings.Landscape = True
        mdoc.DocumentName = gHeaderTitle
        Select Case gintPrintType
            Case 1
                Me.Document = mdoc
                Me.Size = New Size(1000, 750)
                Return MyBase.ShowDialog()
            Case 2
                If Len(Trim(gstrPrinterNm)) > 0 Then
                    mdoc.PrinterSettings.PrinterName = gstrPrinterNm
                End If
                mdoc.Print()
            Case 3
                subPDF_Write(gobjCommDB.mstrCSV_Write_File_Name)
        End Select
        Return DialogResult.OK
    End Function

    ''' <summary>
    ''' Lays out the pages: a page a store, with the page heading, the store heading (set C), the
    ''' column headings (set B for 部門, else A), each line with the CSV's values, a subtotal of
    ''' 売数 and 売価 after each SUB1 (set D) and after the store. A line whose 売数 is 0 is left
    ''' out unless 数量０を印字する is ticked.
    ''' </summary>
    Public Function pfc頁作成() As List(Of List(Of udt印字))
        Dim lst頁 As New List(Of List(Of udt印字))
        Dim lst As List(Of udt印字) = Nothing
        Dim sngY As Single
        Dim strTenpo As String = Nothing
        Dim strSub1 As String = Nothing
        Dim dec売数(1) As Decimal
        Dim dec売価(1) As Decimal
        Dim strValue() As String = Nothing
        Dim strData() As String

        For Each RowMain As DataRow In gdtbMain.Rows
            If CDec(RowMain("KOSU")) = 0 And gblnChk2_Flag1 = False Then
                Continue For
            End If
            strData = Split(mFrmH7605DK.fncCSV_Line作成(RowMain), ",")
            If strTenpo IsNot Nothing And (strData(0) <> strTenpo Or strData(2) <> strSub1) Then
                sub計(lst, lst頁, sngY, strValue, pfc計名(If(gintRbn3_Type = 2, 2, 1)), dec売数, dec売価, 0)
            End If
            If strData(0) <> strTenpo Then
                If strTenpo IsNot Nothing Then
                    sub計(lst, lst頁, sngY, strValue, pfc計名(3), dec売数, dec売価, 1)
                End If
                lst = Nothing
                strTenpo = strData(0)
            End If
            strValue = strData
            strSub1 = strData(2)
            sub行(lst, lst頁, sngY, strData)
            For c As Integer = 2 To Math.Min(UBound(strData), 18)
                sub文字(lst, c - 2, sngY, strData(c))
            Next
            For i As Integer = 0 To 1
                dec売数(i) = dec売数(i) + CDec(RowMain("KOSU"))
                dec売価(i) = dec売価(i) + CDec(RowMain("URKEI"))
            Next
        Next
        If strTenpo IsNot Nothing Then
            sub計(lst, lst頁, sngY, strValue, pfc計名(If(gintRbn3_Type = 2, 2, 1)), dec売数, dec売価, 0)
            sub計(lst, lst頁, sngY, strValue, pfc計名(3), dec売数, dec売価, 1)
        End If
        Return lst頁
    End Function

    Private Function pfc計名(ByVal intNo As Integer) As String
        With gudt帳票ヘッダー項目Data(4)
            Return {.mstrHeaderNm1, .mstrHeaderNm2, .mstrHeaderNm3}(intNo - 1)
        End With
    End Function

    ''' <summary>
    ''' Moves to the next line, starting a page with its headings when none is open or this one
    ''' is full. strData is a CSV line: store code and name first.
    ''' </summary>
    Private Sub sub行(ByRef lst As List(Of udt印字), ByVal lst頁 As List(Of List(Of udt印字)), ByRef sngY As Single, ByVal strData() As String)
        If lst IsNot Nothing AndAlso sngY + msng行 <= msng下端 Then
            sngY = sngY + msng行
            Exit Sub
        End If
        lst = New List(Of udt印字)
        lst頁.Add(lst)
        sub印字(lst, msngCol(0), 20, gHeaderTitle & "  (" & gstrPGMID & ")", False)
        sub印字(lst, 300, 20, Replace(gudt項目Data(3).mstrName, "*", "") & " " & Format(gintDateS, "0000/00/00") & " ～ " & Format(gintDateE, "0000/00/00"), False)
        sub印字(lst, msngCol(17), 20, "P." & lst頁.Count, True)
        With gudt帳票ヘッダー項目Data(3)
            sub印字(lst, msngCol(0), 40, .mstrHeaderNm1 & ": " & strData(0) & "   " & .mstrHeaderNm2 & ": " & strData(1), False)
        End With
        With gudt帳票ヘッダー項目Data(If(gintRbn3_Type = 2, 2, 1))
            Dim strHead() As String = {.mstrHeaderNm1, "", .mstrHeaderNm2, .mstrHeaderNm3, .mstrHeaderNm4, .mstrHeaderNm5, .mstrHeaderNm6, .mstrHeaderNm7, .mstrHeaderNm8,
                .mstrHeaderNm9, .mstrHeaderNm10, .mstrHeaderNm11, .mstrHeaderNm12, .mstrHeaderNm13, .mstrHeaderNm14, .mstrHeaderNm15, .mstrHeaderNm16}
            For c As Integer = 0 To 16
                sub文字(lst, c, 58, strHead(c))
            Next
        End With
        sngY = 58 + msng行 * 1.5
    End Sub

    ''' <summary>
    ''' A subtotal line (intLevel 0 SUB1, 1 store) with its name, 売数 and 売価; the sums of that
    ''' level and below start again.
    ''' </summary>
    Private Sub sub計(ByRef lst As List(Of udt印字), ByVal lst頁 As List(Of List(Of udt印字)), ByRef sngY As Single, ByVal strData() As String, ByVal str計 As String, ByVal dec売数() As Decimal, ByVal dec売価() As Decimal, ByVal intLevel As Integer)
        sub行(lst, lst頁, sngY, strData)
        sub文字(lst, 1, sngY, "【" & str計 & "】")
        sub文字(lst, mintCol売数, sngY, Format(dec売数(intLevel), "0"))
        sub文字(lst, mintCol売価, sngY, Format(dec売価(intLevel), "0"))
        For i As Integer = 0 To intLevel
            dec売数(i) = 0
            dec売価(i) = 0
        Next
    End Sub

    ''' <summary>
    ''' A text in line column intCol; the columns from 売価 on are right-aligned.
    ''' </summary>
    Private Sub sub文字(ByVal lst As List(Of udt印字), ByVal intCol As Integer, ByVal sngY As Single, ByVal strText As String)
        If intCol >= mintCol売価 Then
            sub印字(lst, msngCol(intCol + 1) - 4, sngY, strText, True)
        Else
            sub印字(lst, msngCol(intCol), sngY, strText, False)
        End If
    End Sub

    Private Sub sub印字(ByVal lst As List(Of udt印字), ByVal sngX As Single, ByVal sngY As Single, ByVal strText As String, ByVal blnRight As Boolean)
        lst.Add(New udt印字 With {.sngX = sngX, .sngY = sngY, .strText = strText, .blnRight = blnRight})
    End Sub

    Private Sub mdoc_BeginPrint(ByVal sender As Object, ByVal e As PrintEventArgs) Handles mdoc.BeginPrint
        mint頁 = 0
    End Sub

    Private Sub mdoc_QueryPageSettings(ByVal sender As Object, ByVal e As QueryPageSettingsEventArgs) Handles mdoc.QueryPageSettings
        e.PageSettings.Landscape = True
    End Sub

    Private Sub mdoc_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs) Handles mdoc.PrintPage
        e.Graphics.PageUnit = GraphicsUnit.Point
        Using fnt As New Font(mstrFont, 8), sfRight As New StringFormat With {.Alignment = StringAlignment.Far}
            For Each udt As udt印字 In mlst頁(mint頁)
                If udt.blnRight Then
                    e.Graphics.DrawString(udt.strText, fnt, Brushes.Black, udt.sngX, udt.sngY, sfRight)
                Else
                    e.Graphics.DrawString(udt.strText, fnt, Brushes.Black, udt.sngX, udt.sngY)
                End If
            Next
        End Using
        mint頁 = mint頁 + 1
        e.HasMorePages = mint頁 < mlst頁.Count
    End Sub

    ''' <summary>
    ''' Writes the pages as an A4 landscape PDF.
    ''' </summary>
    Private Sub subPDF_Write(ByVal strFile As String)
        If GlobalFontSettings.FontResolver Is Nothing Then
            GlobalFontSettings.FontResolver = New clsFontResolver
        End If
        Dim fnt As New XFont(mstrFont, 8, XFontStyleEx.Regular, New XPdfFontOptions(PdfFontEncoding.Unicode))
        Using doc As New PdfDocument
            doc.Info.Title = gHeaderTitle
            For Each lst As List(Of udt印字) In mlst頁
                Dim pg As PdfPage = doc.AddPage()
                pg.Size = PageSize.A4
                pg.Orientation = PageOrientation.Landscape
                Using gfx As XGraphics = XGraphics.FromPdfPage(pg)
                    For Each udt As udt印字 In lst
                        If udt.blnRight Then
                            gfx.DrawString(udt.strText, fnt, XBrushes.Black, New XRect(udt.sngX - 200, udt.sngY, 200, msng行), XStringFormats.TopRight)
                        Else
                            gfx.DrawString(udt.strText, fnt, XBrushes.Black, New XRect(udt.sngX, udt.sngY, 400, msng行), XStringFormats.TopLeft)
                        End If
                    Next
                End Using
            Next
            doc.Save(strFile)
        End Using
    End Sub

    ''' <summary>
    ''' Gives PDFsharp the Japanese TrueType font for every face.
    ''' </summary>
    Private Class clsFontResolver
        Implements IFontResolver

        Public Function ResolveTypeface(ByVal familyName As String, ByVal isBold As Boolean, ByVal isItalic As Boolean) As FontResolverInfo Implements IFontResolver.ResolveTypeface
            Return New FontResolverInfo(mstrFont)
        End Function

        Public Function GetFont(ByVal faceName As String) As Byte() Implements IFontResolver.GetFont
            Return File.ReadAllBytes(mstrFontFile)
        End Function
    End Class

End Class
