' Builds a DevExpress TreeList explorer that mixes Windows shell locations (Desktop, My Documents,
' drives and folders, network places) with drawer and folder hierarchies stored in a Firebird
' database under two root nodes. The constructor binds the tree and image list and loads extra
' icons, InitParetnode creates the fixed top nodes, and the other Init methods each append one
' level of children under a given node when called. Column 1 of each node carries a file path, a
' shell namespace string or a database id, and Tag marks which branch a node belongs to. Database
' queries go through the shared connection fbcon to the stored procedures SELECTDRFL and
' DRFLCOUNT, where an @INTID number selects the query variant. Child nodes get HasChildren from
' HasFolder or HasFolderDocs, or have it forced True, so expand arrows show before grandchildren
' are loaded.
Imports FirebirdSql.Data.Firebird
Imports DevExpress.XtraTreeList.Nodes
Imports DevExpress.XtraTreeList
Imports DevExpress.XtraEditors
Imports System.IO
Imports System.Environment
Imports System.Windows.Forms
Imports System.Data
Imports Shell32


Public Class clsTreeviewMain

    ''' <summary>
    ''' The tree that every method here appends to; all node ids passed to AppendNode refer to nodes
    ''' in it.
    ''' </summary>
    Public trvexplorer As TreeList
    ''' <summary>
    ''' Also assigned as the tree's StateImageList, so the last argument of each AppendNode call
    ''' indexes into this list.
    ''' </summary>
    Public folImagelist As ImageList

    ''' <summary>
    ''' Win32 call that returns a numeric drive-type code for a root path such as "A:\"; only
    ''' CheckDrive uses it.
    ''' </summary>
    Private Declare Function GetDriveType Lib "kernel32" Alias "GetDriveTypeA" _
