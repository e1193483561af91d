Namespace Global.clsCommDB

    ''' <summary>
    ''' What every master class holds: the connection and the common object.
    ''' </summary>
    Public Class clsMaster
        Public mcnnMate As NpgsqlConnection
        Public mobjcommDB As clsCommDB
    End Class

    Public Class clsTenpo
        Inherits clsMaster
    End Class

    Public Class clsDbnri
        Inherits clsMaster
    End Class

    Public Class clsBunri
        Inherits clsMaster
    End Class

    Public Class clsTanto
        Inherits clsMaster
    End Class

    Public Class clsSiire
        Inherits clsMaster
    End Class

    Public Class clsMaker
        Inherits clsMaster
    End Class

    Public Class clsRegmf
        Inherits clsMaster
    End Class

    Public Class clsClass
        Inherits clsMaster
    End Class

    Public Class clsSyohn
        Inherits clsMaster
    End Class

    Public Class clsKmf
        Inherits clsMaster
    End Class

    ''' <summary>
    ''' The system row of one company: 期首 (first month of the year) and 締日 (closing day).
    ''' </summary>
    Public Class clsSystm
        Inherits clsMaster

        Public Structure udtSYSTM
            Dim mintKAISYA As Integer
            Dim mintHAJIME As Integer
            Dim mintSIME As Integer
        End Structure

        Public mudtSYSTM(0) As udtSYSTM

        Public Sub subシステム_Clear_All()
            ReDim mudtSYSTM(0)
        End Sub

        ''' <summary>
        ''' Reads the row of mudtSYSTM(0).mintKAISYA. False when there is none.
        ''' </summary>
        Public Function fncシステム_get() As Boolean
            With gFncTable_Get(mcnnMate, "SELECT hajime, sime FROM systm WHERE kaisya = @p0", mudtSYSTM(0).mintKAISYA)
                If .Rows.Count = 0 Then
                    Return False
                End If
                mudtSYSTM(0).mintHAJIME = .Rows(0)("hajime")
                mudtSYSTM(0).mintSIME = .Rows(0)("sime")
            End With
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The 部門 master.
    ''' </summary>
    Public Class clsBumon
        Inherits clsMaster

        Public mintKaisya As Integer

        ''' <summary>
        ''' Adds a BUMON/BKUBN2 row to the table for each 部門 of the company.
        ''' </summary>
        Public Function Fnc部門区分２_Get(ByVal dtb As DataTable) As Boolean
            For Each row As DataRow In gFncTable_Get(mcnnMate, "SELECT bumon, bkubn2 FROM bumon WHERE kaisya = @p0 ORDER BY bumon", mintKaisya).Rows
                dtb.Rows.Add(row("bumon"), row("bkubn2"))
            Next
            Return True
        End Function
    End Class

    ''' <summary>
    ''' Date ranges around mintStartDate (yyyymmdd): its week and its closing month.
    ''' </summary>
    Public Class cls日付管理
        Public mint週開始 As Integer
        Public mint期首 As Integer
        Public mint締日 As Integer
        Public mintStartDate As Integer
        Public mintEndDate As Integer
        Public mintStart週日付 As Integer
        Public mintEnd週日付 As Integer
        Public mintStart月日付 As Integer
        Public mintEnd月日付 As Integer

        Private Function FncDate(ByVal intDate As Integer) As Date
            Return New Date(intDate \ 10000, (intDate \ 100) Mod 100, intDate Mod 100)
        End Function

        Private Function FncInt(ByVal dteDate As Date) As Integer
            Return CInt(Format(dteDate, "yyyyMMdd"))
        End Function

        ''' <summary>
        ''' The week holding mintStartDate, starting on weekday mint週開始 (VB Weekday numbering).
        ''' </summary>
        Public Function Fnc日付範囲取得() As Boolean
            Dim dteDate As Date = FncDate(mintStartDate)
            Dim dteStart As Date = dteDate.AddDays(-((Weekday(dteDate) - mint週開始 + 7) Mod 7))
            mintStart週日付 = FncInt(dteStart)
            mintEnd週日付 = FncInt(dteStart.AddDays(6))
            Return True
        End Function

        ''' <summary>
        ''' The closing day of a month: mint締日, or the month end when it is 0 or past the end.
        ''' </summary>
        Private Function Fnc締日(ByVal dteMonth As Date) As Date
            Dim intLast As Integer = Date.DaysInMonth(dteMonth.Year, dteMonth.Month)
            If mint締日 <= 0 Or mint締日 >= intLast Then
                Return New Date(dteMonth.Year, dteMonth.Month, intLast)
            End If
            Return New Date(dteMonth.Year, dteMonth.Month, mint締日)
        End Function

        ''' <summary>
        ''' The closing month holding mintStartDate: from the day after the previous closing day
        ''' to the next closing day.
        ''' </summary>
        Public Function Fnc年月範囲取得() As Boolean
            Dim dteDate As Date = FncDate(mintStartDate)
            Dim dteEnd As Date = Fnc締日(dteDate)
            If dteDate > dteEnd Then
                dteEnd = Fnc締日(New Date(dteDate.Year, dteDate.Month, 1).AddMonths(1))
            End If
            mintEnd月日付 = FncInt(dteEnd)
            mintStart月日付 = FncInt(Fnc締日(New Date(dteEnd.Year, dteEnd.Month, 1).AddMonths(-1)).AddDays(1))
            Return True
        End Function
    End Class

    ''' <summary>
    ''' The common master look-up form; this program hands it the connection only.
    ''' </summary>
    Public Class FrmMs_Get
        Inherits Form
        Public mcnnMate As NpgsqlConnection
    End Class

End Namespace
