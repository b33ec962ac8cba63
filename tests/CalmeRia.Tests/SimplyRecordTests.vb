Imports Xunit

''' <summary>006's Simply (Sage 50) record fields, which a run without Simply can show.</summary>
Public Class SimplyRecordTests

    <Fact>
    Public Sub SimplyRecordFieldKeepsADecimalWrittenToAnIntegerField()
        ' Item is Friend: the record field is reached through reflection.
        Dim itemType As Type = GetType(CalmeRia.MIAccountingInterface).Assembly.GetType("CalmeRia.SimplyData.Item", True)
        Dim record(7) As Byte
        For Each field In {New Object() {"lQty", 0, "Long", 4, ""}, New Object() {"nLine", 4, "Short", 2, ""}}
            Dim item As Object = Activator.CreateInstance(itemType, field)
            itemType.GetMethod("SetValue").Invoke(item, New Object() {record, 1234D})
            Assert.Equal(1234, CInt(itemType.GetMethod("GetValue", {GetType(Byte()).MakeByRefType()}).Invoke(item, New Object() {record})))
        Next
    End Sub

End Class
