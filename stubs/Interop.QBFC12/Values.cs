// Stand-in for the QBFC 12 COM interop: the value, list and message-set shapes that 006 reads and
// fills. Interfaces only: QuickBooks Desktop, which answers them, is not had here.
namespace Interop.QBFC12
{
    /// <summary>One field of a request or a response.</summary>
    public interface IQBValue<T>
    {
        T GetValue();
        void SetValue(T value);
        bool IsEmpty();
    }

    /// <summary>A field that holds one member of a QuickBooks enumeration.</summary>
    public interface IQBEnumValue<T> : IQBValue<T>
    {
        string GetAsString();
    }

    /// <summary>A list in a response.</summary>
    public interface IQBRetList<T>
    {
        int Count { get; }
        T GetAt(int index);
    }

    /// <summary>A list in a request that lines are appended to.</summary>
    public interface IQBAddList<T>
    {
        T Append();
    }

    public enum ENRqOnError { roeContinue }

    /// <summary>A list of values in a request, such as the names to query or the fields to return.</summary>
    public interface IQBValueList<T>
    {
        void Add(T value);
    }

    public interface IMsgSetRqAttributes
    {
        ENRqOnError OnError { get; set; }
    }

    public interface IRequestList
    {
        int Count { get; }
    }

    public interface IResponse
    {
        string iteratorID { get; }
        int iteratorRemainingCount { get; }
        int StatusCode { get; }
        string StatusSeverity { get; }
        string StatusMessage { get; }
        object Detail { get; }
    }

    public interface IResponseList : IQBRetList<IResponse>
    {
    }

    public interface IMsgSetResponse
    {
        IResponseList ResponseList { get; }
    }
}
