' Enumerates Windows network resources through the mpr.dll WNet functions and either fills a
' DevExpress tree list or hands back the raw name list, as chosen by the constructor flag.
' EnumerateServers walks one enumeration level, appends each resource's remote name to the shared
' aList and recurses into containers, so the list holds a depth-first flattening of the resource
' tree. Each EntireNetwork call clears aList and picks an enumeration by the selected node's text:
' the whole network, the Windows network provider, a server, or a folder. It then either returns
' aList itself or turns its entries into child nodes under objMain.trvExplorer. The string
' overload follows the same cases but builds no nodes.
Imports System.Collections
Imports System.Runtime.InteropServices
Public Class clsEntireNetwork
    ''' <summary>
    ''' Shared by every call. EnumerateServers appends to it and each EntireNetwork call clears it
    ''' first. In grid mode the list object itself is returned, so a later call empties what an
    ''' earlier caller holds.
    ''' </summary>
    Private aList As New ArrayList
    ''' <summary>
    ''' True makes EntireNetwork return the list; False makes it write tree nodes instead.
    ''' </summary>
    Private blnGrid As Boolean
    'Define RESOURCE_CONNECTED, RESOURCE_GLOBALNET and RESOURCE_REMEMBERED for its dwScope value.
    Public Enum ResourceScope
        ''' <summary>
        ''' The explicit 1 makes the following members 2 and 3, the dwScope numbers WNetOpenEnum
        ''' takes.
        ''' </summary>
        RESOURCE_CONNECTED = 1
        RESOURCE_GLOBALNET
        RESOURCE_REMEMBERED
    End Enum
    'Define RESOURCETYPE_ANY, RESOURCETYPE_DISK and RESOURCETYPE_PRINT for its dwType value.
    Public Enum ResourceType
        ''' <summary>
        ''' Auto-numbered from 0: ANY is 0, DISK 1, PRINT 2.
        ''' </summary>
        RESOURCETYPE_ANY
        RESOURCETYPE_DISK
        RESOURCETYPE_PRINT
    End Enum
    'Define RESOURCEDISPLAYTYPE_DOMAIN, RESOURCEDISPLAYTYPE_GENERIC, RESOURCEDISPLAYTYPE_SERVER and
    'RESOURCEDISPLAYTYPE_SHARE for its dwDisplayType value.
    Public Enum ResourceDisplayType
        RESOURCEDISPLAYTYPE_GENERIC
        RESOURCEDISPLAYTYPE_DOMAIN
        RESOURCEDISPLAYTYPE_SERVER
        RESOURCEDISPLAYTYPE_SHARE
    End Enum
    'Define RESOURCEUSAGE_CONNECTABLE, RESOURCEUSAGE_CONTAINER and RESOURCEUSAGE_ALL for
    'its dwUsage value.
    Public Enum ResourceUsage
        ''' <summary>
        ''' Auto-numbered: ALL is 0, CONNECTABLE 1, CONTAINER 2. EnumerateServers tests the value 2
        ''' as a bit to decide whether to recurse.
        ''' </summary>
        RESOURCEUSAGE_ALL
        RESOURCEUSAGE_CONNECTABLE
        RESOURCEUSAGE_CONTAINER
    End Enum
    'Define the NETRESOURCE struct for holding information about a shared network resource.

    <StructLayout(LayoutKind.Sequential)> _
    Public Class NETRESOURCE
        Public dwScope As ResourceScope = 0
        Public dwType As ResourceType = ResourceType.RESOURCETYPE_ANY
        Public dwDisplayType As ResourceDisplayType = ResourceDisplayType.RESOURCEDISPLAYTYPE_GENERIC
        Public dwUsage As ResourceUsage = ResourceUsage.RESOURCEUSAGE_ALL
        Public lpLocalName As String = Nothing
        Public lpRemoteName As String = Nothing
        Public lpComment As String = Nothing
        Public lpProvider As String = Nothing
    End Class
    Public Const NO_ERROR As Integer = 0
    ''' <summary>
    ''' WNetEnumResource returns 259 once the enumeration has no entries left.
    ''' </summary>
    Public Const ERROR_NO_MORE_ITEMS As Integer = 259

    'Declaration of WNetOpenEnum.
    Declare Function WNetOpenEnum Lib "mpr.dll" Alias "WNetOpenEnum" _
