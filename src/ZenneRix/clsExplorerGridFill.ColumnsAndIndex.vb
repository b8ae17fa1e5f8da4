' Configures the explorer grid's columns and rebuilds file indexing entries for one stored file.
' custGridView walks every column of gvActiveView, enables sorting, and sets each column's
' visibility and a width proportional to gdExplorer's width, so it only has effect once the view's
' columns exist. setindex reads one container record by fileid and copies it into a new Container
' row from myDataset. It hands that row to a clsFileServer and calls CreateIndexing twice, first
' with the old name's extension and then, in Download mode, with the current name's extension.
' Both routines catch every exception and show it only when Show_Error is True.
Option Explicit On 

Imports System.Windows.Forms
Imports FirebirdSql.Data.Firebird

Partial Public Class clsExplorerGridFill

    ''' <summary>
    ''' Widths are fractions of the grid width less 22 pixels. With a grid 1022 wide and ten
    ''' columns, name and description get 250 each, modified date 150, version 50, and check-out and
    ''' colSize1 100 each.
    ''' </summary>
    Private Sub custGridView()
        Try
            For Each gcol As DevExpress.XtraGrid.Columns.GridColumn In gvActiveView.Columns
                gcol.OptionsColumn.AllowSort = DevExpress.Utils.DefaultBoolean.True
                Select Case gcol.Name
                    Case "colName"
                        gcol.Visible = True
                        ' With any column count other than ten, name and description shrink to 230
                        ' each and modified date grows to 210.
                        If gvActiveView.Columns.Count = 10 Then
                            gcol.Width = (gdExplorer.Width - 22) * 0.25
                        Else
                            gcol.Width = (gdExplorer.Width - 22) * 0.23
                        End If
                    Case "colDescription"
                        gcol.Visible = True
                        If gvActiveView.Columns.Count = 10 Then
                            gcol.Width = (gdExplorer.Width - 22) * 0.25
                        Else
                            gcol.Width = (gdExplorer.Width - 22) * 0.23
                        End If
                    Case "colModifiedDate"
                        gcol.Visible = True
                        If gvActiveView.Columns.Count = 10 Then
                            gcol.Width = (gdExplorer.Width - 22) * 0.15
                        Else
                            gcol.Width = (gdExplorer.Width - 22) * 0.21
                        End If
                    Case "colVersion"
                        gcol.Width = (gdExplorer.Width - 22) * 0.05
                        gcol.Visible = True
                    Case "colCheckOut"
                        gcol.Visible = True
                        If gvActiveView.Columns.Count = 10 Then
                            gcol.Width = (gdExplorer.Width - 22) * 0.1
                        Else
                            gcol.Width = (gdExplorer.Width - 22) * 0.1
                        End If
                    Case "colTag"
                        ' Tag, path, audit flag, size and type stay hidden but remain in the view
                        ' for sorting and data.
                        gcol.Visible = False
                    Case "colPath"
                        gcol.Visible = False
                    Case "colAuditflag"
                        gcol.Visible = False
                    Case "colSize"
                        gcol.Visible = False
                    Case "colType"
                        gcol.Visible = False
                    Case "colIcon"
                        gcol.Visible = True
                    Case "colSize1"
                        gcol.Visible = True
                        gcol.Width = (gdExplorer.Width - 22) * 0.1
                    ' Any column not named above is hidden.
                    Case Else
                        gcol.Visible = False
                End Select
            Next
        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub
    ''' <summary>
    ''' strfilpath must contain a backslash. The directory passed to CreateIndexing is strMainPath
    ''' plus the part of strfilpath before its last backslash, so "docs\a\f.txt" gives
    ''' strMainPath\docs\a. Without a backslash, Substring throws and the error handler takes over.
    ''' </summary>
    Private Sub setindex(ByVal strfid As String, ByVal strfilpath As String, ByVal stroldname As String)
        Try
            Dim myselcmd As FbCommand = New FbCommand("Select fileid,filename,filedesc,filecreateddate,filemodifieddate,fileaccesseddate,versionnote from container where fileid = @fileid", fbcon)
            myselcmd.Parameters.Add("@fileid", strfid)

            Dim myRow As DataRow
            Dim myDs As DataSet = myDataset()
            Using myreader As FbDataReader = myselcmd.ExecuteReader()
            While myreader.Read
                ' The row comes from NewRow and is never added to the table. It only carries the
                ' record's values to clsFileServer through dtFileRow.
                myRow = myDs.Tables("Container").NewRow
                myRow(myDs.Tables("Container").Columns("fileid")) = myreader("fileid")
                myRow(myDs.Tables("Container").Columns("filename")) = myreader("filename")
                myRow(myDs.Tables("Container").Columns("fileDesc")) = myreader("filedesc")
                myRow(myDs.Tables("Container").Columns("versionNotes")) = myreader("versionnote")
                myRow(myDs.Tables("Container").Columns("CREATEDDATE")) = myreader("filecreateddate")
                myRow(myDs.Tables("Container").Columns("MODIFIEDDATE")) = myreader("filemodifieddate")
                myRow(myDs.Tables("Container").Columns("ACCESSEDDATE")) = myreader("fileaccesseddate")

                Dim objFileServer As clsFileServer = New clsFileServer
                objFileServer.dtFileRow = myRow

                ' The first call uses the extension of stroldname after its last dot, so fileid 42
                ' with "plan.v2.doc" gives "42.doc". With no dot, the bare fileid is used.
                If InStr(stroldname, ".") > 0 Then
                    objFileServer.CreateIndexing(strMainPath & "\" & strfilpath.Substring(0, strfilpath.LastIndexOf("\")), CStr(myreader("fileid") & stroldname.Substring(stroldname.LastIndexOf("."))), False)
                Else
                    objFileServer.CreateIndexing(strMainPath & "\" & strfilpath.Substring(0, strfilpath.LastIndexOf("\")), CStr(myreader("fileid")), False)
                End If
                Dim fname As String = CStr(myreader("filename"))
                myRow(myDs.Tables("Container").Columns("filename")) = fname
                objFileServer.dtFileRow = myRow

                ' fname becomes the current name's extension including the dot, for example
                ' ".pdf", or an empty string when the name has no dot.
                If InStr(fname.ToString, ".") <> 0 Then
                    fname = fname.Substring(fname.LastIndexOf("."))
                Else
                    fname = ""
                End If
                ' The second call runs in Download mode with True and names the entry with the
                ' current file name's extension rather than the old one.
                objFileServer.intAction = clsFileServer.Action.Download
                If InStr(myreader("filename").ToString, ".") > 0 Then
                    objFileServer.CreateIndexing(strMainPath & "\" & strfilpath.Substring(0, strfilpath.LastIndexOf("\")), CStr(myreader("fileid") & fname), True)
                Else
                    objFileServer.CreateIndexing(strMainPath & "\" & strfilpath.Substring(0, strfilpath.LastIndexOf("\")), CStr(myreader("fileid")), True)
                End If
                objFileServer = Nothing
            End While

            myreader.Close()
            End Using

        Catch exp As Exception
            If Show_Error = True Then
                MessageBox.Show(exp.ToString)
            End If
        End Try
    End Sub

End Class
