Option Explicit On
Imports DevExpress.XtraGrid.Columns
Imports DevExpress.XtraGrid.Views.Base
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports FirebirdSql.Data.Firebird
Imports System.Management
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraTreeList
Partial Public Class frmSearch
    Inherits DevExpress.XtraEditors.XtraForm
    ''' <summary>
    ''' Builds the SQL text for one search pass over CONTAINER rows and, when version search is on,
    ''' a second query over FILEVERSION rows that it leaves in the form field strSqlAllVer. The five
    ''' form flags blnOwner, blnChkby, blnDate, blnSize and blnVer pick exactly one branch of a long
    ''' If/ElseIf chain. Each branch concatenates its own fixed set of AND clauses. Inside a branch,
    ''' the rbtnDate/rbtnDays radio groups choose between explicit and relative dates, and cmbSize
    ''' chooses the size comparison. The container query is stored in strSC(1) and returned, and
    ''' nothing is built unless objMain.blnThread is True.
    ''' </summary>
    Private Function CheckCondition(ByVal strOption As String, ByVal strSearch As String, Optional ByVal strFOLID As String = Nothing) As String
        Dim strSqlCon As String
        Try
            ' Only the two caller-supplied values pass through QuoteLiteral before they are
            ' concatenated, so an apostrophe in the search text becomes two and stays inside its
            ' quoted literal; for example, it's becomes it''s. The column name strOption goes into
            ' upper(...) unchanged. The form values strUID and strCkby are only trimmed, and the
            ' date and size values are only formatted or multiplied. Only the column side of each
            ' LIKE is upper-cased, so rows with upper-case text match only when strSearch already
            ' holds upper-case letters.
            strSearch = QuoteLiteral(strSearch)
            ' strFOLID defaults to Nothing, and QuoteLiteral hands Nothing back unchanged. VB's &
            ' operator treats Nothing as an empty string, so a call without a folder id still
            ' produces a complete FILEID ='' clause instead of throwing. The FILEVERSION queries
            ' compare the same value against substrlen(fileid,1,10).
            strFOLID = QuoteLiteral(strFOLID)
            ' When objMain.blnThread is False, the Else branch leaves at once. The function
            ' returns Nothing and does not touch strSC(1) or strSqlAllVer, so a caller that runs
            ' the result has to handle Nothing.
            If objMain.blnThread = True Then
                ' Every condition in this chain tests all five flags, and each of the 32
                ' True/False combinations has exactly one branch, so the order of the branches
                ' does not change which one runs. No clause is shared between branches. A new
                ' criterion therefore has to be written into every branch that should honour it,
                ' and a change to one clause, such as the size comparison, has to be repeated in
                ' every string that contains it.
                If blnOwner = True And blnChkby = True And blnDate = True And blnSize = True And blnVer = False Then
                    ' rbtnDate is tested first, and rbtnDays is consulted only when rbtnDate's
                    ' index is not 0. If neither group reports index 0, no assignment runs:
                    ' strSqlCon stays Nothing, and that Nothing is stored in strSC(1) and
                    ' returned.
                    If rbtnDate.SelectedIndex = 0 Then
                        ' cmbSize.Text is compared with the exact captions "At least" and "At
                        ' most". Any other text, including an empty or differently cased
                        ' selection, leaves strSqlCon unassigned in this branch. Both comparisons
                        ' are inclusive: "At least" writes FILESIZE >= and "At most" writes
                        ' FILESIZE <=.
                        If cmbSize.Text = "At least" Then
                            ' All four filters apply: owner, checked-out-by, date range and a size
                            ' floor. The column named by strDateCon is bounded on both sides by
                            ' the displayed Text of dtpFrom and dtpThrough, so the literals take
                            ' whatever format those editors show, and the database has to parse
                            ' that format. CHECKOUTFLG='1' accompanies every CHECKOUTBY test in
                            ' this method, so a row with the right CHECKOUTBY value but a
                            ' different flag does not match.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <=' " & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            ' spnSize.Text is a string that late binding converts to a number
                            ' before the multiplication by 1024. A value of 5 becomes 5120, and
                            ' 2.5 becomes 2560. Text that cannot be converted throws an exception,
                            ' which ends in the Catch block and leaves the function returning
                            ' Nothing. The product is then written inside quotes, so the database
                            ' receives it as a string literal compared against FILESIZE.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' The relative window runs from midnight spnDays days before today to
                            ' 23:59:59 today. For example, with spnDays at 7 and today the 10th of
                            ' a month, the lower bound is the 3rd at 00:00:00, which covers eight
                            ' calendar days counting today. In these .NET custom format strings,
                            ' "/" and ":" are replaced by the current culture's date and time
                            ' separators, so the literal follows the machine's culture.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            ' In Format(Today.Date, "MM/dd/yyyy 23:59:59"), the digits are copied
                            ' through literally, because digits are not format specifiers in a
                            ' .NET custom date format. The upper bound is therefore the last
                            ' second of today, whatever time the search runs.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = True And blnChkby = True And blnDate = True And blnSize = True And blnVer = True Then
                    ' Version search is on here as well. The container query in each arm is the
                    ' same string as in the blnVer = False branch above, so any edit to those
                    ' clauses has to be made in both places. What this branch adds is the
                    ' assignment to strSqlAllVer.
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <=' " & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            ' The version table is filtered on its FILECREATEDATE column only when
                            ' strDateCon is exactly "FILECREATEDDATE". For any other date column
                            ' this arm assigns nothing to strSqlAllVer. Because this method never
                            ' clears that field, it then keeps whatever text an earlier call left
                            ' in it.
                            If strDateCon = "FILECREATEDDATE" Then
                                ' When the search column is anything other than VERSIONNOTE, the
                                ' version query has no text filter. It returns every version row
                                ' of the folder that matches the user, date and size bounds. The
                                ' LIKE test on strOption is applied to CONTAINER only.
                                If strOption <> "VERSIONNOTE" Then
                                    ' Version rows are tied to the folder by comparing the first
                                    ' ten characters of fileid, taken with substrlen(fileid,1,10),
                                    ' against strFOLID. The owner test uses USERID in place of
                                    ' OWNERID. The checked-out-by criterion and CHECKOUTFLG are
                                    ' not applied to version rows.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <=' " & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    ' With VERSIONNOTE as the search column, the same upper(...)
                                    ' LIKE test is added to the version query. The note text is
                                    ' then searched in both tables, and the version query narrows
                                    ' to matching notes.
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <=' " & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        ElseIf cmbSize.Text = "At most" Then
                            ' This arm mirrors the at-least arm, with FILESIZE <= in both queries.
                            ' A spin value of 5 admits rows up to and including 5120.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    ' The size bound is computed again from spnSize.Text for the
                                    ' version query. The text is read and converted twice per
                                    ' call, once for each string.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <=' " & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <=' " & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If

                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' This is the relative-days form of the same combination. DateAdd receives
                        ' the negated spin value, so spnDays at 0 gives a window of today alone,
                        ' from 00:00:00 to 23:59:59. Larger values move only the lower bound back.
                        If cmbSize.Text = "At least" Then
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            ' The same FILECREATEDDATE test gates the version query in the days
                            ' arm. For other date columns strSqlAllVer is left as it was.
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    ' The version query rebuilds the window with its own
                                    ' Format(DateAdd(...)) expressions instead of reusing the
                                    ' container's text. A change to how the window is computed has
                                    ' to be copied into both strings, or the two result sets will
                                    ' cover different periods.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    ' The VERSIONNOTE case adds the text match to the version
                                    ' query. This is the only difference from the string above.
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        ElseIf cmbSize.Text = "At most" Then
                            ' The at-most, relative-days arm. Its shape is identical to the
                            ' at-least arm except for the <= comparison on FILESIZE in both
                            ' queries.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If
                    End If
                ElseIf blnOwner = True And blnChkby = True And blnDate = True And blnSize = False And blnVer = False Then
                    ' Size filtering is off in this combination. Only owner, checked-out-by and
                    ' dates narrow the container rows, and neither cmbSize nor spnSize is read, so
                    ' a non-numeric size entry cannot raise an error here.
                    If rbtnDate.SelectedIndex = 0 Then
                        ' The explicit-range form uses the raw editor text for both bounds.
                        ' Whether a bound includes the whole of its last day depends on the time
                        ' part that dtpThrough.Text shows.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' In the relative form the bounds always start at 00:00:00 and end at
                        ' 23:59:59, independent of any time set in the date editors.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                    End If
                ElseIf blnOwner = True And blnChkby = True And blnDate = True And blnSize = False And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' With version search and no size filter, the container query matches the
                        ' blnVer = False branch above. The version query adds only folder, USERID
                        ' and FILECREATEDATE bounds.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                        If strDateCon = "FILECREATEDDATE" Then
                            If strOption <> "VERSIONNOTE" Then
                                ' With no size term, this version query returns every version by
                                ' the owner in the folder within the date range, whatever its note
                                ' or size.
                                strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            Else
                                strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            End If
                        End If

                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' The days window for the container uses strDateCon, while the version
                        ' query below always uses FILECREATEDATE. The two tables are filtered on
                        ' the same column only in the case this If checks for.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                        If strDateCon = "FILECREATEDDATE" Then
                            If strOption <> "VERSIONNOTE" Then
                                ' The version window is recomputed from spnDays.Value and Today,
                                ' the same way as for the container.
                                strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                            Else
                                ' The note text match is added only for the VERSIONNOTE column, as
                                ' in the other version branches.
                                strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                            End If
                        End If

                    End If
                ElseIf blnOwner = True And blnChkby = True And blnDate = False And blnSize = True And blnVer = False Then
                    ' Without a date filter, neither radio group is read, so their state has no
                    ' effect on the result. Only the size comparison is chosen here.
                    If cmbSize.Text = "At least" Then
                        ' Owner, checkout and size floor only: dtpFrom, dtpThrough and spnDays are
                        ' not read in this branch.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and   FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    ElseIf cmbSize.Text = "At most" Then
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    End If
                ElseIf blnOwner = True And blnChkby = True And blnDate = False And blnSize = True And blnVer = True Then
                    ' No date clause is involved here, so the version query is built regardless of
                    ' strDateCon. It is assigned in both the at-least and at-most arms whenever
                    ' cmbSize holds one of the two captions.
                    If cmbSize.Text = "At least" Then
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and   FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            ' The version query filters by folder, USERID and size. The same
                            ' FILESIZE threshold applies to both tables, for example 10 in the
                            ' spin box gives >= 10240 in each.
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf cmbSize.Text = "At most" Then
                        ' This arm uses the at-most comparison for both tables.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = True And blnChkby = True And blnDate = False And blnSize = False And blnVer = False Then
                    ' Owner and checked-out-by only, with no date, size or version clauses. None
                    ' of the date, spin or combo editors are read, so their contents cannot raise
                    ' an exception in this branch.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1'"
                ElseIf blnOwner = True And blnChkby = True And blnDate = False And blnSize = False And blnVer = True Then
                    ' The container query is the same as in the branch above. blnVer only adds the
                    ' version query.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1'"
                    If strOption <> "VERSIONNOTE" Then
                        ' With no date or size filter, this version query returns every version
                        ' row of the folder whose USERID matches strUID, unless VERSIONNOTE is the
                        ' search column.
                        strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "'"
                    Else
                        strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "'"
                    End If

                ElseIf blnOwner = True And blnChkby = False And blnDate = True And blnSize = True And blnVer = False Then
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Checkout is not filtered in this combination. No CHECKOUTBY or
                            ' CHECKOUTFLG clause is written, so rows owned by strUID match
                            ' whatever their checkout state, and strCkby is not read.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' The owner plus relative-days plus size-floor case. It uses the same
                            ' window arithmetic as the checkout branches, only without the
                            ' checkout clauses.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            ' The at-most counterpart of the string above.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = True And blnChkby = False And blnDate = True And blnSize = True And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' The owner, date, size and version combination without checkout. The
                            ' container query equals the blnVer = False branch above, and the
                            ' version query follows the FILECREATEDDATE and VERSIONNOTE gates.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    ' The version filters here are folder, USERID, the
                                    ' FILECREATEDATE range from the two editors' text, and the
                                    ' size floor.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        ElseIf cmbSize.Text = "At most" Then
                            ' The at-most arm writes <= on FILESIZE in both the container and the
                            ' version query.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If

                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Relative days with a size floor. As elsewhere, the version query is
                            ' written only when strDateCon is "FILECREATEDDATE".
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    ' The version window and size repeat the container's
                                    ' expressions exactly, so both tables are searched over the
                                    ' same days and threshold.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        ElseIf cmbSize.Text = "At most" Then
                            ' This at-most, relative-days arm is the last one of the owner, date,
                            ' size and version combination.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') And " & " substrlen(fileid,1,10)='" & strFOLID & "' and " & " USERID ='" & strUID.Trim & "' AND FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If
                    End If
                ElseIf blnOwner = True And blnChkby = False And blnDate = True And blnSize = False And blnVer = False Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' Owner and explicit dates only. Size, checkout and version clauses are
                        ' absent, so only the two date editors and strUID feed the query.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' Owner and a relative-days window. With spnDays at 30, the lower bound is
                        ' midnight thirty days before today.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                    End If
                ElseIf blnOwner = True And blnChkby = False And blnDate = True And blnSize = False And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' With version search on, the container query is unchanged from the
                        ' combination above. The version part depends on strDateCon.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                        If strDateCon = "FILECREATEDDATE" Then
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and  USERID='" & strUID.Trim & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                        End If

                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' The relative-days container query for the owner, date and version
                        ' combination.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                        If strDateCon = "FILECREATEDDATE" Then
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and  USERID='" & strUID.Trim & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                        End If

                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = True And blnSize = False And blnVer = False Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' Folder and dates only. Neither owner nor checkout is filtered, so strUID
                        ' and strCkby are not read.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' Relative window over the whole folder, with no owner or checkout
                        ' restriction.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = True And blnSize = False And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' The container query for the date and version combination without owner
                        ' or checkout.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                        ' The version query is assigned only under the FILECREATEDDATE date
                        ' column, as in the other dated version branches.
                        If strDateCon = "FILECREATEDDATE" Then
                            If strOption <> "VERSIONNOTE" Then
                                ' No USERID term appears, because blnOwner is False. Every version
                                ' in the folder within the range matches when VERSIONNOTE is not
                                ' the search column.
                                strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            Else
                                strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            End If
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' The container query for the relative-days form of the date and version
                        ' combination.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                        If strDateCon = "FILECREATEDDATE" Then
                            If strOption <> "VERSIONNOTE" Then
                                strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            Else
                                strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            End If
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = False And blnSize = False And blnVer = False Then
                    ' With every flag off, the query reduces to the text match and the folder id.
                    ' This is the widest container search this method builds.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "'"
                ElseIf blnOwner = False And blnChkby = False And blnDate = False And blnSize = False And blnVer = True Then
                    ' The container query is identical to the all-flags-off case. Only the version
                    ' query below differs.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "'"
                    If strOption <> "VERSIONNOTE" Then
                        ' With no filter but the folder, this version query selects every version
                        ' of every file whose fileid begins with strFOLID, unless VERSIONNOTE adds
                        ' the text match.
                        strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "'"
                    Else
                        strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "'"
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = False And blnSize = False And blnVer = False Then
                    ' Checkout only: rows in the folder whose CHECKOUTBY equals the trimmed
                    ' strCkby and whose CHECKOUTFLG is '1'.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1'"
                ElseIf blnOwner = False And blnChkby = True And blnDate = False And blnSize = False And blnVer = True Then
                    ' The same container query as the branch above, with the version query added
                    ' below.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1'"
                    If strOption <> "VERSIONNOTE" Then
                        ' Checkout does not reach the version table, and blnOwner is False, so
                        ' this version query is the same string as the one for all flags off
                        ' except blnVer.
                        strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "'"
                    Else
                        strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "'"
                    End If
                ElseIf blnOwner = True And blnChkby = False And blnDate = False And blnSize = False And blnVer = False Then
                    ' Owner only: rows in the folder whose OWNERID equals the trimmed strUID, with
                    ' no checkout state tested.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "'"
                ElseIf blnOwner = True And blnChkby = False And blnDate = False And blnSize = False And blnVer = True Then
                    ' The owner-only container query again. The version query below restricts by
                    ' USERID as well.
                    strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "'"
                    If strOption <> "VERSIONNOTE" Then
                        ' Versions in the folder recorded with USERID equal to strUID, with no
                        ' date or size bounds.
                        strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and USERID ='" & strUID.Trim & "'"
                    Else
                        strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and USERID ='" & strUID.Trim & "'"
                    End If
                ElseIf blnOwner = True And blnChkby = False And blnDate = False And blnSize = True And blnVer = False Then
                    ' Owner and size only, so the date editors and radio groups are ignored.
                    If cmbSize.Text = "At least" Then
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    ElseIf cmbSize.Text = "At most" Then
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    End If
                ElseIf blnOwner = True And blnChkby = False And blnDate = False And blnSize = True And blnVer = True Then
                    If cmbSize.Text = "At least" Then
                        ' The owner, size and version combination. Its version queries need no
                        ' FILECREATEDDATE gate, because there is no date clause.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            ' The size floor and USERID restrict the version rows alongside the
                            ' folder prefix.
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and  USERID='" & strUID.Trim & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and  USERID='" & strUID.Trim & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf cmbSize.Text = "At most" Then
                        ' The at-most arm of the owner, size and version combination.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  OWNERID='" & strUID.Trim & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and  USERID='" & strUID.Trim & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and  USERID='" & strUID.Trim & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = True And blnSize = True And blnVer = False Then
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Checkout, explicit dates and a size floor, without an owner filter.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' The relative-days form of checkout plus date plus size.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            ' The same window, with FILESIZE <= for the at-most selection.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = True And blnSize = True And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Checkout, dates, size and version. Owner is off, so the version
                            ' queries below carry no USERID term.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    ' The version filters are folder, FILECREATEDATE range and
                                    ' size floor only.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') AND " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If

                        ElseIf cmbSize.Text = "At most" Then
                            ' The at-most arm for this combination, using the same date text from
                            ' both editors.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' The relative-days arm of the checkout, date, size and version
                            ' combination.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"

                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    ' The version window is recomputed from spnDays and today,
                                    ' matching the container's bounds.
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If

                        ElseIf cmbSize.Text = "At most" Then
                            ' The at-most, relative-days container query for this combination.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = True And blnSize = True And blnVer = False Then
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Dates and size only, over the whole folder, with no owner or
                            ' checkout restriction.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Relative days with a size floor, across all owners.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        ElseIf cmbSize.Text = "At most" Then
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = True And blnSize = True And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Dates, size and version with no owner or checkout. The version query
                            ' is gated on FILECREATEDDATE and filtered only by folder, dates and
                            ' size.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        ElseIf cmbSize.Text = "At most" Then
                            ' The at-most arm of the same combination.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <='" & Me.dtpThrough.Text & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        If cmbSize.Text = "At least" Then
                            ' Relative-days arm. Both tables get the same window and threshold
                            ' when the version query is written.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        ElseIf cmbSize.Text = "At most" Then
                            ' The final arm of the dates, size and version combination: relative
                            ' days with an at-most size.
                            strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                            If strDateCon = "FILECREATEDDATE" Then
                                If strOption <> "VERSIONNOTE" Then
                                    strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                Else
                                    strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                                End If
                            End If
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = False And blnSize = True And blnVer = False Then
                    If cmbSize.Text = "At least" Then
                        ' Size only, over the whole folder. For example, "At least" with 1 in the
                        ' spin box keeps rows whose FILESIZE is at least 1024.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    ElseIf cmbSize.Text = "At most" Then
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    End If
                ElseIf blnOwner = False And blnChkby = False And blnDate = False And blnSize = True And blnVer = True Then
                    ' The size and version combination. Both arms build a version query, whatever
                    ' strDateCon holds.
                    If cmbSize.Text = "At least" Then
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            ' The version rows are filtered by folder and size alone, since no
                            ' owner or checkout restriction is active.
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf cmbSize.Text = "At most" Then
                        ' The at-most arm, using <= in both queries.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            strSqlAllVer = "select * from fileversion where " & " substrlen(fileid,1,10)='" & strFOLID & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "select * from fileversion where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and " & " substrlen(fileid,1,10)='" & strFOLID & "' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = True And blnSize = False And blnVer = False Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' Checkout and explicit dates, without size or owner.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' Checkout with a relative-days window.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = True And blnSize = False And blnVer = True Then
                    If rbtnDate.SelectedIndex = 0 Then
                        ' The container part of the checkout, date and version combination is the
                        ' same as in the branch above.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "' and CHECKOUTFLG='1' and  " & strDateCon & ">= '" & Me.dtpFrom.Text & "' AND " & strDateCon & " <= '" & Me.dtpThrough.Text & "'"
                        If strDateCon = "FILECREATEDDATE" Then
                            If strOption <> "VERSIONNOTE" Then
                                strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and USERID ='" & strUID.Trim & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            Else
                                strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and   SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and USERID ='" & strUID.Trim & "' and FILECREATEDATE>= '" & Me.dtpFrom.Text & "' AND FILECREATEDATE <= '" & Me.dtpThrough.Text & "'"
                            End If
                        End If

                    ElseIf rbtnDays.SelectedIndex = 0 Then
                        ' The relative-days container query for the checkout, date and version
                        ' combination.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and " & strDateCon & ">= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND " & strDateCon & " <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                        If strDateCon = "FILECREATEDDATE" Then
                            If strOption <> "VERSIONNOTE" Then
                                strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and USERID ='" & strUID.Trim & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                            Else
                                strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and USERID ='" & strUID.Trim & "' and FILECREATEDATE>= '" & Format(DateAdd(DateInterval.Day, -spnDays.Value, Today.Date), "MM/dd/yyyy HH:mm:ss") & "' AND FILECREATEDATE <= '" & Format(Today.Date, "MM/dd/yyyy 23:59:59") & "' "
                            End If
                        End If
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = False And blnSize = True And blnVer = False Then
                    If cmbSize.Text = "At least" Then
                        ' Checkout and a size floor, with no dates, so the radio groups and date
                        ' editors are not read.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    ElseIf cmbSize.Text = "At most" Then
                        ' Checkout with a size ceiling.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                    End If
                ElseIf blnOwner = False And blnChkby = True And blnDate = False And blnSize = True And blnVer = True Then
                    If cmbSize.Text = "At least" Then
                        ' Checkout, size and version. The version query below ignores checkout and
                        ' owner and keeps only folder, size and, for VERSIONNOTE, the text.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and  FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and FILESIZE >= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    ElseIf cmbSize.Text = "At most" Then
                        ' The at-most arm of the checkout, size and version combination.
                        strSqlCon = "SELECT * FROM CONTAINER where " & " (upper(" & strOption & ") like '%" & strSearch & "%') and FILEID ='" & strFOLID & "' and  CHECKOUTBY ='" & strCkby.Trim & "'and CHECKOUTFLG='1' and  FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        If strOption <> "VERSIONNOTE" Then
                            strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        Else
                            strSqlAllVer = "SELECT * FROM FILEVERSION WHERE  (upper(" & strOption & ") like '%" & strSearch & "%') and  SUBSTRLEN(FILEID,1,10) ='" & strFOLID & "' and FILESIZE <= '" & CStr(Me.spnSize.Text * 1024) & "'"
                        End If
                    End If
                End If
                ' strSC(1) receives the container query only after a branch finished without
                ' throwing. On an exception, or when blnThread is False, this slot keeps its
                ' earlier value. It receives Nothing when the radio groups or cmbSize matched none
                ' of the tested values.
                strSC(1) = strSqlCon
                ' The return value and strSC(1) hold the same string. strSqlAllVer is a separate
                ' side output, so a caller that needs the version query reads that field after
                ' this call returns.
                Return strSqlCon
            Else
                Exit Function
            End If
        Catch ex As Exception
            ' Any exception ends the method through this handler, so it returns Nothing. A message
            ' box with the full exception text appears only when Show_Error is True; otherwise the
            ' user gets no message.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function

    ''' <summary>
    ''' Doubles every single quote so that the value can sit inside a single-quoted SQL literal:
    ''' ab'c becomes ab''c, and a lone ' becomes ''. Other characters pass through unchanged,
    ''' including % and _, which the LIKE clauses above treat as wildcards.
    ''' </summary>
    Private Shared Function QuoteLiteral(ByVal strValue As String) As String
        ' Nothing is returned as Nothing instead of calling Replace on it, which would throw. The
        ' optional strFOLID therefore keeps its default through the quoting step.
        If strValue Is Nothing Then
            Return Nothing
        End If
        Return strValue.Replace("'", "''")
    End Function

End Class
