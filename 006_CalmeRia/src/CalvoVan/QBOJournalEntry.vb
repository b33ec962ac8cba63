Imports System.CodeDom.Compiler
Imports System.Runtime.Serialization

Namespace CalvoVan
    ''' <summary>
    ''' Declares a journal entry contract that adds no members, so it carries only what the
    ''' inherited transaction contract defines, under its own contract name.
    ''' </summary>
    <System.Serializable(), DebuggerStepThrough(), GeneratedCode("System.Runtime.Serialization", "4.0.0.0")>
    <DataContract(Name:="QBOJournalEntry", Namespace:="http://schemas.datacontract.org/2004/07/CalvoVan.Objects.IPPConversions")>
    Public Class QBOJournalEntry
        Inherits QBOTransaction

    End Class
End Namespace
