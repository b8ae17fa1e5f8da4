' Adds a save command to Office hosts (Word, Excel, PowerPoint and Outlook) and files the active
' document, or the selected Outlook items, into a vault made of a Firebird database and a Docs
' folder tree, with a Lucene.Net full-text index kept alongside. OnConnection stores the host and
' OnStartupComplete places the buttons. A click on MyButton reaches SaveToMelranexOffice, and a
' click on SaveButton or mnuSaveButton reaches SaveButtonPROC. Both save a local copy, then check
' whether the folder already holds that file name. A new name goes through SaveToMelranex, which
' takes an id from GetMaxNo and DeletedCheck. An existing name is replaced inside one transaction:
' insertVersion, UpdateMelranexContainer, file copy, CreateIndexing, then a profile rewrite. The
' methods share class and program-wide state such as fbcon, FileId, strFileName, strMsg and
' blnCancel, so the order of calls matters.
Imports System.Data
Imports System.IO
Imports Extensibility
Imports System.Runtime.InteropServices
Imports System.Reflection
Imports System.Resources
Imports Microsoft.VisualBasic
Imports System.Globalization
Imports System.Threading
Imports FirebirdSql.Data.Firebird
Imports System.Windows.Forms

Imports Lucene.Net.Documents
Imports Lucene.Net.Index
Imports Lucene.Net.Analysis.Standard
Imports Lucene.Net.Search

#Region " Read me for Add-in installation and setup information. "


' When run, the Add-in wizard prepared the registry for the Add-in.
' At a later time, if the Add-in becomes unavailable for reasons such as:
'   1) You add a new reference or many new objects to the Add-in.
'   2) You distribute the Add-in to another developer to build with
'      or to a user on another computer,
'   3) You move the Add-in's .vsd or .dll file from one folder to another.
'   4) You add new references that may reside in different folders on different
'       computers.
' then, as you have seen, Office may not be able to run the Add-in. 
' In these cases you need to register (or reregister) the Add-in. 
' To register the Add-in, choose the Run command from the Project
' menu or click F5.  This will register the Add-in in the Windows
' registry, allowing Office to run the Add-in.   

' If you have not distributed the Add-in, then the Add-in wizard will 
' handle any necessary registration. If you have distributed the Add-in you
' must write a Setup program to register the Add-in on the end user's computer.
' For more information see the section "Distributing your Add-in" in the
' Readme.htm file.
 
' Notes:
' 1) If you do not register the Add-in and try to run the Office program
'    the designer will start and break on an Automation error in this area. 
' 2) If you make changes to the code in this area, you must re-register the application 
'    by rerunning the Visual Studio Office project or unregistering and regestering
'    again using the COM Add-ins manager. 
#End Region

