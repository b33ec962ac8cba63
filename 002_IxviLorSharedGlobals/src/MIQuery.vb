' MIQuery: the filter criteria that 008's GallaLio.MIQueryBuilder edits and the engine that turns
' them into a SQL WHERE clause or a DataSet filter expression (written from its callers).
Imports System.Collections.Generic
Imports System.Globalization
Imports System.Xml
Imports IxviLor.Globals

Partial Public Class MIQuery

    ''' <summary>A report parameter a criteria can be compared with.</summary>
    Public Class ReportParamInfo
        ''' <summary>
        ''' MIQueryEngine's constructor stores the list of these but reads none of their fields. A
        ''' ReportParam comparison takes its parameter name from the criteria's fieldValue2 instead.
        ''' </summary>
        Public paramName As String
        Public paramField As String
        Public tableName As String
        Public caption As String
        Public paramType As String
        Public isMultiChoice As Boolean
    End Class

    ''' <summary>One extra "operator field" term added to the left side of a numeric comparison.</summary>
    Public Class MathCriteria
        ''' <summary>
        ''' LeftSide reads only OperatorValue and FieldValue. The two Text members are carried
        ''' through ToXml and FromXml as attributes and play no part in the filter.
        ''' </summary>
        Public Property OperatorText As String
        Public Property OperatorValue As String
        Public Property FieldText As String
        Public Property FieldValue As String
    End Class

    ''' <summary>One row of a query: a comparison, or a marker (LOGIC, NOT, OPENPAREN, CLOSEPAREN).</summary>
    Public Class FilterCriteria
        ''' <summary>
        ''' BuildCriteria reads fieldValue, fieldValue2, fieldType, opValue, opCompareType,
        ''' testText, testValue and dateSpanValue. fieldName, the other Text fields and
        ''' displayCriteria are only carried through XML here, and queryCriteria receives the text
        ''' rendered by SetQueryFilter.
        ''' </summary>
        Public fieldName As String
        Public fieldValue As String
        Public fieldType As String
        Public fieldName2 As String
        Public fieldValue2 As String
        Public opCompareType As String
        Public opCompareTypeText As String
        Public opText As String
        Public opValue As String
        Public testText As String
        Public testValue As String
        Public dateSpanText As String
        Public dateSpanValue As String
        Public displayCriteria As String
        ''' <summary>
        ''' ConstructFilter skips rows whose queryCriteria is Nothing or empty. A marker row
        ''' therefore shows up in the filter only if its queryCriteria already holds its text.
        ''' </summary>
        Public queryCriteria As String
        ''' <summary>
        ''' The list starts empty, so a plain comparison gets no extra terms from LeftSide. FromXml
        ''' replaces the list instead of appending to it.
        ''' </summary>
        Public extraLeftSideMathCriteria As New List(Of MathCriteria)

        ''' <summary>
        ''' This array must match GetValues in order and length, because ToXml pairs the two by
        ''' index. A new field has to be added here, in GetValues and in FromXml's Select Case.
        ''' </summary>
        Private Shared ReadOnly _names As String() = {"fieldName", "fieldValue", "fieldType", "fieldName2", "fieldValue2", "opCompareType", "opCompareTypeText", "opText", "opValue", "testText", "testValue", "dateSpanText", "dateSpanValue", "displayCriteria", "queryCriteria"}

        Private Function GetValues() As String()
            Return {fieldName, fieldValue, fieldType, fieldName2, fieldValue2, opCompareType, opCompareTypeText, opText, opValue, testText, testValue, dateSpanText, dateSpanValue, displayCriteria, queryCriteria}
        End Function

        ''' <summary>
        ''' Each non-Nothing field gets its own element; an empty string still writes an empty
        ''' element. Each extra math term becomes a mathCriteria element with four attributes.
        ''' </summary>
        Public Sub ToXml(ByVal doc As XmlDocument, ByVal parent As XmlElement)
            Dim part As XmlElement = doc.CreateElement("filterPart")
            Dim values As String() = GetValues()
            For i As Integer = 0 To _names.Length - 1
                If values(i) IsNot Nothing Then
                    Dim e As XmlElement = doc.CreateElement(_names(i))
                    e.InnerText = values(i)
                    part.AppendChild(e)
                End If
            Next
            For Each m As MathCriteria In extraLeftSideMathCriteria
                Dim e As XmlElement = doc.CreateElement("mathCriteria")
                e.SetAttribute("operatorText", m.OperatorText)
                e.SetAttribute("operatorValue", m.OperatorValue)
                e.SetAttribute("fieldText", m.FieldText)
                e.SetAttribute("fieldValue", m.FieldValue)
                part.AppendChild(e)
            Next
            parent.AppendChild(part)
        End Sub

        ''' <summary>
        ''' Children are matched by name, so their order does not matter and unknown names are
        ''' ignored. A field with no element keeps the value the object already had, so reading into
        ''' a used object can leave stale values.
        ''' </summary>
        Public Sub FromXml(ByVal node As XmlNode)
            extraLeftSideMathCriteria = New List(Of MathCriteria)
            For Each child As XmlNode In node.ChildNodes
                Select Case child.Name
                    Case "fieldName" : fieldName = child.InnerText
                    Case "fieldValue" : fieldValue = child.InnerText
                    Case "fieldType" : fieldType = child.InnerText
                    Case "fieldName2" : fieldName2 = child.InnerText
                    Case "fieldValue2" : fieldValue2 = child.InnerText
                    Case "opCompareType" : opCompareType = child.InnerText
                    Case "opCompareTypeText" : opCompareTypeText = child.InnerText
                    Case "opText" : opText = child.InnerText
                    Case "opValue" : opValue = child.InnerText
                    Case "testText" : testText = child.InnerText
                    Case "testValue" : testValue = child.InnerText
                    Case "dateSpanText" : dateSpanText = child.InnerText
                    Case "dateSpanValue" : dateSpanValue = child.InnerText
                    Case "displayCriteria" : displayCriteria = child.InnerText
                    Case "queryCriteria" : queryCriteria = child.InnerText
                    Case "mathCriteria"
                        Dim e As XmlElement = CType(child, XmlElement)
                        ' GetAttribute returns an empty string for a missing attribute, so a
                        ' partial mathCriteria element still yields a term.
                        extraLeftSideMathCriteria.Add(New MathCriteria With {.OperatorText = e.GetAttribute("operatorText"), .OperatorValue = e.GetAttribute("operatorValue"), .FieldText = e.GetAttribute("fieldText"), .FieldValue = e.GetAttribute("fieldValue")})
                End Select
            Next
        End Sub
    End Class

    ''' <summary>
    ''' The XML of a built-in dashboard alert (DefaultAlert1 to DefaultAlert4): its displayName and
    ''' the exportedQuery (table and filter parts) that MIQueryBuilder saves; includeChart adds a
    ''' doughnut chart grouped by the alert's group column. Nothing for any other id.
    ''' </summary>
    Public Shared Function GetDefaultAlertXML(ByVal alertId As String, ByVal includeChart As Boolean) As String
        ' id: display name, table, group column, filter part (left field, operator, compare type, right field or value)
        Dim alerts As New Dictionary(Of String, String()) From {
            {"DefaultAlert1", {"Items Below Minimum", "MIILOC", "locId", "qStk", "<", "Field", "minLvl"}},
            {"DefaultAlert2", {"Items To Reorder", "MIILOC", "locId", "qStk", "<=", "Field", "ordLvl"}},
            {"DefaultAlert3", {"Late Manufacturing Orders", "MIMOH", "locId", "endDt", "<", "RelativeDate", "0"}},
            {"DefaultAlert4", {"Open Purchase Orders", "MIPOH", "suplId", "closeDt", "IS NULL", "Value", ""}}}
        Dim alert As String() = Nothing
        ' The Nothing check is needed because TryGetValue throws ArgumentNullException on a null
        ' key. Any unknown id returns Nothing before any XML is built.
        If alertId Is Nothing OrElse Not alerts.TryGetValue(alertId, alert) Then Return Nothing
        Dim doc As New XmlDocument()
        ' The root element takes the alert id as its name, e.g. DefaultAlert2.
        Dim root As XmlElement = doc.CreateElement(alertId)
        doc.AppendChild(root)
        root.AppendChild(doc.CreateElement("displayName")).InnerText = alert(0)
        If includeChart Then
            Dim chart As XmlNode = root.AppendChild(doc.CreateElement("chart"))
            chart.AppendChild(doc.CreateElement("type")).InnerText = "doughnut"
            ' The chart groups by the third entry of the alert's array, e.g. suplId for
            ' DefaultAlert4.
            chart.AppendChild(doc.CreateElement("groupBy")).InnerText = alert(2)
        End If
        Dim query As XmlNode = root.AppendChild(doc.CreateElement("exportedQuery"))
        query.AppendChild(doc.CreateElement("SBMversion")).InnerText = "6.4"
        query.AppendChild(doc.CreateElement("tableName")).InnerText = alert(1)
        ' fieldName and fieldValue get the same string, as do opText and opValue. For
        ' DefaultAlert3 BuildCriteria later renders [endDt] < DATEADD(day, 0, CAST(GETDATE() AS
        ' date)), or compares with today's date literal when resolved immediately.
        Dim part As New FilterCriteria With {.fieldName = alert(3), .fieldValue = alert(3), .opText = alert(4), .opValue = alert(4), .opCompareType = alert(5)}
        Select Case alert(5)
            Case "Field" : part.fieldName2 = alert(6) : part.fieldValue2 = alert(6) : part.fieldType = "Numeric"
            Case "RelativeDate" : part.testValue = alert(6) : part.dateSpanValue = "Days" : part.fieldType = "Date"
            ' Only DefaultAlert4 reaches this branch, with an empty testText and IS NULL. For SQL
            ' this renders as [closeDt] IS NULL; for a DataSet expression it becomes
            ' ISNULL([closeDt], '') = ''.
            Case Else : part.testText = alert(6) : part.fieldType = "String"
        End Select
        ' queryCriteria stays Nothing, so no queryCriteria element is written. The part must go
        ' through SetQueryFilter before ConstructFilter will include it.
        part.ToXml(doc, CType(query.AppendChild(doc.CreateElement("filterParts")), XmlElement))
        Return doc.OuterXml
    End Function

    ''' <summary>
    ''' Holds the criteria list of one table and builds the filter text from it. SetQueryFilter
    ''' renders one comparison into its queryCriteria; ConstructFilter joins all rows in order.
    ''' </summary>
    Public Class MIQueryEngine
        ''' <summary>
        ''' BuildCriteria writes this bare word when the current user is not resolved at build time.
        ''' ReplacePlaceHolders later swaps every occurrence for the quoted user id.
        ''' </summary>
        Private Const CurrentUserPlaceHolder As String = "CURRENTUSER"

        ''' <summary>
        ''' Holds FilterCriteria rows in filter order. ConstructFilter casts each item, so an
        ''' element of any other type throws InvalidCastException there.
        ''' </summary>
        Private _criteriaList As New ArrayList
        Private _reportParams As List(Of ReportParamInfo)
        ''' <summary>
        ''' Used by ReplacePlaceHolders, and as the fallback user when a CurrentUser comparison is
        ''' resolved while there is no MISession.
        ''' </summary>
        Private _userId As String

        Public Property TableName As String
        ''' <summary>
        ''' When True, RelativeDate and CurrentUser comparisons are resolved now into literals.
        ''' Otherwise they render as DATEADD over GETDATE() and as the placeholder.
        ''' </summary>
        Public calculateImmediate As Boolean
        ''' <summary>
        ''' When True, BuildCriteria writes a DataSet filter expression instead of SQL. Dates go in
        ''' #, LIKE patterns escape * instead of _, null tests use ISNULL, and relative dates are
        ''' always computed now.
        ''' </summary>
        Public forDSExpression As Boolean

        ''' <summary>Raised when a criteria's value cannot be turned into a filter.</summary>
        Public Event InvalidQuery()

        ''' <summary>
        ''' TableName and the user id stay Nothing, so ConvertFieldToSQL without an alias qualifies
        ''' columns with [].
        ''' </summary>
        Public Sub New()
        End Sub

        Public Sub New(ByVal table As String, ByVal reportParams As List(Of ReportParamInfo), Optional ByVal userId As String = Nothing)
            TableName = table
            _reportParams = reportParams
            _userId = userId
        End Sub

        ''' <summary>
        ''' Returns the live list rather than a copy, so the caller's edits change what
        ''' ConstructFilter joins.
        ''' </summary>
        Public Function GetCriteriaList() As ArrayList
            Return _criteriaList
        End Function

        Public Sub SetCriteriaList(ByVal list As ArrayList)
            ' The given list itself is kept, not a copy; Nothing becomes a new empty list.
            _criteriaList = If(list, New ArrayList)
        End Sub

        Public Sub SetCriteriaList(ByVal list As List(Of FilterCriteria))
            ' The rows are copied into a new ArrayList, so later adds or removes on the caller's
            ' list are not seen, though the FilterCriteria objects are shared. A Nothing list
            ' throws ArgumentNullException.
            _criteriaList = New ArrayList(list)
        End Sub

        ''' <summary>Renders the criteria's queryCriteria; False (and InvalidQuery) when its value does not fit its type.</summary>
        Public Function SetQueryFilter(ByVal criteria As FilterCriteria) As Boolean
            ' Only FormatException and InvalidCastException from Double.Parse, Date.Parse or CInt
            ' become False. On failure queryCriteria keeps its previous value, and any other
            ' exception propagates.
            Try
                criteria.queryCriteria = BuildCriteria(criteria)
                Return True
            Catch ex As FormatException
                RaiseEvent InvalidQuery()
                Return False
            Catch ex As InvalidCastException
                RaiseEvent InvalidQuery()
                Return False
            End Try
        End Function

        Public Function ConstructFilter() As String
            Dim parts As New List(Of String)
            For Each c As FilterCriteria In _criteriaList
                If Not String.IsNullOrEmpty(c.queryCriteria) Then parts.Add(c.queryCriteria)
            Next
            ' Rows rendered as [qStk] < [minLvl], AND and [locId] = 'MAIN' give [qStk] < [minLvl]
            ' AND [locId] = 'MAIN'. An empty list gives an empty string.
            Return String.Join(" ", parts)
        End Function

        ''' <summary>Puts the user id given to the constructor in place of the current-user placeholder.</summary>
        Public Function ReplacePlaceHolders(ByVal filter As String) As String
            If filter Is Nothing Then Return Nothing
            ' Quote doubles embedded quotes, so ab'c becomes 'ab''c'. A missing user id gives ''.
            Return filter.Replace(CurrentUserPlaceHolder, Quote(If(_userId, "")))
        End Function

        ''' <summary>
        ''' The SQL name of a column of this engine's table: "[table].[col]", under tableAlias when
        ''' one is given; a related column "keys@REL>col" is named in its own table, "[REL].[col]".
        ''' </summary>
        Public Function ConvertFieldToSQL(ByVal fieldName As String, ByVal tableAlias As String) As String
            ' For locId@MIILOC>descr, @ is at index 5 and > at 12, so the result is
            ' [MIILOC].[descr]. The related form applies only when > comes after @.
            Dim gt As Integer = fieldName.IndexOf(">"c), at As Integer = fieldName.IndexOf("@"c)
            If at >= 0 AndAlso gt > at Then Return Field(fieldName.Substring(at + 1, gt - at - 1)) & "." & Field(fieldName.Substring(gt + 1))
            ' Only a Nothing alias falls back to TableName; an empty alias gives [].
            Return Field(If(tableAlias, TableName)) & "." & Field(fieldName)
        End Function

        Private Shared Function Field(ByVal name As String) As String
            Return "[" & name & "]"
        End Function

        ''' <summary>
        ''' Embedded single quotes are doubled. text must not be Nothing.
        ''' </summary>
        Private Shared Function Quote(ByVal text As String) As String
            Return "'" & text.Replace("'", "''") & "'"
        End Function

        ''' <summary>
        ''' The invariant culture is used and the time part is dropped: month/day/year between # for
        ''' DataSet expressions, year-month-day in quotes for SQL.
        ''' </summary>
        Private Function DateLiteral(ByVal d As Date) As String
            If forDSExpression Then Return "#" & d.ToString("MM/dd/yyyy", CultureInfo.InvariantCulture) & "#"
            Return "'" & d.ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'"
        End Function

        ''' <summary>
        ''' Columns are bracketed with no table prefix, unlike ConvertFieldToSQL. For example, qStk
        ''' with a term + qOrd gives [qStk] + [qOrd].
        ''' </summary>
        Private Shared Function LeftSide(ByVal c As FilterCriteria) As String
            Dim s As String = Field(c.fieldValue)
            If c.extraLeftSideMathCriteria IsNot Nothing Then
                For Each m As MathCriteria In c.extraLeftSideMathCriteria
                    s &= " " & m.OperatorValue & " " & Field(m.FieldValue)
                Next
            End If
            Return s
        End Function

        ''' <summary>
        ''' The rendering is chosen by opCompareType, then by fieldType for Value comparisons.
        ''' opValue is inserted as given.
        ''' </summary>
        Private Function BuildCriteria(ByVal c As FilterCriteria) As String
            Dim op As String = c.opValue
            Select Case c.opCompareType
                Case "Value"
                    Select Case c.fieldType
                        Case "String"
                            Dim f As String = Field(c.fieldValue)
                            ' [ is escaped before % so the brackets added for % are not escaped
                            ' again. The SQL pattern for " 50%_off " becomes 50[%][_]off.
                            Dim pat As String = c.testText.Trim().Replace("'", "''").Replace("[", "[[]").Replace("%", "[%]")
                            ' _ is a single-character wildcard in SQL LIKE, and * is a wildcard in
                            ' DataSet expressions, so each mode escapes its own.
                            pat = If(forDSExpression, pat.Replace("*", "[*]"), pat.Replace("_", "[_]"))
                            Select Case op
                                Case "Contains" : Return f & " LIKE '%" & pat & "%'"
                                Case "DoesNotContain" : Return "NOT " & f & " LIKE '%" & pat & "%'"
                                Case "StartsWith" : Return f & " LIKE '" & pat & "%'"
                                Case "IS NULL", "IS NOT NULL"
                                    ' In DataSet expressions an empty string counts as null, so IS
                                    ' NULL matches both.
                                    If forDSExpression Then Return If(op = "IS NULL", "", "NOT ") & "ISNULL(" & f & ", '') = ''"
                                    Return f & " " & op
                                ' Other operators compare against the untrimmed testText rather
                                ' than the escaped pattern.
                                Case Else : Return f & " " & op & " " & Quote(c.testText)
                            End Select
                        Case "Numeric"
                            ' testText is parsed in the current culture but written in the
                            ' invariant one. Under a comma-decimal culture, 1,5 is written as 1.5.
                            Return LeftSide(c) & " " & op & " " & Double.Parse(c.testText).ToString(CultureInfo.InvariantCulture)
                        Case "Boolean"
                            ' Text that CInt cannot convert raises InvalidCastException, which
                            ' SetQueryFilter reports as an invalid query.
                            Return Field(c.fieldValue) & " " & op & " " & CInt(c.testValue).ToString(CultureInfo.InvariantCulture)
                        Case "Date", "ISODate"
                            Return Field(c.fieldValue) & " " & op & " " & DateLiteral(Date.Parse(c.testText))
                        Case Else
                            ' testValue is used whenever it is set; testText only when testValue
                            ' is Nothing.
                            Return Field(c.fieldValue) & " " & op & " " & Quote(If(c.testValue, c.testText))
                    End Select
                Case "RelativeDate"
                    ' testValue -2 with Weeks gives today minus 14 days when resolved now, or
                    ' DATEADD(week, -2, CAST(GETDATE() AS date)) otherwise. A missing or
                    ' unrecognised unit counts as days.
                    Dim n As Integer = CInt(c.testValue)
                    Dim unit As String = If(c.dateSpanValue, "Days")
                    If calculateImmediate OrElse forDSExpression Then
                        Dim d As Date = Date.Today
                        Select Case unit
                            Case "Weeks" : d = d.AddDays(7 * n)
                            Case "Months" : d = d.AddMonths(n)
                            Case "Years" : d = d.AddYears(n)
                            Case Else : d = d.AddDays(n)
                        End Select
                        Return Field(c.fieldValue) & " " & op & " " & DateLiteral(d)
                    End If
                    Dim part As String = If(unit = "Weeks", "week", If(unit = "Months", "month", If(unit = "Years", "year", "day")))
                    Return Field(c.fieldValue) & " " & op & " DATEADD(" & part & ", " & n.ToString(CultureInfo.InvariantCulture) & ", CAST(GETDATE() AS date))"
                Case "CurrentUser"
                    If calculateImmediate Then
                        ' The current session's user wins; _userId is used only when there is no
                        ' session.
                        Dim session As MISession = MISession.getCurrentSession()
                        Return Field(c.fieldValue) & " " & op & " " & Quote(If(session Is Nothing, If(_userId, ""), session.sUserId))
                    End If
                    ' The placeholder stays in DataSet expressions too unless calculateImmediate
                    ' is set.
                    Return Field(c.fieldValue) & " " & op & " " & CurrentUserPlaceHolder
                Case "ReportParam"
                    ' | in the parameter name becomes _, so fieldValue2 Sales|Region gives
                    ' @Sales_Region.
                    Return Field(c.fieldValue) & " " & op & " @" & c.fieldValue2.Replace("|", "_")
                Case Else
                    ' Field and any other compare type compare the left side, with its extra
                    ' terms, to the column in fieldValue2, e.g. [qStk] < [minLvl] for
                    ' DefaultAlert1.
                    Return LeftSide(c) & " " & op & " " & Field(c.fieldValue2)
            End Select
        End Function
    End Class

End Class
