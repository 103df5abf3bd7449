' Validates one column dimension the user typed on a column-type page of the form. For symmetric
' column types it also updates the dimension that depends on it. CheckColumnDim first rejects text
' that is not numeric or not positive, then warns about values under a configured minimum. It then
' picks a rule by Page and by the parameter index ci, and compares the value with other entries of
' the shared Cfg.ColDims table, using a margin of Cfg.MinDiff. A rejected value shows a message
' box and returns True, and an accepted value returns False. Derived values are written back into
' Cfg.ColDims and into the matching text boxes, so the table and the form stay in step.
Imports System.Math
Partial Public Class UserForm1
    Inherits System.Windows.Forms.Form

#Region "Functions that check the user input and update the column parameters "


    ''' <summary>
    ''' Returns True when the entry is rejected, meaning the caller should leave, and False when it
    ''' passes every check. Page picks the column type and ci picks the parameter on that page;
    ''' together they index Cfg.ColDims(Page, ci). None of the ByRef arguments is assigned here. The
    ''' function never stores UserDim at ColDims(Page, ci) itself; it writes only derived or
    ''' mirrored entries. Pages other than 1, 3, 4 and 5, and ci values that have no Case, get only
    ''' the generic checks before the Select.
    ''' </summary>
    Private Function CheckColumnDim(ByRef Text As String, ByRef Page As Int16, ByRef ci As Int16) As Boolean
        'Επιστρέφει True, στο User Form όταν θέλουμε να βγει έξω, False όταν συνεχίζονται εντολές
        Dim Flag As Boolean = True, DimOK As Boolean

        'Check that a number is given:
        'πρέπει να δώσετε αριθμό
        If Not IsNumeric(Text) Then
            ' Non-numeric text stops the method before Atof is reached, so Atof only ever sees
            ' text that IsNumeric accepted.
            MsgBox("Πρέπει να δώσετε έναν αριθμό!", MsgBoxStyle.Critical, "Λάθος!")
            Return True
        End If

        'ΝΕΟ ΜΕ TEXTUTILITIES::USERFORMAT: 08/02/19
        Dim UserDim As Double = Atof(Text)    'χρήστης δίνει τιμή
        ' min holds the bound for the generic check and is reused later as a working bound in
        ' several cases. tmp holds the reference dimension that a case compares against.
        Dim min, tmp As Double

        'Check that a positive number is given 
        'πρέπει να δώσετε ΘΕΤΙΚΟ αριθμό
        If UserDim <= 0 Then
            ' Zero and negative values are rejected outright, before the soft minimum check, so
            ' the Yes/No prompt below is never offered for them.
            MsgBox("Πρέπει να δώσετε έναν θετικό αριθμό!", MsgBoxStyle.Critical, "Error!")
            Return True
        End If

        'Is the number OK?
        If Page = 3 And ci = 6 Then min = Cfg.MinDiff Else min = Cfg.MinWidth
        ' The soft lower bound is Cfg.MinDiff for the offset on page 3 (ci = 6) and Cfg.MinWidth
        ' for every other entry. A value under it is not rejected at once; the user is asked
        ' whether to continue.
        If UserDim < min Then
            Dim Reply As MsgBoxResult
            ' MsgBoxStyle.DefaultButton2 makes No the default, so pressing Enter rejects the small
            ' value.
            Reply = MsgBox("Η τιμή που έχετε δώσει είναι πολύ μικρή: " & TextUtilities.UserFormat(UserDim, 1) & " cm!" & Chr(13) & _
                           "Θέλετε να συνεχιστεί το πρόγραμμα με αυτή την τιμή;", _
                           MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, "Προσοχή!")
            ' No rejects the value. Yes lets it go on to the page-specific checks, which can still
            ' reject it.
            If Reply = MsgBoxResult.No Then
                Return True
            Else
                Flag = False
            End If
        End If

        'Proceed to dimension updates
        Flag = False
        ' Each page-specific rule compares UserDim with one or more other entries of
        ' Cfg.ColDims(Page, ...) and requires a gap of at least Cfg.MinDiff. An Exit Select inside
        ' a case leaves only the inner Select on ci. Control then reaches the final assignment,
        ' and the method returns False without doing the symmetric update.
        Select Case Page
            '...........................TYPE 
            '                           Page[1]
            '...........................
            Case 1
                ' Page 1: ci 1 and ci 2 must exceed entries 3 and 4 by MinDiff, and ci 3 and ci 4
                ' must stay MinDiff under entries 1 and 2. For a symmetric type, ci 1 is copied
                ' into entry 2 and ci 3 into entry 4.
                Select Case ci
                    Case 1  'parameter control index
                        'Μήκος (ύψος) κολώνας:
                        tmp = Cfg.ColDims(Page, 3)   'το πάχος της κατακόρυφης κολώνας
                        ' Example: with ColDims(1,3) = 20 and MinDiff = 5, any value under 25 is
                        ' rejected. 25 itself is accepted because the test is strict.
                        If UserDim < (tmp + Cfg.MinDiff) Then
                            'Πολύ μικρή διάσταση ΜΗΚΟΥΣ, πρέπει να είναι μεγαλύτερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μικρή.
                            'Συμπληρώστε μέγεθος μέγιστο: <tmp + cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tmp + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            ' For a non-symmetric type nothing is mirrored, and the method returns
                            ' False from here.
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            Cfg.ColDims(Page, 2) = UserDim
                            ' The mirrored box is enabled only while its text is set and is left
                            ' disabled afterwards, so the user cannot edit a value the code
                            ' derives. The same pattern is used for every mirrored box below.
                            GDim2.Enabled = True
                            GDim2.Text = TextUtilities.UserFormat(UserDim, 1)
                            GDim2.Enabled = False
                        End If
                    Case 2  'parameter control index
                        'προσανατολισμός κολώνας
                        tmp = Cfg.ColDims(Page, 4)  'το πάχος της οριζόντιας κολώνας
                        ' ci 2 is bounded by entry 4, which ci 3 fills in the symmetric case. Each
                        ' bound reads the table as it stands, so the order in which entries are
                        ' confirmed decides which limits apply.
                        If UserDim < (tmp + Cfg.MinDiff) Then
                            'Πολύ μικρή διάσταση, πρέπει να είναι μεγαλύτερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μικρή.
                            'Συμπληρώστε μέγεθος μέγιστο: <tmp + cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tmp + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If
                    Case 3  'parameter control index
                        'μήκος κολώνας
                        tmp = Cfg.ColDims(Page, 1)     'το μήκος της οριζόντιας κολώνας
                        ' Upper bound: the value must stay at least MinDiff below ColDims(1,1).
                        ' For example, 100 with MinDiff 5 allows at most 95.
                        If UserDim > (tmp - Cfg.MinDiff) Then
                            'Πολύ μεγάλη διάσταση ΜΗΚΟΥΣ, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "μήκος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            Cfg.ColDims(Page, 4) = UserDim
                            GDim4.Enabled = True
                            GDim4.Text = TextUtilities.UserFormat(UserDim, 1)
                            GDim4.Enabled = False
                        End If
                    Case 4  'parameter control index
                        'ύψος κολώνας
                        tmp = Cfg.ColDims(Page, 2)     'το μήκος της κατακόρυφης κολώνας
                        ' ci 4 is bounded by entry 2, which ci 1 overwrites for a symmetric type.
                        If UserDim > (tmp - Cfg.MinDiff) Then
                            'Πολύ μεγάλη διάσταση, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "μήκος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If
                End Select
                '...........................TYPE 
                '                           Page[3]
                '...........................
            Case 3
                ' Page 3: ci 1 and ci 3 are checked against entry 3 or entry 1. When symmetric the
                ' margin is twice MinDiff, and otherwise it is entry 6 plus MinDiff. For a
                ' symmetric type both cases recompute entry 6 as half of the leftover difference.
                ' ci 2 uses the larger thickness, ci 4 and ci 5 use an upper bound from entry 2,
                ' and ci 6 checks the offset.
                Select Case ci
                    Case 1  'parameter control index
                        tmp = Cfg.ColDims(Page, 3)     'το πάχος της κατακόρυφης κολώνας
                        Dim tm1 As Double = Cfg.ColDims(Page, 6)
                        'Tι εχουμε; Θελω να δω αν new_flanche_width = πάχος κορμού + πάχος πλευρά
                        ' Αν είναι συμμετρικό:
                        If Cfg.ColTypSymmetry(Page) = True Then
                            ' Symmetric: the excess over entry 3 is split evenly on both sides, so
                            ' each side needs at least MinDiff. For example, ColDims(3,3) = 20
                            ' with MinDiff = 5 requires 30 or more.
                            If UserDim < (tmp + 2 * Cfg.MinDiff) Then
                                DimOK = False
                            Else
                                DimOK = True
                            End If
                        Else
                            ' Non-symmetric: entry 6 is taken as one side, and only the remaining
                            ' side needs MinDiff. For example, 20 + 8 + 5 = 33 is the smallest
                            ' accepted value.
                            If UserDim < (tmp + tm1 + Cfg.MinDiff) Then
                                DimOK = False
                            Else
                                DimOK = True
                            End If
                        End If


                        ' The message follows the same symmetric/non-symmetric split as the test,
                        ' so the minimum it shows matches the bound actually used.
                        If Not DimOK Then                  'είναι πολύ μικρή!
                            If Cfg.ColTypSymmetry(Page) = True Then
                                MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                       "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                       "πλάτος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                       "τουλάχιστον κατά 2*" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                       TextUtilities.UserFormat(tmp + 2 * Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Else
                                MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                       "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                       "πλάτος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                       "τουλάχιστον κατά " & TextUtilities.UserFormat(tm1, 1) & "+" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                       TextUtilities.UserFormat(tmp + tm1 + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")

                            End If

                            Return True
                        Else
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            ' Entry 6 becomes half of what exceeds entry 3, so entering 50 with
                            ' ColDims(3,3) = 20 stores 15. The check above required at least
                            ' 2*MinDiff over entry 3, so the stored value is at least MinDiff.
                            Cfg.ColDims(Page, 6) = ((UserDim - Cfg.ColDims(Page, 3)) / 2)
                            TDim6.Enabled = True
                            TDim6.Text = TextUtilities.UserFormat(Cfg.ColDims(Page, 6), 1)
                            TDim6.Enabled = False
                        End If

                    Case 2  'parameter control index
                        'προσανατολισμός κολώνας
                        tmp = Cfg.ColDims(Page, 5)    'το πάχος της οριζόντιας κολώνας (κάτω)
                        Dim tm1 As Double = Cfg.ColDims(Page, 4)    'το πάχος της οριζόντιας κολώνας (πάνω)

                        ' Αν είναι συμμετρικό:
                        If Cfg.ColTypSymmetry(Page) = True Then
                            tm1 = tmp
                        Else
                            ' When symmetric, entry 5 stands for both thicknesses. Otherwise the
                            ' larger of entries 4 and 5 is used, so the value clears both. For
                            ' example, 15 and 25 with MinDiff 5 need at least 30.
                            If tmp >= tm1 Then
                                tm1 = tmp
                            End If
                        End If
                        ' The message shows the chosen thickness tm1, not tmp, because tm1 may
                        ' hold either entry.
                        If UserDim < (tm1 + Cfg.MinDiff) Then

                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tm1, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tm1 + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")

                            Return True
                        End If
                    Case 3  'parameter control index
                        'μήκος κολώνας
                        'Tι εχουμε;
                        tmp = Cfg.ColDims(Page, 1)    'το μήκος της οριζόντιας κολώνας
                        Dim tm1 As Double = Cfg.ColDims(Page, 6)

                        ' Αν είναι συμμετρικό:
                        If Cfg.ColTypSymmetry(Page) = True Then
                            ' Symmetric: the value must leave at least MinDiff on each side within
                            ' entry 1, so it can be at most ColDims(3,1) - 2*MinDiff.
                            If UserDim > (tmp - 2 * Cfg.MinDiff) Then
                                DimOK = False
                            Else
                                DimOK = True
                            End If
                        Else
                            ' Non-symmetric: the value must leave room for entry 6 on one side
                            ' plus MinDiff. For example, 100 - (8 + 5) = 87 is the largest
                            ' accepted value.
                            If UserDim > (tmp - (tm1 + Cfg.MinDiff)) Then
                                DimOK = False
                            Else
                                DimOK = True
                            End If
                        End If
                        If Not DimOK Then
                            'Πολύ μεγάλη διάσταση ΜΗΚΟΥΣ, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            If Cfg.ColTypSymmetry(Page) = True Then
                                MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                  "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                  "μήκος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                  "τουλάχιστον κατά 2*" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                  TextUtilities.UserFormat(tmp - 2 * Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Else
                                MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                  "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                  "μήκος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                  "τουλάχιστον κατά " & TextUtilities.UserFormat(tm1, 1) & "+" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                  TextUtilities.UserFormat(tmp - (tm1 + Cfg.MinDiff), 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            End If

                            Return True
                        Else
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            ' Entry 6 becomes half of what is left of entry 1, so 100 and 30 give
                            ' 35. ci 1 and ci 3 both rewrite entry 6, so whichever of them is
                            ' accepted last decides its value.
                            Cfg.ColDims(Page, 6) = ((tmp - UserDim) / 2)
                            TDim6.Enabled = True
                            TDim6.Text = TextUtilities.UserFormat(Cfg.ColDims(Page, 6), 1)
                            TDim6.Enabled = False
                        End If
                    Case 4  'parameter control index
                        'ύψος κολώνας
                        tmp = Cfg.ColDims(Page, 2)     'το μήκος της κατακόρυφης κολώνας
                        ' ci 4 and ci 5 share the same upper bound, ColDims(3,2) - MinDiff, though
                        ' only ci 5 mirrors its value.
                        If UserDim > (tmp - Cfg.MinDiff) Then
                            'Πολύ μεγάλη διάσταση, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "ύψος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If
                    Case 5  'parameter control index
                        'πάχος πλευρικού τμήματος (πάνω)
                        tmp = Cfg.ColDims(Page, 2)   'το ύψος της κατακόρυφης κολώνας
                        If UserDim > (tmp - Cfg.MinDiff) Then
                            'Πολύ μεγάλη διάσταση, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "ύψος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            ' For a symmetric type the accepted ci 5 value is copied into entry 4
                            ' and TDim4, so the two entries always match in that mode.
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            Cfg.ColDims(Page, 4) = UserDim
                            TDim4.Enabled = True
                            TDim4.Text = TextUtilities.UserFormat(Cfg.ColDims(Page, 4), 1)
                            TDim4.Enabled = False
                        End If
                    Case 6
                        'Offset 
                        Dim tm1 As Double = Cfg.ColDims(Page, 1)      'το μήκος της κολώνας
                        Dim tm2 As Double = Cfg.ColDims(Page, 3)      'το πάχος της κατακόρυφης κολώνας
                        ' The offset must leave room for entry 3 plus MinDiff inside entry 1. For
                        ' example, 100 - (20 + 5) = 75 is the largest offset accepted. Its lower
                        ' bound was MinDiff, set at the generic check in place of MinWidth.
                        If UserDim > (tm1 - (tm2 + Cfg.MinDiff)) Then
                            'Πολύ μεγάλη διάσταση, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "μήκος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tm1, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(tm2, 1) & "+" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tm1 - (tm2 + Cfg.MinDiff), 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If

                End Select
                '...........................TYPE 
                '                           Page[4]
                '...........................
                'κολώνα Ζ
            Case 4
                ' Page 4: ci 1 and ci 2 must exceed entry 4 by MinDiff, ci 3 must exceed the
                ' larger of entries 5 and 6, and ci 5 and ci 6 must stay MinDiff under entry 3. ci
                ' 4 asks the user whether to keep the horizontal lengths or to move them with the
                ' new value.
                Select Case ci
                    Case 1  'parameter control index
                        'πάχος κορμού
                        tmp = Cfg.ColDims(Page, 4)     'το πάχος της οριζόντιας κολώνας
                        ' For example, ColDims(4,4) = 20 with MinDiff = 5 needs at least 25. For a
                        ' symmetric type the accepted value is also copied into entry 2 and ZDim2.
                        If UserDim < (tmp + Cfg.MinDiff) Then
                            'Πολύ μικρή διάσταση, πρέπει να είναι μεγαλύτερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μικρή.
                            'Συμπληρώστε μέγεθος μέγιστο: <tmp + cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος του κορμού (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tmp + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            Cfg.ColDims(Page, 2) = UserDim
                            ZDim2.Enabled = True
                            ZDim2.Text = TextUtilities.UserFormat(UserDim, 1)
                            ZDim2.Enabled = False
                        End If
                    Case 2  'parameter control index
                        ' πάχος υποβαστάζοντα τμήματος
                        tmp = Cfg.ColDims(Page, 4)    ' πάχος κολώνας
                        If UserDim < (tmp + Cfg.MinDiff) Then
                            'Πολύ μικρή διάσταση, πρέπει να είναι μεγαλύτερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μικρή.
                            'Συμπληρώστε μέγεθος μέγιστο: <tmp + cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος του κορμού (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tmp + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If
                    Case 3  'parameter control index
                        'προσανατολισμός κολώνας
                        'ΕΛΕΓΧΟΣ
                        tmp = Cfg.ColDims(Page, 5)    'το πάχος της οριζόντιας κολώνας (πάνω)
                        Dim tm1 As Double = Cfg.ColDims(Page, 6)    'το πάχος της οριζόντιας κολώνας (κάτω)

                        ' Αν είναι συμμετρικό:
                        If Cfg.ColTypSymmetry(Page) = True Then
                            tm1 = tmp
                        Else
                            ' Same rule as page 3, ci 2, but with entries 5 and 6: the symmetric
                            ' case uses entry 5 alone, and otherwise the larger of the two is
                            ' used.
                            If tmp >= tm1 Then
                                tm1 = tmp
                            End If
                        End If


                        If UserDim < (tm1 + Cfg.MinDiff) Then
                            'Πολύ μικρή διάσταση, πρέπει να είναι μεγαλύτερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μικρή.
                            'Συμπληρώστε μέγεθος μέγιστο: <tmp + cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(tm1, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tm1 + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If
                    Case 4  'parameter control index
                        'μήκος οριζ. μερους (αριστερό)
                        Dim Reply As MsgBoxResult
                        ' Both horizontal lengths are read before the prompt, because the No
                        ' branch below shifts each of them relative to ColDims(4,4).
                        Dim tm1 As Double = Cfg.ColDims(Page, 1)     'το μήκος της κατακόρυφης κάτω κολώνας
                        Dim tm2 As Double = Cfg.ColDims(Page, 2)     'το μήκος της κατακόρυφης επάνω κολώνας

                        Dim Msg As String = "Θέλετε να παραμείνει σταθερό το μήκος των οριζοντίων τμημάτων," & Chr(13) & _
                                "ή να αλλάξουν τα μήκη με βάση το νέο πάχος του κορμού;" & Chr(13) & _
                                "Πατήστε [Yes] για σταθερά οριζόντια μήκη ή [No] για αλλαγή:"

                        ' This prompt appears on every call for page 4, ci 4, before any check. No
                        ' default button is set, so Yes, the first button, is the default.
                        Reply = MsgBox(Msg, MsgBoxStyle.YesNo, "Προσοχή!")

                        If Reply = MsgBoxResult.Yes Then
                            'σταθερά οριζόντια μήκη
                            If Cfg.ColTypSymmetry(Page) Then
                                min = tm1
                            Else
                                ' Yes keeps both lengths, so the value must stay MinDiff under the
                                ' shorter one, or under entry 1 alone when symmetric. For example,
                                ' lengths 80 and 60 with MinDiff 5 allow at most 55.
                                If tm1 <= tm2 Then
                                    min = tm1
                                Else
                                    min = tm2
                                End If
                            End If
                            If UserDim > (min - Cfg.MinDiff) Then
                                MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                         "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                         "μήκος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(min, 1) & ")," & Chr(13) & _
                                         "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                         TextUtilities.UserFormat(min - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                                Return True
                            End If
                        Else
                            Dim DeltaX As Double
                            ' No: each length keeps its distance beyond the current ColDims(4,4)
                            ' and moves with the new value. For example, ColDims(4,1) = 80,
                            ' ColDims(4,4) = 20 and UserDim = 30 give DeltaX = 60 and a new length
                            ' of 90. ColDims(4,4) is read but not written here, so both deltas use
                            ' its value from before this entry. This branch applies no upper-bound
                            ' check.
                            DeltaX = tm1 - Cfg.ColDims(Page, 4)
                            tm1 = UserDim + DeltaX      'tm1 = μήκος στη νέα θέση
                            Cfg.ColDims(Page, 1) = tm1
                            ZDim1.Text = TextUtilities.UserFormat(tm1, 1)

                            DeltaX = tm2 - Cfg.ColDims(Page, 4)
                            tm2 = UserDim + DeltaX      'tm2 = μήκος στη νέα θέση
                            Cfg.ColDims(Page, 2) = tm2
                            ' ZDim1 is written directly. ZDim2 goes through the enable/disable
                            ' pattern only when symmetric, which keeps it read-only in that mode.
                            If Cfg.ColTypSymmetry(Page) Then
                                ZDim2.Enabled = True
                                ZDim2.Text = TextUtilities.UserFormat(tm2, 1)
                                ZDim2.Enabled = False
                            Else
                                ZDim2.Text = TextUtilities.UserFormat(tm2, 1)
                            End If
                        End If

                    Case 5  'parameter control index
                        'μήκος κορμού
                        tmp = Cfg.ColDims(Page, 3)    'το μήκος της κατακόρυφης κολώνας
                        ' ci 5 and ci 6 share the bound ColDims(4,3) - MinDiff. For a symmetric
                        ' type ci 5 is also copied into entry 6 and ZDim6.
                        If UserDim > (tmp - Cfg.MinDiff) Then
                            'Πολύ μεγάλη διάσταση, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "ύψος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            Cfg.ColDims(Page, 6) = UserDim
                            ZDim6.Enabled = True
                            ZDim6.Text = TextUtilities.UserFormat(UserDim, 1)
                            ZDim6.Enabled = False
                        End If
                    Case 6  'parameter control index
                        'ύψος κολώνας
                        tmp = Cfg.ColDims(Page, 3)     'το μήκος της κατακόρυφης κολώνας
                        If UserDim > (tmp - Cfg.MinDiff) Then
                            'Πολύ μεγάλη διάσταση, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "ύψος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If
                End Select

                '...........................TYPE 
                '                           Page[5]
                '...........................

                'κολώνα Τ+Ι
            Case 5
                ' Page 5: ci 1 and ci 3 must exceed entry 6 by MinDiff, and ci 2 and ci 4 must fit
                ' inside entry 5 together with another part. ci 5 must exceed entries 2 and 4
                ' combined. ci 6 repeats the keep-or-shift prompt of page 4, using entries 1, 3
                ' and 6.
                Select Case ci
                    Case 1  'parameter control index
                        'πάχος κορμού
                        tmp = Cfg.ColDims(Page, 6)     'το πάχος της κατακόρυφης κολώνας
                        If UserDim < (tmp + Cfg.MinDiff) Then
                            'Πολύ μικρή διάσταση, πρέπει να είναι μεγαλύτερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μικρή.
                            'Συμπληρώστε μέγεθος μέγιστο: <tmp + cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος του κορμού (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(tmp + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            ' For a symmetric type the accepted ci 1 value is also stored as entry
                            ' 3 and shown in PDim3.
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            Cfg.ColDims(Page, 3) = UserDim
                            PDim3.Enabled = True
                            PDim3.Text = TextUtilities.UserFormat(UserDim, 1)
                            PDim3.Enabled = False
                        End If

                    Case 2  'parameter control index
                        'προσανατολισμός κολώνας
                        '->start T+I
                        If Cfg.ColTypSymmetry(Page) Then min = UserDim Else min = Cfg.ColDims(Page, 4)
                        tmp = Cfg.ColDims(Page, 5)    'το μήκος της κατακόρυφης κολώνας
                        ' In the symmetric case min is UserDim itself, so two equal parts plus
                        ' MinDiff must fit in entry 5. The test then reduces to 2*UserDim <= tmp -
                        ' MinDiff; for example, 100 and 5 allow at most 47.5. Otherwise min is
                        ' entry 4, and the limit is tmp - (ColDims(5,4) + MinDiff).
                        If UserDim > (tmp - (min + Cfg.MinDiff)) Then
                            'Πολύ μεγάλη διάσταση ΜΗΚΟΥΣ, πρέπει να είναι μικρότερη:
                            'Σφάλμα! Η τιμή: <userdim> είναι πολύ μεγάλη.
                            'Συμπληρώστε μέγεθος ελάχιστο: <tmp - cfg.mindiff>
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "μήκος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(min, 1) & "+" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - (min + Cfg.MinDiff), 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        Else
                            If Not Cfg.ColTypSymmetry(Page) Then Exit Select
                            ' Mirrors the accepted ci 2 value into entry 4, which matches the
                            ' symmetric bound above, where both parts were taken as equal.
                            Cfg.ColDims(Page, 4) = UserDim
                            PDim4.Enabled = True
                            PDim4.Text = TextUtilities.UserFormat(UserDim, 1)
                            PDim4.Enabled = False
                        End If
                    Case 3
                        'πλάτος κορμού
                        min = Cfg.ColDims(Page, 6)
                        ' For example, ColDims(5,6) = 25 with MinDiff = 5 needs at least 30. No
                        ' value is mirrored for ci 3.
                        If UserDim < (min + Cfg.MinDiff) Then
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                   "Πρέπει να δώσετε μεγαλύτερη διάσταση από το" & Chr(13) & _
                                   "πλάτος του κορμού (" & TextUtilities.UserFormat(min, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                   TextUtilities.UserFormat(min + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If

                    Case 4
                        'πλάτος ή ύψος υπόβαστου

                        min = Cfg.ColDims(Page, 2) 'το μήκος της επάνω κατακόρυφης 
                        tmp = Cfg.ColDims(Page, 5)
                        ' The value plus entry 2 plus MinDiff must fit within entry 5. For
                        ' example, 100 - (30 + 5) = 65 is the largest accepted value.
                        If UserDim > (tmp - (min + Cfg.MinDiff)) Then
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                   "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                   "μήκος της κατακόρυφης κολώνας (" & TextUtilities.UserFormat(tmp, 1) & ")," & Chr(13) & _
                                   "τουλάχιστον κατά " & TextUtilities.UserFormat(min, 1) & "+" & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                   TextUtilities.UserFormat(tmp - (min + Cfg.MinDiff), 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                            Return True
                        End If

                    Case 5
                        'πάχος πλευρικού
                        Dim tm1 As Double = Cfg.ColDims(Page, 2)
                        Dim tm2 As Double = Cfg.ColDims(Page, 4)
                        ' The value must exceed entries 2 and 4 combined by MinDiff. For example,
                        ' 30 + 25 + 5 = 60 is the smallest accepted value.
                        If UserDim < (tm1 + tm2 + Cfg.MinDiff) Then
                            MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μικρή!" & Chr(13) & _
                                     "Πρέπει να δώσετε μεγαλύτερη διάσταση από τα" & Chr(13) & _
                                     "πλάτη των οριζοντίων τμημάτων (" & TextUtilities.UserFormat(tm1, 1) & "+" & TextUtilities.UserFormat(tm2, 1) & ")," & Chr(13) & _
                                     "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. minimum " & _
                                     TextUtilities.UserFormat(tm1 + tm2 + Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")

                            Return True
                        End If
                    Case 6


                        'offset mikoys aristerou tmhmatos
                        Dim Reply As MsgBoxResult
                        ' tm1 and tm2 are the two lengths that the No branch shifts relative to
                        ' ColDims(5,6).
                        Dim tm1 As Double = Cfg.ColDims(Page, 1)   'το μήκος της κατακόρυφης κολώνας
                        Dim tm2 As Double = Cfg.ColDims(Page, 3)   'το πλάτος του στυλοβάτη 

                        Dim Msg As String = "Θέλετε να παραμείνει σταθερό το μήκος των οριζοντίων τμημάτων," & Chr(13) & _
                                "ή να αλλάξουν τα μήκη με βάση το νέο πάχος του κορμού;" & Chr(13) & _
                                "Πατήστε [Yes] για σταθερά οριζόντια μήκη ή [No] για αλλαγή:"

                        ' Same prompt and default as page 4, ci 4. Yes bounds the value by the
                        ' shorter of entries 1 and 3, or by entry 1 alone when symmetric. No
                        ' shifts both lengths.
                        Reply = MsgBox(Msg, MsgBoxStyle.YesNo, "Προσοχή!")

                        If Reply = MsgBoxResult.Yes Then
                            'σταθερά οριζόντια μήκη
                            If Cfg.ColTypSymmetry(Page) Then
                                min = tm1
                            Else
                                If tm1 <= tm2 Then
                                    min = tm1
                                Else
                                    min = tm2
                                End If
                            End If
                            ' For example, lengths 70 and 50 with MinDiff 5 allow at most 45 when
                            ' not symmetric.
                            If UserDim > (min - Cfg.MinDiff) Then
                                MsgBox("Η τιμή που έχετε δώσει (" & TextUtilities.UserFormat(UserDim, 1) & ") είναι πολύ μεγάλη!" & Chr(13) & _
                                         "Πρέπει να δώσετε μικρότερη διάσταση από το" & Chr(13) & _
                                         "μήκος της οριζόντιας κολώνας (" & TextUtilities.UserFormat(min, 1) & ")," & Chr(13) & _
                                         "τουλάχιστον κατά " & TextUtilities.UserFormat(Cfg.MinDiff, 1) & " cm (δηλ. maximum " & _
                                         TextUtilities.UserFormat(min - Cfg.MinDiff, 1) & " cm)!!", MsgBoxStyle.Critical, "Λάθος!")
                                Return True
                            End If
                        Else
                            Dim DeltaX As Double
                            ' For example, ColDims(5,1) = 70, ColDims(5,6) = 10 and UserDim = 15
                            ' give DeltaX = 60 and a new length of 75. Entry 6 is not rewritten
                            ' here, so both shifts use its value from before this entry, and no
                            ' upper bound is checked.
                            DeltaX = tm1 - Cfg.ColDims(Page, 6)
                            tm1 = UserDim + DeltaX      'tm1 = μήκος στη νέα θέση
                            Cfg.ColDims(Page, 1) = tm1
                            PDim1.Text = TextUtilities.UserFormat(tm1, 1)

                            DeltaX = tm2 - Cfg.ColDims(Page, 6)
                            tm2 = UserDim + DeltaX      'tm2 = μήκος στη νέα θέση
                            Cfg.ColDims(Page, 3) = tm2
                            ' PDim1 is written directly. PDim3 is toggled only when symmetric, so
                            ' it stays read-only in that mode.
                            If Cfg.ColTypSymmetry(Page) Then
                                PDim3.Enabled = True
                                PDim3.Text = TextUtilities.UserFormat(tm2, 1)
                                PDim3.Enabled = False
                            Else
                                PDim3.Text = TextUtilities.UserFormat(tm2, 1)
                            End If
                        End If


                End Select
        End Select

        ' Every rejecting path has already returned True. Flag is False by this point, so every
        ' path that reaches here reports success.
        CheckColumnDim = Flag
    End Function

#End Region

End Class
