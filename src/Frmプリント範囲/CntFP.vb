Namespace Global.Frmプリント範囲

    ''' <summary>
    ''' The key bar: message line, progress bar, Shift+F1 to F12 (slots 13 to 24) above F1 to F12.
    ''' </summary>
    Public Class CntFP
        Inherits UserControl

        ''' <summary>
        ''' The slot arrays run from 0 to 24, but only 1 to 24 are used. Slots 1 to 12 are F1 to F12
        ''' and 13 to 24 are Shift+F1 to F12. A False in mcntFPintF_FUNC draws that key greyed
        ''' instead of in its own colours.
        ''' </summary>
        Public mcntFPintF_FUNC(24) As Boolean
        Public mcntFPstrL_NAME(24) As String
        Public mcntFPstrB_NAME(24) As String
        Public mcntFPcolBColor(24) As Color
        Public mcntFPcolFColor(24) As Color
        Public mcntFPstrMsg As String
        ''' <summary>
        ''' Index 0 is the progress maximum and index 1 the current value.
        ''' </summary>
        Public mcntFPintPbar(1) As Integer

        ''' <summary>
        ''' A key of the bar was clicked.
        ''' </summary>
        Public Event cntFP_Click(ByVal e As Integer)

        Private mlblMsg As New Label With {.Location = New Point(5, 3), .Size = New Size(600, 18)}
        Private mpbr As New ProgressBar With {.Location = New Point(620, 3), .Size = New Size(270, 16)}
        Private mlblKey(24) As Label

        Public Sub New()
            Me.Dock = DockStyle.Bottom
            Me.Height = 110
            Me.Controls.Add(mlblMsg)
            Me.Controls.Add(mpbr)
            For i As Integer = 1 To 24
                ' Each lambda needs its own copy, because the VB For variable is shared across
                ' passes. Without it, every key would raise the final slot number.
                Dim intSlot As Integer = i
                ' Slots 13 to 24 sit on the upper row (y 24) above slots 1 to 12 (y 66). Slot n
                ' and slot n + 12 share a column: slot 13 gives (13 - 1) Mod 12 = 0, so x = 5, the
                ' same as slot 1.
                mlblKey(i) = New Label With {.Size = New Size(70, 38), .TextAlign = ContentAlignment.MiddleCenter, .BorderStyle = BorderStyle.FixedSingle,
                    .Location = New Point(5 + ((i - 1) Mod 12) * 74, If(i > 12, 24, 66))}
                ' A click raises the slot number 1 to 24, the same numbering the form uses for
                ' function keys.
                AddHandler mlblKey(i).Click, Sub() RaiseEvent cntFP_Click(intSlot)
                Me.Controls.Add(mlblKey(i))
            Next
        End Sub

        Public Sub mcntFP_Init()
            ' ReDim resets names, flags and colours to their defaults. The message text and the
            ' progress values are kept.
            ReDim mcntFPintF_FUNC(24)
            ReDim mcntFPstrL_NAME(24)
            ReDim mcntFPstrB_NAME(24)
            ReDim mcntFPcolBColor(24)
            ReDim mcntFPcolFColor(24)
        End Sub

        ''' <summary>
        ''' Shows part intNo: 1 the keys, 5 the message line, 6 the progress bar.
        ''' </summary>
        Public Sub cntsubFP_Disp(ByVal intNo As Integer)
            Select Case intNo
                Case 1
                    For i As Integer = 1 To 24
                        ' The upper name and the lower name are shown on two lines of the key.
                        mlblKey(i).Text = mcntFPstrL_NAME(i) & vbCrLf & mcntFPstrB_NAME(i)
                        If mcntFPintF_FUNC(i) Then
                            mlblKey(i).BackColor = mcntFPcolBColor(i)
                            mlblKey(i).ForeColor = mcntFPcolFColor(i)
                        Else
                            ' A disabled key ignores its own colours.
                            mlblKey(i).BackColor = SystemColors.Control
                            mlblKey(i).ForeColor = SystemColors.GrayText
                        End If
                    Next
                Case 5
                    mlblMsg.Text = mcntFPstrMsg
                Case 6
                    ' Maximum is set first and kept at least 1. The value is then clamped into 0
                    ' to Maximum, because ProgressBar rejects values outside its range. For
                    ' example, {0, 5} gives Maximum 1 and Value 1.
                    mpbr.Maximum = Math.Max(1, mcntFPintPbar(0))
                    mpbr.Value = Math.Min(Math.Max(0, mcntFPintPbar(1)), mpbr.Maximum)
            End Select
        End Sub

    End Class

End Namespace