(ByVal dwScope As ResourceScope, ByVal dwType As ResourceType, _
    ByVal dwUsage As ResourceUsage, ByVal lpNetResource As NETRESOURCE, _
    ByRef lphEnum As IntPtr) As Integer

    'Declaration of WNetEnumResource
    Declare Function WNetEnumResource Lib "mpr.dll" Alias "WNetEnumResource" _
        (ByVal hEnum As IntPtr, ByRef lpcCount As UInt32, _
        ByVal lpBuffer As IntPtr, ByRef lpBufferSize As UInt32) As Integer

    'Declaration of WNetCloseEnum
    Declare Function WNetCloseEnum Lib "mpr.dll" Alias "WNetCloseEnum" _
        (ByVal hEnum As IntPtr) As Integer

    Public Sub New(Optional ByVal blnOption As Boolean = False)
        blnGrid = blnOption
    End Sub
    'Enumerate network resource servers.
    Public Sub EnumerateServers(ByVal rScope As ResourceScope, ByVal rType As ResourceType, ByVal rDisplayType As ResourceDisplayType, ByVal rUsage As ResourceUsage, ByVal pNR As NETRESOURCE)
        Dim hEnum As IntPtr = IntPtr.Zero
        Dim result As Integer
        Dim nrBuf As IntPtr
        Dim nrBufSize As System.UInt32 = Convert.ToUInt32(16384)
        ' Requesting one entry per call means each successful call places a single NETRESOURCE at
        ' the start of the 16384-byte buffer.
        Dim NumEntries As UInt32 = Convert.ToUInt32(1)

        ' Allocate memory for NETRESOURCE.
        nrBuf = Marshal.AllocHGlobal(Convert.ToInt32(nrBufSize))
        ' The handle comes back through hEnum. The NETRESOURCE argument names the container whose
        ' children are listed.
        result = WNetOpenEnum(rScope, rType, rUsage, pNR, hEnum)

        If result = NO_ERROR Then
            Do

                result = WNetEnumResource(hEnum, NumEntries, nrBuf, nrBufSize)

                ' Any nonzero result, including the end-of-list 259, leaves the loop here.
                If result <> NO_ERROR Then
                    Exit Do
                End If

                ' Copies the returned entry into pNR, overwriting the object the caller passed in.
                Marshal.PtrToStructure(nrBuf, pNR)
                aList.Add(pNR.lpRemoteName)

                ' Bit test on usage, e.g. dwUsage 3 gives 3 And 2 = 2, so it recurses; dwUsage 1
                ' gives 0, so it does not.
                If (CInt(pNR.dwUsage) And ResourceUsage.RESOURCEUSAGE_CONTAINER) = ResourceUsage.RESOURCEUSAGE_CONTAINER Then
                    ' The nested enumeration gets the same pNR as its parent. Its names land in
                    ' aList right after the container's own name, and EntireNetwork relies on that
                    ' order to hang servers under their domain.
                    EnumerateServers(rScope, rType, rDisplayType, rUsage, pNR)
                End If

            Loop Until result = ERROR_NO_MORE_ITEMS
            'When all network resource servers have been found, close
            'the enumeration handle.
            WNetCloseEnum(hEnum)
        End If
        ' The buffer is freed after the loop whether or not the enumeration opened.
        Marshal.FreeHGlobal(nrBuf)

    End Sub
    ''' <summary>
    ''' Dispatches on the node's column-0 text. It returns aList in grid mode and Nothing after
    ''' building tree nodes.
    ''' </summary>
    Public Function EntireNetwork(ByVal node As DevExpress.XtraTreeList.Nodes.TreeListNode)
        Dim objobject As Object
        Dim NtRs As New NETRESOURCE
        Dim aListvariant As String
        Dim nd As DevExpress.XtraTreeList.Nodes.TreeListNode
        aList.Clear()
        Try
            Select Case node.GetDisplayText(0)
                'Display the available server in the TreeView.
                Case "Entire Network"
                    EnumerateServers(ResourceScope.RESOURCE_GLOBALNET, ResourceType.RESOURCETYPE_ANY, ResourceDisplayType.RESOURCEDISPLAYTYPE_SHARE, ResourceUsage.RESOURCEUSAGE_CONNECTABLE, NtRs)
                    If blnGrid Then
                        ' Walking backward keeps indexes of entries not yet visited unchanged when
                        ' one is removed. Only "Microsoft Windows Network" entries survive.
                        For cnt As Short = aList.Count - 1 To 0 Step -1
                            If Not (aList(cnt) = "Microsoft Windows Network") Then
                                aList.RemoveAt(cnt)
                            End If
                        Next
                        objobject = aList

                    Else
                        objMain.trvExplorer.BeginUpdate()
                        For Each aListvariant In aList
                            If aListvariant = "Microsoft Windows Network" Then
                                nd = objMain.trvExplorer.AppendNode(New Object() {aListvariant}, node.Id, -1, 9, 9)
                                ' HasChildren shows an expand button before any children exist, so
                                ' expanding calls back into EntireNetwork.
                                nd.HasChildren = True
                                ' Column 1 holds a path built from the parent's column 1, e.g.
                                ' parent "X" gives "X\Microsoft Windows Network".
                                nd(1) = node(1) & "\" & aListvariant
                                nd.Tag = "MWN"
                            End If
                        Next aListvariant
                        aList.Clear()
                        objMain.trvExplorer.EndUpdate()
                    End If
                Case "Microsoft Windows Network"
                    'Display only network domain in the TreeView.
                    NtRs.lpProvider = node.GetDisplayText(0)
                    EnumerateServers(ResourceScope.RESOURCE_GLOBALNET, ResourceType.RESOURCETYPE_DISK, ResourceDisplayType.RESOURCEDISPLAYTYPE_GENERIC, ResourceUsage.RESOURCEUSAGE_CONTAINER, NtRs)
                    If blnGrid Then
                        objobject = aList
                    Else
                        objMain.trvExplorer.BeginUpdate()
                        Try
                        Dim ndServer As DevExpress.XtraTreeList.Nodes.TreeListNode
                        For Each aListvariant In aList
                            ' Entries without a leading "\\" become domain nodes; "\\"-prefixed
                            ' entries are servers.
                            If Not (aListvariant.Substring(0, 2) = "\\") Then

                                nd = objMain.trvExplorer.AppendNode(New Object() {aListvariant}, node.Id, -1, 11, 11)
                                nd.Tag = "MWN"
                                nd.HasChildren = True
                                nd(1) = aListvariant

                            Else
                                ' Each server attaches to nd, the domain node added most recently.
                                ' For example, {"WORKGROUP","\\PC1","\\PC2"} puts PC1 and PC2
                                ' under WORKGROUP, each showing its name without "\\" and keeping
                                ' "\\PC1" and so on in column 1.
                                ndServer = objMain.trvExplorer.AppendNode(New Object() {aListvariant.Substring(2)}, nd.Id, -1, 5, 5)
                                ndServer.Tag = "MN"
                                ndServer.HasChildren = True
                                ndServer(1) = aListvariant
                            End If
                        Next aListvariant
                        aList.Clear()
                        Finally
                        ' EndUpdate sits in Finally so it always pairs with BeginUpdate even when
                        ' appending throws.
                        objMain.trvExplorer.EndUpdate()
                        End Try
                    End If
                Case Else
                    objMain.trvExplorer.BeginUpdate()
                    Try
                    ' InStr returns a 1-based position or 0, so nonzero means the display text
                    ' contains "\\".
                    If InStr(node.GetDisplayText(0), "\\", CompareMethod.Text) <> 0 Then
                        ' The node's column-1 path becomes the container whose shares are listed.
                        NtRs.lpRemoteName = node(1)
                        EnumerateServers(ResourceScope.RESOURCE_GLOBALNET, ResourceType.RESOURCETYPE_DISK, ResourceDisplayType.RESOURCEDISPLAYTYPE_SERVER, ResourceUsage.RESOURCEUSAGE_ALL, NtRs)
                        For Each aListvariant In aList
                            Dim strFullPath As String
                            Dim strDisplayName As String
                            strFullPath = aListvariant
                            ' The text after the last backslash is shown, e.g. "\\PC1\Docs" shows
                            ' "Docs".
                            strDisplayName = strFullPath.Substring(strFullPath.LastIndexOf("\") + 1)
                            nd = objMain.trvExplorer.AppendNode(New Object() {strDisplayName}, node.Id, -1, 0, 0)
                            nd.Tag = "MWN"
                            nd.HasChildren = True
                            nd(1) = aListvariant

                        Next aListvariant
                    Else

                        Dim DirectoryList() As String
                        Dim strFullPath As String
                        Dim strDisplayName As String
                        ' Column 1 is treated as a file-system directory. GetDirectories returns
                        ' full paths of its immediate subdirectories, each added as an expandable
                        ' child.
                        DirectoryList = System.IO.Directory.GetDirectories(node(1))

                        For Each CurrDir As String In DirectoryList
                            strFullPath = CurrDir
                            strDisplayName = strFullPath.Substring(strFullPath.LastIndexOf("\") + 1)
                            nd = objMain.trvExplorer.AppendNode(New Object() {strDisplayName}, node.Id, -1, 11, 11)
                            nd.Tag = "MWN"
                            nd.HasChildren = True
                            nd(1) = CurrDir
                        Next CurrDir
                    End If
                    Finally
                    objMain.trvExplorer.EndUpdate()
                    End Try
            End Select
        Catch ex As Exception
            'catch the error
        End Try
        Return objobject
    End Function
    ''' <summary>
    ''' Takes the node text directly and uses the same case names. Only the grid branches of the
    ''' first two cases set a return value.
    ''' </summary>
    Public Function EntireNetwork(ByVal STRnodes As String)
        Dim objobject As Object
        Dim NtRs As New NETRESOURCE
        Dim aListvariant As String
        Dim nd As Short
        Dim DirectoryList() As String
        aList.Clear()

        Try
            Select Case STRnodes
                Case "Entire Network"
                    'Display the available server in the TreeView.
                    EnumerateServers(ResourceScope.RESOURCE_GLOBALNET, ResourceType.RESOURCETYPE_ANY, ResourceDisplayType.RESOURCEDISPLAYTYPE_SHARE, ResourceUsage.RESOURCEUSAGE_CONNECTABLE, NtRs)
                    If blnGrid Then
                        objobject = aList
                    Else
                        For Each aListvariant In aList
                            If aListvariant = "Microsoft Windows Network" Then
                            End If
                        Next aListvariant
                        ' In tree mode nothing is built from the names; the list is just cleared.
                        aList.Clear()
                    End If
                Case "Microsoft Windows Network"
                    'Display only network domain in the TreeView.
                    NtRs.lpProvider = STRnodes
                    ' The provider and usage arguments match the tree overload's, so in grid mode
                    ' the result again lists domains, each followed by its servers.
                    EnumerateServers(ResourceScope.RESOURCE_GLOBALNET, ResourceType.RESOURCETYPE_DISK, ResourceDisplayType.RESOURCEDISPLAYTYPE_GENERIC, ResourceUsage.RESOURCEUSAGE_CONTAINER, NtRs)
                    Dim rescol As New Collection
                    nd = 1
                    If blnGrid Then
                        objobject = aList
                    Else
                        aList.Clear()
                    End If

                Case Else
                    ' Same test as the tree overload, but NtRs carries no remote name here.
                    If InStr(STRnodes, "\\", CompareMethod.Text) <> 0 Then
                        EnumerateServers(ResourceScope.RESOURCE_GLOBALNET, ResourceType.RESOURCETYPE_DISK, ResourceDisplayType.RESOURCEDISPLAYTYPE_SERVER, ResourceUsage.RESOURCEUSAGE_ALL, NtRs)
                        For Each aListvariant In aList


                        Next aListvariant
                    Else
                        For Each CurrDir As String In DirectoryList
                            Dim strFullPath As String = CurrDir
                            Dim strDisplayName As String = strFullPath.Substring(strFullPath.LastIndexOf("\") + 1)
                        Next CurrDir
                    End If
            End Select

        Catch ex As Exception
            'catch the error
        End Try
        ' Returns aList in grid mode for the first two cases, otherwise Nothing.
        Return objobject
    End Function


End Class
