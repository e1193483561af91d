Namespace Global.Frmプリント範囲

    ''' <summary>
    ''' The header: slot 0 is the title, slots 1 to 11 follow on one line.
    ''' </summary>
    Public Class CntHP
        Inherits UserControl

        Public mcntHP_NAME(11) As String
        Private mlblHP(11) As Label

        Public Sub New()
            Me.Dock = DockStyle.Top
            Me.Height = 90
            Dim pnl As New FlowLayoutPanel With {.Location = New Point(10, 50), .Size = New Size(880, 30)}
            ' Slot 0 goes straight onto the control at (10, 10) in large bold type. Slots 1 to 11
            ' go into the flow panel, so they line up left to right in index order.
            For i As Integer = 0 To 11
                mlblHP(i) = New Label With {.AutoSize = True}
                If i = 0 Then
                    mlblHP(i).Location = New Point(10, 10)
                    mlblHP(i).Font = New Font(Me.Font.FontFamily, 16, FontStyle.Bold)
                    Me.Controls.Add(mlblHP(i))
                Else
                    pnl.Controls.Add(mlblHP(i))
                End If
            Next
            Me.Controls.Add(pnl)
        End Sub

        Public Sub mcntHP_Init()
            ' ReDim sets every slot to Nothing, which mcntHP_Disp shows as an empty label.
            ReDim mcntHP_NAME(11)
        End Sub

        Public Sub mcntHP_Disp()
            For i As Integer = 0 To 11
                mlblHP(i).Text = mcntHP_NAME(i)
            Next
        End Sub

    End Class

End Namespace
