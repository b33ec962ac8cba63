Public Module Extensions

    ''' <summary>
    ''' Maps CLR types to SqlDbType values. Each SqlDbType occurs only once, so the reverse lookup
    ''' in ToMISqlParameter finds a single type: SqlDbType.Int gives System.Int32, and
    ''' SqlDbType.Structured gives System.Object.
    ''' </summary>
    Public ReadOnly TypeMap As Dictionary(Of Type, SqlDbType) =
            New Dictionary(Of Type, SqlDbType)() From {
                {GetType(Byte()), SqlDbType.VarBinary},
                {GetType(Boolean), SqlDbType.Bit},
                {GetType(Byte), SqlDbType.TinyInt},
                {GetType(DateTime), SqlDbType.DateTime2},
                {GetType(DateTimeOffset), SqlDbType.DateTimeOffset},
                {GetType(Decimal), SqlDbType.Decimal},
                {GetType(Double), SqlDbType.Float},
                {GetType(Guid), SqlDbType.UniqueIdentifier},
                {GetType(Int16), SqlDbType.SmallInt},
                {GetType(Int32), SqlDbType.Int},
                {GetType(Int64), SqlDbType.BigInt},
                {GetType(String), SqlDbType.NVarChar},
                {GetType(Char), SqlDbType.Char},
                {GetType(TimeSpan), SqlDbType.Time},
                {GetType(Object), SqlDbType.Structured}}

    ''' <summary>
    ''' Converts each element back to a SqlParameter, keeping list order. An element is either an
    ''' MISqlParameter or an XmlNode array holding its child fields; any other element type makes
    ''' DirectCast throw InvalidCastException.
    ''' </summary>
    Public Function ToSqlParameterArray(arrayListOfMISqlParameters As ArrayList) As SqlClient.SqlParameter()
        If arrayListOfMISqlParameters Is Nothing Then Return Nothing
        ' The upper bound is Count - 1, so an empty list gives a zero-length array, and a list of
        ' three gives indices 0 to 2.
        Dim sqlArr(arrayListOfMISqlParameters.Count - 1) As SqlClient.SqlParameter
        For i = 0 To arrayListOfMISqlParameters.Count - 1
            If TypeOf arrayListOfMISqlParameters(i) Is Xml.XmlNode() Then
                sqlArr(i) = ToMISqlParameter(DirectCast(arrayListOfMISqlParameters(i), Xml.XmlNode())).ToSqlParameter()
            Else
                sqlArr(i) = DirectCast(arrayListOfMISqlParameters(i), MISqlParameter).ToSqlParameter()
            End If
        Next
        Return sqlArr
    End Function

    ' some special handling is necessary for table value parameters
    Private Function ToMISqlParameter(sqlParam As SqlClient.SqlParameter) As MISqlParameter
        ' ParameterTypeName is the full name of the type whose TypeMap entry matches the
        ' SqlDbType, for example "System.String" for NVarChar.
        Dim miParam As New MISqlParameter With {
                .ParameterName = sqlParam.ParameterName,
                .TableValueParameterTypeName = sqlParam.TypeName,
                .ParameterTypeName = (From kvp As KeyValuePair(Of Type, SqlDbType) In TypeMap Where kvp.Value = sqlParam.SqlDbType).FirstOrDefault.Key.ToString(),
                .Size = sqlParam.Size,
                .Value = sqlParam.Value
            }

        ' for table value parameters, just serialize the datatable to its JSON equivalent; the value will be converted back when the stored procedure is executed
        If sqlParam.SqlDbType = SqlDbType.Structured AndAlso TypeOf (sqlParam.Value) Is DataTable Then
            ' Only a DataTable value becomes a JSON string of its rows. Other Structured values,
            ' and all non-Structured values, keep the original Value.
            miParam.Value = Newtonsoft.Json.JsonConvert.SerializeObject(sqlParam.Value)
        End If
        Return miParam
    End Function

    ''' <summary>
    ''' Rebuilds a parameter from child nodes found by element name. A missing node leaves that
    ''' property Nothing through the null-conditional, and every value, Value included, arrives as
    ''' the node's text.
    ''' </summary>
    Private Function ToMISqlParameter(xmlNodes() As Xml.XmlNode) As MISqlParameter
        Return New MISqlParameter With {
                        .ParameterName = (xmlNodes.FirstOrDefault(Function(node) node.Name = "ParameterName"))?.InnerText,
                        .TableValueParameterTypeName = (xmlNodes.FirstOrDefault(Function(node) node.Name = "TableValueParameterTypeName"))?.InnerText,
                        .ParameterTypeName = (xmlNodes.FirstOrDefault(Function(node) node.Name = "ParameterTypeName"))?.InnerText,
                        .Size = (xmlNodes.FirstOrDefault(Function(node) node.Name = "Size"))?.InnerText,
                        .Value = (xmlNodes.FirstOrDefault(Function(node) node.Name = "Value"))?.InnerText
            }
    End Function

    ''' <summary>
    ''' Returns Nothing for a Nothing array; otherwise it returns one MISqlParameter per
    ''' SqlParameter, in the same order, as the list that ToSqlParameterArray accepts.
    ''' </summary>
    Public Function ToMISqlParameterArrayList(sqlParams() As SqlClient.SqlParameter) As ArrayList
        If sqlParams Is Nothing Then Return Nothing
        Dim arrayListOfMISqlParams As New ArrayList
        For Each sqlParam In sqlParams
            arrayListOfMISqlParams.Add(ToMISqlParameter(sqlParam))
        Next
        Return arrayListOfMISqlParams
    End Function

End Module
