/*
 * Wraps the outcome of an operation in a success flag and error text, optionally with a value, so
 * callers branch on Failure rather than on exceptions. Results are built through the static Ok and
 * Fail factories rather than the non-public constructors. The extension methods chain results:
 * OnSuccess runs the next step only while the chain is still successful, and OnFailure and OnBoth
 * run side effects and then pass the same result on. The Task overloads await the previous step
 * first, so steps always run in order. IsInternal sorts an IP address into loopback, one of the
 * private IPv4 ranges, or neither.
 */
using System;
using System.Threading.Tasks;

namespace IxviLor.Arm.Client
{
    /// <summary>
    /// A result from a client, including a failure message
    /// </summary>
    public class ClientResult
    {
        /// <summary>
        /// Gets a value indicating whether the operation was successful
        /// </summary>
        public bool Success { get; }

        /// <summary>
        /// Gets the error message, if the operation was not successful
        /// </summary>
        public string Error { get; }

        /// <summary>
        /// Gets a value indicating whether the result of the operation was a failure
        /// </summary>
        public bool Failure => !Success;

        /// <summary>
        /// Initializes a new instance of the <see cref="ClientResult"/> class
        /// </summary>
        /// <param name="success">Whether the operation was a success</param>
        /// <param name="error">The error message, if the operation failed</param>
        protected ClientResult(bool success, string error)
        {
            // Success is the only source of truth; Failure is derived as its negation, so the two
            // can never disagree.
            Success = success;
            Error = error;
        }

        /// <summary>
        /// Create a result that failed
        /// </summary>
        /// <param name="message">The reason the result failed</param>
        /// <returns>A failure</returns>
        public static ClientResult Fail(string message)
        {
            // Builds a plain result with no value, for operations that only report success or
            // failure.
            return new ClientResult(false, message);
        }

        /// <summary>
        /// Create a result that failed
        /// </summary>
        /// <typeparam name="T">The wrapped type</typeparam>
        /// <param name="message">The reason the result failed</param>
        /// <returns>A failure that wraps a result of type <typeparamref name="T"/></returns>
        public static ClientResult<T> Fail<T>(string message)
        {
            // A failed typed result carries default(T) as its Value, which is null for reference
            // types, so callers must check Failure before reading Value.
            return new ClientResult<T>(default, false, message);
        }

        /// <summary>
        /// Create a result that is successful
        /// </summary>
        /// <returns>A success</returns>
        public static ClientResult Ok() => new ClientResult(true, string.Empty);

        /// <summary>
        /// Create a result that is successful
        /// </summary>
        /// <typeparam name="T">The wrapped type</typeparam>
        /// <param name="value">The wrapped value</param>
        /// <returns>A success</returns>
        public static ClientResult<T> Ok<T>(T value) => new ClientResult<T>(value, true, string.Empty);

        /// <summary>
        /// Create a result that is successful
        /// </summary>
        /// <typeparam name="T">The wrapped type</typeparam>
        /// <param name="value">The wrapped value</param>
        /// <param name="message">A success message</param>
        /// <returns>A success</returns>
        public static ClientResult<T> Ok<T>(T value, string message) => new ClientResult<T>(value, true, message);
    }

    /// <summary>
    /// A result from a client, including a failure message and wrapped type
    /// </summary>
    /// <typeparam name="T">The wrapped type</typeparam>
    public class ClientResult<T>: ClientResult
    {
        /// <summary>
        /// Gets the wrapped value
        /// </summary>
        public T Value { get; }

        /// <summary>
        /// Initializes a new instance of the <see cref="ClientResult{T}"/> class
        /// </summary>
        /// <param name="value">The wrapped value</param>
        /// <param name="success">Whether the operation was a success</param>
        /// <param name="error">The error message, if the operation failed</param>
        protected internal ClientResult(T value, bool success, string error)
            : base(success, error)
        {
            // Value is set once here and is read-only afterwards; Ok stores the caller's value and
            // Fail stores default(T).
            Value = value;
        }
    }

    /// <summary>
    /// Extensions related to the <see cref="ClientResult"/> class
    /// </summary>
    public static class ClientExtensions
    {
        /// <summary>
        /// Execute the callback <paramref name="func"/> when the original result was successful
        /// </summary>
        /// <param name="result">The original result</param>
        /// <param name="func">The callback to execute on success</param>
        /// <returns>Either the original failed result, or the result of <paramref name="func"/></returns>
        public static async Task<ClientResult> OnSuccess(this ClientResult result, Func<Task<ClientResult>> func)
        {
            // Short-circuits: a failed result is returned unchanged and func is never invoked, so
            // the first error in a chain reaches the end. Exceptions thrown by func are not caught
            // and propagate to the awaiting caller.
            return result.Failure ? result : await func();
        }