(ByVal nDrive As String) As Integer

    ''' <summary>
    ''' Possible results of CheckDrive; only CheckDrive_RemAndNotFound makes InitMyComputerFolder
    ''' stop before listing a folder.
    ''' </summary>
    Const CheckDrive_NotRem As Integer = 0
    Const CheckDrive_RemAndFound As Integer = 1
    Const CheckDrive_RemAndNotFound As Integer = 2

    ''' <summary>
    ''' Both arguments are stored before anything else, because the icon load below adds to the same
    ''' list the tree now uses.
    ''' </summary>
    Sub New(ByVal trvexp As TreeList, ByVal imgList As ImageList)

        Dim imgds As New DataSet

        trvexplorer = trvexp
        folImagelist = imgList
        trvexplorer.StateImageList = folImagelist
        ' Icons are loaded only while the list holds fewer than 28 images, and each non-null blob
        ' is appended after the existing images, so its index equals the image count before the
        ' add.
        If folImagelist.Images.Count < 28 Then
            Dim imgad As New FbDataAdapter("select icon from drawericon", fbcon)
            imgad.Fill(imgds)
            For ik As Short = 0 To imgds.Tables(0).Rows.Count - 1
                If Not IsDBNull(imgds.Tables(0).Rows(ik).Item("icon")) Then
                    Dim bytIcon() As Byte = imgds.Tables(0).Rows(ik).Item("icon")
                    ' The stream is left open because an image made with Image.FromStream needs
                    ' its stream for as long as the image is used.
                    Dim msIcon As New System.IO.MemoryStream(bytIcon)
                    folImagelist.Images.Add(Image.FromStream(msIcon))
                End If
            Next
        End If
    End Sub

    ':Desktop node initialization
    Public Sub InitParetnode()

        ' ParentNode2 holds the current root-level node and ParentNode1 the current child of Local
        ' Computer; both are reused for each node appended.
        Dim ParentNode1, ParentNode2 As TreeListNode
        Dim strDocuments, strMyDocument As String

        Try
            trvexplorer.BeginUnboundLoad()
            ' AppendNode takes the node data, the parent id (-1 makes a root), then the image,
            ' select image and state image indexes.
            ParentNode2 = trvexplorer.AppendNode(New Object() {"Local Computer"}, -1, 5, -1, 5)
            ' Shell children appended later under these nodes copy the same two-letter Tag code,
            ' so any node's Tag tells which branch it came from.
            ParentNode2.Tag = "LC"
            ParentNode2.HasChildren = True

            ParentNode1 = trvexplorer.AppendNode(New Object() {"Desktop"}, ParentNode2.Id, 3, -1, 3)
            ParentNode1.Tag = "DT"
            ParentNode1.HasChildren = True
            ' Column 1 holds the folder path that the expand methods read; the tree needs at least
            ' two columns for this assignment.
            ParentNode1.Item(1) = GetFolderPath(SpecialFolder.Desktop)

            'vista code
            If OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                ' Only this exact version string takes this branch, and the node then stands for
                ' the folder above Personal: for "C:\Users\Name\Documents" the caption is "Name"
                ' and the stored path "C:\Users\Name".
                strDocuments = GetFolderPath(SpecialFolder.Personal)
                strMyDocument = strDocuments.Substring(0, (strDocuments.LastIndexOf("\")))
                ParentNode1 = trvexplorer.AppendNode(New Object() {strMyDocument.Substring(strMyDocument.LastIndexOf("\") + 1)}, ParentNode2.Id, -1, 12, 12)
                ParentNode1.Tag = "MD"
                ParentNode1.HasChildren = True
                ParentNode1.Item(1) = strDocuments.Substring(0, strDocuments.LastIndexOf("\"))
            Else
                ParentNode1 = trvexplorer.AppendNode(New Object() {"My Documents"}, ParentNode2.Id, -1, 12, 12)
                ParentNode1.Tag = "MD"
                ParentNode1.HasChildren = True
                ParentNode1.Item(1) = GetFolderPath(SpecialFolder.Personal)
            End If

            ' For My Computer and My Network Places, column 1 holds a shell namespace string
            ' instead of a file path.
            ParentNode1 = trvexplorer.AppendNode(New Object() {"My Computer"}, ParentNode2.Id, 5, -1, 5)
            ParentNode1.Tag = "MC"
            ParentNode1.HasChildren = True
            ParentNode1.Item(1) = "::{20D04FE0-3AEA-1069-A2D8-08002B30309D}"

            ParentNode1 = trvexplorer.AppendNode(New Object() {"My Network Places"}, ParentNode2.Id, 6, -1, 6)
            ParentNode1.Tag = "MN"
            ParentNode1.HasChildren = True
            ParentNode1.Item(1) = "::{208D2C60-3AEA-1069-A2D7-08002B30309D}"

            ' Safevault and Melranex are separate roots whose Tag is checked through RootNode.Tag
            ' by InitChildFolder and InitParentDocs to pick the database query.
            ParentNode2 = trvexplorer.AppendNode(New Object() {"Safevault"}, -1, 2, 20, 20)
            ParentNode2.Tag = "SV"
            ParentNode2.HasChildren = True
            ParentNode2.Item(1) = "SV"

            ParentNode2 = trvexplorer.AppendNode(New Object() {"Melranex"}, -1, 2, -1, 2)
            ParentNode2.Tag = "DV"
            ParentNode2.HasChildren = True
            ParentNode2.Item(1) = "DV"

            ' The last appended node, Melranex, gets focus. preNode records it as the starting
            ' selection.
            trvexplorer.SetFocusedNode(ParentNode2)
            objMain.preNode = trvexplorer.FocusedNode

            ParentNode2.Expanded = True

            trvexplorer.EndUnboundLoad()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try

    End Sub

    ':Add child folder in node
    ':Drawer folder are field 1 value 2 is passed
    Public Sub InitChildFolder(ByVal node As TreeListNode)
        ' Lists one level of sub-folders of a drawer or folder node from SELECTDRFL: a node at
        ' level 1 queries with selector 3 and deeper nodes with 2, both keyed by the node's Tag
        ' id. Column 0 of each row becomes the child's Tag and column 1 its caption, and the
        ' child's path is the parent's path, a backslash and the id, so parent path "P" and id
        ' "F12" give "P\F12".
        Dim subnode As TreeListNode
        Dim cmd As FbCommand
        Dim dr As FbDataReader

        Try
            cmd = New FbCommand

            With cmd
                .CommandText = "SELECTDRFL"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                If node.Level = 1 Then
                    .Parameters.Add("@INTID", 3)
                Else
                    .Parameters.Add("@INTID", 2)
                End If
                .Parameters.Add("@FLID", node.Tag.ToString())
            End With

            dr = cmd.ExecuteReader()

            trvexplorer.BeginUnboundLoad()
            While dr.Read()
                ' Children under the Safevault root use image 14 as select and state image, and
                ' those in any other branch use 0.
                If node.RootNode.Tag = "SV" Then
                    subnode = trvexplorer.AppendNode(New Object() {dr.Item(1)}, node.Id, -1, 14, 14)
                Else
                    subnode = trvexplorer.AppendNode(New Object() {dr.Item(1)}, node.Id, -1, 0, 0)
                End If
                subnode.Tag = dr.Item(0)
                ' Each row runs one more DRFLCOUNT query, so a drawer with many sub-folders costs
                ' one round trip per sub-folder.
                subnode.HasChildren = HasFolderDocs(dr.Item(0))
                subnode.Item(1) = node.Item(1) & "\" & dr.Item(0)
            End While
            trvexplorer.EndUnboundLoad()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        Finally
            If Not dr Is Nothing Then dr.Close()
            cmd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Asks DRFLCOUNT with selector 4 about the given id and returns True only when the first
    ''' column of the first row is exactly 1; a value of 0 or 2, or no row, gives False. On an error
    ''' the Catch falls through and the function returns False.
    ''' </summary>
    Public Function HasFolderDocs(ByVal strId As String) As Boolean
        Dim cmd As FbCommand
        Dim dr As FbDataReader
        Dim intCount As Integer
        Dim blnResult As Boolean
        Try
            cmd = New FbCommand

            With cmd
                .Parameters.Clear()
                .CommandText = "DRFLCOUNT"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Add("@INTID", 4)
                .Parameters.Add("@FLID", strId)
            End With

            dr = cmd.ExecuteReader()

            If dr.Read() Then
                intCount = dr.Item(0)
            End If
            dr.Close()
            ' With intCount = 1 the result is True; any other count, including the 0 left when no
            ' row is read, gives False.
            blnResult = IIf(intCount = 1, True, False)

            Return blnResult
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Function

    ':Tree view ParentDocs
    Public Sub InitParentDocs(ByVal node As TreeListNode)
        ' Fills a vault root with its drawers: the first query lists the root's drawers, and for
        ' each one a second SELECTDRFL query (selector 2) reads that drawer's contents. A drawer
        ' is added only when that second query returns at least one row, and the first content row
        ' supplies the drawer node's path column and its HasChildren value.
        Dim subnode As TreeListNode
        Dim cmd, cmdsb As FbCommand
        Dim dr, drsb As FbDataReader

        Try
            cmd = New FbCommand

            With cmd
                .CommandText = "SELECTDRFL"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                ' The root list is chosen from the focused node, not from the node argument, so
                ' the caller must focus a node in the matching branch before calling.
                If objMain.trvExplorer.FocusedNode.RootNode.Tag = "SV" Then
                    .Parameters.Add("@INTID", 6)
                Else
                    .Parameters.Add("@INTID", 1)
                End If
                .Parameters.Add("@FLID", 0)
            End With

            dr = cmd.ExecuteReader()

            trvexplorer.BeginUnboundLoad()

            While dr.Read()
                cmdsb = New FbCommand

                With cmdsb
                    .CommandText = "SELECTDRFL"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = fbcon
                    .Parameters.Add("@INTID", 2)
                    .Parameters.Add("@FLID", dr.Item(0))
                End With

                drsb = cmdsb.ExecuteReader()

                If drsb.Read() Then
                    ' Column 2 of the drawer row gives the image and state image index, with no
                    ' select image.
                    subnode = trvexplorer.AppendNode(New Object() {dr.Item(1)}, node.Id, dr.Item(2), -1, dr.Item(2))

                    subnode.Tag = dr.Item(0)
                    subnode.HasChildren = HasFolderDocs(drsb.Item(0))
                    ' The drawer's path column holds the id of its first content row, which
                    ' InitChildFolder later prefixes to each child path it builds.
                    subnode.Item(1) = drsb.Item(0)

                End If
                drsb.Close()
                cmdsb.Dispose()
            End While

            trvexplorer.EndUnboundLoad()

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        Finally
            cmd.Dispose()
            If Not dr Is Nothing Then dr.Close()
        End Try

    End Sub

    ':Expand MyComputer node
    Public Sub InitMyComputerFolder(ByVal mcfnode As TreeListNode)
        ' Lists the sub-folders of the drive or folder path in column 1 after checking removable
        ' media. With ShowHiddenFolder = 2, hidden folders are dropped, and in both modes "System
        ' Volume Information" is dropped. Every added child is tagged "MC" and stores its full
        ' path.
        Dim dinf As DirectoryInfo
        Dim dir As String()
        Dim eachdir As String
        Dim chknode As TreeListNode

        Try
            ' Only a removable drive that CheckDrive reports as not found stops here; fixed disks
            ' and other results carry on to the listing.
            If CheckDrive(mcfnode.Item(1)) = CheckDrive_RemAndNotFound Then

                Return
            Else

                dir = Directory.GetDirectories(mcfnode.Item(1))

                trvexplorer.BeginUnboundLoad()
                For Each eachdir In dir
                    dinf = New DirectoryInfo(eachdir)
                    If ShowHiddenFolder = 2 Then
                        ' A folder with the Hidden flag is skipped, whatever other flags it
                        ' carries.
                        If (dinf.Attributes And FileAttributes.Hidden) = 0 Then
                            ' StrComp with CompareMethod.Text compares without regard to case, so
                            ' any casing of the system folder name is skipped.
                            If StrComp(Path.GetFileName(eachdir), "System Volume Information", CompareMethod.Text) <> 0 Then
                                chknode = trvexplorer.AppendNode(New Object() {Path.GetFileName(eachdir)}, mcfnode.Id, 0, -1, 0)
                                chknode.HasChildren = HasFolder(eachdir)
                                chknode.Tag = "MC"
                                chknode.Item(1) = eachdir
                            End If
                        End If
                    ElseIf StrComp(Path.GetFileName(eachdir), "System Volume Information", CompareMethod.Text) <> 0 Then
                        chknode = trvexplorer.AppendNode(New Object() {Path.GetFileName(eachdir)}, mcfnode.Id, 0, -1, 0)
                        chknode.HasChildren = HasFolder(eachdir)
                        chknode.Tag = "MC"
                        chknode.Item(1) = eachdir
                    End If
                Next
                trvexplorer.EndUnboundLoad()
            End If
        Catch ex As Exception
            ' After an error such as an unreadable drive, focus moves back to the parent node and
            ' the tab page is refilled, so the view leaves the folder that failed.
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            objMain.trvExplorer.FocusedNode = mcfnode.ParentNode
            objMain.FillTabPage()
        End Try
    End Sub

    ':Checks child folder exist or not
    Public Function HasFolder(ByVal strfolder As String) As Boolean

        ' Returns True when the folder has at least one sub-directory. On an error the function
        ' returns False; error numbers 5 and 57 give no message, and other errors show one when
        ' Show_Error is on.
        Dim dir As String()
        Try
            dir = Directory.GetDirectories(strfolder)
            If dir.Length > 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            If Not Err.Number = 5 And Not Err.Number = 57 Then
                If Show_Error = True Then MessageBox.Show(ex.ToString())
            End If
        End Try
    End Function

    ':This function creates child nodes at the parent MyComputer...
    ':...node with all avaliable logical drives in the system as nodes
    Public Sub InitMycomputer(ByVal mcnode As TreeListNode)

        ' Adds one child per logical drive, using the drive string, such as "C:\", as both caption
        ' and path. HasChildren is forced True without reading the drive, so even an empty or
        ' unready drive shows an expand arrow until CheckDrive runs when it is expanded.
        Dim accNode As TreeListNode
        Dim accstr As String
        Dim dir() As String
        Try
            trvexplorer.BeginUnboundLoad()
            dir = Directory.GetLogicalDrives()
            For Each accstr In dir
                accNode = trvexplorer.AppendNode(New Object() {accstr}, mcnode.Id, 4, -1, 4)
                accNode.Tag = "MC"
                accNode.Item(1) = accstr
                accNode.HasChildren = True
            Next
            trvexplorer.EndUnboundLoad()
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            accNode.Tag = "MC"
        End Try

    End Sub

    ':The function creates child nodes at MyDocument node node in ....
    ':... treeview with Directory class GetDirectory Function which ...
    ':..return a array of strings this is each assigned to treenode...
    ':...in treeview
    Public Sub IntiDesktopFolder(ByVal dtfnode As TreeListNode)
        ' The Desktop node itself (level 1) reads the Desktop path again, and deeper nodes use
        ' their stored path. With ShowHiddenFolder = 2 hidden folders are left out; any other
        ' value lists every folder. Children are tagged "DT".
        Dim dir As String()
        Dim subnode As TreeListNode
        Dim dinf As DirectoryInfo
        Dim eachdir As String

        Try
            If dtfnode.Level = 1 Then
                dir = Directory.GetDirectories(GetFolderPath(SpecialFolder.Desktop))
            Else
                dir = Directory.GetDirectories(dtfnode.Item(1))
            End If

            trvexplorer.BeginUnboundLoad()
            For Each eachdir In dir

                dinf = New DirectoryInfo(eachdir)
                If ShowHiddenFolder = 2 Then
                    If (dinf.Attributes And FileAttributes.Hidden) = 0 Then
                        subnode = trvexplorer.AppendNode(New Object() {Path.GetFileName(eachdir)}, dtfnode.Id, -1, 0, 0)
                        subnode.Tag = "DT"
                        subnode.HasChildren = HasFolder(eachdir)
                        subnode.Item(1) = eachdir
                    End If

                Else
                    subnode = trvexplorer.AppendNode(New Object() {Path.GetFileName(eachdir)}, dtfnode.Id, -1, 0, 0)
                    subnode.Tag = "DT"
                    subnode.HasChildren = HasFolder(eachdir)
                    subnode.Item(1) = eachdir
                End If


            Next
            trvexplorer.EndUnboundLoad()
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ':The function creates child nodes at MyDocument node node in ....
    ':... treeview with Directory class GetDirectory Function which ...
    ':..return a array of strings this is each assigned to treenode...
    ':...in treeview
    Public Sub IntiMydocumentfolder(ByVal mdfnode As TreeListNode)
        ' At level 1 the same version check as InitParetnode picks the folder, so the listing
        ' matches the path stored on the node; deeper nodes use their own path column. Children
        ' are tagged "MD".
        Dim dir As String()
        Dim subnode As TreeListNode
        Dim dinf As DirectoryInfo
        Dim eachdir, strDocuments As String

        Try
            If mdfnode.Level = 1 Then
                If OSVersion.ToString = "Microsoft Windows NT 6.0.6000.0" Then
                    strDocuments = GetFolderPath(SpecialFolder.Personal)
                    dir = Directory.GetDirectories(strDocuments.Substring(0, strDocuments.LastIndexOf("\")))
                Else
                    strDocuments = GetFolderPath(SpecialFolder.Personal)
                    dir = Directory.GetDirectories(strDocuments)
                End If
            Else
                dir = Directory.GetDirectories(mdfnode.Item(1))
            End If

            trvexplorer.BeginUnboundLoad()
            For Each eachdir In dir
                dinf = New DirectoryInfo(eachdir)
                If ShowHiddenFolder = 2 Then
                    ' A folder with the Hidden flag is skipped here (this covers &H2416); the
                    ' other branch skips only attributes equal to &H2416 exactly.
                    If (dinf.Attributes And FileAttributes.Hidden) = 0 Then
                        subnode = trvexplorer.AppendNode(New Object() {Path.GetFileName(eachdir)}, mdfnode.Id, 0, -1, 0)
                        subnode.Tag = "MD"
                        subnode.HasChildren = HasFolder(eachdir)
                        subnode.Item(1) = eachdir
                    End If
                Else
                    ' Only an attribute value exactly equal to this constant drops the folder; any
                    ' other set of flags keeps it.
                    If dinf.Attributes <> &H2416 Then
                        subnode = trvexplorer.AppendNode(New Object() {Path.GetFileName(eachdir)}, mdfnode.Id, 0, -1, 0)
                        subnode.Tag = "MD"
                        subnode.HasChildren = HasFolder(eachdir)
                        subnode.Item(1) = eachdir
                    End If
                End If
            Next
            trvexplorer.EndUnboundLoad()
        Catch ex As Exception
            XtraMessageBox.Show(ex.Message, strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
        End Try

    End Sub

    ':Show drawr icon
    Public Sub TreeFolderImg(ByVal imglist As ImageList, ByVal node As TreeListNode)
        ' Gives level-2 nodes image 0 and leaves nodes at every other level as they are.
        If node.Level = 2 Then node.ImageIndex = 0
    End Sub

    Public Function HasCabinet(ByVal strId As String) As Boolean
        ' Same count check as HasFolderDocs but with selector 2: True only when the first value
        ' read is exactly 1, and False on no row, any other count, or an error.
        Dim cmd As FbCommand
        Dim dr As FbDataReader
        Dim intCount As Integer
        Dim blnResult As Boolean

        Try
            cmd = New FbCommand

            With cmd
                .Parameters.Clear()
                .CommandText = "DRFLCOUNT"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                .Parameters.Add("@INTID", 2)
                .Parameters.Add("@FLID", strId)
            End With

            dr = cmd.ExecuteReader()

            If dr.Read() Then
                intCount = dr.Item(0)
            End If
            dr.Close()
            blnResult = IIf(intCount = 1, True, False)

            Return blnResult
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try

    End Function

    ''' <summary>
    ''' The reader is returned still open, and the caller must close it. The captions "Melranex"
    ''' and "Safevault" pick the vault root lists (1 and 6). Any other value is treated as a drawer
    ''' id and queried with 2. On error, Nothing is returned.
    ''' </summary>
    Public Function ChildFolderDocs(ByVal strId As String) As FbDataReader
        Dim cmd As FbCommand
        Dim dr As FbDataReader

        Try
            ' The two root captions pick list selectors 1 and 6 with @FLID 0, which match the
            ' queries InitParentDocs runs for those roots.
            If strId = "Melranex" Then
                cmd = New FbCommand
                With cmd
                    .CommandText = "SELECTDRFL"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = fbcon
                    .Parameters.Add("@INTID", 1)
                    .Parameters.Add("@FLID", 0)
                End With
                dr = cmd.ExecuteReader()
                Return dr
            ElseIf strId = "Safevault" Then
                cmd = New FbCommand
                With cmd
                    .CommandText = "SELECTDRFL"
                    .CommandType = CommandType.StoredProcedure
                    .Connection = fbcon
                    .Parameters.Add("@INTID", 6)
                    .Parameters.Add("@FLID", 0)
                End With
                dr = cmd.ExecuteReader()
                Return dr
            Else
                ' This inner handler catches failures of the drawer query, so the outer Catch sees
                ' only failures from the two root branches; both show the error when Show_Error is
                ' on and return Nothing.
                Try
                    cmd = New FbCommand
                    With cmd
                        .CommandText = "SELECTDRFL"
                        .CommandType = CommandType.StoredProcedure
                        .Connection = fbcon
                        .Parameters.Add("@INTID", 2)
                        .Parameters.Add("@FLID", strId)
                    End With
                    dr = cmd.ExecuteReader()
                    Return dr
                Catch ex As Exception
                    If Show_Error = True Then MessageBox.Show(ex.ToString())
                End Try
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        Finally

        End Try
    End Function

    ':Checks the given nodeid exist or not
    Public Function nodeExists(ByVal strId As String) As Boolean
        ' Checks that an id exists: ids starting with "DR" are counted with selector 1 and all
        ' others with 3, and only a count of exactly 1 gives True. An id shorter than two
        ' characters makes Substring throw, which ends in the Catch and returns False.
        Dim cmd As FbCommand
        Dim dr As FbDataReader
        Dim intCount As Integer
        Dim blnResult As Boolean

        Try
            cmd = New FbCommand

            With cmd
                .Parameters.Clear()
                .CommandText = "DRFLCOUNT"
                .CommandType = CommandType.StoredProcedure
                .Connection = fbcon
                If strId.Substring(0, 2) = "DR" Then
                    .Parameters.Add("@INTID", 1)
                Else
                    .Parameters.Add("@INTID", 3)
                End If
                .Parameters.Add("@FLID", strId)
            End With

            dr = cmd.ExecuteReader()

            If dr.Read() Then
                intCount = dr.Item(0)
            End If
            dr.Close()
            blnResult = IIf(intCount = 1, True, False)

            Return blnResult
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try

    End Function

    Public Sub MyNetWorkPlace(ByRef node As TreeListNode)
        ' Enumerates the shell's network namespace through Shell32 and adds one child per item
        ' whose path does not start with "::". Each child stores the item's shell path for
        ' NetworkSubFolder to open and has HasChildren forced True. If the namespace cannot be
        ' opened, message A78 is shown instead.
        Dim shell As New Shell
        Dim folder As Shell32.Folder
        Dim Item As FolderItem
        Dim folderNode As TreeListNode

        Try
            folder = shell.NameSpace(ShellSpecialFolderConstants.ssfNETWORK)

            If Not folder Is Nothing Then

                For Each Item In folder.Items()
                    If Not Item.Path.StartsWith("::") Then
                        ' These display names are compared exactly and with case, and any item
                        ' whose name differs gets the general icon 16.
                        If Item.Name = "Computers Near Me" Then
                            folderNode = trvexplorer.AppendNode(New Object() {Item.Name}, node.Id, -1, 11, 11)
                        ElseIf Item.Name = "Entire Network" Then
                            folderNode = trvexplorer.AppendNode(New Object() {Item.Name}, node.Id, -1, 8, 8)
                        Else
                            folderNode = trvexplorer.AppendNode(New Object() {Item.Name}, node.Id, -1, 16, 16)
                        End If
                        folderNode.Tag = "MN"
                        folderNode.Item(1) = Item.Path

                        folderNode.HasChildren = True
                    End If

                Next

            Else
                XtraMessageBox.Show(Message("A78") & ".", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub


    Public Sub NetworkSubFolder(ByRef node As TreeListNode, ByVal Mode As Short)
        ' Opens the node's path column as a shell namespace and adds each folder item whose path
        ' contains no "::" anywhere. Mode picks the icon (1 gives 5, 2 gives 16, 3 gives 0); these
        ' three values are the only ones that create a node. Each child is tagged "MN" and keeps
        ' its shell path for the next expansion.
        Dim shell As Shell
        Dim folder As Shell32.Folder
        Dim Item As FolderItem
        Dim folderNode As TreeListNode

        Try
            shell = New Shell
            folder = shell.NameSpace(node.Item(1))

            If Not folder Is Nothing Then
                For Each Item In folder.Items()

                    If Item.isFolder() Then
                        If InStr(Item.Path, "::", CompareMethod.Text) = 0 Then

                            If Mode = 1 Then
                                folderNode = trvexplorer.AppendNode(New Object() {Item.Name}, node.Id, -1, 5, 5)
                            ElseIf Mode = 2 Then
                                folderNode = trvexplorer.AppendNode(New Object() {Item.Name}, node.Id, -1, 16, 16)
                            ElseIf Mode = 3 Then
                                folderNode = trvexplorer.AppendNode(New Object() {Item.Name}, node.Id, -1, 0, 0)
                            End If

                            folderNode.Tag = "MN"
                            folderNode.Item(1) = Item.Path

                            folderNode.HasChildren = True
                        End If
                    End If

                Next
            Else
                ' The failing path is shown in quotes after message A78 so the user can see which
                ' location could not be opened.
                XtraMessageBox.Show(Message("A78") & "'" & node.Item(1) & "'.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Exclamation)
            End If

        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString())
        End Try
    End Sub

    ''' <summary>
    ''' Returns CheckDrive_RemAndFound when the drive type is 2 or 5 and changing into the drive
    ''' succeeds, CheckDrive_RemAndNotFound when that change raises error 76, and 0
    ''' (CheckDrive_NotRem) otherwise, since the result keeps its default. A successful ChDir also
    ''' changes the process's current directory to that drive.
    ''' </summary>
    Public Function CheckDrive(ByVal strDrive As String) As Integer
        On Error GoTo PROC_ERR

        Select Case GetDriveType(strDrive)
            Case 2 ' Floppy
                'stop disk drive graphics from lighting up
                ChDir(strDrive)
                CheckDrive = CheckDrive_RemAndFound
            Case 5 ' CD-Rom
                'this should be able to check a CD without ...
                'Lighting the bugger up, all CD drives don't ...
                'react consistantly so if this fails try ...
                'reading the file format (like the floppy...
                'example) instead
                ChDir(strDrive)
                CheckDrive = CheckDrive_RemAndFound
            Case 3, 4   ' Hard Disc, Removable (ram disk)
                'no need to check these drives
            Case Else
                ' No Drive
                'No need to check
        End Select

' Exit Function here keeps a normal run from falling through into the error handler below.
PROC_EXIT:
        Exit Function

PROC_ERR:
        ' Any error other than 76 leaves the result at 0, so the caller treats the drive as not
        ' removable and lists it.
        Select Case Err.Number
            'no disk in drive
            Case 76
                CheckDrive = CheckDrive_RemAndNotFound
            Case Else
                'do nothing
        End Select
    End Function

End Class
