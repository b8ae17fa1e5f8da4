' Lets the user pick where documents are stored and records that choice before the form can close.
' Load fills the path from DVP.xml in the user's application data folder, or from a fixed default
' when that file is absent. Button1 replaces the path with a browsed folder plus a "Melranex Data"
' subfolder. btnNext writes the path to a registry key if the key exists, then either creates
' DVP.xml or marks as current the repository row for the folder above the path, adding that row if
' none matches, and finally stores the path with editXml.
Imports System.IO
Imports Microsoft.Win32
Public Class frmDocsLocation
    ''' <summary>
    ''' Set only by btnNext; while it is False, the Closing handler cancels every close.
    ''' </summary>
    Dim blnClose As Boolean

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim strFolder As String, hwndOwner As Integer
        Try
            hwndOwner = Me.Handle.ToInt32
            ' An empty result leaves txtPath unchanged; for example, choosing "D:\Work" gives
            ' "D:\Work\Melranex Data\".
            strFolder = BrowseForFolder(hwndOwner, strDPETitle, False, False)
            If strFolder <> "" Then
                strFolder = strFolder.Trim
                txtPath.Text = strFolder & "\Melranex Data\"
            End If

            Application.DoEvents()
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub frmDocsLocation_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Whether DVP.xml exists decides the source: the saved DocsLocation when it does,
            ' otherwise the fixed default.
            If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml") Then
                txtPath.Text = getXml("DocsLocation").Trim
            Else
                txtPath.Text = ("C:\Melranex Data\").Trim
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try
    End Sub

    Private Sub btnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnNext.Click
        Dim rw As DataRow
        ' Set before any work, so the form can close later even if saving fails below.
        blnClose = True

        ' OpenSubKey does not create the key. Without it only DVP.xml gets the location.
        Try
            Dim rwKey As RegistryKey = Registry.LocalMachine.OpenSubKey("Software\Melranex\DVSingleUser", True)
            If rwKey IsNot Nothing Then
                rwKey.SetValue("DocsLocation", txtPath.Text)
                rwKey.Close()
            End If
        Catch ex As Exception
            If Show_Error = True Then MessageBox.Show(ex.ToString)
        End Try

        Directory.CreateDirectory(System.Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex")
        If System.IO.File.Exists(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml") = False Then
            xmlWriteFirst()
            DefaultEntry()
        Else
            Try
                Dim dtsDV As New DataSet
                dtsDV.ReadXml(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
                ' Clearing CURR on every row first leaves only the single row set below marked as
                ' current.
                For i As Int16 = 0 To dtsDV.Tables("tbRep").Rows.Count - 1
                    dtsDV.Tables("tbRep").Rows(i).Item("CURR") = 0
                Next
                ' Two GetDirectoryName calls give the folder above the data folder: "C:\Melranex
                ' Data\" becomes "C:\Melranex Data", then "C:\". Doubled quotes keep a path
                ' containing ' valid inside the Select filter.
                Dim dRows As DataRow() = dtsDV.Tables("tbRep").Select("LOCATION = '" & Path.GetDirectoryName(Path.GetDirectoryName(txtPath.Text)).Replace("'", "''") & "'")
                If dRows.Length > 0 Then
                    dRows(0)("CURR") = 1
                Else
                    rw = dtsDV.Tables("tbRep").NewRow
                    rw("CURR") = "1"
                    rw("LOCATION") = Path.GetDirectoryName(Path.GetDirectoryName(txtPath.Text))
                    rw("DESCRIPTION") = "Default Repository"
                    dtsDV.Tables("tbRep").Rows.Add(rw)
                End If
                dtsDV.WriteXml(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData) & "\Melranex\DVP.xml")
            Catch ex As Exception
                ' On failure the method stops before editXml and the form stays open, though
                ' blnClose already allows it to be closed.
                MessageBox.Show(ex.Message)
                Exit Sub
            End Try
        End If
        ' Reached from both branches; only the failure path above skips it.
        editXml("DocsLocation", txtPath.Text)
        Me.Close()
    End Sub

    Private Sub frmDocsLocation_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        If blnClose = False Then
            e.Cancel = True
        End If
    End Sub
End Class