        /// <summary>
        /// Execute the callback <paramref name="func"/> when the original result was successful
        /// </summary>
        /// <param name="task">The original result</param>
        /// <param name="func">The callback to execute on success</param>
        /// <returns>Either the original failed result, or the result of <paramref name="func"/></returns>
        public static async Task<ClientResult> OnSuccess(
            this Task<ClientResult> task,
            Func<Task<ClientResult>> func)
        {
            // The previous step is awaited before anything else, so func never starts while that
            // step is still running.
            var result = await task;
            // A failure from the awaited task passes through as the same object, which keeps its
            // Error text.
            return result.Failure ? result : await func();
        }

        /// <summary>
        /// Execute the callback <paramref name="action"/> when the original result was successful
        /// </summary>
        /// <param name="result">The original result</param>
        /// <param name="action">The callback to execute on success</param>
        /// <returns>Either the original failed result, or the result of executing <paramref name="action"/></returns>
        public static ClientResult OnSuccess(this ClientResult result, Action action)
        {
            // A failed result is returned as is and the action is skipped.
            if (result.Failure)
            {
                return result;
            }

            // Exceptions from the action are not caught; they leave this method before any result
            // is returned.
            action();

            // Returns a new plain success rather than the original, so a typed input's Value is
            // not carried forward.
            return ClientResult.Ok();
        }

        /// <summary>
        /// Execute the callback <paramref name="action"/> when the original result failed
        /// </summary>
        /// <param name="result">The original result</param>
        /// <param name="action">The callback to execute when failed</param>
        /// <returns>The result</returns>
        public static ClientResult OnFailure(this ClientResult result, Action<ClientResult> action)
        {
            // The action sees the failed result, which lets it read Error; it is skipped on
            // success.
            if (result.Failure)
            {
                action(result);
            }

            // The same result is returned whether or not the action ran, so the chain can continue
            // after logging or showing an error.
            return result;
        }

        /// <summary>
        /// Execute the callback <paramref name="action"/> when the original result failed
        /// </summary>
        /// <param name="task">The original result</param>
        /// <param name="action">The callback to execute when failed</param>
        /// <returns>The result</returns>
        public static async Task<ClientResult> OnFailure(this Task<ClientResult> task, Action<ClientResult> action)
        {
            // The task is awaited first, so the action only ever sees a completed result.
            var result = await task;
            if (result.Failure)
            {
                action(result);
            }

            return result;
        }

        /// <summary>
        /// Execute the callback <paramref name="func"/> when the original result failed
        /// </summary>
        /// <param name="task">The original result</param>
        /// <param name="func">The callback to execute when failed</param>
        /// <returns>The result</returns>
        public static async Task<ClientResult> OnFailure(this Task<ClientResult> task, Func<ClientResult, Task> func)
        {
            // The asynchronous counterpart of OnFailure: the returned task does not finish until
            // the failure callback has completed.
            var result = await task;
            if (result.Failure)
            {
                // Awaiting here means the result is not returned until the callback's own work is
                // done.
                await func(result);
            }

            return result;
        }

        /// <summary>
        /// Execute the callback <paramref name="action"/> when the original result completes, whether successful or not
        /// </summary>
        /// <param name="task">The original result</param>
        /// <param name="action">The callback to execute on completion</param>
        /// <returns>The original result</returns>
        public static async Task<ClientResult> OnBoth(
            this Task<ClientResult> task,
            Action<ClientResult> action)
        {
            // The action runs on both success and failure, and the same result is returned
            // unchanged.
            var result = await task;
            action(result);
            return result;
        }

        /// <summary>
        /// Check if an <see cref="System.Net.IPAddress"/> is from internal addressing
        /// </summary>
        /// <param name="ipAddress">The IP Address</param>
        /// <returns>True if the address is internal, otherwise False</returns>
        public static bool IsInternal(this System.Net.IPAddress ipAddress)
        {
            if (System.Net.IPAddress.IsLoopback(ipAddress))
            {
                return true;
            }

            if (ipAddress.ToString() == "::1")
            {
                return false;
            }

            // The first two bytes select the private IPv4 range; for an IPv4 address they are the
            // first two dotted numbers.
            var ipBytes = ipAddress.GetAddressBytes();

            switch (ipBytes[0])
            {
                case 10:
                    return true;
                case 172:
                    return ipBytes[1] < 32 && ipBytes[1] >= 16;
                case 192:
                    return ipBytes[1] == 168;
                // Every other first byte, such as 8 or 100, is reported as not internal.
                default:
                    return false;
            }
        }
    }
}
