' Keeps the shared Cfg settings in step with the form's controls: the page selector, groups of
' option buttons and dimension text boxes each write straight into Cfg as the user acts. Each
' option button stores its own position in one slot of Cfg.ColInsNode, and some, when
' Cfg.DrawConstPoint is set, also store a mapped position in the same slot of Cfg.ColConsNode.
' Each dimension box is tied to one cell of Cfg.ColDims. When focus leaves a box with a changed
' number, CheckColumnDim vets it, and the number is then either saved and reformatted through
' UserFormat or refused, with the stored value put back and focus held in the box. A page change
' records the new index before UpdatePage runs.
Partial Public Class UserForm1
    Inherits System.Windows.Forms.Form

    Private Sub MultiPage1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MultiPage1.SelectedIndexChanged
        ' UpdatePage is called only after Cfg.CurrentPage holds the new index, so anything it
        ' reads from CurrentPage reflects the page just selected.
        Cfg.CurrentPage = MultiPage1.SelectedIndex
        UpdatePage()
    End Sub

    ''' <summary>
    ''' Checked is not tested, so the handler runs when this button is cleared as well as when it is
    ''' set; slot 0 ends up with the value from whichever handler of the group runs last. In this
    ''' group the ColConsNode value always equals the ColInsNode value, 0 to 4.
    ''' </summary>
    Private Sub InsPoint0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPoint0.CheckedChanged
        Cfg.ColInsNode(0) = 0
        ' When DrawConstPoint is False, ColConsNode(0) keeps whatever value it had before.
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(0) = 0
    End Sub
    Private Sub InsPoint1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPoint1.CheckedChanged
        Cfg.ColInsNode(0) = 1
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(0) = 1
    End Sub
    Private Sub InsPoint2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPoint2.CheckedChanged
        Cfg.ColInsNode(0) = 2
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(0) = 2
    End Sub
    Private Sub InsPoint3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPoint3.CheckedChanged
        Cfg.ColInsNode(0) = 3
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(0) = 3
    End Sub
    Private Sub InsPoint4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles InsPoint4.CheckedChanged
        Cfg.ColInsNode(0) = 4
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(0) = 4
    End Sub
    ''' <summary>
    ''' The GInsPoint group writes slot 1 with values 0 to 5. Only buttons 1, 2 and 5 also write
    ''' ColConsNode(1), packed down to 0, 1 and 2, so choosing 0, 3 or 4 leaves ColConsNode(1) at
    ''' its last value even with DrawConstPoint set. Example: GInsPoint5 with DrawConstPoint on
    ''' gives ColInsNode(1) = 5 and ColConsNode(1) = 2.
    ''' </summary>
    Private Sub GInsPoint0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GInsPoint0.CheckedChanged
        Cfg.ColInsNode(1) = 0
    End Sub
    Private Sub GInsPoint1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GInsPoint1.CheckedChanged
        Cfg.ColInsNode(1) = 1
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(1) = 0
    End Sub
    Private Sub GInsPoint2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GInsPoint2.CheckedChanged
        Cfg.ColInsNode(1) = 2
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(1) = 1
    End Sub
    Private Sub GInsPoint3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GInsPoint3.CheckedChanged
        Cfg.ColInsNode(1) = 3
    End Sub
    Private Sub GInsPoint4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GInsPoint4.CheckedChanged
        Cfg.ColInsNode(1) = 4
    End Sub
    Private Sub GInsPoint5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles GInsPoint5.CheckedChanged
        Cfg.ColInsNode(1) = 5
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(1) = 2
    End Sub
    ''' <summary>
    ''' The TInsPoint group writes slot 3 with values 0 to 7; no handler here writes slot 2. Only
    ''' buttons 1, 2 and 3 write ColConsNode(3), each one less than the button number, and buttons 0
    ''' and 4 to 7 leave it untouched.
    ''' </summary>
    Private Sub TInsPoint0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint0.CheckedChanged
        Cfg.ColInsNode(3) = 0
    End Sub
    Private Sub TInsPoint1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint1.CheckedChanged
        Cfg.ColInsNode(3) = 1
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(3) = 0
    End Sub
    Private Sub TInsPoint2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint2.CheckedChanged
        Cfg.ColInsNode(3) = 2
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(3) = 1
    End Sub
    Private Sub TInsPoint3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint3.CheckedChanged
        Cfg.ColInsNode(3) = 3
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(3) = 2
    End Sub
    Private Sub TInsPoint4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint4.CheckedChanged
        Cfg.ColInsNode(3) = 4
    End Sub
    Private Sub TInsPoint5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint5.CheckedChanged
        Cfg.ColInsNode(3) = 5
    End Sub
    Private Sub TInsPoint6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint6.CheckedChanged
        Cfg.ColInsNode(3) = 6
    End Sub
    Private Sub TInsPoint7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TInsPoint7.CheckedChanged
        Cfg.ColInsNode(3) = 7
    End Sub
    ''' <summary>
    ''' The zInsPoint group writes slot 4 with values 0 to 6, and buttons 1, 2, 4 and 5 map into
    ''' ColConsNode(4).
    ''' </summary>
    Private Sub zInsPoint0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint0.CheckedChanged
        Cfg.ColInsNode(4) = 0
    End Sub
    Private Sub zInsPoint1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint1.CheckedChanged
        Cfg.ColInsNode(4) = 1
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(4) = 0
    End Sub
    Private Sub zInsPoint2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint2.CheckedChanged
        Cfg.ColInsNode(4) = 2
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(4) = 1
    End Sub
    Private Sub zInsPoint3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint3.CheckedChanged
        Cfg.ColInsNode(4) = 3
    End Sub
    Private Sub zInsPoint4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint4.CheckedChanged
        Cfg.ColInsNode(4) = 4
        ' Here 4 maps to 3, while zInsPoint5 maps to 2, so in this group the ColConsNode order
        ' does not follow the button order.
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(4) = 3
    End Sub
    Private Sub zInsPoint5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint5.CheckedChanged
        Cfg.ColInsNode(4) = 5
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(4) = 2
    End Sub
    Private Sub zInsPoint6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles zInsPoint6.CheckedChanged
        Cfg.ColInsNode(4) = 6
    End Sub
    ''' <summary>
    ''' The pInsPoint group writes slot 5 with values 0 to 7. Buttons 1, 2 and 3 map to 0, 1 and 2
    ''' in ColConsNode(5), as in the TInsPoint group, and buttons 0 and 4 to 7 leave ColConsNode(5)
    ''' as it was.
    ''' </summary>
    Private Sub pInsPoint0_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint0.CheckedChanged
        Cfg.ColInsNode(5) = 0
    End Sub
    Private Sub pInsPoint1_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint1.CheckedChanged
        Cfg.ColInsNode(5) = 1
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(5) = 0
    End Sub
    Private Sub pInsPoint2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint2.CheckedChanged
        Cfg.ColInsNode(5) = 2
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(5) = 1
    End Sub
    Private Sub pInsPoint3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint3.CheckedChanged
        Cfg.ColInsNode(5) = 3
        If Cfg.DrawConstPoint Then Cfg.ColConsNode(5) = 2
    End Sub
    Private Sub pInsPoint4_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint4.CheckedChanged
        Cfg.ColInsNode(5) = 4
    End Sub
    Private Sub pInsPoint5_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint5.CheckedChanged
        Cfg.ColInsNode(5) = 5
    End Sub
    Private Sub pInsPoint6_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint6.CheckedChanged
        Cfg.ColInsNode(5) = 6
    End Sub
    Private Sub pInsPoint7_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles pInsPoint7.CheckedChanged
        Cfg.ColInsNode(5) = 7
    End Sub

    '-----------------------------------------------------------------------------------   
    ' Footing Type, Footing Size, & Dimension Checking
    '-----------------------------------------------------------------------------------
    Private Sub ODim1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ODim1.Validating
        ' Guards ColDims(0, 1). Validating runs as focus is leaving the box, and the stored value
        ' changes only after CheckColumnDim returns False, so the cell never takes a number that
        ' CheckColumnDim refused.
        Dim stxt As String = ODim1.Text
        ' Atof reads only the leading number, a comma as the point, so "12abc" gives 12, "40,5"
        ' gives 40.5 and text with no leading number gives 0. If that number equals the stored
        ' value, the text is neither checked nor reformatted.
        If Atof(stxt) <> Cfg.ColDims(0, 1) Then
            ' CheckColumnDim returns True to reject. That result goes straight into e.Cancel, and
            ' a cancelled Validating keeps focus in this box.
            e.Cancel = CheckColumnDim(stxt, 0, 1)
            If e.Cancel Then
                With ODim1
                    ' On rejection the box shows the stored value again, and all of its text is
                    ' selected so the next keystroke replaces it. Example: stored 40, typed 95 and
                    ' refused, the box shows UserFormat(40, 1) fully selected.
                    .Text = UserFormat(Cfg.ColDims(0, 1), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                ' The box still holds stxt at this point, so this is the same number that was
                ' compared and checked above. Example: stored 40 and text "40,5" give 40.5, which
                ' differs from 40; if accepted, ColDims(0, 1) becomes 40.5.
                Cfg.ColDims(0, 1) = Atof(ODim1.Text)
                ' The text is rebuilt from the parsed number, so anything after the leading number
                ' is dropped, and an accepted "35mm" is shown as UserFormat(35, 1).
                stxt = UserFormat(Atof(stxt), 1)
                ODim1.Text = stxt
            End If
        End If
    End Sub
    ''' <summary>
    ''' Same steps as ODim1_Validating, applied to ColDims(0, 2).
    ''' </summary>
    Private Sub ODim2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ODim2.Validating
        Dim stxt As String = ODim2.Text
        If Atof(stxt) <> Cfg.ColDims(0, 2) Then
            e.Cancel = CheckColumnDim(stxt, 0, 2)
            If e.Cancel Then
                With ODim2
                    .Text = UserFormat(Cfg.ColDims(0, 2), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(0, 2) = Atof(ODim2.Text)
                stxt = UserFormat(Atof(stxt), 1)
                ODim2.Text = stxt
            End If
        End If
    End Sub
    Private Sub GDim1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GDim1.Validating
        ' Row and column are kept in r and c so that the body below is the same for every G, C and
        ' T box. This box uses ColDims(1, 1).
        Dim r As Integer : r = 1
        Dim c As Integer : c = 1
        Dim stxt As String = GDim1.Text
        ' A change is found by comparing numbers, not text. For example, with 40 stored, retyping
        ' "40" as "40,0" counts as no change, and the raw text stays in the box.
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With GDim1
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(GDim1.Text)
                stxt = UserFormat(Atof(stxt), 1)
                GDim1.Text = stxt
            End If
        End If
    End Sub
    Private Sub GDim2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GDim2.Validating
        ' Same steps as GDim1_Validating, for ColDims(1, 2).
        Dim r As Integer : r = 1
        Dim c As Integer : c = 2
        Dim stxt As String = GDim2.Text
        ' When the numbers match, e.Cancel is left False and focus moves on without CheckColumnDim
        ' being called.
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With GDim2
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(GDim2.Text)
                stxt = UserFormat(Atof(stxt), 1)
                GDim2.Text = stxt
            End If
        End If
    End Sub
    Private Sub GDim3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GDim3.Validating
        ' Same steps for ColDims(1, 3).
        Dim r As Integer : r = 1
        Dim c As Integer : c = 3
        Dim stxt As String = GDim3.Text
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With GDim3
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(GDim3.Text)
                stxt = UserFormat(Atof(stxt), 1)
                GDim3.Text = stxt
            End If
        End If
    End Sub
    Private Sub GDim4_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles GDim4.Validating
        ' Same steps for ColDims(1, 4), the last column handled in row 1.
        Dim r As Integer : r = 1
        Dim c As Integer : c = 4
        Dim stxt As String = GDim4.Text
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With GDim4
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(GDim4.Text)
                stxt = UserFormat(Atof(stxt), 1)
                GDim4.Text = stxt
            End If
        End If
    End Sub
    Private Sub CDim1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles CDim1.Validating
        ' ColDims(2, 1) is the only row 2 cell that this form validates.
        Dim r As Integer : r = 2
        Dim c As Integer : c = 1
        Dim stxt As String = CDim1.Text
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With CDim1
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(CDim1.Text)
                stxt = UserFormat(Atof(stxt), 1)
                CDim1.Text = stxt
            End If
        End If
    End Sub
    Private Sub TDim1_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TDim1.Validating
        ' The T boxes cover row 3, columns 1 to 3; this one handles ColDims(3, 1).
        Dim r As Integer : r = 3
        Dim c As Integer : c = 1
        Dim stxt As String = TDim1.Text
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With TDim1
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(TDim1.Text)
                stxt = UserFormat(Atof(stxt), 1)
                TDim1.Text = stxt
            End If
        End If
    End Sub
    Private Sub TDim2_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TDim2.Validating
        ' Same steps for ColDims(3, 2).
        Dim r As Integer : r = 3
        Dim c As Integer : c = 2
        Dim stxt As String = TDim2.Text
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With TDim2
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(TDim2.Text)
                stxt = UserFormat(Atof(stxt), 1)
                TDim2.Text = stxt
            End If
        End If
    End Sub
    Private Sub TDim3_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TDim3.Validating
        ' Same steps for ColDims(3, 3). A refused value restores the text and keeps focus, as in
        ' every box above.
        Dim r As Integer : r = 3
        Dim c As Integer : c = 3
        Dim stxt As String = TDim3.Text
        If Atof(stxt) <> Cfg.ColDims(r, c) Then
            e.Cancel = CheckColumnDim(stxt, r, c)
            If e.Cancel Then
                With TDim3
                    .Text = UserFormat(Cfg.ColDims(r, c), 1)
                    .Focus()
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            Else
                Cfg.ColDims(r, c) = Atof(TDim3.Text)
                stxt = UserFormat(Atof(stxt), 1)
                TDim3.Text = stxt
            End If
        End If
    End Sub

End Class
