''' <summary>
''' Builds the empty in-memory DataSet schema for file listings. It has a Container table for file
''' and folder rows, a Profile table of profile property values, and a Version table of file version
''' numbers. myDataset only defines tables and columns and adds no rows. Each call returns a new
''' DataSet, or Nothing when construction throws.
''' </summary>
Public Module modFileTable

    Function myDataset() As DataSet
        Try
            Dim dsFileTable As New DataSet
            Dim dtContainer As New DataTable
            Dim dcFileID As New DataColumn
            Dim dcParentTag As New DataColumn
            Dim dcFileName As New DataColumn
            Dim dcFileDesc As New DataColumn
            Dim dcFileSize As New DataColumn
            Dim dcAuditflag As New DataColumn
            Dim dcVersionFlag As New DataColumn
            Dim dcVersionNotes As New DataColumn
            Dim dcDFilePath As New DataColumn
            Dim dcSFilePath As New DataColumn
            Dim dcParentPath As New DataColumn
            Dim dcPath As New DataColumn
            Dim dcSize As New DataColumn
            Dim dcName As New DataColumn
            Dim dcCreatedDate As New DataColumn
            Dim dcAccessedDate As New DataColumn
            Dim dcModifiedDate As New DataColumn
            ' THUMBNAIL is the only column typed as Object, so it can hold byte arrays. Every
            ' other column is created without a type and so holds strings.
            Dim dcThumbnail As New DataColumn("THUMBNAIL", _
                                      Type.GetType("System.Object"))
            Dim dtProfile As New DataTable
            Dim dcProfileID As New DataColumn
            Dim dcPropertyId As New DataColumn
            Dim dcPropertyValue As New DataColumn
            Dim dtVersion As New DataTable
            Dim dcVersionNo As New DataColumn
            Dim dcFileFolderStatus As New DataColumn

            dcFileID.ColumnName = "fileid"
            dcParentTag.ColumnName = "parenttag"
            dcFileName.ColumnName = "filename"
            dcFileDesc.ColumnName = "fileDesc"
            dcFileSize.ColumnName = "filesize"
            dcAuditflag.ColumnName = "Auditflag"
            dcVersionFlag.ColumnName = "versionFlag"
            dcVersionNotes.ColumnName = "versionNotes"
            dcDFilePath.ColumnName = "DFilepath"
            dcSFilePath.ColumnName = "SFilepath"
            dcParentPath.ColumnName = "ParentPath"
            dcPath.ColumnName = "path"
            dcSize.ColumnName = "Size"
            dcName.ColumnName = "Name"
            dcCreatedDate.ColumnName = "CREATEDDATE"
            dcAccessedDate.ColumnName = "ACCESSEDDATE"
            dcModifiedDate.ColumnName = "MODIFIEDDATE"
            dcThumbnail.ColumnName = "THUMBNAIL"
            dcFileFolderStatus.ColumnName = "FileFolderStatus"

            ' Container gets its own fileid column, created here by name, which leaves dcFileID
            ' free for the Version table. A DataColumn can belong to only one table, so adding
            ' dcFileID here as well would make the later Add throw.
            dtContainer.Columns.Add("fileid")
            dtContainer.Columns.Add(dcParentTag)
            dtContainer.Columns.Add(dcFileName)
            dtContainer.Columns.Add(dcFileDesc)
            dtContainer.Columns.Add(dcFileSize)
            dtContainer.Columns.Add(dcAuditflag)
            dtContainer.Columns.Add(dcVersionFlag)
            dtContainer.Columns.Add(dcVersionNotes)
            dtContainer.Columns.Add(dcDFilePath)
            dtContainer.Columns.Add(dcSFilePath)
            dtContainer.Columns.Add(dcParentPath)
            dtContainer.Columns.Add(dcPath)
            dtContainer.Columns.Add(dcSize)
            dtContainer.Columns.Add(dcName)
            ' Column order here differs from the declarations: FileFolderStatus comes before the
            ' dates, and the dates run created, modified, accessed. This order matters to any code
            ' that reads columns by index.
            dtContainer.Columns.Add(dcFileFolderStatus)
            dtContainer.Columns.Add(dcCreatedDate)
            dtContainer.Columns.Add(dcModifiedDate)
            dtContainer.Columns.Add(dcAccessedDate)
            dtContainer.Columns.Add(dcThumbnail)
            dtContainer.TableName = "Container"
            dsFileTable.Tables.Add(dtContainer)

            dtProfile.TableName = "profile"
            dcProfileID.ColumnName = "profileid"
            dcPropertyId.ColumnName = "PropertyId"
            dcPropertyValue.ColumnName = "PropertyValue"
            dtProfile.Columns.Add(dcProfileID)
            dtProfile.Columns.Add(dcPropertyId)
            dtProfile.Columns.Add(dcPropertyValue)
            ' This second assignment overwrites the earlier "profile", so the table ends up named
            ' Profile. The Version table below is renamed the same way.
            dtProfile.TableName = "Profile"
            dsFileTable.Tables.Add(dtProfile)

            dtVersion.TableName = "version"
            dcFileID.ColumnName = "fileid"
            dcVersionNo.ColumnName = "versionno"
            dtVersion.Columns.Add(dcFileID)
            dtVersion.Columns.Add(dcVersionNo)
            dtVersion.TableName = "Version"
            dsFileTable.Tables.Add(dtVersion)

            Return dsFileTable
        Catch ex As Exception
            ' The error is shown only when Show_Error is set, and the function then returns
            ' Nothing.
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function

End Module
