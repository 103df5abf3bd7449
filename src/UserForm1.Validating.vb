' Validating handlers for the column-dimension text boxes and the angle box, each writing an
' accepted entry into the shared Cfg object. Each dimension box is tied to one fixed cell of
' Cfg.ColDims: row 3 for TDim4 to TDim6, row 4 for ZDim1 to ZDim6 and row 5 for PDim1 to PDim6,
' with the column taken from the box's number. Every dimension handler runs the same steps in the
' same order. It exits if the parsed entry equals the stored cell, then asks CheckColumnDim
' whether to reject, then either restores the old value and keeps focus, or stores the new value
' and reformats the text. Angle instead uses IsNumeric and writes Cfg.ColAngle.
Imports System.ComponentModel
Imports System.Windows.Forms

Partial Public Class UserForm1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Cell (3, 4) of Cfg.ColDims. The other dimension handlers differ from this one only in the
    ''' box and the I, J pair, so any change to the logic has to be repeated in each of them.
    ''' </summary>
    Private Sub TDim4_Validating(sender As Object, e As CancelEventArgs) Handles TDim4.Validating
        Dim I As Integer = 3, J As Integer = 4
        Dim S As String = TDim4.Text
        ' Atof reads only the leading number, a comma as the point, so "250mm" compares as 250,
        ' "40,5" as 40.5 and empty text as 0. If that equals the stored value, the entry is
        ' neither checked nor reformatted.
        ' e.Cancel keeps its default False, so focus moves on.
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        ' CheckColumnDim gets the raw text and the cell indices, and its result is used directly
        ' as e.Cancel. True therefore means reject, and focus stays in this box.
        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With TDim4
                ' On rejection the box shows the stored value again, which this handler has not
                ' changed, formatted by UserFormat with argument 1. The whole text is then
                ' selected, so the next keystroke replaces it.
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            ' Only an entry that CheckColumnDim accepted reaches the shared array. Through this
            ' box, the cell can hold only values that passed the check.
            Cfg.ColDims(I, J) = Atof(TDim4.Text)
            ' The box is reformatted from S, the text read before CheckColumnDim ran, while the
            ' stored value above is parsed from the box as it stands after the check.
            TDim4.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' Cell (3, 5), following the same steps as TDim4_Validating.
    ''' </summary>
    Private Sub TDim5_Validating(sender As Object, e As CancelEventArgs) Handles TDim5.Validating
        Dim I As Integer = 3, J As Integer = 5
        Dim S As String = TDim5.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With TDim5
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(TDim5.Text)
            TDim5.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' Cell (3, 6), the last of the row-3 boxes handled here.
    ''' </summary>
    Private Sub TDim6_Validating(sender As Object, e As CancelEventArgs) Handles TDim6.Validating
        Dim I As Integer = 3, J As Integer = 6
        Dim S As String = TDim6.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With TDim6
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(TDim6.Text)
            TDim6.Text = UserFormat(Atof(S), 1)
        End If
    End Sub


    ''' <summary>
    ''' The ZDim boxes fill row 4 of Cfg.ColDims, columns 1 to 6 in box order. ZDim1 is cell (4, 1).
    ''' </summary>
    Private Sub ZDim1_Validating(sender As Object, e As CancelEventArgs) Handles ZDim1.Validating
        Dim I As Integer = 4, J As Integer = 1
        Dim S As String = ZDim1.Text
        ' Example: if the cell holds 40 and the box reads "40,0", Atof gives 40. The handler then
        ' exits without calling CheckColumnDim, and the text stays as typed.
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With ZDim1
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(ZDim1.Text)
            ZDim1.Text = UserFormat(Atof(S), 1)
        End If
    End Sub
    ''' <summary>
    ''' Cell (4, 2).
    ''' </summary>
    Private Sub ZDim2_Validating(sender As Object, e As CancelEventArgs) Handles ZDim2.Validating
        Dim I As Integer = 4, J As Integer = 2
        Dim S As String = ZDim2.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With ZDim2
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(ZDim2.Text)
            ZDim2.Text = UserFormat(Atof(S), 1)
        End If
    End Sub
    ''' <summary>
    ''' Cell (4, 3).
    ''' </summary>
    Private Sub ZDim3_Validating(sender As Object, e As CancelEventArgs) Handles ZDim3.Validating
        Dim I As Integer = 4, J As Integer = 3
        Dim S As String = ZDim3.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With ZDim3
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(ZDim3.Text)
            ZDim3.Text = UserFormat(Atof(S), 1)
        End If
    End Sub
    ''' <summary>
    ''' Cell (4, 4).
    ''' </summary>
    Private Sub ZDim4_Validating(sender As Object, e As CancelEventArgs) Handles ZDim4.Validating
        Dim I As Integer = 4, J As Integer = 4
        Dim S As String = ZDim4.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With ZDim4
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(ZDim4.Text)
            ZDim4.Text = UserFormat(Atof(S), 1)
        End If
    End Sub
    ''' <summary>
    ''' Cell (4, 5).
    ''' </summary>
    Private Sub ZDim5_Validating(sender As Object, e As CancelEventArgs) Handles ZDim5.Validating
        Dim I As Integer = 4, J As Integer = 5
        Dim S As String = ZDim5.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With ZDim5
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(ZDim5.Text)
            ZDim5.Text = UserFormat(Atof(S), 1)
        End If
    End Sub
    ''' <summary>
    ''' Cell (4, 6), the last of the ZDim boxes.
    ''' </summary>
    Private Sub ZDim6_Validating(sender As Object, e As CancelEventArgs) Handles ZDim6.Validating
        Dim I As Integer = 4, J As Integer = 6
        Dim S As String = ZDim6.Text
        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With ZDim6
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(ZDim6.Text)
            ZDim6.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' The PDim boxes fill row 5 of Cfg.ColDims, columns 1 to 6 in box order. PDim1 is cell (5, 1).
    ''' </summary>
    Private Sub PDim1_Validating(sender As Object, e As CancelEventArgs) Handles PDim1.Validating
        Dim I As Integer = 5, J As Integer = 1
        Dim S As String = PDim1.Text

        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        ' The same I, J pair goes to CheckColumnDim and to the write below, so the cell that is
        ' checked is always the cell that is stored.
        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With PDim1
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With

        Else
            Cfg.ColDims(I, J) = Atof(PDim1.Text)
            PDim1.Text = UserFormat(Atof(S), 1)
        End If
    End Sub
    ''' <summary>
    ''' Cell (5, 2).
    ''' </summary>
    Private Sub PDim2_Validating(sender As Object, e As CancelEventArgs) Handles PDim2.Validating
        Dim I As Integer = 5, J As Integer = 2
        Dim S As String = PDim2.Text

        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)

        If e.Cancel Then
            With PDim2
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With

        Else
            Cfg.ColDims(I, J) = Atof(PDim2.Text)
            PDim2.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' Cell (5, 3).
    ''' </summary>
    Private Sub PDim3_Validating(sender As Object, e As CancelEventArgs) Handles PDim3.Validating
        Dim I As Integer = 5, J As Integer = 3
        Dim S As String = PDim3.Text

        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With PDim3
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(PDim3.Text)
            PDim3.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' Cell (5, 4).
    ''' </summary>
    Private Sub PDim4_Validating(sender As Object, e As CancelEventArgs) Handles PDim4.Validating
        Dim I As Integer = 5, J As Integer = 4
        Dim S As String = PDim4.Text

        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With PDim4
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(PDim4.Text)
            PDim4.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' Cell (5, 5).
    ''' </summary>
    Private Sub PDim5_Validating(sender As Object, e As CancelEventArgs) Handles PDim5.Validating
        Dim I As Integer = 5, J As Integer = 5
        Dim S As String = PDim5.Text

        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With PDim5
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(PDim5.Text)
            PDim5.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' Cell (5, 6), the last of the PDim boxes.
    ''' </summary>
    Private Sub PDim6_Validating(sender As Object, e As CancelEventArgs) Handles PDim6.Validating
        Dim I As Integer = 5, J As Integer = 6
        Dim S As String = PDim6.Text

        If Atof(S) = Cfg.ColDims(I, J) Then Exit Sub

        e.Cancel = CheckColumnDim(S, I, J)
        If e.Cancel Then
            With PDim6
                .Text = UserFormat(Cfg.ColDims(I, J), 1)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            Cfg.ColDims(I, J) = Atof(PDim6.Text)
            PDim6.Text = UserFormat(Atof(S), 1)
        End If
    End Sub

    ''' <summary>
    ''' The angle is checked with IsNumeric alone. Any numeric text is accepted, with no call to
    ''' CheckColumnDim and no range test in this handler.
    ''' </summary>
    Private Sub Angle_Validating(sender As Object, e As CancelEventArgs) Handles Angle.Validating
        Dim S As String = Angle.Text

        ' IsNumeric returns False for empty text, so clearing this box is rejected. In the
        ' dimension boxes, empty text parses as 0 instead.
        If Not IsNumeric(S) Then
            ' MsgBox is modal and runs before the text is restored, so the bad entry is still
            ' visible while the message is shown.
            MsgBox("Πρέπει να δώσετε έναν αριθμό!", MsgBoxStyle.Critical, "Λάθος!")
            e.Cancel = True
            With Angle
                ' Cfg.ColAngle is left untouched on rejection, and the box goes back to its value
                ' as TrailZero formats it.
                .Text = TrailZero(Cfg.ColAngle)
                .Focus()
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        Else
            ' There is no early exit for an unchanged angle, unlike the dimension handlers. Every
            ' numeric entry is therefore written back and reformatted, even when it equals the
            ' stored value.
            e.Cancel = False
            Cfg.ColAngle = Atof(S)
            ' The text is rebuilt from Cfg.ColAngle rather than from S, so the box shows exactly
            ' the stored number in TrailZero's format.
            Angle.Text = TrailZero(Cfg.ColAngle)
        End If
    End Sub

End Class
