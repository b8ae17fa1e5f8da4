Imports System.Windows.Forms
Imports ZenneRix
Imports ZenneRix.MainModule
Imports DevExpress.XtraTreeList.Nodes

''' <summary>
''' The full-text index: a document added to the vault is indexed by clsFileServer.CreateIndexing,
''' found by the search dialog on a word of its text, and taken out of the index when it goes to the
''' recycle bin.
''' </summary>
Public Class IndexTests
    Inherits VaultTest
    Private Shared Function Cabinet(main As frmMain) As TreeListNode
        Return main.trvExplorer.Nodes.Cast(Of TreeListNode)().Single(Function(n) CStr(n.Tag) = "DV").Nodes(0)
    End Function

    ''' <summary>Drops a new text file on My Cabinet and saves it with the import dialog's OK, as the explorer's drop does.</summary>
    Private Shared Sub AddFile(main As frmMain, name As String, text As String)
        Dim src = Path.Combine(Vault.DataFolder & "-in", name)
        Directory.CreateDirectory(Path.GetDirectoryName(src))
        File.WriteAllText(src, text)
        Dim cab = Cabinet(main)
        main.trvExplorer.FocusedNode = cab
        fobjFile = New frmAddFileFolder(CStr(cab.GetValue(1)), True)
        fobjFile.fillList({src.Replace("/", "\")}) ' the program takes Windows paths
        Vault.ClickWhenShown(Of frmAddFileFolder)(Function(f) f.btnOk)
        fobjFile.ShowDialog()
        main.RefreshTree(cab)
        main.FillTabPage()
    End Sub

    ''' <summary>The names the search dialog lists for a word searched in the documents' text.</summary>
    Private Shared Function Search(main As frmMain, word As String) As String()
        RunSearch(main, Sub(f)
                            f.tbxSearchText.Text = word
                            f.cbkContent.Checked = True
                        End Sub)
        Return main.dtSearch.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))).ToArray()
    End Function

    <Fact>
    Public Sub AddedDocumentsAreFoundByTheirText()
        Dim main = Vault.Start()
        AddFile(main, "alpha.txt", "The quokka report")
        Assert.Equal({"alpha.txt"}, Search(main, "quokka"))
        AddFile(main, "beta.txt", "The wombat memo")
        Assert.Equal({"alpha.txt"}, Search(main, "quokka"))
        Assert.Equal({"beta.txt"}, Search(main, "wombat"))
        ' All words, a lone "*" among them: the word finds its document.
        RunSearch(main, Sub(f)
                            f.tbxSearchText.Text = "* wombat"
                            f.cbkContent.Checked = True
                            f.rbtnOpt.SelectedIndex = 1
                        End Sub)
        Assert.Equal({"beta.txt"}, main.dtSearch.Tables(0).Rows.Cast(Of DataRow)().Select(Function(r) CStr(r(0))))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub DocumentDeletedToTheRecycleBinIsNoLongerFound()
        Dim main = Vault.Start()
        AddFile(main, "alpha.txt", "The quokka report")
        AddFile(main, "beta.txt", "The quokka memo")
        main.trvExplorer.FocusedNode = Cabinet(main)
        Application.DoEvents()
        Dim v = main.gvActiveView
        Dim row = Enumerable.Range(0, v.RowCount).First(Function(i) CStr(v.GetRowCellValue(i, "Name")) = "alpha.txt")
        v.ClearSelection()
        v.FocusedRowHandle = row
        v.SelectRow(row)
        blnClickOnGrid = True
        Vault.ClickWhenShown(Of frmTemp)(Function(f) f.btnYes)
        main.miDeletefile.PerformClick()
        Assert.Equal({"beta.txt"}, Search(main, "quokka"))
        Vault.Stop()
    End Sub

    <Fact>
    Public Sub ReIndexFromOptionsRebuildsAnEmptiedIndex()
        Dim main = Vault.Start()
        AddFile(main, "alpha.txt", "The quokka report")
        Array.ForEach(Directory.GetFiles(strIdxPath), AddressOf File.Delete)
        Show_Error = True
        Answer = "OK"
        AnswerMessageBoxes()
        WhenShown(Of frmPref)(Sub(f)
                                  OrganiseJobsTests.OpenPage(f, "Others")
                                  f.btnReindex.PerformClick()
                                  f.Close()
                              End Sub)
        main.miPreferences.PerformClick()
        Assert.Equal({Message("A235"), Message("A236"), Message("A237")}, Boxes)
        Assert.Equal({"alpha.txt"}, Search(main, "quokka"))
        Vault.Stop()
    End Sub
End Class