''' <summary>
''' The ProgId must match the "!&lt;GarveDex.Connect&gt;" OnAction strings set on the buttons below,
''' and COM registration of the add-in depends on the GUID and ProgId staying fixed.
''' </summary>
<GuidAttribute("6B9BB14A-E892-4E19-8EAB-A25447D39CE8"), ProgIdAttribute("GarveDex.Connect")> Public Class Connect

  Implements Extensibility.IDTExtensibility2
  ''' <summary>
  ''' Outlook toolbar button added by OutlookToolBar. WithEvents routes its Click to SaveButtonPROC,
  ''' and keeping it in a field keeps that event connected.
  ''' </summary>
  Dim WithEvents SaveButton As Microsoft.Office.Core.CommandBarButton
  ''' <summary>
  ''' File-menu button for Word, Excel and PowerPoint, handled by MyButton_Click. Assigning a new
  ''' control here detaches the handler from the previous one.
  ''' </summary>
  Dim WithEvents MyButton As Microsoft.Office.Core.CommandBarButton
  
  ''' <summary>
  ''' Outlook menu item added by OutlookToolBar when blnToolbar is False. It shares SaveButtonPROC
  ''' with SaveButton.
  ''' </summary>
  Dim WithEvents mnuSaveButton As Microsoft.Office.Core.CommandBarButton
  ''' <summary>
  ''' Late-bound host application, so the same calls work against Word, Excel, PowerPoint and
  ''' Outlook. The branch taken is chosen by comparing its name property.
  ''' </summary>
  Dim applicationObject As Object
  ''' <summary>
  ''' Its ProgId builds the OnAction string of the Outlook toolbar button.
  ''' </summary>
  Dim addInInstance As Object
  'Outlook filing variables
  Dim outApp As Outlook.Application
  ''' <summary>
  ''' Set only when the host application exposes CommandBars directly. If it stays Nothing,
  ''' OnStartupComplete treats the host as Outlook.
  ''' </summary>
  Dim oCommandBars As Microsoft.Office.Core.CommandBars
  ''' <summary>
  ''' File bar of the current host, found by name; OnStartupComplete adds MyButton to it.
  ''' </summary>
  Dim oStandardBar As Microsoft.Office.Core.CommandBar
  ''' <summary>
  ''' Popup created by OutlookSaveMenu, kept so its CommandBar can be returned.
  ''' </summary>
  Dim oPopup As Microsoft.Office.Core.CommandBarPopup
  Dim olFirstInboxMail As Date
  Dim olMailEntryId As String
  Dim strOlUserName As String
  ''' <summary>
  ''' Button icon decoded from the embedded Save.ico resource. It is put on the clipboard before
  ''' each PasteFace call, because PasteFace copies the button face from the clipboard.
  ''' </summary>
  Dim myBitmap As Bitmap
  ''' <summary>
  ''' One-shot handshake with SaveToMelranex, which clears it at the moment it copies the new id
  ''' into FileId.
  ''' </summary>
  Dim blnSave As Boolean
  Dim blnBreak As Boolean = True
  ''' <summary>
  ''' Server time read before an existing file is replaced. It is shown in frmCopy and written by
  ''' UpdateMelranexContainer, and UpdateDuplicateOutlook reads it from this field.
  ''' </summary>
  Dim modifyDate As Date
  ''' <summary>
  ''' Stream for the embedded icon resource, read once by Image.FromStream.
  ''' </summary>
  Dim myStream As Stream
  ''' <summary>
  ''' Lucene writer shared by CreateIndexing, which opens it, and addOfficeDocument, which adds to
  ''' it and closes it; when no document is added, CreateIndexing closes it itself.
  ''' </summary>
  Private writer As IndexWriter
  ''' <summary>
  ''' Closes the program-wide database connection. Errors are ignored so host shutdown continues;
  ''' OnDisconnection also calls this when the add-in is unloaded mid-session.
  ''' </summary>
  Public Sub OnBeginShutdown(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnBeginShutdown
    Try
      CloseConnection()
      fbcon.Dispose()
    Catch ex As Exception

    End Try

  End Sub

  ''' <summary>
  ''' Required by IDTExtensibility2; nothing needs to react to other add-ins loading.
  ''' </summary>
  Public Sub OnAddInsUpdate(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnAddInsUpdate

  End Sub

  ''' <summary>
  ''' Adds the Save to Melranex command to the host's File menu, or the Outlook toolbar button and
  ''' menu item. Errors are ignored so the host still starts.
  ''' </summary>
  Public Sub OnStartupComplete(ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnStartupComplete
    ' The clipboard is copied into newDataObj first, format by format, because each button face is
    ' pasted from the clipboard. The copy is put back at the end so the user's clipboard survives
    ' startup. Any error ends the method silently and leaves the host running.
    Try

      Dim assembly As Assembly = System.Reflection.Assembly.GetExecutingAssembly()

      ' The type overload prefixes the resource name with the namespace of Connect, so Save.ico
      ' must be embedded in that namespace.
      myStream = assembly.GetManifestResourceStream(Me.GetType, "Save.ico")
      myBitmap = Image.FromStream(myStream)
      'Get the DataObject from the clipboard.
      Dim dataObj As IDataObject = If(Clipboard.GetDataObject(), New DataObject())
      'Get the list of data formats in the DataObject.
      Dim formats As String() = dataObj.GetFormats()
      ' Create a new DataObject.
      Dim newDataObj As New DataObject()
      ' Copy items from the original DataObject to the new one.
      Dim dataFormat As String
      ' Loop index over command bar controls; the Office collections are 1-based.
      Dim Q As Short
      For Each dataFormat In formats
        'Place the same data on the new DataObject.
        newDataObj.SetData(dataFormat, dataObj.GetData(dataFormat))
      Next


      ' OpenDB runs first. A host whose application object has no CommandBars member throws on the
      ' next line, and so does a failing OpenDB. In both cases oCommandBars stays Nothing and the
      ' catch takes the Outlook path.
      Try


        OpenDB()
        oCommandBars = applicationObject.commandbars
        Me.oStandardBar = applicationObject.CommandBars.Item("File")
      Catch ex As Exception
        Try

          ' OutlookToolBar with True ignores the bar it is given and searches the explorer's bars
          ' for the one named Standard.
          If IsNothing(oCommandBars) Then
            Me.outApp = applicationObject
            Me.OutlookToolBar(Me.oStandardBar, True)
          End If
        Catch ex1 As Exception
        End Try
      End Try
      ' Host dispatch by application name. Only these four exact names get a button.
      If applicationObject.name = "Outlook" Then

        ' An Outlook started without a visible window has no ActiveExplorer, so no menu item is
        ' added in that case.
        If Not IsNothing(applicationObject.ActiveExplorer) Then
          'Setup Outlook Toolbars
          Me.OutlookToolBar(applicationObject.ActiveExplorer.commandbars("File"), False)
        End If


      ElseIf applicationObject.name = "Microsoft Excel" Then
        ' Excel adds its button without first deleting an earlier control with the same caption,
        ' unlike the Word and PowerPoint branches.
        Me.oStandardBar = applicationObject.CommandBars.Item("File")



        ' Arguments are control type, Id 1, empty Parameter, Before 6 and Temporary True. The
        ' button goes in sixth position, and Office discards it when the host closes instead of
        ' saving it.
        MyButton = Me.oStandardBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, 1, "", 6, True)
        With MyButton
          .Caption = "Save to Melranex"
          .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
          .Tag = "Melranex"
          ' An OnAction of "!<ProgId>" sends the click to this add-in's Click event instead of a
          ' macro.
          .OnAction = "!<GarveDex.Connect>"

          ' False leaves the bitmap off the clipboard after the process exits. FaceId 0 clears any
          ' built-in face before PasteFace takes the bitmap.
          Clipboard.SetDataObject(myBitmap, False)

          .FaceId = 0
          .PasteFace()
          .Visible = True
        End With
      ElseIf applicationObject.name = "Microsoft Word" Then
        Me.oStandardBar = applicationObject.CommandBars.Item("File")
        ' Deletes at most one earlier control captioned like this button, so repeated startups do
        ' not stack copies on Word's File menu.
        For Q = 1 To oStandardBar.Controls.Count
          If oStandardBar.Controls.Item(Q).Caption = "Save to Melranex" Then
            oStandardBar.Controls.Item(Q).Delete()
            Exit For
          End If
        Next

        ' Same position and settings as the Excel button, so the three hosts show the command in
        ' the same place.
        MyButton = Me.oStandardBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, 1, "", 6, True)
        With MyButton
          .Caption = "Save to Melranex"
          .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
          .Tag = "Melranex"
          .OnAction = "!<GarveDex.Connect>"

          Clipboard.SetDataObject(myBitmap, False)

          .FaceId = 0
          .PasteFace()
          .Visible = True
        End With
      ElseIf applicationObject.name = "Microsoft PowerPoint" Then
        Me.oStandardBar = applicationObject.CommandBars.Item("File")

        ' Same single-duplicate removal as the Word branch, for PowerPoint's File menu.
        For Q = 1 To oStandardBar.Controls.Count
          If oStandardBar.Controls.Item(Q).Caption = "Save to Melranex" Then
            oStandardBar.Controls.Item(Q).Delete()
            Exit For
          End If
        Next

        MyButton = Me.oStandardBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, 1, "", 6, True)
        With MyButton

          .Caption = "Save to Melranex"
          .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
          .Tag = "Melranex"
          .OnAction = "!<GarveDex.Connect>"

          Clipboard.SetDataObject(myBitmap, False)

          .FaceId = 0
          .PasteFace()
          .Visible = True
        End With

      End If
      ' and finally put the saved data back onto the clipboard
      Clipboard.SetDataObject(newDataObj, True)


      ' The restored clipboard is owned by Windows at this point; the local reference is no longer
      ' needed.
      newDataObj = Nothing
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Adds the save button at position 3 of any bar passed in, using built-in face 10 instead of the
  ''' pasted icon. Errors are ignored.
  ''' </summary>
  Sub SubMenu(ByVal cmdBar As Microsoft.Office.Core.CommandBar)
    Try
      ' Reassigning the WithEvents field moves MyButton_Click to this control. A button added
      ' earlier by OnStartupComplete no longer raises it through this field.
      MyButton = cmdBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, 1, "", 3, True)
      With MyButton
        .Caption = "Save to Melranex"
        .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
        .TooltipText = "Save to Melranex"
        .OnAction = "!<GarveDex.Connect>"
        .FaceId = 10
        .Visible = True
      End With
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' On a normal host shutdown the host itself calls OnBeginShutdown first. The cleanup is repeated
  ''' here only when the add-in is removed while the host keeps running.
  ''' </summary>
  Public Sub OnDisconnection(ByVal RemoveMode As Extensibility.ext_DisconnectMode, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnDisconnection
    Try
      If RemoveMode <> Extensibility.ext_DisconnectMode.ext_dm_HostShutdown Then
        Me.OnBeginShutdown(custom)

      End If
    Catch ex As Exception

    End Try
  End Sub

  ''' <summary>
  ''' The host object and add-in instance must be stored before any other callback uses them.
  ''' </summary>
  Public Sub OnConnection(ByVal application As Object, ByVal connectMode As Extensibility.ext_ConnectMode, ByVal addInInst As Object, ByRef custom As System.Array) Implements Extensibility.IDTExtensibility2.OnConnection
    applicationObject = application
    addInInstance = addInInst
    ' When the add-in is loaded after the host has started, for example from the COM Add-ins
    ' dialog, the host does not raise OnStartupComplete, so the buttons are created here.
    If connectMode <> Extensibility.ext_ConnectMode.ext_cm_Startup Then
      Me.OnStartupComplete(custom)
    End If
  End Sub
  ''' <summary>
  ''' With blnToolbar True, adds a Melranex button to the explorer's Standard toolbar. With False,
  ''' adds a Save to Melranex item to a built-in menu found by control id. Errors are shown in a
  ''' message box.
  ''' </summary>
  Private Sub OutlookToolBar(ByVal oOurBar As Microsoft.Office.Core.CommandBar, ByVal blnToolbar As Boolean)
    ' Every failure is reported in a message box with the full exception text, unlike the silent
    ' handlers elsewhere.
    Try

      ' Both branches need an explorer window, so without one nothing is added.
      If IsNothing(applicationObject.ActiveExplorer) Then Exit Sub
      If blnToolbar = True Then


        ' The parameter is reused as the loop variable. Setting it to Nothing at the end of each
        ' pass means that, when no bar is named Standard, it ends as Nothing and the block below
        ' is skipped.
        For Each oOurBar In applicationObject.ActiveExplorer.CommandBars

          If oOurBar.Name = "Standard" Then Exit For
          oOurBar = Nothing
        Next
        If Not oOurBar Is Nothing Then


          ' The Standard bar is forced visible so the new button can be seen.
          oOurBar.Visible = True
          ' Temporary button at position 15 of the Standard bar.
          SaveButton = oOurBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, 1, "", 15, True)
          With SaveButton
            .Caption = "Melranex"
            .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
            .TooltipText = "Save to Melranex"
            ' OnAction is built from the live add-in instance's ProgId instead of a fixed string.
            .OnAction = "!<" & addInInstance.ProgId & ">"
            Clipboard.SetDataObject(myBitmap, False)
            .FaceId = 0
            .PasteFace()
            .Visible = True
          End With

        End If
      Else

        Dim mnuTools As Microsoft.Office.Core.CommandBarPopup
        ' Looks up a built-in popup by control id 30002 across the explorer's bars. If none is
        ' found, mnuTools is Nothing and the Add call below throws into the message-box handler.
        mnuTools = applicationObject.ActiveExplorer.commandbars.FindControl(, 30002)

        ' Type.Missing leaves Id and Parameter at their defaults; the item goes in fifth position
        ' and is Temporary.
        mnuSaveButton = mnuTools.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlButton, Type.Missing, Type.Missing, 5, True)

        With mnuSaveButton
          .Caption = "Save to Melranex"
          .Style = Microsoft.Office.Core.MsoButtonStyle.msoButtonIconAndCaption
          .TooltipText = "Save to Melranex"
          Clipboard.SetDataObject(myBitmap, False)
          ' FaceId 11 is set before PasteFace, which then replaces the face with the bitmap from
          ' the clipboard.
          .FaceId = 11
          .PasteFace()
          .Visible = True
          .Tag = "DV Professional"
        End With

      End If

    Catch ex As Exception
      MsgBox(ex.ToString)
    End Try
  End Sub
  ''' <summary>
  ''' Adds a Melranex popup to the File menu and returns its CommandBar for sub-items. It returns
  ''' Nothing on error.
  ''' </summary>
  Private Function OutlookSaveMenu(ByVal blnOutlook As Boolean)
    ' Without an As clause the function returns Object. The value is the popup's CommandBar, the
    ' type SubMenu accepts; on error it falls through and returns Nothing.
    Dim OurBar As Microsoft.Office.Core.CommandBar

    Try
      If blnOutlook = True Then
        ' True reads the File bar from the Outlook explorer; False reads it from the host
        ' application.
        OurBar = applicationObject.ActiveExplorer.commandbars("File")
      Else
        OurBar = Me.applicationObject.CommandBars.Item("File")
      End If
      ' A temporary popup placed in fifth position on the File bar.
      oPopup = OurBar.Controls.Add(Microsoft.Office.Core.MsoControlType.msoControlPopup, 1, "", 5, True)

      With oPopup
        .Caption = "Melranex"
        .Visible = True
        .TooltipText = "Melranex"
      End With
      Return oPopup.CommandBar
    Catch ex As Exception

    End Try
  End Function
  ''' <summary>
  ''' Saves the active Word, Excel or PowerPoint file into the chosen vault folder. The user picks a
  ''' folder and confirms a name. A local copy is saved under the checkout path, then the file is
  ''' either added as new or, after confirmation in frmCopy, replaces the stored file of the same
  ''' name. Fext picks which host object's SaveAs runs; strFname is the name proposed to the dialog.
  ''' </summary>
  Private Sub SaveToMelranexOffice(ByVal Fext As String, ByVal strFname As String)
    Dim strFolId As String
    Dim myCmd As FbCommand = Nothing
    Dim myTrans As FbTransaction
    Dim newfile As String
    Dim FolderId As String
    Dim frmAddFile As frmAddFileFolder
    Dim lnLenFile As Long
    Dim cursor_state As System.Windows.Forms.Cursor
    Dim oVault As frmOpenVault

    Dim chkoutPath As String
    Dim StrVaultPath As String
    ' Root of the local working copies. Vault folders are mirrored beneath it.
    chkoutPath = getXml("checkoutpath")
    Try
      ' The wait dialog is shown only while frmOpenVault is being constructed, and is closed
      ' before the picker appears.
      Dim wait As DevExpress.Utils.WaitDialogForm
      wait = New DevExpress.Utils.WaitDialogForm
      wait.Show()
      oVault = New frmOpenVault
      wait.Dispose()
      oVault.ShowDialog()

      ' The picker leaves strfolid Nothing when no folder was chosen; that case exits below.
      FolderId = oVault.strfolid
      StrVaultPath = oVault.strnamepath
      ' Drops the first path segment, so "Root\Projects\Q1" becomes "Projects\Q1". With no
      ' backslash, IndexOf gives -1 and the whole string is kept.
      StrVaultPath = StrVaultPath.Substring(StrVaultPath.IndexOf("\") + 1)
      oVault.Dispose()
      System.Windows.Forms.Application.DoEvents()
      If Not FolderId Is Nothing Then
        cursor_state = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' After this dialog closes, the code reads strFileName, strDesc, strVN and blnCancel, not
        ' the name passed in.
        frmAddFile = New frmAddFileFolder(FolderId, False, False, strFname)
        System.Windows.Forms.Cursor.Current = cursor_state
        frmAddFile.ShowDialog()
      Else
        Exit Sub
      End If
      frmAddFile.Dispose()
      System.Windows.Forms.Application.DoEvents()
      ' The flag is reset before leaving so the next save does not start out cancelled.
      If blnCancel = True Then blnCancel = False : Exit Sub
      cursor_state = System.Windows.Forms.Cursor.Current
      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
      ' Creates the mirrored folder under the checkout root so SaveAs has a target directory.
      If Not Directory.Exists(chkoutPath & "\" & StrVaultPath) Then Directory.CreateDirectory(chkoutPath & "\" & StrVaultPath)
      ' Closing and reopening gives a fresh connection before the lookups and the transaction
      ' below.
      CloseConnection()
      OpenConnection()
      If Not FolderId Is Nothing Then
        ' FolderId can be a backslash path of folder ids, and only its last segment is stored in
        ' container.Folderid; "A\B\C" gives "C". InStr returns 0 when there is no backslash, which
        ' counts as False.
        If InStr(FolderId, "\") Then
          strFolId = FolderId.Substring(FolderId.LastIndexOf("\") + 1)
        Else
          strFolId = FolderId
        End If
        ' Compare mode 1 is a text compare, so "DOC" and "doc" both match.
        If StrComp(Fext, "doc", 1) = 0 Then
          ' Adds the extension when the dialog returned a bare name, so "Budget" becomes
          ' "Budget.doc".
          If strFileName.EndsWith(".doc") = False Then strFileName = strFileName + ".doc"
          newfile = chkoutPath & "\" & StrVaultPath & "\" & strFileName
          ' The whole local path, not only the name, must stay within 255 characters; a longer
          ' path aborts before anything is written.
          If newfile.Length > 255 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("File name along with its path should not be greater then 255 characters, Process aborted", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
          End If
          ' True only when a same-named file already exists in this folder and is flagged as
          ' checked out. Anything else, including a lookup error, lets the save go ahead.
          If FileCheckOut(strFolId) = False Then
            ' The document is saved to the checkout path, so the host then has it open from there.
            applicationObject.ActiveDocument.SaveAs(newfile)
          Else
            DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
          End If
        ElseIf StrComp(Fext, "xls", 1) = 0 Then
          If strFileName.EndsWith(".xls") = False Then strFileName = strFileName + ".xls"
          newfile = chkoutPath & "\" & StrVaultPath & "\" & strFileName
          If newfile.Length > 255 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("File name along with its path should not be greater then 255 characters, Process aborted", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
          End If
          If FileCheckOut(strFolId) = False Then
            ' Excel's COM calls can fail when the thread culture differs from the installed Excel
            ' language. SaveAs therefore runs under en-US, and the previous culture is put back
            ' after it.
            Dim currCulture As System.Globalization.CultureInfo = Thread.CurrentThread.CurrentCulture
            Thread.CurrentThread.CurrentCulture = New System.Globalization.CultureInfo("en-US")
            applicationObject.ActiveWorkbook.SaveAs(newfile)
            Thread.CurrentThread.CurrentCulture = currCulture
          Else
            DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
          End If
        ElseIf StrComp(Fext, "ppt", 1) = 0 Then
          If strFileName.EndsWith(".ppt") = False Then strFileName = strFileName + ".ppt"
          newfile = chkoutPath & "\" & StrVaultPath & "\" & strFileName
          If newfile.Length > 255 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("File name along with its path should not be greater then 255 characters, Process aborted", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
          End If
          If FileCheckOut(strFolId) = False Then
            applicationObject.ActivePresentation.SaveAs(newfile)
          Else
            DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
          End If
        End If
        ' Both sides are compared in upper case, so names that differ only in case count as the
        ' same file in a folder.
        myCmd = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
        myCmd.Parameters.Add("@fname", strFileName.ToUpper)
        myCmd.Parameters.Add("@folderid", strFolId)

        ' A count above zero takes the replace path. The scalar is an Object, compared late-bound.
        If myCmd.ExecuteScalar > 0 Then
          ' Server time is used so every client stamps the same clock onto the replaced file.
          modifyDate = GetServerDateTime()
          myCmd.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
          FileId = myCmd.ExecuteScalar
          ' Size of the local copy just written by SaveAs; it becomes the new container filesize.
          lnLenFile = FileLen(chkoutPath & "\" & StrVaultPath & "\" & strFileName)
          ' frmCopy shows the new size and date. The user's answer is read from strMsg after it
          ' closes.
          Dim frmCopy As New frmCopy(lnLenFile, modifyDate)
          frmCopy.ShowDialog()
          frmCopy.Dispose()

          ' "Yes All" is accepted here as well; this path handles a single file, so it behaves
          ' like "Yes".
          If strMsg = "Yes" Or strMsg = "Yes All" Then
            Try
              myTrans = fbcon.BeginTransaction
              ' insertVersion must run before UpdateMelranexContainer. It reads the size, name,
              ' note and created date still in the container row, and it renames the stored file
              ' to its version id before the new copy takes the file id's name.
              If blnVersion Then
                insertVersion(FileId, FolderId, myTrans)

              End If ' version history


              System.Windows.Forms.Application.DoEvents()

              UpdateMelranexContainer(FileId, modifyDate, lnLenFile, myTrans)

              ' File.Copy with overwrite fails on a read-only target, so the stored copy's
              ' attributes are reset first.
              If File.Exists(strDestPath & "Docs\" & FolderId & "\" & FileId & Path.GetExtension(strFileName)) Then
                File.SetAttributes(strDestPath & "Docs\" & FolderId & "\" & FileId & Path.GetExtension(strFileName), FileAttributes.Normal)
              End If
              ' Stored files are named by file id plus the original extension, for example
              ' FL00000042.doc, inside Docs under the full folder path.
              File.Copy(chkoutPath & "\" & StrVaultPath & "\" & strFileName, strDestPath & "Docs\" & FolderId & "\" & FileId & Path.GetExtension(strFileName), True)


              ' CreateIndexing deletes the index entry stored under this path and adds one for the
              ' new content, so searches do not return the old text.
              CreateIndexing(FolderId, FileId & Path.GetExtension(strFileName), True, FileId, strFileName, , lnLenFile, strVN)


              ' delete profile and insert new profile values
              myCmd.CommandText = "Delete from fileprofile where FILEID = @fileid"
              ' The command is reused for a new statement, so the name and folder parameters from
              ' the lookups are cleared first.
              myCmd.Parameters.Clear()
              myCmd.Parameters.Add("@fileid", FileId)
              ' Only from here does the reused command run inside the transaction; the earlier
              ' lookups ran outside it.
              myCmd.Transaction = myTrans
              myCmd.ExecuteNonQuery()

              ' Inserts the profile values now held in arrPro, under the same transaction as the
              ' delete above.
              UpdateMelranexProfile(FileId, myTrans)

              System.Windows.Forms.Application.DoEvents()

              'if column checkoutflag on table container in false then update true
              If FileId <> Nothing Then
                ' The flag records that a working copy now lives under the checkout path.
                ' FileCheckOut reads it to refuse a later save over the same name.
                myCmd = New FbCommand("Update container set CheckOutFlg = '1' where FileId = @fileid", fbcon, myTrans)
                myCmd.Parameters.Add("@fileid", FileId)
                myCmd.ExecuteNonQuery()
              End If

              ' Cleared so the next replace in this session prompts again.
              strMsg = ""
              myTrans.Commit()
            Catch ex As Exception

              ' Discards the database changes. Files already renamed or copied on disk stay as
              ' they are.
              myTrans.Rollback()

            End Try

          End If
        Else ' new File
          Try
            ' blnSave makes SaveToMelranex write the new id into FileId. The audit call and
            ' checkout update below rely on that id.
            blnSave = True
            ' The local copy under the checkout path is the source that SaveToMelranex copies into
            ' Docs.
            SaveToMelranex(FolderId, chkoutPath & "\" & StrVaultPath & "\" & strFileName, strDesc)
            ' Logged against the new id that SaveToMelranex wrote into FileId. This runs without a
            ' transaction, so an audit failure is ignored.
            AddEvent(FileId, AuditEvent.Add)
            If FileId <> Nothing Then
              ' Runs without an explicit transaction, separately from the insert that
              ' SaveToMelranex already committed.
              myCmd = New FbCommand("Update container set CheckOutFlg = '1' where FileId = @fileid", fbcon)
              myCmd.Parameters.Add("@fileid", FileId)
              myCmd.ExecuteNonQuery()

            End If
            ' SaveToMelranex clears this itself on success; resetting here also covers the failure
            ' path.
            blnSave = False
          Catch ex As Exception

          End Try
        End If ' existing file
      End If
      myCmd.Dispose()
      optimizeMemory()
    Catch ex As Exception

    Finally
      oVault.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' Returns the checkout flag of the row whose upper-cased name equals the shared strFileName in
  ''' folder strFolId. A flag of "1" converts to True. No row gives Nothing, which is False, and any
  ''' error falls through and returns False.
  ''' </summary>
  Function FileCheckOut(ByRef strFolId As String) As Boolean
    Try
      Dim cmdCheckOut As New FbCommand
      With cmdCheckOut
        .CommandText = "select CheckOutFlg from container where fileid =(Select fileid from container where upper(filename)=@fname and Folderid = @folderid)"
        .Parameters.Add("@fname", strFileName.ToUpper)
        .Parameters.Add("@folderid", strFolId)
        .Connection = fbcon
      End With
      If cmdCheckOut.ExecuteScalar Then
        Return True
      Else
        Return False
      End If

    Catch ex As Exception

    End Try
  End Function
  ''' <summary>
  ''' Rewrites an existing container row for replaced content: new size, a single dtModify written
  ''' as created, modified and accessed date, and the current strDesc and strVN. It then logs an
  ''' overwrite move. Errors are rethrown so the caller can roll back.
  ''' </summary>
  Private Function UpdateMelranexContainer(ByVal strFileId As String, ByVal dtModify As Date, ByVal lenFile As Long, ByRef fbtrans As FbTransaction) As Boolean
    Dim cmdCont As FbCommand
    Dim strCommand As String
    Try
      cmdCont = New FbCommand()
      strCommand = "Update container set "
      ' Size and dates are placed directly into the SQL text, the dates in MM/dd/yyyy H:mm:ss
      ' form.
      strCommand = strCommand & " filesize = " & lenFile & ",filecreateddate ='" & Format(dtModify, "MM/dd/yyyy H:mm:ss") & "',filemodifieddate='" & Format(dtModify, "MM/dd/yyyy H:mm:ss") & "'"
      strCommand = strCommand & ",filedesc=@filedesc"
      strCommand = strCommand & ",fileaccesseddate='" & Format(dtModify, "MM/dd/yyyy H:mm:ss") & "'"
      strCommand = strCommand & ", versionnote=@versionnote"
      strCommand = strCommand & " where fileid = @fileid"
      With cmdCont
        .CommandText = strCommand
        ' Appending "" turns a Nothing description into an empty string instead of a null
        ' parameter.
        .Parameters.Add("@filedesc", strDesc & "")
        .Parameters.Add("@versionnote", strVN & "")
        .Parameters.Add("@fileid", strFileId)
        .Connection = fbcon
        .Transaction = fbtrans
        .ExecuteNonQuery()
      End With
      ' Logs against the shared FileId, which both callers also pass as strFileId. OverWrite True
      ' selects event code 17 rather than 6, and passing the transaction makes an audit failure
      ' roll back the update too.
      AddEvent(FileId, AuditEvent.Move, True, fbtrans)
    Catch ex As Exception
      Throw ex
    Finally
      cmdCont.Dispose()
    End Try
  End Function
  ''' <summary>
  ''' Archives the current stored file as a version before it is replaced. It reads the container
  ''' row, derives a 15-character version id, records it with NewFileVersion, then renames the
  ''' stored file to that id so the file id's name is free for the new copy. Any failure is rethrown
  ''' to the caller's transaction.
  ''' </summary>
  Private Sub insertVersion(ByVal strFileId As String, ByVal strParentPath As String, ByRef fbtrans As FbTransaction)
    Dim cmdVer As FbCommand
    Dim cmdGetCont As FbCommand
    Dim cmdDR As FbDataReader
    Dim strExt As String
    Dim intMaxVersion As Integer
    Dim dtMod As Date
    Dim lenFile As String
    Dim strNote As String
    Dim strTempMV As String
    Try

      'select filename from where = strfileid
      cmdGetCont = New FbCommand("Select filesize,filename,versionnote,FileCreatedDate from container where fileid=@fileid", fbcon, fbtrans)
      ' The read joins the caller's transaction, so it sees the row before UpdateMelranexContainer
      ' changes it.
      cmdGetCont.Parameters.Add("@fileid", strFileId)
      cmdDR = cmdGetCont.ExecuteReader()
      If cmdDR.Read() Then
        lenFile = cmdDR(0)
        strExt = cmdDR(1)
        ' versionnote may be null in the database; it is archived as an empty string.
        If cmdDR(2) Is DBNull.Value Then
          strNote = ""
        Else
          strNote = cmdDR(2)
        End If
        dtMod = cmdDR(3)
      End If

      cmdDR.Close()
      cmdGetCont.Dispose()

      '-----------------------------------------
      ' get extention of filename 
      '-----------------------------------------
      If InStr(strExt, ".", CompareMethod.Text) Then
        strExt = strExt.Substring(strExt.LastIndexOf("."))
      End If


      ' get max version of the FileId.
      intMaxVersion = GetMaxVersion(strFileId, fbtrans)
      ' Pads the id on the right with zeros to 15 minus the digit count of the version, then
      ' appends the version. For "FL00000042" and version 3 that is "FL000000420000" plus "3",
      ' giving "FL0000004200003"; version 12 gives "FL0000004200012". The first 10 characters stay
      ' the file id, which GetMaxVersion matches.
      strTempMV = strFileId.PadRight(15 - intMaxVersion.ToString.Length, "0")
      strTempMV = strTempMV & intMaxVersion
      ' The archived id is also left in the shared strMaxVersion.
      strMaxVersion = strTempMV

      cmdVer = New FbCommand

      With cmdVer
        .CommandType = CommandType.StoredProcedure
        .CommandText = "NewFileVersion"
        .Connection = fbcon
        .Transaction = fbtrans
        ' The row is keyed by the derived version id, while the size, created date and note come
        ' from the container row before it is overwritten.
        .Parameters.Add("@fileid", strTempMV)
        .Parameters.Add("@verno", intMaxVersion)
        .Parameters.Add("@filepath", strParentPath)
        .Parameters.Add("@filesize", lenFile)
        .Parameters.Add("@filecreatedate", Format(dtMod, "MM/dd/yyyy H:mm:ss"))
        .Parameters.Add("@vernote", strNote)
        .ExecuteNonQuery()

      End With
      cmdVer.Dispose()

      ' work with the file in file system
      ' Rename the file in File System.
      File.Move(strDestPath & "Docs\" & strParentPath & "\" & strFileId & strExt, strDestPath & "Docs\" & strParentPath & "\" & strTempMV & strExt)
      System.Windows.Forms.Application.DoEvents()
    Catch ex As Exception
      Throw ex
    Finally
      cmdDR = Nothing
    End Try


  End Sub
  ''' <summary>
  ''' Returns one more than the highest version recorded for this file. Rows are matched on the
  ''' first 10 characters of fileversion.fileid, the file-id prefix that insertVersion builds. No
  ''' rows give NULL, leaving 0, so the result is 1. An error also gives 1, because the increment
  ''' sits in Finally.
  ''' </summary>
  Private Function GetMaxVersion(ByVal fileid As String, ByRef fbtrans As FbTransaction) As Integer
    Dim cmdMaxId As FbCommand
    Dim intMaxVer As Short
    Try

      ' execute command and assign to maxid.
      cmdMaxId = New FbCommand("select MAX(version) from fileversion where substring(fileid from 1 for 10) = @fileid", fbcon, fbtrans)
      cmdMaxId.Parameters.Add("@fileid", fileid)
      ' The query runs twice: once to test for NULL and once to read the value.
      If Not cmdMaxId.ExecuteScalar Is DBNull.Value Then
        intMaxVer = cmdMaxId.ExecuteScalar
      End If
    Catch ex As Exception
    Finally
      cmdMaxId.Dispose()
      intMaxVer = intMaxVer + 1
    End Try
    Return intMaxVer
  End Function

  ''' <summary>
  ''' Writes an audit event only when the file's auditTrail row has the column for that event set to
  ''' 1. Ids containing "FD" in any case are skipped. Each enum value maps to a column name and an
  ''' event code that differ from the enum's own order; Copy is 1 in the enum but logged as 5.
  ''' Without a transaction, errors in the procedure call are ignored; with one, they are rethrown.
  ''' </summary>
  Public Sub AddEvent(ByVal fileid As String, ByVal Ev As AuditEvent, Optional ByRef OverWrite As Boolean = False, Optional ByRef fbtrans As FbTransaction = Nothing)
    Dim n As Integer
    Dim EventValue As Integer
    Dim strCommand As String
    Dim cmdEvent As FbCommand
    If InStr(fileid, "FD", CompareMethod.Text) > 0 Then Exit Sub
    Select Case Ev
      Case AuditEvent.Add
        strCommand = "AAdd"
        EventValue = 0
      Case AuditEvent.ChangedOwner
        strCommand = "ChangeOwner"
        EventValue = 1
      Case AuditEvent.ChangedSecurity
        strCommand = "ChangeSecurity"
        EventValue = 2

      Case AuditEvent.CheckedIn
        strCommand = "CheckedIn"
        EventValue = 3
      Case AuditEvent.CheckedOut
        strCommand = "CheckedOut"
        EventValue = 4

      Case AuditEvent.Copy
        strCommand = "aCopy"
        EventValue = 5
      Case AuditEvent.Move

        strCommand = "aMove"
        ' The same Move column covers two codes: 6 for an ordinary move and 17 when a file's
        ' content is overwritten.
        If OverWrite = False Then
          EventValue = 6
        Else
          EventValue = 17
        End If
      Case AuditEvent.Delete
        strCommand = "MovedtoTrash"
        EventValue = 7
      Case AuditEvent.PermanentDeleted
        strCommand = "PermanentDeleted" : EventValue = 8
      Case AuditEvent.ProfileChanged
        strCommand = "ProfileChanged" : EventValue = 9
      Case AuditEvent.Renamed
        strCommand = "ARename"
        EventValue = 10
      Case AuditEvent.Restore
        strCommand = "ARestoreD" : EventValue = 11
      Case AuditEvent.Routed
        strCommand = "ARouted"
        EventValue = 12
      Case AuditEvent.Scanned
        strCommand = "AScanned"
        EventValue = 13
      Case AuditEvent.VersionChanged
        strCommand = "VersionChanged"
        EventValue = 14
      Case AuditEvent.Viewed
        strCommand = "AViewed"
        EventValue = 15
      Case AuditEvent.AuditTrail
        strCommand = "Changeaudit"
        EventValue = 16

      ' Any other value logs nothing.
      Case Else


        Exit Sub
    End Select

    ' The column name comes only from the fixed mapping above; the transaction is attached when
    ' one is given so the read sees uncommitted changes.
    If fbtrans Is Nothing Then
      cmdEvent = New FbCommand("select " & strCommand & " from auditTrail where fileid= @fileid", fbcon)
    Else
      cmdEvent = New FbCommand("select " & strCommand & " from auditTrail where fileid= @fileid", fbcon, fbtrans)
    End If
    cmdEvent.Parameters.Add("@fileid", fileid)
    ' With no auditTrail row the scalar is Nothing and n becomes 0, so no event is written.
    n = cmdEvent.ExecuteScalar

    Try
      ' Only a value of exactly 1 enables logging for that event type.
      If n = 1 Then
        ' The same command object is reused for the stored procedure, with its parameters
        ' replaced.
        With cmdEvent
          If Not fbtrans Is Nothing Then
            .Transaction = fbtrans
          End If
          .Connection = fbcon
          .CommandText = "ADDAUDITEVENT"
          .CommandType = CommandType.StoredProcedure
          .Parameters.Clear()
          .Parameters.Add("@FILEID", fileid)
          .Parameters.Add("@EVENTTYPE", EventValue)

          .ExecuteNonQuery()
        End With
      End If
    Catch ex As Exception
      ' Outside a transaction an audit failure is ignored. Inside one it is rethrown so the caller
      ' rolls back the whole change.
      If fbtrans Is Nothing Then
      Else
        Throw ex
      End If
    Finally
      cmdEvent.Dispose()
    End Try

  End Sub
  ''' <summary>
  ''' Reads the current timestamp from the database server. RDB$DATABASE always has exactly one row,
  ''' so the select yields one value. On error the function returns the default Date value.
  ''' </summary>
  Function GetServerDateTime() As Date
    Dim dtTime As Date
    Try
      Dim cmdTime As New FbCommand("select CAST('NOW' AS TIMESTAMP)FROM RDB$DATABASE ", fbcon)
      dtTime = cmdTime.ExecuteScalar
      cmdTime.Dispose()
      Return dtTime
    Catch ex As Exception

    End Try
  End Function
  ''' <summary>
  ''' Inserts one NEWFILEPROFILE row per ComboItem in arrPro for profile intProId. An intProId of 0
  ''' means no profile, so nothing is written. The caller's transaction is used and errors are
  ''' rethrown.
  ''' </summary>
  Public Sub UpdateMelranexProfile(ByVal strMaxId As String, ByRef fbtrans As FbTransaction)
    Dim myCmdInsProfile As FbCommand
    Dim intInsCount As Short
    Try
      If intProId <> 0 Then
        myCmdInsProfile = New FbCommand
        ' set the stored procedure for inserting profile
        With myCmdInsProfile
          .Transaction = fbtrans
          .Connection = fbcon
          .CommandText = "NEWFILEPROFILE"
          .CommandType = CommandType.StoredProcedure
        End With
        ' With an empty arrPro the loop body never runs.
        For intInsCount = 0 To arrPro.Count - 1
          With myCmdInsProfile
            .Parameters.Clear()
            ' Ids are trimmed before use as the profile key.
            .Parameters.Add("@FLID", strMaxId.Trim)
            .Parameters.Add("@PFID", intProId)
            .Parameters.Add("@PRID", DirectCast(arrPro(intInsCount), ComboItem).PropertyID)
            .Parameters.Add("@PFVAL", DirectCast(arrPro(intInsCount), ComboItem).PropertyValue)

            .ExecuteNonQuery()
          End With
        Next ' for loop ends
        myCmdInsProfile.Dispose()
      End If  ' end if block
    Catch ex As Exception
      Throw ex
    End Try

  End Sub
  ''' <summary>
  ''' Adds a new file to a vault folder. It takes a fresh id, inserts the container row with
  ''' NEWFILE, copies the file to Docs as id plus extension, indexes it, adds profile values and
  ''' commits. A failure deletes the copied file, rolls back and rethrows. strFolderPath is the full
  ''' folder-id path; its last segment is the folder key.
  ''' </summary>
  Public Sub SaveToMelranex(ByVal strFolderPath As String, ByVal strFName As String, Optional ByVal strDesc As String = Nothing, Optional ByVal strVNote As String = "")
    Dim myCmdInsProfile As FbCommand
    Dim cmdMax As FbCommand = New FbCommand
    Dim TranInsert As FbTransaction
    Dim intInsCount As Short
    Dim strMaxId As String
    Dim FileName As String
    ' "A\B\C" gives "C"; a path without a backslash is used whole.
    Dim strFolId As String = strFolderPath.Substring(strFolderPath.LastIndexOf("\") + 1)

    Try
      FileName = strFName
      ' The id is computed before the transaction starts, from the current maximum in CONTAINER.
      strMaxId = GetMaxNo("FILEID", "CONTAINER", "FL", 2)
      TranInsert = fbcon.BeginTransaction
      With cmdMax
        .Transaction = TranInsert
        .Connection = fbcon
      End With
      With cmdMax
        .Parameters.Clear()
        .CommandText = "NEWFILE"
        .CommandType = CommandType.StoredProcedure
        .Parameters.Add("@FID", strMaxId.Trim())
        .Parameters.Add("@FLID", strFolId)
        ' Only the file name is stored, so C:\Temp\Melranex\Re Q1.msg gives Re Q1.msg.
        .Parameters.Add("@FNAME", FileName.Substring(FileName.LastIndexOf("\") + 1))
        .Parameters.Add("@FDESC", strDesc)
        .Parameters.Add("@FPATH", "")
        .Parameters.Add("@FSIZE", FileLen(strFName))
        ' New files start with auditing and versioning flags set to "T".
        .Parameters.Add("@AUDITFLAG", "T")
        .Parameters.Add("@VERSIONFLAG", "T")
        .Parameters.Add("@VERNOTE", strVNote)
        Try
          .ExecuteNonQuery()
        Catch ex As Exception
          TranInsert.Rollback()
        End Try
      End With
      ' Creates the folder under Docs if needed, so the first file in a folder can be copied.
      If Not Directory.Exists(strDestPath & "Docs\" & strFolderPath) Then
        Directory.CreateDirectory(strDestPath & "Docs\" & strFolderPath)
      End If
      ' The stored name is the new id with the source file's extension, for example
      ' FL00000043.msg.
      File.Copy(strFName, strDestPath & "Docs\" & strFolderPath & "\" & strMaxId & Path.GetExtension(strFName), True)
      ' The index entry uses the short name, description and note, while its path points at the
      ' stored copy.
      CreateIndexing(strFolderPath, strMaxId + Path.GetExtension(FileName), True, strMaxId.Trim, FileName.Substring(FileName.LastIndexOf("\") + 1), strDesc, FileLen(strFName), strVNote)
      ' Same inserts as UpdateMelranexProfile, done inline so they share TranInsert.
      If intProId <> 0 Then
        myCmdInsProfile = New FbCommand
        ' set the stored procedure for inserting profile
        With myCmdInsProfile
          .Transaction = TranInsert
          .Connection = fbcon
          .CommandText = "NEWFILEPROFILE"
          .CommandType = CommandType.StoredProcedure
        End With
        For intInsCount = 0 To arrPro.Count - 1
          With myCmdInsProfile
            .Parameters.Clear()
            .Parameters.Add("@FLID", strMaxId.Trim)
            .Parameters.Add("@PFID", intProId)
            .Parameters.Add("@PRID", DirectCast(arrPro(intInsCount), ComboItem).PropertyID)
            .Parameters.Add("@PFVAL", DirectCast(arrPro(intInsCount), ComboItem).PropertyValue)

            .ExecuteNonQuery()
          End With
        Next ' for loop ends
        myCmdInsProfile.Dispose()
      End If  ' end if block


      TranInsert.Commit()

      ' Only callers that set blnSave receive the new id in FileId. The flag is cleared at once so
      ' a later call does not overwrite FileId unasked.
      If blnSave = True Then
        blnSave = False
        FileId = strMaxId.Trim
      End If
    Catch ex As Exception
      ' Removes the copied file so the disk matches the rolled-back database.
      If File.Exists(strDestPath & "Docs\" & strFolderPath & "\" & strMaxId & Path.GetExtension(strFName)) Then File.Delete(strDestPath & "Docs\" & strFolderPath & "\" & strMaxId & Path.GetExtension(strFName))
      TranInsert.Rollback()

      Throw ex
    Finally
      cmdMax.Dispose()

    End Try
  End Sub
  ''' <summary>
  ''' Derives the next id from the largest value in column fld of table tb. The first two characters
  ''' are dropped, the number is incremented and padded to 8 digits, and PFix is prepended:
  ''' "FL00000041" becomes 41 + 1, "00000042", then "FL00000042". An empty table starts at
  ''' "FL00000001". The fixed width keeps string MAX in numeric order, and DeletedCheck then skips
  ''' one id found in the recycle bin.
  ''' </summary>
  Public Function GetMaxNo(ByRef fld As String, ByRef tb As String, ByRef PFix As String, ByVal IntIdLength As Short) As String

    Dim strMaxId As String
    Dim cmdMaxId As New FbCommand("select max(" & fld & ") from " & tb, fbcon)
    Try
      ' IIf evaluates both branches, so the query runs twice; a NULL maximum becomes "".
      strMaxId = CStr(IIf(IsDBNull(cmdMaxId.ExecuteScalar), "", cmdMaxId.ExecuteScalar))
      If strMaxId <> "" Then
        ' Always removes two characters, whatever the length of PFix.
        strMaxId = strMaxId.Substring(2)
        ' Val reads leading digits only, and the sum is stored back as a string.
        strMaxId = Val(strMaxId) + 1
      Else
        strMaxId = "1"

      End If
      strMaxId = strMaxId.PadLeft(8, "0")

      Return DeletedCheck(PFix + strMaxId)
    Catch ex As Exception

    Finally

    End Try
  End Function
  ''' <summary>
  ''' If the id is present in RECYCLEBIN, returns it incremented once, so "FL00000042" becomes
  ''' "FL00000043". The new id is not checked again. An id not in the bin is returned unchanged.
  ''' </summary>
  Public Function DeletedCheck(ByVal strMaxID As String) As String
    Dim myCmdTrash As FbCommand
    Dim myDR As FbDataReader
    Try
      myCmdTrash = New FbCommand("select FILE_FOLDERID from RECYCLEBIN where FILE_FOLDERID = @id", fbcon)
      myCmdTrash.Parameters.Add("@id", strMaxID)
      myDR = myCmdTrash.ExecuteReader()

      ' The Return inside the loop means at most one row is ever read.
      While myDR.Read()
        Dim myFix, myNum As String
        myFix = strMaxID.Substring(0, 2)
        myNum = strMaxID.Substring(2)
        myNum = Val(myNum) + 1
        myNum = myNum.PadLeft(8, "0")
        strMaxID = myFix + myNum

        Return strMaxID
      End While
      Return strMaxID
    Catch ex As Exception

    Finally
      myDR.Close()
      myCmdTrash.Dispose()
    End Try
  End Function
  ''' <summary>
  ''' Asks RULE_FNAME_MAX for a replacement name for strFname in the given folder. The stem before
  ''' the first dot loses its last character, so "C:\Out\Report1.doc" sends "Report" and "doc". If
  ''' the procedure returns X, the result is "C:\Out\X.doc". A null result or no row leaves the name
  ''' unchanged.
  ''' </summary>
  Public Function Duplicate(ByVal StrFolderPath As String, ByVal strFname As String) As String
    Dim myCmdDupl As FbCommand
    Dim myDr As FbDataReader
    Try    ' code to check the file extention
      Dim myFileName As String
      Dim myNameParts() As String
      myFileName = strFname.Substring(strFname.LastIndexOf("\") + 1)
      ' Splitting on every dot means "a.b.doc" sends "a" as stem and "doc" as extension.
      myNameParts = myFileName.Split(".")
      myNameParts(0) = myNameParts(0).Substring(0, myNameParts(0).Length - 1)
      ' Only the last folder-id segment is passed as @FLID.
      StrFolderPath = StrFolderPath.Substring(StrFolderPath.LastIndexOf("\") + 1)

      myCmdDupl = New FbCommand
      With myCmdDupl
        .Connection = fbcon
        .CommandType = CommandType.StoredProcedure
        .CommandText = "RULE_FNAME_MAX"
        .Parameters.Add("@FNAME", myNameParts(0))
        .Parameters.Add("@FLID", StrFolderPath)
        .Parameters.Add("@FEXT", myNameParts(myNameParts.Length - 1))

      End With
      myDr = myCmdDupl.ExecuteReader
      If myDr.Read Then
        If Not myDr(0) Is DBNull.Value Then
          strFname = strFname.Substring(0, strFname.LastIndexOf("\")) & "\" & myDr(0) & "." & myNameParts(myNameParts.Length - 1)
        End If
        myDr.Close()
        Return strFname
      Else
        Return strFname
      End If
    Catch ex As Exception

    Finally
      myCmdDupl.Dispose()
    End Try
  End Function
  ''' <summary>
  ''' Outlook form of the replace path: archive a version if blnVersion is set, update the container
  ''' row, overwrite the stored .msg, reindex, rewrite the profile, then commit. It relies on
  ''' FileId, modifyDate, strFileName and strVN being set by SaveButtonPROC beforehand. Any failure
  ''' rolls back and is not reported further.
  ''' </summary>
  Public Sub UpdateDuplicateOutlook(ByVal folderPath As String, ByVal lenFile As String, ByVal fPath As String)
    Dim cmdOL As FbCommand
    Dim myTrans As FbTransaction
    Try
      myTrans = fbcon.BeginTransaction
      cmdOL = New FbCommand

      System.Windows.Forms.Application.DoEvents()
      ' Follows the same order as the Office replace path, archiving before the row and the stored
      ' file are overwritten.
      If blnVersion Then
        insertVersion(FileId, folderPath, myTrans)
      End If ' version history
      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor

      UpdateMelranexContainer(FileId, modifyDate, lenFile, myTrans)

      ' code to replace the saved mail

      If Not Directory.Exists(strDestPath & "Docs\" & folderPath) Then
        ' The folder is created if missing so File.Copy has a target.
        Directory.CreateDirectory(strDestPath & "Docs\" & folderPath)
      End If
      ' Read-only attributes are cleared so the overwriting copy succeeds.
      If File.Exists(strDestPath & "Docs\" & folderPath & "\" & FileId & Path.GetExtension(fPath)) Then
        File.SetAttributes(strDestPath & "Docs\" & folderPath & "\" & FileId & Path.GetExtension(fPath), FileAttributes.Normal)
      End If
      
      File.Copy(fPath, strDestPath & "Docs\" & folderPath & "\" & FileId & Path.GetExtension(fPath), True)




      System.Windows.Forms.Application.DoEvents()


      ' after replacing mail update new indexing created 
      CreateIndexing(folderPath, FileId & ".msg", True, FileId, strFileName & ".msg", , lenFile, strVN)

      'delete profile and insert new profile values
      With cmdOL
        ' The profile delete runs inside the same transaction, so a failed insert below restores
        ' the old profile.
        .Connection = fbcon
        .Transaction = myTrans
        .CommandText = "Delete from fileprofile where FILEID = @fileid"
        .Parameters.Add("@fileid", FileId)
        .ExecuteNonQuery()
      End With
      UpdateMelranexProfile(FileId, myTrans)
      myTrans.Commit()
      System.Windows.Forms.Application.DoEvents()
    Catch ex As Exception
      myTrans.Rollback()

    Finally
      ' Disposed in Finally, after either the commit or the rollback.
      myTrans.Dispose()
      cmdOL.Dispose()
    End Try
  End Sub
  ''' <summary>
  ''' Saves the items selected in the active explorer as .msg files under the temp Melranex folder
  ''' and files them into the chosen vault folder. It prompts once per duplicate name unless Yes All
  ''' was chosen.
  ''' </summary>
  Public Sub SaveButtonPROC(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles SaveButton.Click, mnuSaveButton.Click
    Dim SavePath As String
    Dim lnLenFile As Long
    Dim MyCommand As FbCommand
    Dim cursor_state As System.Windows.Forms.Cursor
    Dim strFolId As String
    Dim FolderId As String

    Dim mySafeAppointment As Redemption.SafeAppointmentItem
    Dim mySafeContact As Redemption.SafeContactItem
    Dim olSelect As Outlook.Selection
    Dim mySafeJournal As Redemption.SafeJournalItem
    Dim mySafePost As Redemption.SafePostItem
    Dim mySafeTaskItem As Redemption.SafeTaskItem

    Dim frmWait As DevExpress.Utils.WaitDialogForm
    Try
      ' The connection is closed and reopened to start from a known state; both Broken and
      ' Connecting are treated as needing Open.
      CloseConnection()
      If fbcon.State = ConnectionState.Broken Or fbcon.State = ConnectionState.Connecting Then fbcon.Open()
      If fbcon.State = ConnectionState.Closed Then fbcon.Open()
      ' if mail is selected 

      If outApp.ActiveExplorer().Selection.Count = 1 Then
        ' One selected item: its subject becomes the name proposed in the dialog, read through the
        ' matching Redemption wrapper for each item type.
        frmWait = New DevExpress.Utils.WaitDialogForm
        frmWait.Show()
        If TypeOf (outApp.ActiveExplorer().Selection.Item(1)) Is Outlook.MailItem Then


          myMailSafe = New Redemption.SafeMailItem
          myMailSafe.Item = (outApp.ActiveExplorer().Selection.Item(1))
          strFileName = myMailSafe.Subject
          myMailSafe = Nothing

        ElseIf TypeOf (outApp.ActiveExplorer().Selection.Item(1)) Is Outlook.NoteItem Then

          ' Note items are read through SafePostItem; here and in the save loop no separate note
          ' wrapper is used.
          mySafePost = New Redemption.SafePostItem
          mySafePost.Item = (outApp.ActiveExplorer().Selection.Item(1))
          strFileName = mySafePost.Subject
          mySafePost = Nothing
        ElseIf TypeOf (outApp.ActiveExplorer().Selection.Item(1)) Is Outlook.TaskItem Then

          mySafeTaskItem = New Redemption.SafeTaskItem
          mySafeTaskItem.Item = (outApp.ActiveExplorer().Selection.Item(1))
          strFileName = mySafeTaskItem.Subject
          mySafeTaskItem = Nothing
        ElseIf TypeOf (outApp.ActiveExplorer().Selection.Item(1)) Is Outlook.JournalItem Then

          mySafeJournal = New Redemption.SafeJournalItem
          mySafeJournal.Item = (outApp.ActiveExplorer().Selection.Item(1))
          strFileName = mySafeJournal.Subject
          mySafeJournal = Nothing
        ElseIf TypeOf (outApp.ActiveExplorer().Selection.Item(1)) Is Outlook.ContactItem Then

          mySafeContact = New Redemption.SafeContactItem
          mySafeContact.Item = (outApp.ActiveExplorer().Selection.Item(1))
          strFileName = mySafeContact.Subject
          mySafeContact = Nothing
        ElseIf TypeOf (outApp.ActiveExplorer().Selection.Item(1)) Is Outlook.AppointmentItem Then

          mySafeAppointment = New Redemption.SafeAppointmentItem
          mySafeAppointment.Item = (outApp.ActiveExplorer().Selection.Item(1))
          strFileName = mySafeAppointment.Subject

          mySafeAppointment = Nothing
        End If


      ElseIf outApp.ActiveExplorer().Selection.Count > 1 Then
        ' Several items: an empty strFileName marks this mode, and each item's own subject is used
        ' as its name in the loop below.
        strFileName = String.Empty
      Else
        ' Nothing is selected, so there is nothing to save.
        Exit Sub
      End If
      Dim oVault As frmOpenVault
      oVault = New frmOpenVault
      If Not strFileName Is String.Empty Then
        frmWait.Dispose()
      End If
      ' The picker leaves strfolid Nothing when no folder was chosen.
      oVault.ShowDialog()

      FolderId = oVault.strfolid
      Dim VFullPath As String = oVault.strnamepath
      oVault.Dispose()
      System.Windows.Forms.Application.DoEvents()
      If Not FolderId Is Nothing Then
        cursor_state = System.Windows.Forms.Cursor.Current
        System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
        ' In multi-item mode the name box shows fixed text and is read-only, because names come
        ' from the subjects.
        If strFileName = String.Empty Then
          Dim frmAddFile As New frmAddFileFolder(FolderId, False, False, "Multiple Objects selected")

          frmAddFile.txtFileName.Properties.ReadOnly = True
          System.Windows.Forms.Cursor.Current = cursor_state
          frmAddFile.ShowDialog()
          frmAddFile.Dispose()
        Else
          Dim frmAddFile As New frmAddFileFolder(FolderId, False, False, strFileName)
          ' With one item the user may edit the name; the loop then uses strFileName as the dialog
          ' left it.
          frmAddFile.txtFileName.Properties.ReadOnly = False
          System.Windows.Forms.Cursor.Current = cursor_state
          frmAddFile.ShowDialog()
          frmAddFile.Dispose()
        End If

        ' Only the last segment of the folder-id path is stored in container.Folderid.
        If InStr(FolderId, "\") Then
          strFolId = FolderId.Substring(FolderId.LastIndexOf("\") + 1)
        Else
          strFolId = FolderId
          
        End If
      End If
      System.Windows.Forms.Application.DoEvents()
      ' The .msg files are written to a Melranex folder under the user's temp path before being
      ' copied into the vault.
      SavePath = Path.GetTempPath() & "Melranex\"
      ' The flag is reset on the way out so the next click is not cancelled.
      If blnCancel = True Then blnCancel = False : Exit Sub
      CloseConnection()
      OpenConnection()

      If Not Directory.Exists(SavePath) Then Directory.CreateDirectory(SavePath)
      cursor_state = System.Windows.Forms.Cursor.Current
      System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
      If Not FolderId Is Nothing Then
        olSelect = outApp.ActiveExplorer().Selection
        If olSelect.Count <> 0 Then


          ' Outlook collections are 1-based. Each item runs in its own Try, so a failing item is
          ' skipped and the loop goes on.
          For cntMail As Integer = 1 To olSelect.Count
            Try


              If TypeOf (olSelect.Item(cntMail)) Is Outlook.MailItem Then


                myMailSafe = New Redemption.SafeMailItem
                myMailSafe.Item = olSelect.Item(cntMail)
                ' With a single item, strFileName keeps the name confirmed in the dialog; with
                ' several, each item's subject replaces it.
                If olSelect.Count <> 1 Then
                  strFileName = myMailSafe.Subject
                End If
                ' Characters Windows forbids in file names become spaces before SaveAs.
                strFileName = changeString(strFileName)
                myMailSafe.SaveAs(SavePath & strFileName & ".msg")
                MyCommand = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
                ' Stored names include the .msg extension, so the upper-cased name gets ".MSG" for
                ' the lookup.
                MyCommand.Parameters.Add("@fname", strFileName.ToUpper + ".MSG")
                MyCommand.Parameters.Add("@folderid", strFolId)
                If MyCommand.ExecuteScalar > 0 Then
                  MyCommand.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
                  FileId = MyCommand.ExecuteScalar
                  modifyDate = GetServerDateTime()
                  lnLenFile = FileLen(SavePath & strFileName & ".msg")

                  MyCommand.CommandText = "select CheckOutFlg from container where fileid=@fileid"
                  MyCommand.Parameters.Clear()
                  MyCommand.Parameters.Add("@fileid", FileId)
                  ' A checked-out match stops the whole run, not only this item; the Finally block
                  ' still restores the cursor and closes the connection.
                  If MyCommand.ExecuteScalar Then

                    DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

                    MyCommand.Dispose()
                    Exit Sub
                  End If
                  ' The dialog appears only while strMsg is empty. After "Yes All", strMsg stays
                  ' set and later duplicates are replaced without asking.
                  If strMsg = String.Empty Then
                    System.Windows.Forms.Application.DoEvents()
                    Dim frmFO As New frmCopy(lnLenFile, modifyDate)
                    frmFO.ShowDialog()
                    frmFO.Dispose()
                    System.Windows.Forms.Application.DoEvents()
                  End If
                  ' "Yes" replaces this item and clears strMsg so the next duplicate asks again.
                  If strMsg = "Yes" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                    strMsg = String.Empty
                  ElseIf strMsg = "Yes All" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                  ElseIf strMsg = "No" Then
                    strMsg = String.Empty
                  ElseIf strMsg = "Cancel" Then
                    strMsg = String.Empty
                    Exit Sub
                  End If
                Else

                  System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                  ' New name in this folder: SaveToMelranex writes the new id into FileId for the
                  ' audit call.
                  blnSave = True
                  SaveToMelranex(FolderId, SavePath & strFileName & ".msg", strDesc, strVerNote)
                  AddEvent(FileId, AuditEvent.Add)
                End If
                myMailSafe = Nothing
              ElseIf TypeOf (olSelect.Item(cntMail)) Is Outlook.NoteItem Then


                ' Same steps as the mail branch: sanitize the name, save a .msg, look it up, then
                ' either replace after confirmation or add as new.
                mySafePost = New Redemption.SafePostItem
                mySafePost.Item = olSelect.Item(cntMail)
                If olSelect.Count <> 1 Then
                  strFileName = mySafePost.Subject
                End If
                strFileName = changeString(strFileName)
                mySafePost.SaveAs(SavePath & strFileName & ".msg")
                MyCommand = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
                MyCommand.Parameters.Add("@fname", strFileName.ToUpper + ".MSG")
                MyCommand.Parameters.Add("@folderid", strFolId)


                If MyCommand.ExecuteScalar > 0 Then
                  MyCommand.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
                  FileId = MyCommand.ExecuteScalar
                  modifyDate = GetServerDateTime()
                  lnLenFile = FileLen(SavePath & strFileName & ".msg")

                  MyCommand.CommandText = "select CheckOutFlg from container where fileid=@fileid"
                  MyCommand.Parameters.Clear()
                  MyCommand.Parameters.Add("@fileid", FileId)
                  If MyCommand.ExecuteScalar Then

                    DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                  End If
                  If strMsg = String.Empty Then
                    Dim frmFo As New frmCopy(lnLenFile, modifyDate)
                    frmFo.ShowDialog()
                    frmFo.Dispose()
                  End If
                  If strMsg = "Yes" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                    strMsg = String.Empty
                  ElseIf strMsg = "Yes All" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                  ElseIf strMsg = "No" Then
                    strMsg = String.Empty
                  ElseIf strMsg = "Cancel" Then
                    strMsg = String.Empty
                    Exit Sub
                  End If
                Else
                  System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                  blnSave = True
                  SaveToMelranex(FolderId, SavePath & strFileName & ".msg", strDesc, strVerNote)
                  AddEvent(FileId, AuditEvent.Add)
                End If
                mySafePost = Nothing

              ElseIf TypeOf (olSelect.Item(cntMail)) Is Outlook.TaskItem Then

                ' Task items go through the same lookup and confirmation steps as mail.
                mySafeTaskItem = New Redemption.SafeTaskItem
                mySafeTaskItem.Item = olSelect.Item(cntMail)
                If olSelect.Count <> 1 Then
                  strFileName = mySafeTaskItem.Subject
                End If
                strFileName = changeString(strFileName)
                mySafeTaskItem.SaveAs(SavePath & strFileName & ".msg")
                MyCommand = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
                MyCommand.Parameters.Add("@fname", strFileName.ToUpper + ".MSG")
                MyCommand.Parameters.Add("@folderid", strFolId)


                If MyCommand.ExecuteScalar > 0 Then
                  MyCommand.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
                  FileId = MyCommand.ExecuteScalar
                  modifyDate = GetServerDateTime()
                  lnLenFile = FileLen(SavePath & strFileName & ".msg")

                  MyCommand.CommandText = "select CheckOutFlg from container where fileid=@fileid"
                  MyCommand.Parameters.Clear()
                  MyCommand.Parameters.Add("@fileid", FileId)
                  If MyCommand.ExecuteScalar Then

                    DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                  End If
                  If strMsg = String.Empty Then
                    Dim frmFo As New frmCopy(lnLenFile, modifyDate)
                    frmFo.ShowDialog()
                    frmFo.Dispose()
                  End If
                  If strMsg = "Yes" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                    strMsg = String.Empty
                  ElseIf strMsg = "Yes All" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                  ElseIf strMsg = "No" Then
                    strMsg = String.Empty
                  ElseIf strMsg = "Cancel" Then
                    strMsg = String.Empty
                    Exit Sub
                  End If
                Else
                  System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                  blnSave = True
                  SaveToMelranex(FolderId, SavePath & strFileName & ".msg", strDesc, strVerNote)
                  AddEvent(FileId, AuditEvent.Add)
                End If
                mySafeTaskItem = Nothing

              ElseIf TypeOf (olSelect.Item(cntMail)) Is Outlook.JournalItem Then

                ' Journal items go through the same lookup and confirmation steps as mail.
                mySafeJournal = New Redemption.SafeJournalItem
                mySafeJournal.Item = olSelect.Item(cntMail)
                If olSelect.Count <> 1 Then
                  strFileName = mySafeJournal.Subject
                End If
                strFileName = changeString(strFileName)
                mySafeJournal.SaveAs(SavePath & strFileName & ".msg")
                MyCommand = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
                MyCommand.Parameters.Add("@fname", strFileName.ToUpper + ".MSG")
                MyCommand.Parameters.Add("@folderid", strFolId)


                If MyCommand.ExecuteScalar > 0 Then
                  MyCommand.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
                  FileId = MyCommand.ExecuteScalar
                  modifyDate = GetServerDateTime()
                  lnLenFile = FileLen(SavePath & strFileName & ".msg")

                  MyCommand.CommandText = "select CheckOutFlg from container where fileid=@fileid"
                  MyCommand.Parameters.Clear()
                  MyCommand.Parameters.Add("@fileid", FileId)
                  If MyCommand.ExecuteScalar Then

                    DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                  End If
                  If strMsg = String.Empty Then
                    Dim frmFo As New frmCopy(lnLenFile, modifyDate)
                    frmFo.ShowDialog()
                    frmFo.Dispose()
                  End If
                  If strMsg = "Yes" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                    strMsg = String.Empty
                  ElseIf strMsg = "Yes All" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                  ElseIf strMsg = "No" Then
                    strMsg = String.Empty
                  ElseIf strMsg = "Cancel" Then
                    strMsg = String.Empty
                    Exit Sub
                  End If
                Else
                  System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                  blnSave = True
                  SaveToMelranex(FolderId, SavePath & strFileName & ".msg", strDesc, strVerNote)
                  AddEvent(FileId, AuditEvent.Add)
                End If
                mySafeJournal = Nothing

              ElseIf TypeOf (olSelect.Item(cntMail)) Is Outlook.ContactItem Then

                ' Contact items go through the same lookup and confirmation steps as mail.
                mySafeContact = New Redemption.SafeContactItem
                mySafeContact.Item = olSelect.Item(cntMail)
                If olSelect.Count <> 1 Then
                  strFileName = mySafeContact.Subject
                End If
                strFileName = changeString(strFileName)
                mySafeContact.SaveAs(SavePath & strFileName & ".msg")
                MyCommand = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
                MyCommand.Parameters.Add("@fname", strFileName.ToUpper + ".MSG")
                MyCommand.Parameters.Add("@folderid", strFolId)


                If MyCommand.ExecuteScalar > 0 Then
                  MyCommand.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
                  FileId = MyCommand.ExecuteScalar
                  modifyDate = GetServerDateTime()
                  lnLenFile = FileLen(SavePath & strFileName & ".msg")

                  MyCommand.CommandText = "select CheckOutFlg from container where fileid=@fileid"
                  MyCommand.Parameters.Clear()
                  MyCommand.Parameters.Add("@fileid", FileId)
                  If MyCommand.ExecuteScalar Then

                    DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                  End If
                  If strMsg = String.Empty Then
                    Dim frmFo As New frmCopy(lnLenFile, modifyDate)
                    frmFo.ShowDialog()
                    frmFo.Dispose()
                  End If
                  If strMsg = "Yes" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                    strMsg = String.Empty
                  ElseIf strMsg = "Yes All" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                  ElseIf strMsg = "No" Then
                    strMsg = String.Empty
                  ElseIf strMsg = "Cancel" Then
                    strMsg = String.Empty
                    Exit Sub
                  End If
                Else
                  System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                  blnSave = True
                  SaveToMelranex(FolderId, SavePath & strFileName & ".msg", strDesc, strVerNote)
                  AddEvent(FileId, AuditEvent.Add)
                End If
                mySafeContact = Nothing
              ElseIf TypeOf (olSelect.Item(cntMail)) Is Outlook.AppointmentItem Then

                ' Appointment items go through the same lookup and confirmation steps as mail.
                mySafeAppointment = New Redemption.SafeAppointmentItem
                mySafeAppointment.Item = olSelect.Item(cntMail)
                If olSelect.Count <> 1 Then
                  strFileName = mySafeAppointment.Subject
                End If
                strFileName = changeString(strFileName)
                mySafeAppointment.SaveAs(SavePath & strFileName & ".msg")
                MyCommand = New FbCommand("Select COUNT(*) from container where upper(filename)=@fname and Folderid = @folderid", fbcon)
                MyCommand.Parameters.Add("@fname", strFileName.ToUpper + ".MSG")
                MyCommand.Parameters.Add("@folderid", strFolId)
                If MyCommand.ExecuteScalar > 0 Then
                  MyCommand.CommandText = "Select fileid from container where upper(filename)=@fname and Folderid = @folderid"
                  FileId = MyCommand.ExecuteScalar
                  modifyDate = GetServerDateTime()
                  lnLenFile = FileLen(SavePath & strFileName & ".msg")

                  MyCommand.CommandText = "select CheckOutFlg from container where fileid=@fileid"
                  MyCommand.Parameters.Clear()
                  MyCommand.Parameters.Add("@fileid", FileId)
                  If MyCommand.ExecuteScalar Then

                    DevExpress.XtraEditors.XtraMessageBox.Show("The file '" + strFileName + "' already exists and is checked out. Import will be aborted.", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)
                    Exit Sub
                  End If
                  If strMsg = String.Empty Then
                    Dim frmFo As New frmCopy(lnLenFile, modifyDate)
                    frmFo.ShowDialog()
                    frmFo.Dispose()
                  End If
                  If strMsg = "Yes" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                    strMsg = String.Empty
                  ElseIf strMsg = "Yes All" Then
                    System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                    UpdateDuplicateOutlook(FolderId, lnLenFile, SavePath & strFileName & ".msg")
                  ElseIf strMsg = "No" Then
                    strMsg = String.Empty
                  ElseIf strMsg = "Cancel" Then
                    strMsg = String.Empty
                    Exit Sub
                  End If
                Else
                  System.Windows.Forms.Cursor.Current = Cursors.WaitCursor
                  blnSave = True
                  SaveToMelranex(FolderId, SavePath & strFileName & ".msg", strDesc, strVerNote)
                  AddEvent(FileId, AuditEvent.Add)
                End If
                mySafeAppointment = Nothing
              End If

            Catch ex As Exception
            End Try
            ' An item of a type not saved here, such as a meeting request, makes no command.
            If MyCommand IsNot Nothing Then MyCommand.Dispose()
          Next ' For Every File in the selected Outlook Items
          ' Cleared after the loop so a "Yes All" answer does not carry over to the next click.
          strMsg = String.Empty
        End If
      End If
      optimizeMemory()
    Catch ex As System.Exception
      ' Any error ends the run silently.
      Err.Clear()
    Finally
      ' The connection is closed on every exit, including the early Exit Sub paths.
      System.Windows.Forms.Cursor.Current = cursor_state
      If fbcon.State = ConnectionState.Open Then fbcon.Close()
    End Try

  End Sub

  ''' <summary>
  ''' Replaces each of the nine characters Windows forbids in file names with a space, keeping the
  ''' length unchanged: "Re: Q1/Q2?" becomes "Re  Q1 Q2 ". On error it returns Nothing.
  ''' </summary>
  Public Function changeString(ByVal strName As String) As String
    Try


      strName = Replace(strName, "\", " ")
      strName = Replace(strName, "/", " ")
      strName = Replace(strName, ":", " ")
      strName = Replace(strName, "*", " ")
      strName = Replace(strName, "?", " ")
      strName = Replace(strName, "<", " ")
      strName = Replace(strName, ">", " ")
      strName = Replace(strName, "|", " ")
      strName = Replace(strName, """", " ")
      Return strName
    Catch ex As Exception

    End Try
  End Function
  ''' <summary>
  ''' Click handler for the Word, Excel and PowerPoint button. It checks that a file is open, makes
  ''' sure the proposed name has the host's extension, and calls SaveToMelranexOffice. The Outlook
  ''' case does nothing because Outlook uses SaveButton. The connection is closed afterwards
  ''' whatever happens.
  ''' </summary>
  Private Sub MyButton_Click(ByVal Ctrl As Microsoft.Office.Core.CommandBarButton, ByRef CancelDefault As Boolean) Handles MyButton.Click
    Try
      
      ' The connection is opened only if closed; SaveToMelranexOffice reopens it again itself.
      If fbcon.State = ConnectionState.Closed Then fbcon.Open()
      Dim StrSaveFolder As String = Path.GetTempPath() & "Melranex\"

      Select Case applicationObject.name
        Case "Outlook"


        Case "Microsoft Word"
          If applicationObject.Documents.Count = 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Melranex did not find any open file to save", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

          Else
            ' A new, unsaved document's name has no extension, so "Document1" is proposed as
            ' "Document1.doc".
            If applicationObject.ActiveDocument.name.ToString().EndsWith(".doc") Then
              SaveToMelranexOffice("doc", applicationObject.ActiveDocument.Name)
            Else
              SaveToMelranexOffice("doc", applicationObject.ActiveDocument.Name.ToString() & ".doc")
            End If
          End If
        Case "Microsoft Excel"

          If applicationObject.Workbooks.Count = 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Melranex did not find any open file to save", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

          Else
            If applicationObject.ActiveWorkbook.Name.ToString().EndsWith(".xls") Then
              SaveToMelranexOffice("xls", applicationObject.ActiveWorkbook.Name)
            Else
              SaveToMelranexOffice("xls", applicationObject.ActiveWorkbook.Name.ToString() & ".xls")
            End If

          End If
        Case "Microsoft PowerPoint"
          If applicationObject.Presentations.Count = 0 Then
            DevExpress.XtraEditors.XtraMessageBox.Show("Melranex did not find any open file to save", strDPETitle, MessageBoxButtons.OK, MessageBoxIcon.Information)

          Else
            If applicationObject.ActivePresentation.Name.ToString().EndsWith(".ppt") Then
              SaveToMelranexOffice("ppt", applicationObject.ActivePresentation.Name)
            Else
              SaveToMelranexOffice("ppt", applicationObject.ActivePresentation.Name.ToString() & ".ppt")
            End If

          End If
      End Select

    Catch ex As Exception

    Finally
      If fbcon.State = ConnectionState.Open Then fbcon.Close()
    End Try
  End Sub
  ''' <summary>
  ''' Removes any index entry whose path is the stored file's full path, then, when blnAddDoc is
  ''' True, adds a fresh entry through addOfficeDocument. The writer opens in create mode when the
  ''' index folder or its segments file is missing, and in append mode otherwise. All errors are
  ''' ignored.
  ''' </summary>
  Public Sub CreateIndexing(ByVal strPPath As String, ByVal strFName As String, Optional ByVal blnAddDoc As Boolean = False, Optional ByRef fileid As String = Nothing, Optional ByRef filename As String = Nothing, Optional ByRef fileDesc As String = Nothing, Optional ByRef fileSize As String = Nothing, Optional ByRef versionNotes As String = Nothing)
    Dim blnRetVal As Boolean = False
    Try

      Dim IndexFilePath As String
      Dim myReader As IndexReader
      ' The index lives in "Idx Data" under strDestPath, next to the Docs tree.
      IndexFilePath = strDestPath & "\Idx Data"
      ' Turns the folder-id path into the full Docs folder, so it matches the path keyword stored
      ' by addOfficeDocument.
      strPPath = strDestPath & "Docs\" & strPPath

      blnRetVal = True


      If blnRetVal Then
        Dim idxDir As Lucene.Net.Store.Directory
        ' Create mode builds an empty index; the reader is opened only after the writer so the
        ' directory holds an index to open.
        If Not Directory.Exists(IndexFilePath) Then
          writer = New IndexWriter(IndexFilePath, New StandardAnalyzer, True)
          idxDir = Lucene.Net.Store.FSDirectory.GetDirectory(IndexFilePath, False)
          myReader = IndexReader.Open(idxDir)
        Else

          ' The segments file marks an existing index, which is then opened for appending.
          If File.Exists(IndexFilePath & "\segments") Then
            writer = New IndexWriter(IndexFilePath, New StandardAnalyzer, False)
            idxDir = Lucene.Net.Store.FSDirectory.GetDirectory(IndexFilePath, False)
            myReader = IndexReader.Open(idxDir)
          Else
            writer = New IndexWriter(IndexFilePath, New StandardAnalyzer, True)
            idxDir = Lucene.Net.Store.FSDirectory.GetDirectory(IndexFilePath, False)
            myReader = IndexReader.Open(idxDir)
          End If
        End If

        Try

          ' The open writer holds the index lock that the reader's delete also needs; Unlock
          ' releases it so the delete can run while the writer stays open.
          IndexReader.Unlock(idxDir)
          If Directory.Exists(IndexFilePath) Then
            ' Deleting by the exact path term makes a reindex replace the earlier entry for the
            ' same stored file instead of duplicating it.
            myReader.Delete(New Term("path", strPPath & "\" & strFName))
          End If
          myReader.Close()
          idxDir.Close()
        Catch ex As Exception
          myReader.Close()
        End Try

        ' When blnAddDoc is True, addOfficeDocument closes the writer after adding; otherwise it
        ' is closed here.
        If blnAddDoc = True Then
          addOfficeDocument(strPPath & "\" & strFName, fileid, filename, fileDesc, fileSize, versionNotes)
        Else
          writer.Close()
        End If
      Else
        Exit Sub
      End If


    Catch ex As Exception
    End Try
  End Sub
  ''' <summary>
  ''' Builds one Lucene document for a stored file and adds it through the shared writer, which it
  ''' then closes. Raw text and parser output both go into the text field. The size comes from the
  ''' file on disk, not from fileSize. All three dates are today's date.
  ''' </summary>
  Private Sub addOfficeDocument(ByVal path As String, ByRef fileid As String, ByRef filename As String, ByRef fileDesc As String, ByRef fileSize As String, ByRef versionNotes As String)
    Dim doc As Document = New Document()
    Dim p As Index_Filter.Parser = New Index_Filter.Parser
    Dim strModify As String
    Dim strDesc As String
    Dim strSize As String
    Dim fs As FileInfo
    Try
      ' Field.Text with a reader indexes the stream without storing it. The stream is read during
      ' AddDocument, so it is closed only after that call.
      Dim sr As New StreamReader(path, System.Text.Encoding.Default)
      doc.Add(Field.Text("text", sr))
      fs = New FileInfo(path)
      Try
        ' Parser output is added only for formats the parser accepts; a parse failure keeps the
        ' raw-text field alone.
        If (Index_Filter.Parser.IsParseable(path)) Then
          Try
            doc.Add(Field.UnStored("text", Index_Filter.Parser.Parse(path)))
          Catch ex As Exception

          End Try
        Else
          doc.Add(Field.UnStored("text", "")) ' Add empty text, so query doesn't complain.
        End If
        ' Takes the 10 characters after the last backslash, so "...\FL00000042.msg" gives
        ' "FL00000042". It relies on the stored name starting with a 10-character id.
        doc.Add(Field.Keyword("fileid", path.Substring(path.LastIndexOf("\") + 1, 10)))
        doc.Add(Field.Text("filename", filename))
        ' Index the description field of the file
        If Not fileDesc Is Nothing Then strDesc = fileDesc Else strDesc = ""
        doc.Add(Field.Text("desc", strDesc))
        If versionNotes Is Nothing Then versionNotes = ""
        doc.Add(Field.Text("versionnote", versionNotes))
        'Add the file size field of the file
        strSize = CStr(fs.Length)
        ' Zero-padding to 10 digits keeps sizes in numeric order as strings, so 1234 becomes
        ' "0000001234".
        strSize = strSize.PadLeft(10, "0")
        doc.Add(Field.Keyword("size", strSize))
        ' This path keyword is the term CreateIndexing deletes by on the next reindex.
        doc.Add(Field.Keyword("path", path))
        'Add the created date field
        strModify = Format(Today.Date, "yyyyMMdd")
        doc.Add(Field.Keyword("createddate", strModify))
        doc.Add(Field.Keyword("accessdate", strModify))
        doc.Add(Field.Keyword("modifydate", strModify))

        writer.AddDocument(doc)
        ' Closing the writer commits the added document to the index.
        writer.Close()
        sr.Close()
      Catch ex As Exception

      End Try
    Catch ex As Exception

    End Try
  End Sub
  ''' <summary>
  ''' Enum values run from 0 in declaration order. AddEvent maps each one to its own column and
  ''' event code, so reordering members here does not change what is logged.
  ''' </summary>
  Public Enum AuditEvent As Integer
    Add
    Copy
    Delete
    Move
    ChangedOwner
    CheckedIn
    CheckedOut
    Restore
    PermanentDeleted
    ProfileChanged
    Renamed
    Routed
    Scanned
    ChangedSecurity
    VersionChanged
    Viewed
    AuditTrail
  End Enum
  
End Class
