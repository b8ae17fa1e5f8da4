' Handles the scanner form's shutdown, the profile grid's per-row editors, and the choice of a
' free numbered output file name. On closing, On_Closing decides whether the form may close; if it
' may, the multipage file is ended, the scanner is cleared, any checkout is undone, and leftover
' temporary scan images are deleted; otherwise the close is cancelled. The grid handlers choose an
' editor for each DEFAULTVALUE cell from that row's DATATYPE, and keep the floating cmbtemp combo
' aligned with that column. Errors are shown only when Show_Error is set.
Imports System.IO
Imports System.Runtime.InteropServices
Imports DevExpress.XtraEditors.Repository
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid.Views.Grid.ViewInfo
Imports DevExpress.XtraGrid.Views.BandedGrid
Imports DevExpress.XtraBars
Imports DevExpress.XtraGrid.Columns
Partial Public Class frmScanner
    Inherits DevExpress.XtraEditors.XtraForm

    ''' <summary>
    ''' Runs after the form has closed and disposes the advanced settings form only if one was
    ''' created.
    ''' </summary>
    Private Sub frmScanner_Closed(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Closed
        Try
            MainModule.optimizeMemory()
            System.Windows.Forms.Application.DoEvents()
            If IsNothing(objfrmAdvancedSettings) = False Then
                objfrmAdvancedSettings.Dispose()
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
    Private Sub frmScanner_Closing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Try
            ' A false blnclose means the close has not been approved yet, so On_Closing decides; a
            ' true value skips that prompt.
            If blnclose = False Then
                blnclose = On_Closing()
            End If

            If blnclose = True Then
                ' The open multipage file is ended before the scanner is cleared and temporary
                ' files are deleted, so its output is written out first.
                EZTwain.EndMultipageFile() 'To end multipagefile save 
                CloseClearScanner()
                ' A checkout exists only when appending, either by flag or because an append file
                ' id is set.
                If blnApndflg = True Or Not strApndFileId Is Nothing Then
                    ' Without keep-checkout, the checkout is released when the button reads
                    ' "&Scan" and Save is disabled, meaning nothing is pending, or when a scan is
                    ' still running and the button reads "Ca&ncel".
                    If blnkeepchckout = False Then
                        If cmdScan.Text = "&Scan" And cmdSave.Enabled = False Then
                            UndoCheckout_fromScanner(System.IO.Path.GetFileName(strFullParentIDPath), "")
                        ElseIf cmdScan.Text = "Ca&ncel" Then
                            UndoCheckout_fromScanner(System.IO.Path.GetFileName(strFullParentIDPath), "")
                        End If
                    ElseIf chkApndToFile.Checked = True And cmdFlName.Text <> "" Then
                        If cmdScan.Text = "&Scan" And cmdSave.Enabled = False Then
                            UndoCheckout_fromScanner(System.IO.Path.GetFileName(strFullParentIDPath), "")
                        ElseIf cmdScan.Text = "Ca&ncel" And cmdSave.Enabled = True Then
                            UndoCheckout_fromScanner(System.IO.Path.GetFileName(strFullParentIDPath), "")
                        End If
                    End If
                End If
                ' Only files directly in the Melranex folder under the system temp path are
                ' examined; subfolders are not searched.
                Dim objdir As New DirectoryInfo(System.IO.Path.GetTempPath() & "Melranex")
                Dim objFileInfo As FileInfo() = objdir.GetFiles()
                Dim tmpFile As FileInfo
                For Each tmpFile In objFileInfo
                    ' Exact-name checks list each letter-case variant separately, while the Like
                    ' patterns also match numbered pages such as _tmpScan3.tif.
                    If tmpFile.Name = "_tmpScan.jpg" Or tmpFile.Name = "_tmpScan.Jpeg" Then
                        Kill(tmpFile.FullName)
                    End If
                    If tmpFile.Name = "_tmpScan.png" Or tmpFile.Name = "_tmpScan.Png" Then
                        Kill(tmpFile.FullName)
                    End If
                    If tmpFile.Name Like "_tmpScan*.tif" Or tmpFile.Name Like "_tmpScan*.tiff" Then
                        Kill(tmpFile.FullName)
                    End If
                    If tmpFile.Name = "_tmpScan.bmp" Or tmpFile.Name = "_tmpScan.Bmp" Then
                        Kill(tmpFile.FullName)
                    End If
                    If tmpFile.Name Like "_tmpScan*.pdf" Or tmpFile.Name Like "_tmpScan*.Pdf" Then
                        Kill(tmpFile.FullName)
                    End If
                Next
            Else
                ' Close was refused, so the form stays open.
                e.Cancel = True
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' cmbtemp floats over the grid rather than living inside it, so after a column resize it must
    ''' be resized and moved by hand.
    ''' </summary>
    Private Sub gvprofile_ColumnWidthChanged(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Base.ColumnEventArgs) Handles gvprofile.ColumnWidthChanged
        Dim r As System.Drawing.Rectangle
        Dim gvInfo As GridViewInfo
        Try
            If cmbtemp.Visible = True Then
                cmbtemp.Width = gvprofile.Columns("DEFAULTVALUE").VisibleWidth
                gvInfo = GetGridViewInfo(gvprofile)
                ' The cell bounds are relative to the grid, so the grid's own location is added to
                ' place the combo in form coordinates.
                r = gvInfo.GetGridCellInfo(gvprofile.FocusedRowHandle, 2).Bounds
                cmbtemp.Location = New Point(r.X + gdprofile.Location.X, r.Y + gdprofile.Location.Y)
                cmbtemp.Focus()

            End If

        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try

    End Sub
    ''' <summary>
    ''' The grid raises this event for each cell it needs an editor for; only DEFAULTVALUE cells get
    ''' a custom editor, chosen from the row's DATATYPE, and other types keep the column default.
    ''' </summary>
    Private Sub gvProfile_CustomRowCellEdit(ByVal sender As Object, ByVal e As DevExpress.XtraGrid.Views.Grid.CustomRowCellEditEventArgs) Handles gvprofile.CustomRowCellEdit
        Try
            Try
                If e.Column.FieldName = "DEFAULTVALUE" Then
                    Dim propname As String = gvprofile.GetRowCellValue(e.RowHandle, gvprofile.Columns("PROPERTYNAME"))
                    If gvprofile.GetRowCellValue(e.RowHandle, gvprofile.Columns("DATATYPE")) = "Static" Then
                        ' A new combo is built and filled from the database each time the event
                        ' fires for a Static row.
                        cmbStatic = New RepositoryItemComboBox
                        cmbStatic.HotTrackItems = True
                        cmbStatic.ImmediatePopup = True
                        cmbStatic.AutoComplete = True
                        cmbStatic.TextEditStyle = TextEditStyles.DisableTextEditor
                        cmbStatic.NullText = ""
                        Dim sqlstring As String
                        sqlstring = "select pid, propertyvalue from propertyvalue where propertyid = (select propertyid from properties where propertyname = @propname)"
                        Dim staticCmd As New FirebirdSql.Data.Firebird.FbCommand
                        staticCmd.CommandText = sqlstring
                        staticCmd.Connection = fbcon
                        ' A null property name is sent as an empty string.
                        staticCmd.Parameters.Add(New FirebirdSql.Data.Firebird.FbParameter("@propname", If(propname, "")))
                        Dim staticRe As FirebirdSql.Data.Firebird.FbDataReader = staticCmd.ExecuteReader
                        If staticRe.HasRows = True Then
                            Do While staticRe.Read = True
                                ' Only the second column, propertyvalue, becomes a list item; pid
                                ' is read but not used.
                                cmbStatic.Items.Add(staticRe(1))
                            Loop
                        End If
                        e.RepositoryItem = cmbStatic
                        staticRe.Close()
                        staticCmd.Dispose()
                    End If
                    If gvprofile.GetRowCellValue(e.RowHandle, gvprofile.Columns("DATATYPE")) = "Date" Then
                        dtpDate = New RepositoryItemDateEdit
                        e.RepositoryItem = dtpDate
                        ' The Date row's handle is saved in inthandle and flagged with blnhandle
                        ' for use elsewhere.
                        inthandle = e.RowHandle
                        blnhandle = True

                    ElseIf gvprofile.GetRowCellValue(e.RowHandle, gvprofile.Columns("DATATYPE")) = "Numeric" Then
                        spnNum = New RepositoryItemSpinEdit
                        e.RepositoryItem = spnNum

                    End If
                End If
            Catch ex As Exception
                If Show_Error = True Then
                    MsgBox(ex.ToString)
                End If
            End Try
        Finally
        End Try

    End Sub
    ''' <summary>
    ''' Returns True when rditem exactly equals the text of any item in cmbtemp's list, and False
    ''' when the list is empty.
    ''' </summary>
    Private Function ChkExists(ByVal rditem As String) As Boolean
        Try

            Dim blnret As Boolean = False
            Dim inti As Integer
            For inti = 0 To cmbtemp.Properties.Items.Count - 1
                If rditem = cmbtemp.Properties.Items(inti).ToString = True Then
                    blnret = True

                    Return blnret
                End If
            Next
            Return blnret
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    Private Sub chkScanUI_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkscanUI.CheckStateChanged
        Try
            ' When the scanner's own interface is used, it supplies quality, paper size and mode,
            ' so these controls are locked.
            If chkscanUI.Checked = True Then
                cmbQuality.Enabled = False
                cmbPaperSize.Enabled = False
                cmbScanMode.Enabled = False
            Else
                cmbQuality.Enabled = True
                cmbPaperSize.Enabled = True
                ' File format index 0 forces scan mode index 0 and locks it; every other format
                ' lets the mode be picked.
                If cmbFileFormat.SelectedIndex = 0 Then
                    cmbScanMode.SelectedIndex = 0
                    cmbScanMode.Enabled = False
                Else
                    cmbScanMode.Enabled = True
                End If
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' The chosen name is put in strFiletosave rather than returned. For example, strsave
    ''' "C:\Scan\Doc", no 1 and PDF format give "C:\Scan\Doc1.pdf"; if arrlst holds
    ''' "c:\scan\doc1.pdf", the check repeats with 2.
    ''' </summary>
    Private Function Chk_File_Exist(ByVal no As Long, ByVal strsave As String, ByVal arrlst As ArrayList) As String
        Try
            Dim strtmp As String = strsave
            strtmp = strsave & no.ToString
            Select Case cmbFileFormat.SelectedIndex
                ' Formats other than 0 to 2 get no extension added.
                Case 0, 1   'Multipage TIFF
                    If strtmp.EndsWith(".tif") = False Then
                        strtmp = strtmp & ".tif"
                    End If
                Case 2      'Multipage PDF
                    If strtmp.EndsWith(".pdf") = False Then
                        strtmp = strtmp & ".pdf"
                    End If
            End Select

            ' Only the candidate is lowercased, so arrlst entries must already be lowercase to
            ' match.
            If arrlst.Contains(strtmp.ToLower) Then
                no = no + 1

                ' Each repeat tries the next number and stops at the first name not in arrlst.
                Chk_File_Exist(no, strsave, arrlst)
            Else
                strFiletosave = strtmp
                Exit Function
            End If
        Catch ex As Exception
            If Show_Error = True Then
                MsgBox(ex.ToString)
            End If
        End Try
    End Function
End Class
