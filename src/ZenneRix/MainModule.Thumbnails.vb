' Builds PNG thumbnail bytes for image files and for the first page of PDF or DCX documents, and
' runs two setup queries against the Firebird database through the shared fbcon connection.
' CreateThumbnail picks a path by extension: EZTwain DIB handles for PDF and DCX, or GDI+ images
' for everything else. Both paths scale the image into a box and then encode it as PNG.
' CheckLatestVersion stops the application when the setting table lacks its dbversion column, and
' Asgn_def_Prof gives a folder with no profile link a default profile.
Imports System.Management
Imports DevExpress.XtraEditors
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils
Imports FirebirdSql.Data.Firebird

Partial Module MainModule


    ''' <summary>
    ''' Returns Nothing on any failure, because the catch block swallows the exception and no value
    ''' is assigned, so callers must check for Nothing before using the bytes.
    ''' </summary>
    Public Function CreateThumbnail(ByVal fpath As String, WT As Single, HT As Single) As Byte()
        Try
            If fpath.ToLower.EndsWith(".pdf") = True Or fpath.ToLower.EndsWith(".dcx") = True Then
                optimizeMemory()
                Dim result As Byte()
                Dim hThumbnail As IntPtr
                Dim hPic As IntPtr
                Dim hDibSection As IntPtr
                Dim hDibSection2 As IntPtr
                ' Page 0 is selected before loading so the load reads the first page. The file is
                ' loaded twice: once here to measure it, and again into hPic to build the
                ' thumbnail. All five handles are released with DIB_Free before returning.
                EZTwain.DIB_SelectPageToLoad(0)
                Dim handle As IntPtr = EZTwain.DIB_LoadFromFilename(fpath)
                hDibSection = EZTwain.DIB_ToDibSection(handle)
                Dim imgFirstPage As Image = Image.FromHbitmap(hDibSection)
                Dim dblRatio As Double
                ' This fits the image in the WT×HT box while keeping the aspect ratio. Width is
                ' capped at 95 for portrait and height at 120 for landscape. Example: 1000×2000
                ' with HT=120 gives dblRatio=2 and WT=60. 2000×1000 with WT=95 gives HT=47.5,
                ' which CInt rounds to 48.
                If imgFirstPage.Height >= imgFirstPage.Width Then
                    dblRatio = imgFirstPage.Height / imgFirstPage.Width
                    If imgFirstPage.Height >= HT Then
                        HT = HT
                    Else
                        HT = imgFirstPage.Height
                    End If
                    WT = HT / dblRatio
                    If WT >= 95 Then
                        WT = 95
                    End If
                Else
                    dblRatio = imgFirstPage.Width / imgFirstPage.Height
                    If imgFirstPage.Width >= WT Then
                        WT = WT
                    Else
                        WT = imgFirstPage.Width
                    End If
                    HT = WT / dblRatio
                    If HT >= 120 Then
                        HT = 120
                    End If
                End If
                hPic = EZTwain.DIB_LoadFromFilename(fpath)
                hThumbnail = EZTwain.DIB_Thumbnail(hPic, CInt(WT), CInt(HT))

                hDibSection2 = EZTwain.DIB_ToDibSection(hThumbnail)
                Dim bitmap As Image = Image.FromHbitmap(hDibSection2)


                Dim stream As New System.IO.MemoryStream
                bitmap.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
                result = New Byte(stream.Length) {}
                stream.Position = 0
                stream.Read(result, 0, Convert.ToInt32(stream.Length))
                stream.Close()
                bitmap.Dispose()
                EZTwain.DIB_Free(hThumbnail)
                EZTwain.DIB_Free(hDibSection2)

                EZTwain.DIB_Free(handle)
                EZTwain.DIB_Free(hDibSection)
                EZTwain.DIB_Free(hPic)
                Return result
            Else
                optimizeMemory()
                Dim result As Byte()
                Dim img As Image
                ' Icon files are opened as an Icon and converted to a bitmap. Any other extension
                ' goes to Image.FromFile, and a file it cannot read throws into the silent catch,
                ' which gives Nothing.
                If IO.Path.GetExtension(fpath).ToLower = ".ico" Then
                    Dim ic As System.Drawing.Icon
                    ic = New System.Drawing.Icon(fpath)
                    img = ic.ToBitmap
                Else
                    img = Image.FromFile(IO.Path.GetFullPath(fpath))
                End If

                Dim dblRatio As Double
                ' Unlike the PDF path, after one side is capped the other is recomputed from the
                ' ratio, so the capped size keeps the aspect ratio. For example, 500×2000 with
                ' HT=400 gives ratio 4 and WT=100, which is capped to 95 and then gives HT=380.
                ' For 2000×1000 with WT=100, HT=50 and WT comes back as 100.
                If img.Height >= img.Width Then
                    dblRatio = img.Height / img.Width
                    If img.Height >= HT Then
                        HT = HT
                    Else
                        HT = img.Height
                    End If
                    WT = HT / dblRatio
                    If WT >= 95 Then
                        WT = 95
                    End If
                    HT = dblRatio * WT
                Else
                    dblRatio = img.Width / img.Height
                    If img.Width >= WT Then
                        WT = WT
                    Else
                        WT = img.Width
                    End If
                    HT = WT / dblRatio
                    If HT >= 120 Then
                        HT = 120
                    End If
                    WT = dblRatio * HT
                End If
                ' GetThumbnailImage takes an abort delegate, and ThumbnailAbort returns False, so
                ' generation is not cancelled.
                Dim dummyThumbNailCallBack As New Image.GetThumbnailImageAbort(AddressOf ThumbnailAbort)
                Dim thumb As Image = img.GetThumbnailImage(CInt(WT), CInt(HT), dummyThumbNailCallBack, _
                                               IntPtr.Zero)
                Dim stream As New System.IO.MemoryStream
                thumb.Save(stream, System.Drawing.Imaging.ImageFormat.Png)
                result = New Byte(stream.Length) {}
                stream.Position = 0
                stream.Read(result, 0, Convert.ToInt32(stream.Length))
                stream.Close()
                img.Dispose()
                Return result
            End If

        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' Has no body, so it returns the Boolean default False.
    ''' </summary>
    Private Function ThumbnailAbort() As Boolean
    End Function


    ''' <summary>
    ''' Probes the setting table for a dbversion column through the shared fbcon connection, which
    ''' ExecuteScalar needs to be open.
    ''' </summary>
    Private Sub CheckLatestVersion()
        Try
            Dim ver As String
            Dim scmd As New FbCommand
            scmd.CommandText = "select dbversion from setting"
            scmd.Connection = fbcon
            Try
                ver = scmd.ExecuteScalar
            Catch ex As Exception
                ' Only a failure whose message contains "Column unknown" gets a response: message
                ' A271 is shown and End terminates the application immediately. Other errors from
                ' this query are ignored.
                If ex.Message.Contains("Column unknown") Then
                    XtraMessageBox.Show(Message("A271"), strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Warning)
                    End
                End If
            End Try

        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Links folder fid to a profile only when it has no folderprofile row yet, so repeated calls
    ''' for the same folder insert nothing. The profile is whichever row "select first 1" returns
    ''' with no ORDER BY, and defaultprofile is stored as the string '1'.
    ''' </summary>
    Public Sub Asgn_def_Prof(ByVal fid As String)
        Dim DS As New DataSet
        Try
            Dim scmd As New FbCommand("select * from folderprofile where folderid=@folderid", fbcon)
            scmd.Parameters.Add("@folderid", fid)
            Dim da As New FbDataAdapter(scmd)
            da.Fill(DS)
            If DS.Tables(0).Rows.Count = 0 Then
                Dim scmd_default_prof As New FbCommand("select first 1 profileid from profile", fbcon)
                Dim prof_id As String = scmd_default_prof.ExecuteScalar
                ' When the profile table is empty, ExecuteScalar returns Nothing, which VB string
                ' comparison treats as equal to "", so no row is inserted.
                If prof_id <> "" Then
                    Dim scm As New FbCommand("insert into folderprofile (folderid, profileid, defaultprofile) values (@folderid , @profileid , '1')", fbcon)
                    scm.Parameters.Add("@folderid", fid)
                    scm.Parameters.Add("@profileid", prof_id)
                    scm.ExecuteNonQuery()
                    scm.Dispose()
                End If
                scmd_default_prof.Dispose()
            End If
            scmd.Dispose()
            da.Dispose()
            DS.Dispose()
        Catch ex As Exception
            If Show_Error = True Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub
End Module
