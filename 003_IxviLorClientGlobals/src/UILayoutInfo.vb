#Region " Imports "

Imports System.Xml
Imports System.IO

Imports Infragistics.Win
Imports Infragistics.Win.UltraWinGrid

Imports System.Windows.Forms
Imports System.Drawing
Imports System.Xml.Linq

#End Region 'Imports

''' <summary>
''' Keeps one XmlDocument whose root holds a "user" element for each session user id. Under each
''' user, "forms"/"form" elements hold "grids", "gantts" and "splitters" groups. The Find methods
''' walk down that path and, when addIfMissing is True, create each missing level on the way.
''' </summary>
Public Class UILayoutInfo

#Region " Data members and Properties "

    ''' <summary>
    ''' Public so that Clear can hand this same document to MIConfigManager.LayoutInfo. Every
    ''' element the Find methods create comes from this document, and Save imports a deep copy of it
    ''' into the user config.
    ''' </summary>
    Public xmlDoc As XmlDocument
    ''' <summary>
    ''' Name of the older standalone layout file. Load looks for it next to the executable only when
    ''' the user config has no SBMLayoutInfo element.
    ''' </summary>
    Private sbmlayoutFilename As String = "sbmlayout.xml"
#End Region

#Region " Constructors "

	Public Sub New()
        ' An instance is loaded as soon as it is built, so it reflects the user config at once or
        ' migrates the old file.
        Load()
	End Sub 'New 

#End Region 'Constructors

