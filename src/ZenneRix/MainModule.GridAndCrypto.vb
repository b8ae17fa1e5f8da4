Imports DevExpress.XtraGrid.Views.Grid
Imports DevExpress.XtraGrid
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraEditors.Controls
Imports FirebirdSql.Data.Firebird
Imports System.IO

Partial Module MainModule


    ''' <summary>
    ''' Shows the profile of one file and its preview image. The profile's property names and values
    ''' go into the gdProf grid. The preview comes from the Thumbnail cell of the focused row in
    ''' gvActiveView. The image is decrypted first when the explorer's root node is tagged "SV".
    ''' </summary>
    Public Sub stoprofile(ByVal strfileid As String, ByVal path As String, ByVal ext As String, Optional ByVal mytrans As FbTransaction = Nothing)

        Dim mytab As DataTable
        Dim mycom As FbCommand
        Dim myrec As FbDataReader
        Dim mydatarow As DataRow
        Dim mydatacol(0) As DataColumn

        Dim FS As FileStream
        Try
            ' The join gives one record per property set on the file, with its profile name,
            ' property name and value. The file id is bound as a parameter, not concatenated.
            mycom = New FbCommand("Select pf.profilename,pr.propertyname,fp.propertyvalue from fileprofile fp, profile pf, properties pr where (fp.profileid=pf.profileid) and (pr.propertyid=fp.propertyid) and (fp.fileid=@fileid)", fbcon)
            mycom.Parameters.Add(New FbParameter("@fileid", strfileid))

            ' When a caller passes its transaction, the read runs inside it and so sees rows that
            ' transaction has written but not yet committed.
            If mytrans IsNot Nothing Then
                mycom.Transaction = mytrans
            End If

            myrec = mycom.ExecuteReader()
            mytab = New DataTable("tabprof")

            ' The table has one string column, and each record adds two rows: the property name,
            ' then its value. For example, properties Status=Draft and Owner=Sales give four rows:
            ' Status, Draft, Owner, Sales.
            mydatacol(0) = New DataColumn("Profile", Type.GetType("System.String"))
            mytab.Columns.AddRange(mydatacol)
            While myrec.Read
                ' The caption is rewritten on every record, so the last record read sets it.
                ' Ampersands are doubled so the label shows them literally: "R&D" is stored as
                ' "R&&D" and displays as R&D.
                objMain.GrpProfile.Text = "Profile: " & Replace(myrec.Item(0), "&", "&&")
                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, Replace(myrec.Item(0), "&", "&&"))
                mydatarow = mytab.NewRow
                mydatarow.Item(0) = myrec.Item(1)
                mytab.Rows.Add(mydatarow)
                mydatarow = mytab.NewRow
                mydatarow.Item(0) = myrec.Item(2)
                mytab.Rows.Add(mydatarow)
            End While
            myrec.Close()
            ' With no properties, the grid is unbound and the caption and tooltip fall back to
            ' plain "Profile". Otherwise column 0 gets the memo editor so long values wrap.
            ' FocusedRowHandle -1 leaves no row focused.
            If mytab.Rows.Count > 0 Then
                objMain.gdProf.DataSource = mytab
                objMain.gvProf.Columns(0).ColumnEdit = objMain.memoProfile
                objMain.gvProf.FocusedRowHandle = -1
            Else
                objMain.gdProf.DataSource = Nothing
                objMain.GrpProfile.Text = "Profile"
                objMain.ToolTipController1.SetToolTip(objMain.GrpProfile, "Profile")
            End If
            ' A preview is only tried when ext contains a dot. It is cut to the text from the last
            ' dot onward, so "report.v2.pdf" becomes ".pdf". Without a dot, the no-preview image
            ' is shown.
            If InStr(ext, ".") > 0 Then
                ext = ext.Substring(ext.LastIndexOf("."))

                Try
                    objMain.picPrev.Properties.SizeMode = PictureSizeMode.Clip
                    Dim strFilePath As String
                    strFilePath = strMainPath & "\" & path & ext

                    Dim blob() As Byte = Nothing
                    ' A DBNull thumbnail leaves blob as Nothing, which leads to the no-preview
                    ' image.
                    If IsDBNull(objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "Thumbnail")) = False Then
                        ' Thumbnails under a root node tagged "SV" are stored encrypted. They are
                        ' decrypted with the same fixed parameters that SecureFile and PassFile
                        ' use. If DecryptFile fails it returns Nothing, so the no-preview image is
                        ' shown.
                        If objMain.trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                            blob = CType(objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "Thumbnail"), Byte())
                            blob = DecryptFile(blob, passPhrase, "s@1tValue", "MD5", 2, "@1B2c3D4e5F6g7H8", 128)
                        Else
                            blob = CType(objMain.gvActiveView.GetRowCellValue(objMain.gvActiveView.FocusedRowHandle, "Thumbnail"), Byte())
                        End If
                    End If


                    If blob IsNot Nothing Then
                        objMain.picPrev.Image = ShowThumbnails(blob)
                    Else
                        objMain.picPrev.Image = SetNoPreviewImage()
                    End If

                    ' When the image is larger than the control in either dimension, Zoom scales
                    ' it down to fit. Otherwise Clip shows it at natural size. For example, a
                    ' 300x200 image in a 250x250 box is zoomed.
                    If objMain.picPrev.Image.Width > objMain.picPrev.Width Or objMain.picPrev.Image.Height > objMain.picPrev.Height Then
                        objMain.picPrev.Properties.SizeMode = PictureSizeMode.Zoom
                    Else
                        objMain.picPrev.Properties.SizeMode = PictureSizeMode.Clip
                    End If
                    ' Processes pending messages so the new preview paints before the method goes
                    ' on.
                    Application.DoEvents()

                Catch ex As Exception
                    ' A failure while building the preview only replaces the picture with the
                    ' placeholder. The profile grid bound above stays as it is, and no message is
                    ' shown.
                    objMain.picPrev.Image = SetNoPreviewImage()
                    If FS IsNot Nothing Then
                        FS.Close()
                    End If
                End Try
            Else
                objMain.picPrev.Image = SetNoPreviewImage()
            End If
        Catch ex As Exception
            ' Errors from the query or binding are shown only when Show_Error is set; otherwise
            ' they are dropped silently.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            ' The normal path already closed the reader, so this only closes it when an exception
            ' left it open. The command is disposed and optimizeMemory runs on every exit.
            If myrec IsNot Nothing AndAlso Not myrec.IsClosed Then
                myrec.Close()
            End If
            If mycom IsNot Nothing Then
                mycom.Dispose()
            End If
            optimizeMemory()
        End Try
    End Sub


    ''' <summary>
    ''' Applies alternating WhiteSmoke/White row colours, but only when blncolor is True; otherwise
    ''' the view is left untouched. The Use* flags and EnableAppearanceEvenRow/OddRow are needed, or
    ''' the colours set here are ignored.
    ''' </summary>
    Public Sub setcolor(ByVal gvColor As GridView)
        Try
            If blncolor = True Then
                gvColor.Appearance.EvenRow.BackColor = Color.WhiteSmoke
                gvColor.Appearance.EvenRow.BorderColor = Color.WhiteSmoke
                gvColor.Appearance.EvenRow.ForeColor = Color.Black
                gvColor.Appearance.EvenRow.Options.UseBackColor = True
                gvColor.Appearance.EvenRow.Options.UseBorderColor = True
                gvColor.Appearance.OddRow.BackColor = Color.White
                gvColor.Appearance.OddRow.BorderColor = Color.White
                gvColor.Appearance.OddRow.Options.UseBackColor = True
                gvColor.Appearance.OddRow.Options.UseBorderColor = True
                gvColor.OptionsView.EnableAppearanceEvenRow = True
                gvColor.OptionsView.EnableAppearanceOddRow = True
            End If
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Builds a print preview of gdPrint. The page header and window title are chosen from the
    ''' current context, and strDPETitle is the footer.
    ''' </summary>
    Public Sub Grid_Print(ByRef gvPrint As GridView, ByRef gdPrint As GridControl, Optional ByVal eventviewer As Boolean = False)
        Try
            Dim PrintSystem As PrintingSystem = New PrintingSystem
            Dim PrintCompLink As PrintableComponentLink = New PrintableComponentLink
            Dim PagH As PageHeaderFooter = PrintCompLink.PageHeaderFooter

            PagH.Header.Font = New Font("Tahoma", 15, FontStyle.Regular, GraphicsUnit.Point, Byte.Parse("0"))
            PagH.Header.Content.Clear()
            PagH.Header.LineAlignment = BrickAlignment.Far
            ' The header is chosen as follows. With eventviewer True it is "Event Log". Otherwise
            ' it depends on the selected tab caption: "Search" gives "Search Result", and "Tasks"
            ' gives "Task - " plus the focused task node's text. Any other tab uses its own
            ' trimmed caption. The preview window title repeats the header after strDPETitle.
            If eventviewer = False Then
                If objMain.tabcMain.SelectedTabPage.Text.Trim = "Search" Then
                    PagH.Header.Content.AddRange(New String() {"Search Result"})
                    PrintSystem.PreviewFormEx.Text = strDPETitle & " - Search Result"
                ElseIf objMain.tabcMain.SelectedTabPage.Text.Trim = "Tasks" Then
                    ' The Tasks branch needs trvTask to have a focused node; without one, the
                    ' exception goes to the catch below and no preview opens.
                    Dim s As String = objMain.trvTask.FocusedNode.GetDisplayText(0)
                    PagH.Header.Content.AddRange(New String() {"Task - " & objMain.trvTask.FocusedNode.GetDisplayText(0)})
                    PrintSystem.PreviewFormEx.Text = strDPETitle & " - " & objMain.trvTask.FocusedNode.GetDisplayText(0)
                Else
                    PagH.Header.Content.AddRange(New String() {objMain.tabcMain.SelectedTabPage.Text.Trim})
                    PrintSystem.PreviewFormEx.Text = strDPETitle & " - " & objMain.tabcMain.SelectedTabPage.Text.Trim
                End If
            Else
                PagH.Header.Content.AddRange(New String() {"Event Log"})
                PrintSystem.PreviewFormEx.Text = strDPETitle & " - Event Log"
            End If
            PagH.Footer.Content.Add(strDPETitle)
            PrintCompLink.Component = gdPrint
            PrintSystem.PreviewFormEx.WindowState = FormWindowState.Normal
            ' Widens the preview window by 40 pixels beyond its default width.
            PrintSystem.PreviewFormEx.Width = PrintSystem.PreviewFormEx.Width + 40
            PrintSystem.PreviewFormEx.StartPosition = FormStartPosition.CenterScreen
            PrintSystem.PreviewFormEx.AutoScroll = False
            ' The icon is read from the embedded resource "AppIcon.ico", looked up in the
            ' namespace of objMain's type.
            PrintSystem.PreviewFormEx.Icon = New Icon(System.Reflection.Assembly.GetExecutingAssembly.GetManifestResourceStream(objMain.GetType, "AppIcon.ico"))
            PrintSystem.ShowPrintStatusDialog = False
            PrintSystem.ShowMarginsWarning = False
            PrintSystem.PageSettings.PaperKind = Printing.PaperKind.Letter
            PrintSystem.PreviewFormEx.PrintControl.ShowPageMargins = False
            ' XtraPrinting margins are in hundredths of an inch, so 75 is a three-quarter-inch top
            ' margin. The link must be attached to PrintSystem before CreateDocument, and the
            ' document must be built before ShowPreview.
            PrintCompLink.Margins.Top = 75
            PrintCompLink.PrintingSystem = PrintSystem
            PrintCompLink.CreateDocument()
            PrintCompLink.ShowPreview()
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Checks whether strName already exists in column fieldname of table tbName, ignoring case.
    ''' Both sides are upper-cased and single quotes are doubled for the SQL literal, so "it's" is
    ''' compared as 'IT''S'. Any error returns True, so a caller treats the name as taken.
    ''' </summary>
    Public Function IsDuplicate(ByVal strName As String, ByVal fieldname As String, ByVal tbName As String, Optional ByVal catid As Short = 0) As Boolean
        Dim mysql As String
        Dim intCount As Short
        Dim duplicate As Boolean = False
        Dim cmd As FbCommand
        Try
            mysql = "select count(*) from " & tbName & " where upper(" & fieldname & ") ='" & Replace(strName.ToUpper, "'", "''") & "'"
            cmd = New FbCommand(mysql, fbcon)
            ' The count is narrowed to Short on assignment.
            intCount = cmd.ExecuteScalar
            If intCount > 0 Then
                duplicate = True
            Else
                duplicate = False
            End If
        Catch ex As Exception
            duplicate = True
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try
        Return duplicate
    End Function

    ''' <summary>
    ''' Same check as IsDuplicate, but limited to items of category catid in categorydetail. The
    ''' same name in another category is not a duplicate. Errors also return True here.
    ''' </summary>
    Public Function IsDuplicateItem(ByVal strName As String, ByVal catid As Short) As Boolean
        Dim mysql As String
        Dim intCount As Short
        Dim duplicate As Boolean = False
        Dim cmd As FbCommand
        Try
            mysql = "select count(*) from categorydetail where upper(itemname)='" & Replace(strName.ToUpper, "'", "''") & "' and catid=" & catid & ""
            cmd = New FbCommand(mysql, fbcon)
            intCount = cmd.ExecuteScalar
            If intCount > 0 Then
                duplicate = True
            Else
                duplicate = False
            End If
        Catch ex As Exception
            duplicate = True
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        Finally
            If cmd IsNot Nothing Then
                cmd.Dispose()
            End If
        End Try
        Return duplicate
    End Function

    ''' <summary>
    ''' The clipboard's data. Mono gives Nothing for an empty clipboard where Windows gives an empty
    ''' DataObject, so an empty one stands in for it.
    ''' </summary>
    Public Function ClipboardData() As DataObject
        ' The If operator returns the fallback only when the cast result is Nothing. DirectCast
        ' needs the clipboard object to be a DataObject instance.
        Return If(DirectCast(Clipboard.GetDataObject(), DataObject), New DataObject())
    End Function

    ''' <summary>
    ''' Returns one more than the current maximum of fieldname in tabname, for use as the next id.
    ''' For example, a maximum of 41 gives 42, and an empty table gives 1. When myTran is given, the
    ''' query runs inside it and so sees ids that transaction has already inserted.
    ''' </summary>
    Public Function Max_ID(ByVal fieldname As String, ByVal tabname As String, Optional ByVal myTran As FbTransaction = Nothing) As Long
        Dim mycm As FbCommand
        Dim irec As Long
        Dim text As String = "Select max(" & fieldname & ") From " & tabname
        If myTran Is Nothing Then
            mycm = New FbCommand(text, fbcon)
        Else
            mycm = New FbCommand(text, fbcon, myTran)
        End If

        Try
            Dim objMax As Object = mycm.ExecuteScalar
            ' An empty table gives DBNull from max(), which leaves irec at 0.
            If Not objMax Is DBNull.Value Then irec = objMax
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
            ' The error is rethrown after the optional message, so a caller's transaction can roll
            ' back. The result set in Finally does not reach a caller in that case.
            Throw
        Finally
            mycm.Dispose()
            Max_ID = irec + 1
        End Try
    End Function

    ''' <summary>
    ''' Returns the next serial number within category catid, one more than its current maximum
    ''' srno. An empty category gives DBNull, whose conversion to Long throws. The empty catch
    ''' leaves irec at 0, so the result is 1.
    ''' </summary>
    Public Function Max_Srno(ByVal catid As Short) As Long
        Dim mycm As FbCommand
        Dim irec As Long
        Dim text As String = "Select max(srno) From categorydetail where catid=" & CStr(catid) & ""
        mycm = New FbCommand(text, fbcon)
        Try
            irec = mycm.ExecuteScalar
        Catch ex As Exception
        Finally
            mycm.Dispose()
            Max_Srno = irec + 1
        End Try
    End Function

    ''' <summary>
    ''' Makes the next code of the form prefix plus zero-padded number. The current maximum is
    ''' assumed to carry a three-character prefix. For example, with max "INV00041", PFix "INV" and
    ''' IntIdLength 8: the part after the prefix is "00041", plus 1 gives 42, padded to 5 digits
    ''' that is "00042", and the result is "INV00042". An empty table gives "INV00001".
    ''' </summary>
    Public Function GetMyInfoMaxNo(ByRef fld As String, ByRef tb As String, ByRef PFix As String, ByVal IntIdLength As Short) As String
        Dim mycm As New FbCommand("select max(" & fld & ") from " & tb, fbcon)
        Dim strRecNo, strZeros As String
        strZeros = "000000000000000"
        Try
            ' DBNull from an empty table becomes "", which the next line turns into "1".
            strRecNo = IIf(IsDBNull(mycm.ExecuteScalar), "", mycm.ExecuteScalar)
            If strRecNo <> "" Then strRecNo = Val(Strings.Right(strRecNo, Len(strRecNo) - 3) + 1) Else strRecNo = "1"
            ' Keeps the rightmost IntIdLength-3 characters of the zero-padded number. With 15
            ' zeros available, the padding covers a length of up to 18.
            strRecNo = Strings.Right(strZeros & strRecNo, IntIdLength - 3)
            GetMyInfoMaxNo = PFix & strRecNo
        Catch oErr As Exception
            Select Case Err.Number
                Case 5
            End Select
            Throw
        Finally
        End Try
    End Function

    ''' <summary>
    ''' Encrypts or decrypts a string with the fixed salt, hash name, iteration count, init vector
    ''' and key size below, using passPhrase unless NewPassword is given. Empty input returns ""
    ''' without calling Encrypt or Decrypt. A non-empty NewPassword lets a value be decrypted or
    ''' encrypted under a key other than passPhrase.
    ''' </summary>
    Public Function PassFile(ByVal plainText As String, ByVal blnEncrypt As Boolean, Optional ByVal NewPassword As String = "") As String
        Dim saltValue As String = "s@1tValue"
        Dim hashAlgorithm As String = "MD5"
        Dim passwordIterations As Integer = 2
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 128

        If plainText = "" Then
            PassFile = ""
        ElseIf blnEncrypt = True Then
            If NewPassword = "" Then
                PassFile = Encrypt(plainText, passPhrase, saltValue, _
                               hashAlgorithm, passwordIterations, initVector, _
                               keySize)
            Else
                PassFile = Encrypt(plainText, NewPassword, saltValue, _
                    hashAlgorithm, passwordIterations, initVector, _
                    keySize)
            End If
        Else
            If NewPassword = "" Then
                PassFile = Decrypt(plainText, passPhrase, saltValue, _
                               hashAlgorithm, passwordIterations, initVector, _
                               keySize)
            Else
                PassFile = Decrypt(plainText, NewPassword, saltValue, _
                               hashAlgorithm, passwordIterations, initVector, _
                               keySize)
            End If
        End If
    End Function

    ''' <summary>
    ''' Reads a whole file, encrypts or decrypts it in memory with the same fixed parameters as
    ''' PassFile, and writes the result back over the same file. blnDecrypt is reset first because
    ''' DecryptFile sets it to True on failure. That flag is then checked so a failed decryption
    ''' leaves the file's contents unchanged.
    ''' </summary>
    Public Function SecureFile(ByVal strFileName As String, Optional ByVal blnEncr As Boolean = True, Optional ByVal NewPassword As String = "") As Byte()
        Dim saltValue As String = "s@1tValue"
        Dim hashAlgorithm As String = "MD5"
        Dim passwordIterations As Integer = 2
        Dim initVector As String = "@1B2c3D4e5F6g7H8"
        Dim keySize As Integer = 128
        Dim FS As FileStream

        Try
            blnDecrypt = False
            ' OpenOrCreate means a missing file is created empty. It then takes the empty-buffer
            ' jump and nothing is written.
            FS = New FileStream(strFileName, FileMode.OpenOrCreate, FileAccess.Read)
            ' The upper bound is Length-1, so the array holds exactly Length bytes. A zero-length
            ' file gives an empty array.
            Dim Buffer(CInt(FS.Length - 1)) As Byte
            FS.Read(Buffer, 0, CInt(FS.Length))
            FS.Close()
            If Buffer.Length = 0 Then
                GoTo Label
            End If

            If blnEncr = True Then
                If NewPassword = "" Then
                    Buffer = EncryptFile(Buffer, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
                Else
                    Buffer = EncryptFile(Buffer, NewPassword, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
                End If
            Else
                If NewPassword = "" Then
                    Buffer = DecryptFile(Buffer, passPhrase, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
                Else
                    Buffer = DecryptFile(Buffer, NewPassword, saltValue, hashAlgorithm, passwordIterations, initVector, keySize)
                End If
            End If


            If blnDecrypt = False Then
                ' The attributes are reset to Normal so a read-only file can be overwritten.
                ' FileMode.Create truncates the file before the new bytes are written.
                File.SetAttributes(strFileName, FileAttributes.Normal)
                FS = New FileStream(strFileName, FileMode.Create, FileAccess.Write)
                FS.Write(Buffer, 0, Buffer.Length)
                FS.Close()
            End If
Label:
        Catch ex As Exception
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function



    ''' <summary>
    ''' Reverses EncryptFile with the same parameters. The key comes from PasswordDeriveBytes over
    ''' the passphrase, ASCII salt, hash name and iteration count. The IV is the ASCII bytes of
    ''' initVector, read in CBC mode. On any failure it sets blnDecrypt to True, shows the error if
    ''' Show_Error is set, and returns Nothing.
    ''' </summary>
    Public Function DecryptFile(ByVal cipherTextBytes As Byte(), ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As Byte()


        Try
            Dim initVectorBytes As Byte() = Text.Encoding.ASCII.GetBytes(initVector)
            Dim saltValueBytes As Byte() = Text.Encoding.ASCII.GetBytes(saltValue)

            Dim password As New Security.Cryptography.PasswordDeriveBytes(passPhrase, _
                saltValueBytes, hashAlgorithm, passwordIterations)
            ' keySize is in bits, so 128 gives a 16-byte key.
            Dim keyBytes As Byte() = password.GetBytes(CInt(keySize / 8))

            ' RijndaelManaged keeps its default 128-bit block and PKCS7 padding; only the mode is
            ' set. The 16-character initVector therefore gives exactly the 16 IV bytes the block
            ' size needs.
            Dim symmetricKey As New Security.Cryptography.RijndaelManaged
            symmetricKey.Mode = Security.Cryptography.CipherMode.CBC


            Dim decryptor As Security.Cryptography.ICryptoTransform = symmetricKey.CreateDecryptor(keyBytes, initVectorBytes)


            Dim memoryStream As New System.IO.MemoryStream(cipherTextBytes)


            Dim cryptoStream As New Security.Cryptography.CryptoStream( _
                    memoryStream, _
                    decryptor, _
                    Security.Cryptography.CryptoStreamMode.Read)

            ' Since at this point we don't know what the size of decrypted data
            ' will be, allocate the buffer long enough to hold ciphertext;
            ' plaintext is never longer than ciphertext.
            Dim plainTextBytes As Byte() = New Byte(cipherTextBytes.Length) {}

            ' Start decrypting.
            Dim decryptedByteCount As Integer = cryptoStream.Read(plainTextBytes, _
                                                                  0, _
                                                                  plainTextBytes.Length)

            ' Close both streams.
            memoryStream.Close()
            ' The plaintext is obtained by a single Read into the buffer allocated above;
            ' decryptedByteCount is the number of bytes that Read returned.
            cryptoStream.Close()

            ' Keep only the decrypted bytes.
            ReDim Preserve plainTextBytes(decryptedByteCount - 1)

            ' Return decrypted bytes.
            Return plainTextBytes
        Catch ex As Exception
            ' SecureFile reads this module-level flag to skip rewriting the file, and callers such
            ' as stoprofile rely on the Nothing result.
            blnDecrypt = True
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try
    End Function
    ''' <summary>
    ''' Encrypts bytes with the same key derivation, IV and CBC mode as DecryptFile, so the output
    ''' decrypts only with the same passphrase and parameters. With PKCS7 padding the output grows
    ''' to the next multiple of 16. For example, 20 bytes give 32, and 16 bytes also give 32 because
    ''' a full padding block is added.
    ''' </summary>
    Public Function EncryptFile(ByVal plainTextBytes As Byte(), ByVal passPhrase As String, ByVal saltValue As String, ByVal hashAlgorithm As String, ByVal passwordIterations As Integer, ByVal initVector As String, ByVal keySize As Integer) As Byte()

        Try
            Dim initVectorBytes As Byte()
            initVectorBytes = Text.Encoding.ASCII.GetBytes(initVector)


            Dim saltValueBytes As Byte()
            saltValueBytes = Text.Encoding.ASCII.GetBytes(saltValue)

            Dim password As New Security.Cryptography.PasswordDeriveBytes(passPhrase, _
                                                                          saltValueBytes, _
                                                                          hashAlgorithm, _
                                                                          passwordIterations)


            Dim keyBytes As Byte() = password.GetBytes(CInt(keySize / 8))


            Dim symmetricKey As New Security.Cryptography.RijndaelManaged
            symmetricKey.Mode = Security.Cryptography.CipherMode.CBC


            Dim encryptor As Security.Cryptography.ICryptoTransform = symmetricKey.CreateEncryptor(keyBytes, initVectorBytes)


            Dim memoryStream As New System.IO.MemoryStream

            Dim cryptoStream As New Security.Cryptography.CryptoStream(memoryStream, encryptor, Security.Cryptography.CryptoStreamMode.Write)

            cryptoStream.Write(plainTextBytes, 0, plainTextBytes.Length)


            ' Without FlushFinalBlock, the last partial block and its padding would not yet be in
            ' memoryStream when ToArray runs.
            cryptoStream.FlushFinalBlock()


            ' The bytes are taken before the streams are closed, since ToArray still works on the
            ' open stream.
            Dim cipherTextBytes As Byte() = memoryStream.ToArray()

            memoryStream.Close()
            cryptoStream.Close()

            Return cipherTextBytes
        Catch ex As Exception
            ' On failure the result is Nothing; blnDecrypt is not touched here.
            If Show_Error Then
                MessageBox.Show(ex.ToString)
            End If
        End Try

    End Function


End Module
