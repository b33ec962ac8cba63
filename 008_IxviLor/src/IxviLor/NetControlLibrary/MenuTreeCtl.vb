Namespace IxviLor.NetControlLibrary
''' <summary>
''' One menu definition: sParent is a backslash-separated path of ancestor sFunction names, empty
''' for a top-level entry; "MenuDef." &amp; sFunction is the resource key for the text, and sTag
''' becomes the node Tag.
''' </summary>
Public Class MenuTreeCtl
	Public sFunction As String
	Public sParent As String
	Public iNormalImg As Integer
	Public iSelectImg As Integer
	Public sTag As String
	Public sTable As String
	Public hidden As Boolean
	Public disabled As Boolean
	Public canControlVisibility As Boolean

	Public Sub New(ByVal sFun As String, ByVal sPrnt As String, ByVal iNmlImg As Integer, ByVal iSelImg As Integer, ByVal sUnqTag As String, ByVal sTableName As String, Optional ByVal disableTreeItem As Boolean = False, Optional ByVal hideTreeItem As Boolean = False, Optional ByVal canControlItemVisibility As Boolean = False)
		sFunction = sFun
		sParent = sPrnt
		iNormalImg = iNmlImg
		iSelectImg = iSelImg
		sTag = sUnqTag
		sTable = sTableName
		disabled = disableTreeItem
		hidden = hideTreeItem
		canControlVisibility = canControlItemVisibility
	End Sub

	' disabled items will not be opened or viewable/accessables by users.
	' hidden items will not be visible
	Public Shared Function NodeEnabled(ByRef ctl As MenuTreeCtl) As Boolean
		If ctl.disabled Then
			Return False
		End If

		' A tag starting with any of these four prefixes needs both the sell capability and the
		' icFeedSw option; a Nothing sTag throws here.
		If ctl.sTag.StartsWith("StockTransferSales") Or ctl.sTag.StartsWith("CheckStockSales") Or ctl.sTag.StartsWith("ProcessSales") Or ctl.sTag.StartsWith("FlushMfg") Then
			If IxviLor.Globals.MISession.AcctXfcCanDo(IxviLor.Globals.gAcctXfcCapability.transferToSales) Then
				Return IxviLor.ClientGlobals.MIConfigManager.Options("icFeedSw")
			Else
				Return False
			End If
		Else
			Select Case ctl.sTag
				Case "PurchasingAdditionalCosts"
					Return IxviLor.ClientGlobals.MIConfigManager.Options("addCostSw")
				Case "BinTracking", "AssignBins"
					Return IxviLor.ClientGlobals.MIConfigManager.Options("binTrackSw")
				Case "SerialLotTracking", "SLNumbers", "AssignSLT", "ConfirmAssignSLT", "UndoAssignSLT", "DeleteSLNumbers", "PurgeSLTHistory", "ExportSLHistory", "ArchiveSLNumbers"
					Return IxviLor.ClientGlobals.MIConfigManager.Options("lotTrackSw")
				Case Else
					Return True
			End Select
		End If
	End Function

	''' <summary>
	''' A built node counts as disabled exactly when its ForeColor equals LightGray, as DisableNode
	''' and AddSubNodes set it; any other colour reads as enabled.
	''' </summary>
	Public Shared Function NodeEnabled(ByVal node As System.Windows.Forms.TreeNode) As Boolean
		Return node.ForeColor.ToArgb <> System.Drawing.Color.LightGray.ToArgb
	End Function

	''' <summary>
	''' Entries must be in depth-first order, each child after its parent. The first visible entry
	''' must be top-level so nodx is set before AddSubNodes gets it. AddSubNodes moves nIndex
	''' (ByRef) to the last entry it consumed, so this loop resumes after it.
	''' </summary>
	Public Shared Sub BuildMenuTree(ByRef tree As IxviLor.Client.NativeTreeView, ByRef menu As Array, ByVal rm As Resources.ResourceManager, ByVal expandAll As Boolean, _
																								Optional ByRef CheckForCheckBoxes As Boolean = False)

		Dim nodx As Windows.Forms.TreeNode
		Dim oMenu As MenuTreeCtl
		Dim nIndex As Integer

		With tree
			.BeginUpdate()
			.Nodes.Clear()
			' Backslash while building so FullPath matches the paths AddSubNodes compares; the
			' display separator is set at the end.
			.PathSeparator = "\"

			For nIndex = 0 To (menu.Length - 1)
				oMenu = CType(menu(nIndex), MenuTreeCtl)

				If Not (oMenu.hidden) Then
					If Len(oMenu.sParent) <> 0 Then
						AddSubNodes(nodx, menu, nIndex, rm)
					Else
						Dim s As String = rm.GetString("MenuDef." & oMenu.sFunction)
						nodx = New System.Windows.Forms.TreeNode(s, oMenu.iNormalImg, oMenu.iSelectImg)
						.[Nodes].Add(nodx)
						If Not NodeEnabled(oMenu) Then
							MenuTreeCtl.DisableNode(nodx)
						End If
						nodx.Tag = oMenu.sTag
						nodx.Name = oMenu.sFunction
					End If
				End If

				'The following only applies to theI-CIM datafile adds confirm screens
				If CheckForCheckBoxes AndAlso nodx IsNot Nothing Then
					' Clears the state-image bits of nodx, the latest top-level node, so it shows
					' no checkbox; once nodx is set this runs once per entry, hidden ones included.
					Dim item As New TVITEM
					item.hItem = nodx.Handle
					item.mask = TVIF_STATE
					item.stateMask = TVIS_STATEIMAGEMASK
					item.state = 0

					Dim lparam As IntPtr
					lparam = Runtime.InteropServices.Marshal.AllocHGlobal(Runtime.InteropServices.Marshal.SizeOf(item))
					Runtime.InteropServices.Marshal.StructureToPtr(item, lparam, False)
					' SendMessage returns only after the control has handled the message, so the
					' buffer can be freed straight after.
					SendMessage(tree.Handle, TVM_SETITEM, IntPtr.Zero, lparam)
					Runtime.InteropServices.Marshal.FreeHGlobal(lparam)
				End If
			Next
			DisableNodesWithNoEnabledSubnodes(.Nodes)
			.EndUpdate()
		End With

		If expandAll Then
			tree.ExpandAll()
		End If

		tree.PathSeparator = " » "
		tree.ShowLines = False
	End Sub

	''' <summary>
	''' Post-order: children are handled before their parent is tested, so greying travels up.
	''' Example: A &gt; B &gt; C with C disabled greys B, then A.
	''' </summary>
	Public Shared Sub DisableNodesWithNoEnabledSubnodes(ByRef nodes As System.Windows.Forms.TreeNodeCollection, Optional disableEmptyTopLevelNodes As Boolean = False)
		For Each node As TreeNode In nodes
			If node.Nodes.Count > 0 Then
				DisableNodesWithNoEnabledSubnodes(node.Nodes)
				If Not node.Nodes.Cast(Of TreeNode).Any(Function(n) NodeEnabled(n)) Then
					'all subnodes of this node are disabled, so disable this one
					DisableNode(node)
				End If
			ElseIf disableEmptyTopLevelNodes AndAlso node.Parent Is Nothing Then
				DisableNode(node)
			End If
		Next
	End Sub

	Public Shared Sub DisableNode(ByRef pnodx As System.Windows.Forms.TreeNode)
		pnodx.ForeColor = Color.LightGray
	End Sub

	Public Shared Sub EnableNode(ByRef pnodx As System.Windows.Forms.TreeNode)
		' A fresh TreeNode has an empty ForeColor, so the node takes the tree's own colour and
		' NodeEnabled reads it as enabled.
		Dim nodx As New System.Windows.Forms.TreeNode
		pnodx.ForeColor = nodx.ForeColor
	End Sub

	Public Shared Sub ExpandFirstLevel(ByVal tree As System.Windows.Forms.TreeView)
		For Each node As TreeNode In tree.Nodes
			node.Expand()
		Next
	End Sub

	''' <summary>
	''' Places each entry from ix under pnodx when its display path equals pnodx.FullPath, recurses
	''' for deeper entries, and stops at the first entry outside this branch; ix ends on the last
	''' entry consumed.
	''' </summary>
	Private Shared Sub AddSubNodes(ByRef pnodx As System.Windows.Forms.TreeNode, ByRef menu As Array, ByRef ix As Integer, ByVal rm As Resources.ResourceManager)

		Dim sTxt As String
		Dim nodx As System.Windows.Forms.TreeNode
		Dim entry As MenuTreeCtl
		Dim ixFrom As Integer = ix

		For ix = ixFrom To (menu.Length - 1)
			entry = CType(menu(ix), MenuTreeCtl)

			If Not (entry.hidden) Then
				Dim sPart As String = ""
				' Each segment becomes the text of the first entry with that sFunction. Example:
				' "Inv\Bins" with texts "Stock" and "Bin Setup" gives "Stock\Bin Setup"; an
				' unmatched segment adds only its separator.
				Dim arr As String() = entry.sParent.Split("\")
				Dim i2 As Integer

				For i2 = 0 To (arr.Length - 1)
					If i2 > 0 Then
						sPart = sPart & "\"
					End If
					For Each item As MenuTreeCtl In menu
						If item.sFunction = arr(i2) Then
							sPart = sPart & rm.GetString("MenuDef." & arr(i2))
							Exit For
						End If
					Next
				Next

				If sPart = pnodx.FullPath Then
					sTxt = rm.GetString("MenuDef." & entry.sFunction)

					With pnodx
						.Nodes.Add(New System.Windows.Forms.TreeNode(sTxt, entry.iNormalImg, entry.iSelectImg))
						If Not NodeEnabled(entry) Then
							.LastNode.ForeColor = System.Drawing.Color.LightGray
						End If
						.LastNode.Tag = entry.sTag
						.LastNode.Name = entry.sFunction
						nodx = .LastNode
					End With
				Else
					If Len(sPart) > Len(pnodx.FullPath) Then
						' InStr is nonzero when FullPath occurs anywhere in sPart, a substring
						' test rather than a prefix test; recursion goes under the latest child,
						' nodx.
						If InStr(sPart, pnodx.FullPath) Then
							AddSubNodes(nodx, menu, ix, rm)
						Else
							' Stepping ix back one makes the caller's loop increment land on this
							' same entry, so it is placed at a shallower level.
							ix = ix - 1
							Exit For
						End If
					Else
						ix = ix - 1
						Exit For
					End If
				End If
			End If
		Next
	End Sub

	''' <summary>
	''' Depth-first, pre-order search of parent's descendants, not parent itself, returning the
	''' first node whose Tag, or whose dictionary's "Tag" entry, equals tag, else Nothing.
	''' </summary>
	Public Shared Function FindTreeNode(ByVal parent As System.Windows.Forms.TreeNode, ByVal tag As String) As System.Windows.Forms.TreeNode
		For Each node As TreeNode In parent.Nodes
			If node.Tag IsNot Nothing AndAlso node.Tag.GetType Is GetType(Dictionary(Of String, String)) Then
				Dim tags As Dictionary(Of String, String) = node.Tag
				If tags.ContainsKey("Tag") AndAlso tags("Tag") = tag Then
					Return node
				End If
			Else
				If Not node.Tag Is Nothing AndAlso node.Tag = tag Then
					Return node
				End If
			End If
			Dim result As TreeNode = FindTreeNode(node, tag)
			If Not result Is Nothing Then
				Return result
			End If
		Next
		Return Nothing
	End Function

	Public Shared Function FindNodeInTree(ByVal tree As System.Windows.Forms.TreeView, ByVal tag As String) As System.Windows.Forms.TreeNode
		'expand all is expensive, don't do that

		Dim foundNode As TreeNode = Nothing

		' Searches Nodes collections directly, so collapsed branches are found without expanding;
		' each root is tested before its descendants.
		For Each topNode As TreeNode In tree.Nodes
			If topNode.Tag IsNot Nothing AndAlso topNode.Tag.GetType Is GetType(Dictionary(Of String, String)) Then
				Dim tags As Dictionary(Of String, String) = topNode.Tag

				If tags.ContainsKey("Tag") AndAlso tags("Tag") = tag Then
					foundNode = topNode
					Exit For
				Else
					'now try looking at children of this node
					foundNode = FindTreeNode(topNode, tag)

					If Not foundNode Is Nothing Then
						Exit For
					End If
				End If
			Else
				If Not topNode.Tag Is Nothing AndAlso topNode.Tag = tag Then
					foundNode = topNode
					Exit For
				Else
					'now try looking at children of this node
					foundNode = FindTreeNode(topNode, tag)

					If Not foundNode Is Nothing Then
						Exit For
					End If
				End If
			End If
		Next

		Return foundNode
	End Function

	<System.Runtime.InteropServices.DllImport("User32.dll", CharSet:=Runtime.InteropServices.CharSet.Auto, SetLastError:=True)> Private Shared Function SendMessage(ByVal hwnd As IntPtr, ByVal msg As Integer, ByVal wParam As IntPtr, ByVal lParam As IntPtr) As Integer
	End Function

	''' <summary>
	''' Win32 tree-view values: 61440 (0xF000) covers the state-image bits, and TV_FIRST + 63 is the
	''' Unicode TVM_SETITEM, matching the Auto character set.
	''' </summary>
	Private Const TVIF_STATE As Integer = 8
	Private Const TVIS_STATEIMAGEMASK As Integer = 61440
	Private Const TV_FIRST As Integer = 4352
	Private Const TVM_SETITEM As Integer = (TV_FIRST + 63)

	''' <summary>
	''' Field order and types mirror the native TVITEM layout that StructureToPtr copies; only mask,
	''' hItem, state and stateMask are filled.
	''' </summary>
	Public Structure TVITEM
		Dim mask As Int32
		Dim hItem As IntPtr
		Dim state As Int32
		Dim stateMask As Int32
		<System.Runtime.InteropServices.MarshalAs(Runtime.InteropServices.UnmanagedType.LPTStr)> Dim lpszText As String
		Dim cchTextMax As Int32
		Dim iImage As Int32
		Dim iSelectedImage As Int32
		Dim cChildren As Int32
		Dim lParam As IntPtr
	End Structure
End Class
End Namespace