#Region " Methods "

	''' <summary>
	''' Fills xmlDoc from the user config, or from the old file as a fallback, then makes sure a
	''' root element and a node for the current user exist. When UserConfig is Nothing, xmlDoc stays
	''' an empty document with no root.
	''' </summary>
	Public Sub Load()
        xmlDoc = New XmlDocument

        Dim userNode As XmlElement

        If MIConfigManager.UserConfig IsNot Nothing Then
            If MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo") IsNot Nothing Then
                ' With no resolver, parsing does not fetch external DTDs or entities.
                xmlDoc.XmlResolver = Nothing
                xmlDoc.LoadXml(MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo").OuterXml)
            End If
            ' Tested again rather than with Else; this branch runs only when the config holds no
            ' layout element.
            If MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo") Is Nothing Then
                'If doc isnt in main config - look for file, if file found - use it and delete it.
                xmlDoc = New XmlDocument()
                Dim FI As New System.IO.FileInfo(System.Windows.Forms.Application.ExecutablePath)
                ' The old file is looked for in the directory of the running executable.
                FI = New System.IO.FileInfo(FI.DirectoryName + "\" + sbmlayoutFilename)
                Try
                    If FI.Exists Then
                        xmlDoc.Load(FI.FullName)
                        ' The file is deleted right after a successful load, so the migration from
                        ' the file happens only once.
                        FI.Delete()
                    End If
                Catch ex As Exception
                    ' A read or parse failure is shown to the user and leaves an empty document,
                    ' so the check below creates a fresh root.
                    MessageBox.Show(ex.Message)
                    xmlDoc = New XmlDocument()
                End Try
            End If

			' Reached with an empty document when there was no config element, no file, or a
			' failed load. The new root carries version "6.4".
			If xmlDoc.DocumentElement Is Nothing Then
				Dim root As XmlElement = xmlDoc.CreateElement("SBMLayoutInfo")
				root.SetAttribute("version", "6.4")
				xmlDoc.AppendChild(root)
			End If

			' Looks first without creating, so the copying below runs only when this user has no
			' node yet.
			userNode = FindUserNode(False)
            If userNode Is Nothing Then
                userNode = FindUserNode()

                ' "forms" elements sitting directly under the root are cloned into the new user
                ' node, so the first user to load such a layout inherits it. The originals stay at
                ' the root until Clear removes them.
                For Each childrenElement As XmlElement In xmlDoc.DocumentElement.ChildNodes
                    If childrenElement.Name = "forms" AndAlso userNode IsNot Nothing Then
                        Dim cln As XmlElement = CType(childrenElement.Clone, XmlElement)

                        userNode.AppendChild(cln)
                    End If
                Next
            End If
		End If

	End Sub 'Load 
	''' <summary>
	''' Re-reads the document from the user config into the existing xmlDoc. Unlike Load, there is
	''' no file fallback and no user node is created, and xmlDoc is left unchanged when the config
	''' has no layout element.
	''' </summary>
	Public Sub Reload()
        If MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo") IsNot Nothing Then
            xmlDoc.XmlResolver = Nothing
            xmlDoc.LoadXml(MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo").OuterXml)
        End If

    End Sub
    ''' <summary>
    ''' Removing the old element before appending the imported one keeps a single SBMLayoutInfo
    ''' element under userConfig. Nothing is written when UserConfig is Nothing.
    ''' </summary>
    Public Sub Save()
        If MIConfigManager.UserConfig IsNot Nothing Then
            'remove sb info from main config so to add it again.
            If MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo") IsNot Nothing Then
                MIConfigManager.UserConfig.Item("userConfig").RemoveChild(MIConfigManager.UserConfig.Item("userConfig").Item("SBMLayoutInfo"))
            End If
            If xmlDoc IsNot Nothing Then
                ' ImportNode with deep set to True copies the root element and all its descendants
                ' into the config document, so later edits to xmlDoc need another Save.
                Dim newNode As XmlNode = MIConfigManager.UserConfig.ImportNode(xmlDoc.DocumentElement, True)
                MIConfigManager.UserConfig.Item("userConfig").AppendChild(newNode)
                MIConfigManager.SaveUserConfig()
            End If
        End If
	End Sub 'Save 

	Public Sub Clear()
		' Searches without creating, so a user with no node has nothing removed at this step.
		Dim userNode As XmlElement = FindUserNode(False)
		If userNode IsNot Nothing Then
			xmlDoc.DocumentElement.RemoveChild(userNode)
		End If

		'Need to find if doc starts with the old format
		'This assumes there is 1 forms node, though.
		'This should be fine, since it is the start of the file
		For Each n As XmlElement In xmlDoc.DocumentElement.ChildNodes
			If n.Name = "forms" Then
				xmlDoc.DocumentElement.RemoveChild(n)
			End If
		Next

		' Points the global LayoutInfo at this document so both see the cleared layout. The change
		' stays in memory until Save runs.
		If MIConfigManager.LayoutInfo IsNot Nothing Then
			MIConfigManager.LayoutInfo.xmlDoc = xmlDoc
		End If
	End Sub 'Clear 

	''' <summary>
	''' Looks up without creating and removes the form from its parent "forms" element. Does nothing
	''' when the form is absent.
	''' </summary>
	Public Sub DeleteFormNode(ByVal formName As String)
        Dim frmNode As XmlElement = FindFormNode(formName, False)
        If frmNode IsNot Nothing Then
            Dim n As XmlNode = frmNode.ParentNode
            n.RemoveChild(frmNode)
        End If
    End Sub

	Public Function GetUsername() As String
		' Item returns the first "user" child of the root, so this is the name of that user, not
		' necessarily the session user. Returns Nothing when there is no user node.
		Return xmlDoc?.DocumentElement.Item("user")?.GetAttribute("name")
	End Function 'GetUsername 

	Public Function FindUserNode(Optional ByVal addIfMissing As Boolean = True) As XmlElement
		' Without a session this returns Nothing even when addIfMissing is True, and every Find
		' method then returns Nothing too.
		If MISession.getCurrentSession() Is Nothing Then
			Return Nothing
		End If

        ' Only direct children of the root are scanned, and the first user whose name matches
        ' sUserId is returned.
        For Each n As XmlElement In xmlDoc.DocumentElement.ChildNodes
            If n.Name = "user" Then
                If n.GetAttribute("name") = CType(MISession.getCurrentSession(), MISession).sUserId Then
                    Return n
                End If
            End If
        Next

		If addIfMissing Then
			Dim userNode As XmlElement = xmlDoc.CreateElement("user")
			userNode.SetAttribute("name", CType(MISession.getCurrentSession(), MISession).sUserId)
			xmlDoc.DocumentElement.AppendChild(userNode)
			Return userNode
		End If

		Return Nothing
	End Function 'FindUserNode 

	''' <summary>
	''' Passes addIfMissing on to FindUserNode, so a call with False never creates anything. If a
	''' "forms" group exists but lacks the form, the new form goes into the first "forms" group
	''' found; for example, asking for "B" when the user's forms hold only "A" appends "B" beside
	''' "A". A new "forms" group is made only when none exists.
	''' </summary>
	Public Function FindFormNode(ByVal formName As String, Optional ByVal addIfMissing As Boolean = True) As XmlElement
		Dim userNode As XmlElement = FindUserNode(addIfMissing)
		If userNode Is Nothing Then
			Return Nothing
		End If

		Dim n As XmlElement

		For Each n In userNode.ChildNodes
			If n.Name = "forms" Then
				For Each n2 As XmlElement In n.ChildNodes
					If n2.Name = "form" Then
						If n2.GetAttribute("name") = formName Then
							Return n2
						End If
					End If
				Next

				If addIfMissing Then
					Dim newForm As XmlElement = xmlDoc.CreateElement("form")
					newForm.SetAttribute("name", formName)
					n.AppendChild(newForm)
					Return newForm
				End If
			End If
		Next

		If addIfMissing Then
			Dim formsNode As XmlElement = xmlDoc.CreateElement("forms")
			userNode.AppendChild(formsNode)

			Dim newForm As XmlElement = xmlDoc.CreateElement("form")
			newForm.SetAttribute("name", formName)
			formsNode.AppendChild(newForm)
			Return newForm
		End If

		Return Nothing
	End Function 'FindFormNode 

	''' <summary>
	''' A grid is identified by name, table and tag together. For example, grid "g1" on table "T"
	''' with tag "" and grid "g1" on table "T" with tag "x" are separate nodes.
	''' </summary>
	Public Function FindGridNode(ByVal formName As String, ByVal gridName As String, ByVal tableName As String, Optional ByVal gridTag As String = "", Optional ByVal addIfMissing As Boolean = True) As XmlElement
		Dim formNode As XmlElement = FindFormNode(formName, addIfMissing)
		If formNode Is Nothing Then
			Return Nothing
		End If

		Dim n As XmlElement

		For Each n In formNode.ChildNodes
			If n.Name = "grids" Then
				For Each n2 As XmlElement In n.ChildNodes
					' GetAttribute returns an empty string for a missing attribute, so an untagged
					' grid matches a call made with the default gridTag.
					Dim tempTag As String = n2.GetAttribute("tag")
					If tempTag Is Nothing Then
						tempTag = ""
					End If

					If n2.Name = "grid" Then
						If (n2).GetAttribute("name") = gridName Then
							If (n2).GetAttribute("table") = tableName Then
								If tempTag = gridTag Then
									Return n2
								End If
							End If
						End If
					End If
				Next

				If addIfMissing Then
					Dim newGrid As XmlElement = xmlDoc.CreateElement("grid")
                    newGrid.SetAttribute("name", gridName)
                    newGrid.SetAttribute("table", tableName)
                    ' The tag attribute is written only when gridTag has non-blank text, so a
                    ' Nothing or blank tag creates an untagged grid.
                    If Not gridTag Is Nothing Then
                        If gridTag.Trim.Length > 0 Then
                            newGrid.SetAttribute("tag", gridTag)
                        End If
                    End If
					n.AppendChild(newGrid)
					Return newGrid
				End If
			End If
		Next

		' Reached only when the form has no "grids" group, in which case one is created to hold
		' the new grid.
		If addIfMissing Then
			'gridsNode will hold all grids that it contains on that form
			Dim gridsNode As XmlElement = xmlDoc.CreateElement("grids")
			formNode.AppendChild(gridsNode)

			Dim newGrid As XmlElement = xmlDoc.CreateElement("grid")
            newGrid.SetAttribute("name", gridName)
            newGrid.SetAttribute("table", tableName)
            If Not gridTag Is Nothing Then
                If gridTag.Trim.Length > 0 Then
                    newGrid.SetAttribute("tag", gridTag)
                End If
            End If
			gridsNode.AppendChild(newGrid)
			Return newGrid
		End If

		Return Nothing
    End Function
    Public Function FindGridNodes(ByVal tablename As String) As System.Xml.XmlNodeList
        ' Creates the current user node if it is missing. Returns the grid elements whose table
        ' attribute equals tablename, as found by the XPath query.
        Dim userNode As XmlElement = FindUserNode(True)
        If userNode Is Nothing Then
            Return Nothing
        End If
        Return userNode.SelectNodes(String.Format(".//grids/grid[@table='{0}']", tablename))
    End Function

	''' <summary>
	''' Works from a grid node already in hand and uses its first "columns" child. When addIfMissing
	''' is True, a missing "columns" group and column are created under gridNode.
	''' </summary>
	Public Function FindColumnNode(ByVal gridNode As XmlNode, ByVal colName As String, Optional ByVal addIfMissing As Boolean = True) As XmlElement
		Dim colsNode As XmlNode = gridNode.SelectSingleNode("columns")
		If Not colsNode Is Nothing Then
			Dim colNode As XmlNode = colsNode.SelectSingleNode(String.Format("column[@name='{0}']", colName))
			If Not colNode Is Nothing Then
				Return CType(colNode, XmlElement)
			ElseIf addIfMissing Then
				Dim newCol As XmlElement = xmlDoc.CreateElement("column")
				newCol.SetAttribute("name", colName)

				colsNode.AppendChild(newCol)

				Return newCol
			End If
		Else
			If addIfMissing Then
				Dim newCols As XmlElement = xmlDoc.CreateElement("columns")
				gridNode.AppendChild(newCols)

				Dim newCol As XmlElement = xmlDoc.CreateElement("column")
				newCol.SetAttribute("name", colName)

				newCols.AppendChild(newCol)

				Return newCol

			End If
		End If

		Return Nothing
	End Function 'FindColumnNode 
    Public Function GetHighestColumnPositionInGridNode(ByVal gridNode As XmlNode) As Integer
        ' The grid is parsed into an XElement copy only for the LINQ query; nothing is written
        ' back to gridNode.
        Dim root As XElement = XElement.Parse(gridNode.OuterXml)
        Dim colsNode As XElement = root.Element("columns")
        If colsNode IsNot Nothing AndAlso colsNode.Descendants("column").Any() Then
            ' A column without a position attribute counts as -1. For example, positions 2, 5 and
            ' one missing give 5. With no columns the result is -1.
            Return colsNode.Descendants("column").Max(Function(colNode)
                                                          Dim attrib As XAttribute = colNode.Attribute("position")
                                                          If attrib Is Nothing Then
                                                              Return -1
                                                          End If
                                                          Return CInt(attrib)
                                                      End Function)
        End If
        Return -1
    End Function
	Public Function FindColumnNode(ByVal formName As String, ByVal gridName As String, ByVal tableName As String, ByVal gridtag As String, ByVal colName As String, Optional ByVal addIfMissing As Boolean = True) As XmlElement
		' Resolves the grid by its full path first, creating the path when addIfMissing is True.
		' After that it follows the same find-or-append pattern as FindFormNode.
		Dim gridNode As XmlElement = FindGridNode(formName, gridName, tableName, gridtag, addIfMissing)
		If gridNode Is Nothing Then
			Return Nothing
		End If

		Dim n As XmlElement

		For Each n In gridNode.ChildNodes
			If n.Name = "columns" Then
				For Each n2 As XmlElement In n.ChildNodes
					If n2.Name = "column" Then
						If n2.GetAttribute("name") = colName Then
							Return n2
						End If
					End If
				Next

				If addIfMissing Then
					Dim newCol As XmlElement = xmlDoc.CreateElement("column")
					newCol.SetAttribute("name", colName)
					n.AppendChild(newCol)
					Return newCol
				End If
			End If
		Next

		If addIfMissing Then
			Dim colsNode As XmlElement = xmlDoc.CreateElement("columns")
			gridNode.AppendChild(colsNode)

			Dim newCol As XmlElement = xmlDoc.CreateElement("column")
			newCol.SetAttribute("name", colName)
			colsNode.AppendChild(newCol)
			Return newCol
		End If

		Return Nothing
	End Function 'FindColumnNode 

	Public Sub DeleteColumnNode(ByVal formName As String, ByVal gridName As String, ByVal tableName As String, ByVal gridtag As String, ByVal colName As String)

		' Passes True, so deleting a column from a grid with no saved layout still creates the
		' user, form and grid nodes.
		Dim gridNode As XmlElement = FindGridNode(formName, gridName, tableName, gridtag, True)
		If Not gridNode Is Nothing Then
			Dim foundCol As Boolean = False
			Dim n As XmlElement

			For Each n In gridNode.ChildNodes
				If n.Name = "columns" Then
					Dim foundColNode As XmlNode = Nothing
					' The match is only remembered during the loop and removed afterwards, so the
					' ChildNodes being enumerated do not change. If names repeat, only the last
					' matching column in each group is removed.
					For Each n2 As XmlElement In n.ChildNodes
						If n2.Name = "column" Then
							If n2.GetAttribute("name") = colName Then
								foundColNode = n2
								foundCol = True
							End If
						End If
					Next
					If foundCol Then
						If Not foundColNode Is Nothing Then n.RemoveChild(foundColNode)
					End If

				End If
			Next
		End If


	End Sub

	''' <summary>
	''' Gantt charts are keyed by name only. Otherwise this follows the same find-or-create pattern
	''' as the grids.
	''' </summary>
	Public Function FindGanttNode(ByVal formName As String, ByVal ganttName As String, Optional ByVal addIfMissing As Boolean = True) As XmlElement
		Dim formNode As XmlElement = FindFormNode(formName, addIfMissing)
		If formNode Is Nothing Then
			Return Nothing
		End If

		Dim n As XmlElement

		For Each n In formNode.ChildNodes
			If n.Name = "gantts" Then
				For Each n2 As XmlElement In n.ChildNodes
					If n2.Name = "gantt" Then
						If (n2).GetAttribute("name") = ganttName Then
							Return n2
						End If
					End If
				Next

				If addIfMissing Then
					Dim newGantt As XmlElement = xmlDoc.CreateElement("gantt")
					newGantt.SetAttribute("name", ganttName)
					n.AppendChild(newGantt)
					Return newGantt
				End If
			End If
		Next

		If addIfMissing Then
			'gantsNode will hold all gantts that it contains on that form
			Dim gantsNode As XmlElement = xmlDoc.CreateElement("gantts")
			formNode.AppendChild(gantsNode)

			Dim newGantt As XmlElement = xmlDoc.CreateElement("gantt")
			newGantt.SetAttribute("name", ganttName)
			gantsNode.AppendChild(newGantt)
			Return newGantt
		End If

		Return Nothing
	End Function 'FindGanttNode 

	''' <summary>
	''' Splitters are keyed by name only. Otherwise this follows the same find-or-create pattern as
	''' the grids.
	''' </summary>
	Public Function FindSplitterNode(ByVal formName As String, ByVal splitterName As String, Optional ByVal addIfMissing As Boolean = True) As XmlElement
		Dim formNode As XmlElement = FindFormNode(formName, addIfMissing)
		If formNode Is Nothing Then
			Return Nothing
		End If

		Dim n As XmlElement

		For Each n In formNode.ChildNodes
			If n.Name = "splitters" Then
				For Each n2 As XmlElement In n.ChildNodes
					If n2.Name = "splitter" Then
						If (n2).GetAttribute("name") = splitterName Then
							Return n2
						End If
					End If
				Next

				If addIfMissing Then
					Dim newSplitter As XmlElement = xmlDoc.CreateElement("splitter")
					newSplitter.SetAttribute("name", splitterName)
					n.AppendChild(newSplitter)
					Return newSplitter
				End If
			End If
		Next

		If addIfMissing Then
			Dim splittersNode As XmlElement = xmlDoc.CreateElement("splitters")
			formNode.AppendChild(splittersNode)

			Dim newSplitter As XmlElement = xmlDoc.CreateElement("splitter")
			newSplitter.SetAttribute("name", splitterName)
			splittersNode.AppendChild(newSplitter)
			Return newSplitter
		End If

		Return Nothing
	End Function 'FindSplitterNode 
	Public Sub SetFormLayoutInfo(ByRef frm As Form)
        Dim frmNode As XmlElement = FindFormNode(frm.Name, True)

        If Not frmNode Is Nothing Then

            ' "screen" is written in every window state, as "X,Y".
            frmNode.SetAttribute("screen", frm.Location.X.ToString & "," & frm.Location.Y.ToString)
            ' Size and position are stored only in Normal state, so a maximized form keeps its
            ' last normal bounds. A minimized form updates only "screen" and keeps its previous
            ' windowState.
            If frm.WindowState = FormWindowState.Normal Then
                frmNode.SetAttribute("width", CStr(frm.Width))
                frmNode.SetAttribute("height", CStr(frm.Height))
                frmNode.SetAttribute("x", CStr(frm.Location.X))
                frmNode.SetAttribute("y", CStr(frm.Location.Y))
                frmNode.SetAttribute("windowState", "normal")
            ElseIf frm.WindowState = FormWindowState.Maximized Then
                frmNode.SetAttribute("windowState", "maximized")
            End If

        End If

    End Sub

    Public Sub GetFormLayoutInfo(ByRef frm As Form)
        ' Never creates nodes; a form with no saved layout keeps its designer size and position.
        Dim frmNode As XmlElement = FindFormNode(frm.Name, False)

        If Not frmNode Is Nothing Then
            ' A missing or non-numeric width or height falls back to these defaults.
            frm.Width = GetIntAttribute(frmNode, "width", CInt("788"))
            frm.Height = GetIntAttribute(frmNode, "height", CInt("685"))

            Dim loc As New Point(0, 0)

            loc.X = GetIntAttribute(frmNode, "x", CInt("0"))
            loc.Y = GetIntAttribute(frmNode, "y", CInt("0"))

            ' A position with less than 30% of the window's area on any screen is reset to (0,0),
            ' which the code below treats as "center".
            If Not IsOnScreen(loc, frm.Size) Then
                loc = New Point(0, 0)
            End If

            If GetAttribute(frmNode, "windowState", "normal") = "maximized" Then
                ' The "screen" value is split at the comma into X and Y, with "0,0" used when it
                ' is missing.
                Dim s() As String = GetAttribute(frmNode, "screen", "0,0").Split(","c)
                Dim screenLoc As New Point(CInt(s(0)), CInt(s(1)))
                ' The location is set before WindowState, so the form maximizes from the restored
                ' position. The exit skips the centering below.
                frm.DesktopLocation = screenLoc
                frm.Location = loc
                frm.WindowState = FormWindowState.Maximized
                Exit Sub
            End If

            ' Centers on the working area of the screen under the cursor. For example, with a
            ' 1920x1040 area and a 788x685 form, the margins are 566 and 178, since 177.5 rounds
            ' to even under CInt. A form larger than the area gets a margin of 0.
            If loc.X = 0 And loc.Y = 0 Then
                Dim screenSize As Rectangle = Screen.FromPoint(System.Windows.Forms.Cursor.Position).WorkingArea
                Dim heightMargin As Integer = CInt((screenSize.Height - frm.Height) / 2)
                Dim widthMargin As Integer = CInt((screenSize.Width - frm.Width) / 2)
                If widthMargin < 0 Then
                    widthMargin = 0
                End If
                If heightMargin < 0 Then
                    heightMargin = 0
                End If
                frm.DesktopLocation = New Point(widthMargin, heightMargin)
            Else
                frm.Location = loc
            End If
        End If


    End Sub 'GetFormLayoutInfo 

	''' <summary>
	''' Sums the areas where the window overlaps each screen's working area. For example, an 800x600
	''' window with 300 px across and full height visible gives 180000 against the 144000 needed, so
	''' it returns True.
	''' </summary>
	Public Function IsOnScreen(ByVal frmLocation As Point, ByVal frmSize As Size) As Boolean
		Dim percentageNeedToBeOnScreen As Double = 0.3
		Dim totalArea As Double = 0.0
		Dim frmRect As New Rectangle(frmLocation, frmSize)

		For Each s As Screen In System.Windows.Forms.Screen.AllScreens

			Dim r2 As Rectangle = Rectangle.Intersect(frmRect, s.WorkingArea)

			' Intersect yields an empty rectangle when there is no overlap, and those screens add
			' nothing.
			If r2.Width <> 0 And r2.Height <> 0 Then
				totalArea += r2.Width * r2.Height
			End If
		Next

		Return totalArea >= (frmRect.Width * frmRect.Height) * percentageNeedToBeOnScreen

	End Function 'IsOnScreen 
	''' <summary>
	''' A missing attribute comes back as an empty string, so both a missing and an empty attribute
	''' return def.
	''' </summary>
	Private Function GetAttribute(ByRef node As XmlElement, ByVal attribute As String, ByVal def As String) As String
		Dim str As String
		Try
			str = node.GetAttribute(attribute)
		Catch ex As Exception
			str = def
		End Try

		If String.IsNullOrEmpty(str) Then
			str = def
		End If

		Return str
	End Function 'GetAttribute 

	Private Function GetIntAttribute(ByRef node As XmlElement, ByVal attribute As String, ByVal def As Integer) As Integer
		Dim val As Integer
		Try
			' CInt throws on the empty string returned for a missing attribute, so a missing or
			' non-numeric value returns def. A value such as "12.6" rounds to 13.
			val = CInt(node.GetAttribute(attribute))
		Catch ex As Exception
			val = def
		End Try

		Return val
    End Function 'GetIntAttribute 

#End Region 'Methods

End Class
