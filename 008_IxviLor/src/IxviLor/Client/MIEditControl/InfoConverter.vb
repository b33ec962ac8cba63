Namespace IxviLor.Client.MIEditControl
''' <summary>
''' Turns a ClassInfoFinder into one line of text and back. The line has five parts split by the
''' culture's list separator: finder table, display fields, return fields, search fields and order
''' fields. Each field list inside a part is comma-joined.
''' </summary>
Friend Class InfoFinderConverter

    Inherits ComponentModel.ExpandableObjectConverter
    Public Overrides Function CanConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function
    Public Overrides Function ConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object

        ' Null or empty input shows a message box and returns Nothing instead of throwing.
        If value Is Nothing Then
            MessageBox.Show("ConvertFrom: ClassInfo Value is nothing")
            Return Nothing
        End If
        If TypeOf value Is String Then
            Dim s As String = CStr(value)
            If s.Length = 0 Then
                MessageBox.Show("ConvertFrom: String.Length = 0 ")
                Return Nothing
            End If

            Dim strArr() As String = s.Split(culture.TextInfo.ListSeparator)
            ' Exactly five parts are required; a table or field name containing the list separator
            ' changes the count and raises this exception.
            If strArr.Length <> 5 Then
                Throw New Exception("ConvertFrom: Invalid ClassInfo object")
            Else
                Dim finder As New ClassInfoFinder
                Dim strArr2() As String
                finder.FinderDataTable = strArr(0)
                ' An empty part becomes a Nothing array rather than an array holding one empty
                ' string, matching ConvertTo, which writes "" for Nothing. As a result, an empty
                ' array round-trips to Nothing.
                If strArr(1) <> "" Then
                    strArr2 = strArr(1).Split(","c)
                    ReDim finder.DisplayFields(strArr2.Length - 1)
                    finder.DisplayFields = strArr2
                Else
                    finder.DisplayFields = Nothing
                End If
                If strArr(2) <> "" Then
                    strArr2 = strArr(2).Split(","c)
                    ReDim finder.ReturnFields(strArr2.Length - 1)
                    finder.ReturnFields = strArr2
                Else
                    finder.ReturnFields = Nothing
                End If
                If strArr(3) <> "" Then
                    strArr2 = strArr(3).Split(","c)
                    ReDim finder.SearchFields(strArr2.Length - 1)
                    finder.SearchFields = strArr2
                Else
                    finder.SearchFields = Nothing
                End If
                If strArr(4) <> "" Then
                    strArr2 = strArr(4).Split(","c)
                    ReDim finder.OrderFields(strArr2.Length - 1)
                    finder.OrderFields = strArr2
                Else
                    finder.OrderFields = Nothing
                End If
                Return finder
            End If
        Else
            Return MyBase.ConvertFrom(context, culture, value)
        End If
    End Function
    ''' <summary>
    ''' The four comma lists are built before the destination type is checked, so even non-string
    ''' conversions require a ClassInfoFinder.
    ''' </summary>
    Public Overrides Function ConvertTo(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destinationType As Type) As Object
        Dim strArr(4) As String
        If value Is Nothing Then
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
        ' An exact type comparison is used, so subclasses of ClassInfoFinder are also rejected.
        If value.GetType IsNot GetType(ClassInfoFinder) Then
            Throw New Exception("Invalid ControlInfo Object")
        Else
            Dim infoFinder As ClassInfoFinder = DirectCast(value, ClassInfoFinder)
            Dim i As Integer
            Dim str1 As String = ""
            If infoFinder.DisplayFields IsNot Nothing Then
                For i = 0 To infoFinder.DisplayFields.Length - 1
                    str1 = str1 + infoFinder.DisplayFields(i) + ","
                Next
                ' TrimEnd strips every trailing comma, so DisplayFields {"A", ""} gives "A,," and
                ' then just "A", losing the empty trailing name.
                str1 = str1.TrimEnd(","c)
            End If

            Dim str2 As String = ""
            If infoFinder.ReturnFields IsNot Nothing Then
                For i = 0 To infoFinder.ReturnFields.Length - 1
                    str2 = str2 + infoFinder.ReturnFields(i) + ","
                Next
                str2 = str2.TrimEnd(","c)
            End If

            Dim str3 As String = ""
            If infoFinder.SearchFields IsNot Nothing Then
                For i = 0 To infoFinder.SearchFields.Length - 1
                    str3 = str3 + infoFinder.SearchFields(i) + ","
                Next
                str3 = str3.TrimEnd(","c)
            End If

            Dim str4 As String = ""
            If infoFinder.OrderFields IsNot Nothing Then
                For i = 0 To infoFinder.OrderFields.Length - 1
                    str4 = str4 + infoFinder.OrderFields(i) + ","
                Next
                str4 = str4.TrimEnd(","c)
            End If

            If destinationType Is GetType(String) Then
                If value Is Nothing Then
                    Return ""
                End If
                strArr(0) = infoFinder.FinderDataTable
                strArr(1) = str1
                strArr(2) = str2
                strArr(3) = str3
                strArr(4) = str4
                ' With separator ";", a finder with table "Cust", DisplayFields {"Id", "Name"} and
                ' other lists Nothing gives "Cust;Id,Name;;;". ConvertFrom splits that back into
                ' five parts.
                Return String.Join(culture.TextInfo.ListSeparator, strArr)
            End If
            ' Destination types other than String go to ExpandableObjectConverter.
            Return MyBase.ConvertTo(context, culture, value, destinationType)
        End If
    End Function
End Class
''' <summary>
''' Turns a ClassInfo into ten list-separator-delimited parts and back, in the fixed order: control
''' type, source, table, field, label length, three flags, ChildW and ChildH.
''' </summary>
Friend Class InfoConverter
    Inherits ComponentModel.ExpandableObjectConverter

    Public Overrides Function CanConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal sourceType As Type) As Boolean
        If sourceType Is GetType(String) Then
            Return True
        End If
        Return MyBase.CanConvertFrom(context, sourceType)
    End Function

    Public Overrides Function ConvertTo(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object, ByVal destType As Type) As Object
        Dim arr(9) As String
        ' An exact type check, made before the destination type is considered, so any other object
        ' throws.
        If value IsNot Nothing AndAlso value.GetType IsNot GetType(ClassInfo) Then
            Throw New Exception("Invalid ControlInfo Object")
        End If
        If destType Is GetType(String) Then
            If value Is Nothing Then
                Return ""
            End If
            With DirectCast(value, ClassInfo)
                ' The enum is stored as its integer value so ConvertFrom can read it back with
                ' CInt.
                arr(0) = CStr(CInt(.controlType))
                arr(1) = .DataSource
                arr(2) = .TableName
                arr(3) = .FieldName
                arr(4) = .LabelLength.ToString
                ' Boolean.ToString writes "True" or "False", which CType to Boolean parses back.
                arr(5) = .ShowFinder.ToString
                arr(6) = .ShowNav.ToString
                arr(7) = .ShowNew.ToString
                arr(8) = .ChildW.ToString
                arr(9) = .ChildH.ToString
            End With
            ' With separator ";", an example gives
            ' "1;src;Orders;Qty;100;True;False;False;200;150", which splits back into exactly ten
            ' parts.
            Return String.Join(culture.TextInfo.ListSeparator, arr)
        End If
        Return MyBase.ConvertTo(context, culture, value, destType)
    End Function
    Public Overrides Function ConvertFrom(ByVal context As ComponentModel.ITypeDescriptorContext, ByVal culture As Globalization.CultureInfo, ByVal value As Object) As Object
        If value Is Nothing Then
            MessageBox.Show("ConvertFrom: Value is nothing")
            Return Nothing
        End If
        If value.GetType Is GetType(String) Then
            Dim s As String = CStr(value)
            If s.Length = 0 Then
                MessageBox.Show("ConvertFrom: String.Length = 0 ")
                Return Nothing
            End If

            Dim arr() As String = s.Split(culture.TextInfo.ListSeparator)
            ' A name containing the separator adds parts and fails this count check.
            If arr.Length <> 10 Then
                Throw New Exception("ConvertFrom: Invalid ClassInfo object")
            Else
                ' All ten fields below are assigned from the text whatever the constructor
                ' arguments set.
                Dim info As New ClassInfo(20, 20)
                ' CInt and Convert.ToInt32 throw on non-numeric parts, and CType throws on flags
                ' other than Boolean text, so a damaged string fails the whole conversion.
                info.controlType = CInt(arr(0))
                info.DataSource = arr(1)
                info.TableName = arr(2)
                info.FieldName = arr(3)
                info.LabelLength = Convert.ToInt32(arr(4))
                info.ShowFinder = CType(arr(5), Boolean)
                info.ShowNav = CType(arr(6), Boolean)
                info.ShowNew = CType(arr(7), Boolean)
                info.ChildW = Convert.ToInt32(arr(8))
                info.ChildH = Convert.ToInt32(arr(9))
                Return info

            End If

        Else
            ' Non-string values go to ExpandableObjectConverter.
            Return MyBase.ConvertFrom(context, culture, value)
        End If
    End Function

End Class
End Namespace
