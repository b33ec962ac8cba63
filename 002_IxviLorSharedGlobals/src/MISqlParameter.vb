Imports System.Xml.Serialization
Imports Newtonsoft.Json
Imports System.Data.SqlClient

''' <summary>
''' Only auto-implemented properties hold state, and ToSqlParameter builds a new SqlParameter from
''' them on each call.
''' </summary>
<Serializable()> _
Public Class MISqlParameter

#Region "  Properties "

#Region "    Name "
    Public Property ParameterName() As String
#End Region
#Region "    TableValue Parameter TypeName "
    Public Property TableValueParameterTypeName() As String
#End Region
#Region "    SqlDbType "
    ''' <summary>
    ''' A type name resolved by Type.GetType and looked up through TypeMap to set SqlDbType; when it
    ''' is Nothing, SqlClient infers the type from Value.
    ''' </summary>
    Public Property ParameterTypeName() As String
#End Region
#Region "    Size "
    Public Property Size() As Integer
#End Region
#Region "    Value "
    Public Property Value() As Object
#End Region
#End Region

    ''' <summary>Convert instance to comparable SqlParameter.</summary>
    ''' <returns><see cref="SqlParameter"/> instance.</returns>
    Public Function ToSqlParameter() As SqlParameter
        '1. Create Empty instance.
        Dim param As New SqlParameter() With {
            .ParameterName = Me.ParameterName,
            .TypeName = Me.TableValueParameterTypeName,
            .Size = Me.Size,
            .Value = Me.Value
        }

        '2. Set SqlDbType ASAP, in case we need to do TableValue parameter shenanigans below.
        If Me.ParameterTypeName IsNot Nothing Then
            ' Setting SqlDbType after Value overrides the type inferred from Value, and it must
            ' happen before the Structured check below.
            param.SqlDbType = TypeMap(System.Type.GetType(Me.ParameterTypeName))
        End If

        '3. Convert JSON to TableValueParameter, if needed.
        If param.SqlDbType = SqlDbType.Structured AndAlso TypeOf param.Value Is String Then
            ' A table-valued parameter given as a JSON string is turned into a DataTable by
            ' Newtonsoft; for example, [{"Id":1},{"Id":2}] becomes one Id column with two rows,
            ' sent as the table type named by TypeName.
            param.Value = JsonConvert.DeserializeObject(CType(param.Value, String), GetType(DataTable))
        End If
        Return param
    End Function

End Class
