' Holds the audit and profile-saving logic of the profile form. SetParentSettings loads an item's
' saved audit flags from audittrail into the audit checkboxes, and the checkbox handlers keep the
' select-all box in step and mark the form dirty through bolAudit, bolProfile and the Apply
' button. SaveAuditTrail writes the checked flags back through clsAudit_Trail. changeProfile saves
' either a folder's profile assignments or a file's property values. Every database step runs on
' the shared fbcon connection, most of them inside the shared transaction myTrans, and strTag
' tells the two save paths apart.
Imports System.IO
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Nodes
Imports DevelopDotNet.Compression
Imports DevExpress.XtraEditors

Partial Public Class frmFolProfile
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Loads the audit flags of fileFolderid into the checkboxes. A column value of 0 clears its
    ''' box, 1 sets it, and any other value leaves the box as it was. When several rows match, the
    ''' last row read decides each box.
    ''' </summary>
    Private Sub SetParentSettings()
        bolauditCheck = True

        Try
            Dim cmdSub As FbCommand = New FbCommand("select subsettings,Aadd,acopy,amove,aviewed,arename,movedtotrash,arestored,versionchanged,ascanned,checkedin,checkedout,profilechanged,permanentdeleted,subsettings,changeaudit from audittrail where fileid=@FID", fbcon)
            cmdSub.Parameters.Add("@FID", fileFolderid)

            Dim subdr As FbDataReader = cmdSub.ExecuteReader
            While subdr.Read
                If subdr("aadd") = 0 Then
                    chkAdd.Checked = False

                ElseIf subdr("aadd") = 1 Then
                    chkAdd.Checked = True

                End If


                If subdr("acopy") = 0 Then
                    chkCopy.Checked = False

                ElseIf subdr("acopy") = 1 Then
                    chkCopy.Checked = True

                End If

                If subdr("amove") = 0 Then
                    chkMove.Checked = False

                ElseIf subdr("amove") = 1 Then
                    chkMove.Checked = True

                End If

                If subdr("aviewed") = 0 Then
                    chkView.Checked = False

                ElseIf subdr("aviewed") = 1 Then
                    chkView.Checked = True

                End If

                If subdr("arename") = 0 Then
                    chkRename.Checked = False

                ElseIf subdr("arename") = 1 Then
                    chkRename.Checked = True

                End If

                If subdr("movedtotrash") = 0 Then
                    chkMoved2Trash.Checked = False

                ElseIf subdr("movedtotrash") = 1 Then
                    chkMoved2Trash.Checked = True

                End If

                If subdr("arestored") = 0 Then
                    chkRestore.Checked = False

                ElseIf subdr("arestored") = 1 Then
                    chkRestore.Checked = True

                End If

                If subdr("versionchanged") = 0 Then
                    chkVersion.Checked = False

                ElseIf subdr("versionchanged") = 1 Then
                    chkVersion.Checked = True

                End If

                If subdr("ascanned") = 0 Then
                    chkScanned.Checked = False

                ElseIf subdr("ascanned") = 1 Then
                    chkScanned.Checked = True

                End If

                If subdr("checkedin") = 0 Then
                    chkCheckedin.Checked = False

                ElseIf subdr("checkedin") = 1 Then
                    chkCheckedin.Checked = True

                End If

                If subdr("checkedout") = 0 Then
                    chkCheckedout.Checked = False

                ElseIf subdr("checkedout") = 1 Then
                    chkCheckedout.Checked = True

                End If

                If subdr("profilechanged") = 0 Then
                    chkProfile.Checked = False

                ElseIf subdr("profilechanged") = 1 Then
                    chkProfile.Checked = True

                End If

                If subdr("permanentdeleted") = 0 Then
                    chkPerDeleted.Checked = False

                ElseIf subdr("permanentdeleted") = 1 Then
                    chkPerDeleted.Checked = True

                End If

                If subdr("changeaudit") = 0 Then
                    ChkAudit.Checked = False

                ElseIf subdr("changeaudit") = 1 Then
                    ChkAudit.Checked = True

                End If

            End While
            subdr.Close()
            cmdSub.Dispose()

            ' Setting Checked above fires the checkbox handlers, which set bolAudit and enable
            ' Apply, so bolAudit is cleared here and loading alone does not count as a user
            ' change. On an error this line is skipped and bolAudit stays as the handlers left it.
            bolAudit = False

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Writes the flags packed by GetAuditFlags through clsAudit_Trail inside the caller's
    ''' transaction mytrans, and passes mode on unchanged. Errors are shown and then rethrown, so
    ''' the caller learns of the failure and can act on mytrans.
    ''' </summary>
    Private Sub SaveAuditTrail(ByVal mode As Int16, ByVal DrFolId As String, ByVal mytrans As FbTransaction)
        'SAving Audit Trail
        Dim ObjAudit_Trail As New clsAudit_Trail

        Try
            Dim strFirst As String = GetAuditFlags()

            ' Ids starting with "FL" are saved with "1", all others with "0". An id shorter than
            ' two characters throws here; the catch reports it and passes it on, so nothing is saved.
            If DrFolId.Substring(0, 2) = "FL" Then
                ObjAudit_Trail.Save_AuditTrail(mode, "1", DrFolId, strFirst, mytrans)
            Else
                ObjAudit_Trail.Save_AuditTrail(mode, "0", DrFolId, strFirst, mytrans)
            End If

        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            Throw

        End Try
    End Sub

    ''' <summary>
    ''' Only raises bolGenaral. No Handles clause is attached in this declaration.
    ''' </summary>
    Private Sub btnOwn_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        'Setting the flag for Owner level access
        Try
            bolGenaral = True

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Saves one of two ways, chosen by strTag. An id starting with "FD" saves the folder's profile
    ''' assignments, and any other id replaces the file's property values. All commands run on fbcon
    ''' within myTrans, and committing is left to the caller. Returns True on success. Returns False
    ''' when no default is chosen, when the user declines the removal prompt, or after an error.
    ''' </summary>
    Private Function changeProfile() As Boolean
        'Saving teh Profile
        Try
            If strTag.StartsWith("FD") Then
                ' When NoDefaultChosen is True the save is refused and the user is sent back to the
                ' grid.
                If NoDefaultChosen() Then
                    XtraMessageBox.Show(Message("A21"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    dgridProfile.Focus()
                    Return False

                End If

                Dim i As Integer
                Dim intMode As Integer = 0
                ' Looks at each row whose Add cell is "0" and asks RECFILPROFILE (@INTID 1) about
                ' that profile. A first column of "f" in any returned row brings up the prompt.
                ' The scan ends at the first such profile, so the question is asked at most once.
                For i = 0 To dgridviewprof.RowCount - 1

                    'If the profile deletion option is unchecked

                    If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Add")) = "0" Then

                        'Check if the profile is default for some files or not

                        Dim fcmd As FbCommand = New FbCommand("RECFILPROFILE", fbcon, myTrans)
                        With fcmd
                            .Parameters.Clear()
                            .CommandType = CommandType.StoredProcedure

                            'Passing Parameters

                            .Parameters.Add("@INTID", 1)
                            .Parameters.Add("@FLID", strTag)
                            .Parameters.Add("@PFID", dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("ProfileID")))

                        End With

                        Dim fdr As FbDataReader

                        'Reading Datas

                        fdr = fcmd.ExecuteReader

                        While fdr.Read()

                            If fdr(0) = "f" Then
                                ' Yes sets intMode 1, which removes the profiles from the files
                                ' below. No sets intMode 2, which abandons the save.
                                If XtraMessageBox.Show(Message("A127") & vbCrLf & Message("A128"), strDPETitle, MessageBoxButtons.YesNo, MessageBoxIcon.Question) = Windows.Forms.DialogResult.Yes Then
                                    intMode = 1
                                Else
                                    intMode = 2

                                End If
                                Exit While

                            End If
                        End While

                        If intMode > 0 Then
                            ' The reader is closed on both exits, so no open reader is left before
                            ' the next command runs on the connection.
                            fdr.Close()
                            Exit For

                        End If

                        fdr.Close()

                    End If
                Next

                If intMode = 1 Then

                    ' On Yes, @INTID 2 runs for every row whose Add cell is "0", not only the row
                    ' that caused the prompt. For example, if rows 2 and 5 are both unticked and
                    ' row 2 raised the prompt, both rows are processed.
                    Dim fcmd As FbCommand = New FbCommand("RECFILPROFILE", fbcon, myTrans)

                    'Recusrively deleting the profile from all files

                    For i = 0 To dgridviewprof.RowCount - 1

                        If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Add")) = "0" Then


                            With fcmd
                                .Parameters.Clear()
                                .CommandType = CommandType.StoredProcedure

                                .Parameters.Add("@INTID", 2)
                                .Parameters.Add("@FLID", strTag)
                                .Parameters.Add("@PFID", dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("ProfileID")))
                                .ExecuteNonQuery()

                            End With
                        End If
                    Next
                ElseIf intMode = 2 Then
                    ' Returns before any default update or savedata, so this path writes nothing
                    ' after the prompt.
                    Return False

                End If


                ' Only rows whose Default cell is "1" reach RECFOLPROFILE. The inner test repeats
                ' that same condition, so @DFID is "1" on every call.
                Dim ncmd As FbCommand = New FbCommand("RECFOLPROFILE", fbcon, myTrans)
                'Updating the default profile info
                For i = 0 To dgridviewprof.RowCount - 1


                    If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Default")) = "1" Then
                        With ncmd
                            .Parameters.Clear()
                            .CommandType = CommandType.StoredProcedure

                            .Parameters.Add("@INTID", 1)
                            .Parameters.Add("@FLID", strTag)
                            .Parameters.Add("@PFID", dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("ProfileID")))
                            If dgridviewprof.GetRowCellValue(i, dgridviewprof.Columns("Default")) = "1" Then
                                .Parameters.Add("@DFID", "1")

                            Else
                                .Parameters.Add("@DFID", "0")

                            End If
                            .ExecuteNonQuery()


                        End With
                    End If
                Next
                ncmd.Dispose()
                ' savedata runs only after every removal and default update above has finished
                ' without an error.
                savedata()
            Else
                ' Every existing fileprofile row of this file is deleted first and then each grid
                ' row is inserted again, so a property missing from the grid ends up with no row.
                Dim cmdDel3 As New FbCommand("Delete from fileprofile where fileid=@FID", fbcon, myTrans)
                cmdDel3.Parameters.Add("@FID", strTag)
                cmdDel3.ExecuteNonQuery()
                cmdDel3.Dispose()
                'Inserting the Property values for this file
                Dim proId As Integer
                Dim proVal As String
                Dim foldercmd As FbCommand = New FbCommand
                foldercmd.Connection = fbcon
                foldercmd.Transaction = myTrans
                Dim i As Integer
                ' Grid columns are used by position: 0 holds the property id, 2 the value and 3
                ' the type name ("Date", "Text" or other).
                For i = 0 To GridViewProp.RowCount - 1
                    proId = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(0))
                    If GridViewProp.GetRowCellValue(i, GridViewProp.Columns(3)) = "Date" Then
                        If IsDBNull(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))) Then
                            proVal = ""
                        ElseIf GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) = "" Then
                            proVal = ""
                        Else
                            proVal = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))
                            ' A Date value keeps only the text before its first space, so a cell
                            ' holding "A B" is stored as "A". A DBNull or empty cell is stored as
                            ' "".
                            Dim datesplit(2) As String
                            datesplit = proVal.Split(New [Char]() {" "c})
                            proVal = datesplit(0).ToString
                        End If
                    ElseIf GridViewProp.GetRowCellValue(i, GridViewProp.Columns(3)) = "Text" Then
                        If IsDBNull(GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))) Then
                            proVal = ""
                        ElseIf GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2)) = "" Then
                            proVal = ""
                        Else
                            proVal = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))
                            ' A Text value not yet listed in PROPERTYVALUE for this property is
                            ' added there with flag '1' and a new PID from Max_ID, so it appears
                            ' among that property's known values.
                            If CheckPropertyExists(proVal, proId) Then

                                proVal = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))

                            Else
                                Dim intPid As Integer = Max_ID("PID", "PROPERTYVALUE", myTrans)
                                strSql = "Insert into PROPERTYVALUE(PID,PROPERTYID,PROPERTYVALUE,PROPERTYFLAG) values(" & intPid & "," & proId & ",@PVAL,'1')"
                                Dim propvalcmd = New FbCommand(strSql, fbcon, myTrans)
                                propvalcmd.Parameters.Add("@PVAL", proVal)
                                propvalcmd.ExecuteNonQuery()

                            End If
                        End If

                    Else
                        ' Any other type stores the cell value as it is, DBNull included.
                        proVal = GridViewProp.GetRowCellValue(i, GridViewProp.Columns(2))
                    End If
                    With foldercmd
                        .Parameters.Clear()
                        .CommandText = "NEWFILEPROFILE"
                        .CommandType = CommandType.StoredProcedure
                        .Parameters.Add("@FLID", strTag.Trim)
                        ' Every row is saved under the same profile id, intpfid, which comes from
                        ' form state rather than from the grid.
                        .Parameters.Add("@PFID", intpfid)
                        .Parameters.Add("@PRID", proId)
                        .Parameters.Add("@PFVAL", proVal)
                        ' A failing row stops the save and the error is passed on. The
                        ' caller then rolls back, which puts back the values deleted above.
                        Try

                            .ExecuteNonQuery()
                        Catch ex As Exception
                            Throw

                        End Try

                    End With
                Next
                foldercmd.Dispose()
                ' stoprofile runs once, after all property rows are written, inside the same
                ' transaction.
                stoprofile(strTag, strpath, strflname, myTrans)
            End If
            ' Any error in the steps above lands in the catch, which shows it. The function then ends
            ' without a return and yields False, the Boolean default.
            Return True
        Catch ex As Exception
            XtraMessageBox.Show(ex.ToString, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Error)

        End Try
    End Function

    ''' <summary>
    ''' Returns True when a non-null PROPERTYVALUE row for intPropID matches the value. Otherwise,
    ''' or after an error, it reaches the end without a return and yields False.
    ''' </summary>
    Private Function CheckPropertyExists(ByVal strPropValue As String, ByVal intPropID As Integer) As Boolean
        'Checking the property existence
        Dim cmdCheck As FbCommand
        Try
            ' The match ignores case on both sides and compares the whole value exactly.
            cmdCheck = New FbCommand("select PROPERTYVALUE from PROPERTYVALUE where PROPERTYID=" & intPropID & " and  Upper(PROPERTYVALUE) = @PVAL", fbcon, myTrans)
            ' Only the search value is trimmed. A stored " x" becomes " X", which does not match
            ' the search value "X".
            cmdCheck.Parameters.Add("@PVAL", UCase(Trim(strPropValue)))
            If Not (cmdCheck.ExecuteScalar Is DBNull.Value Or cmdCheck.ExecuteScalar Is Nothing) Then
                cmdCheck.Dispose()
                Return True

            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If

        End Try
    End Function

    ''' <summary>
    ''' Marks the audit settings as changed, so Apply becomes available.
    ''' </summary>
    Private Sub chkSubsettings_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkSubsettings.CheckedChanged
        Try
            btnApply.Enabled = True
            bolAudit = True

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Ticking chkAll sets all fourteen audit boxes. Unticking clears them only while every listed
    ''' box is still checked, which happens when the user unticks chkAll directly. When
    ''' chkAdd_CheckedChanged clears chkAll because one box went off, the test fails and the other
    ''' boxes keep their state.
    ''' </summary>
    Private Sub chkAll_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAll.CheckedChanged
        'Getting All permissions fro the combo action
        Try


            If chkAll.Checked = True Then
                ' Each assignment fires chkAdd_CheckedChanged, which can clear chkAll partway
                ' through. The Else guard then leaves the boxes alone, and once ChkAudit is set
                ' the handler finds them all checked and ticks chkAll again.
                chkAdd.Checked = True
                chkCheckedin.Checked = True
                chkCheckedout.Checked = True
                chkCopy.Checked = True
                chkMove.Checked = True
                chkMoved2Trash.Checked = True
                chkPerDeleted.Checked = True
                chkProfile.Checked = True
                chkRename.Checked = True
                chkRestore.Checked = True
                chkScanned.Checked = True
                chkVersion.Checked = True
                chkView.Checked = True
                ChkAudit.Checked = True

            Else
                ' chkScanned is not part of this test, because it follows chkAdd.
                If chkAdd.Checked And ChkAudit.Checked And chkCheckedin.Checked And chkCheckedout.Checked And chkCopy.Checked And chkMove.Checked And chkMoved2Trash.Checked And chkPerDeleted.Checked And chkPerDeleted.Checked And chkProfile.Checked And chkRename.Checked And chkRestore.Checked And chkVersion.Checked And chkView.Checked Then
                    chkAdd.Checked = False
                    chkCheckedin.Checked = False
                    chkCheckedout.Checked = False
                    chkCopy.Checked = False
                    chkMove.Checked = False
                    chkMoved2Trash.Checked = False
                    chkPerDeleted.Checked = False
                    chkProfile.Checked = False
                    chkRename.Checked = False
                    chkRestore.Checked = False
                    chkScanned.Checked = False
                    chkVersion.Checked = False
                    chkView.Checked = False
                    ChkAudit.Checked = False
                    chkView.Enabled = True
                    btnApply.Enabled = True
                    bolAudit = True
                End If
            End If

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If

        End Try
    End Sub

    ''' <summary>
    ''' Shared by the fourteen audit boxes. It ticks chkAll when every listed box is checked and
    ''' clears it otherwise (chkScanned is not tested), then marks the audit settings as changed.
    ''' </summary>
    Private Sub chkAdd_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdd.CheckedChanged, chkCheckedin.CheckedChanged, chkCheckedout.CheckedChanged, chkCopy.CheckedChanged, chkMove.CheckedChanged, chkMoved2Trash.CheckedChanged, chkPerDeleted.CheckedChanged, chkProfile.CheckedChanged, chkRename.CheckedChanged, chkRestore.CheckedChanged, chkVersion.CheckedChanged, chkScanned.CheckedChanged, chkView.CheckedChanged, ChkAudit.CheckedChanged
        'Getting Select All option enabled
        If chkAdd.Checked And ChkAudit.Checked And chkCheckedin.Checked And chkCheckedout.Checked And chkCopy.Checked And chkMove.Checked And chkMoved2Trash.Checked And chkPerDeleted.Checked And chkPerDeleted.Checked And chkProfile.Checked And chkRename.Checked And chkRestore.Checked And chkVersion.Checked And chkView.Checked Then
            chkAll.Checked = True
        Else
            chkAll.Checked = False
        End If
        Try
            ' chkScanned always takes chkAdd's state after any of these boxes changes. Changing
            ' chkScanned fires this handler again, which assigns the same state, so the chain
            ' stops there.
            chkScanned.CheckState = chkAdd.CheckState
            btnApply.Enabled = True
            bolAudit = True
        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Marks the profile as changed through bolProfile rather than bolAudit, and enables Apply.
    ''' </summary>
    Private Sub chkApfol_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkApfol.CheckedChanged

        Try
            btnApply.Enabled = True
            bolProfile = True

        Catch exp As Exception
            If Show_Error Then
                MessageBox.Show(exp.ToString)
            End If

        End Try
    End Sub

End Class
