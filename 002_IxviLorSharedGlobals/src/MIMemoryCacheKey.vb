Imports System.Data
Imports System.Text
Imports System.Text.RegularExpressions

''' <summary>
''' Builds the whole key string once in the constructor and stores it in Value; GetTokenValue later
''' reads single tokens back out of such a string.
''' </summary>
Public Class MIMemoryCacheKey

#Region " Public Properties "

  ''' <summary>
  ''' Holds a concatenation of tagged tokens such as
  ''' "&lt;Database&gt;Org1&lt;/Database&gt;&lt;Function&gt;Load&lt;/Function&gt;"; a token whose
  ''' value was Nothing is left out entirely, while an empty string still adds its tags.
  ''' </summary>
  Public Property Value As String

#End Region


#Region " Private Methods "

  ''' <summary>
  ''' The member names become the tag names, because String.Format writes an enum as its name, so
  ''' renaming a member changes every key built afterwards.
  ''' </summary>
  Friend Enum TokenType
    Database = 0
    UserID = 1
    [Function] = 2
    Command = 3
    CommandType = 4
    [Table] = 5
    CommandParameters = 6
    OtherDetails = 7
  End Enum

  ''' <summary>
  ''' Returns String.Empty for a Nothing value, so that token simply disappears from the key;
  ''' GetToken(TokenType.Function, "Load") gives "&lt;Function&gt;Load&lt;/Function&gt;", and with
  ''' asArray the value is wrapped as "[...]".
  ''' </summary>
  Friend Shared Function GetToken(tokenType As TokenType, tokenValue As String, Optional asArray As Boolean = False) As String
    If tokenValue Is Nothing Then
      Return String.Empty
    Else
      If asArray Then
        Return String.Format("<{0}>[{1}]</{2}>", tokenType, tokenValue, tokenType)
      Else
        Return String.Format("<{0}>{1}</{2}>", tokenType, tokenValue, tokenType)
      End If

    End If
  End Function

  ''' <summary>
  ''' Returns Nothing for a Nothing key and String.Empty when the tag is absent; the greedy ".*"
  ''' does not cross line breaks, so a value containing a line break is not found.
  ''' </summary>
  Friend Shared Function GetTokenValue(tokenType As TokenType, key As String, Optional includeTokenTags As Boolean = False) As String
    'Exit if there is no key.
    If key Is Nothing Then Return Nothing

    'Regex to extract a Token Value based on the TokenType 
    Dim regexSearch As String = String.Format("\<{0}\>(?<tokenValue>.*)\<\/{1}\>", tokenType, tokenType)
    Dim match As Match = Regex.Match(key, regexSearch)
    If match.Success Then
      ' With includeTokenTags the open and close tags are returned too, and a CommandParameters
      ' value always keeps its square brackets.
      Return If(includeTokenTags, match.Value, match.Groups.Item("tokenValue").Value)
    End If

    'Token not found
    Return String.Empty
  End Function

  ''' <summary>
  ''' Writes a parameter value for the key; byte arrays and tables are written by their contents.
  ''' </summary>
  Private Shared Function FormatParameterValue(value As Object) As String
    Dim bytes As Byte() = TryCast(value, Byte())
    If bytes IsNot Nothing Then Return Convert.ToBase64String(bytes)
    Dim table As DataTable = TryCast(value, DataTable)
    If table IsNot Nothing Then
      Return String.Join(";", table.Rows.Cast(Of DataRow)().Where(Function(row) row.RowState <> DataRowState.Deleted).Select(Function(row) String.Join("|", row.ItemArray.Select(AddressOf FormatParameterValue))))
    End If
    Return $"{value}"
  End Function

#End Region


#Region " Public Methods "

  ''' <summary>
  ''' Creates a unique cache key. Unique by database, user and function.
  ''' SQL command support also has CommandType and CommandParamaters.
  ''' </summary>
  Public Sub New(functionName As String,
                 Optional commandText As String = Nothing,
                 Optional commandType As CommandType = CommandType.Text,
                 Optional tableName As String = Nothing,
                 Optional commandParameters As IEnumerable(Of IDbDataParameter) = Nothing,
                 Optional currentDatabase As String = Nothing,
                 Optional currentUserId As String = Nothing,
                 Optional otherDetails As String = Nothing)

    'Compile the key based on all tokens provided
    Dim actions As New StringBuilder

    'Get currentSession database and userId
    Dim currentSession As IxviLor.Globals.MISession = Globals.MISession.getCurrentSession()
    ' The session values are used only when the argument is Nothing; an empty string is kept, and
    ' without a session the token stays Nothing and is omitted.
    If currentDatabase Is Nothing Then currentDatabase = currentSession?.sOrgId
    If currentUserId Is Nothing Then currentUserId = currentSession?.sUserId

    'Add tokens that apply to every command
    actions.Append(GetToken(TokenType.Database, currentDatabase))
    ' Tokens are appended in a fixed order, so equal inputs always give identical keys.
    actions.Append(GetToken(TokenType.UserID, currentUserId))
    actions.Append(GetToken(TokenType.Function, functionName))
    actions.Append(GetToken(TokenType.Command, commandText))
    actions.Append(GetToken(TokenType.Table, tableName))
    actions.Append(GetToken(TokenType.OtherDetails, otherDetails))

    'Add sql command tokens
    If commandText IsNot Nothing Then
      ' CommandType and CommandParameters are added only for SQL commands, after OtherDetails.
      actions.Append(GetToken(TokenType.CommandType, commandType))
      Dim params As String = ""
      If commandParameters IsNot Nothing Then
        ' Two parameters @id=5 and @name=x give "@id=5,@name=x"; no parameters still emit "[]".
        params = String.Join(",", commandParameters.Select(Function(param) $"{param.ParameterName}={FormatParameterValue(param.Value)}"))
      End If
      actions.Append(GetToken(TokenType.CommandParameters, params, asArray:=True))
    End If

    'Set the cache key value
    Me.Value = actions.ToString
  End Sub

#End Region

End Class
