/*
 * Runs tasks on background STA threads, one thread per string key read from each task's delegate.
 * The first task of a key creates that key's blocking queue and the thread that drains it. Later
 * tasks of that key wait in the same queue and run one at a time, in the order they were queued.
 */
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using System.Threading;
using System.Threading.Tasks;

namespace AlneDex
{
    /// <summary>
    /// Runs each task on an STA thread of its own key (the tag that StartNewSta puts on the
    /// task's delegate: the caller's token), so one session's calls share one thread.
    /// </summary>
    public class CustomTaskScheduler : TaskScheduler
    {
        /// <summary>
        /// Task's private delegate field, read by reflection. If the field is missing, or the
        /// delegate's Tag gives no string, the task falls under the empty key.
        /// </summary>
        private static readonly FieldInfo actionField = typeof(Task).GetField("m_action", BindingFlags.Instance | BindingFlags.NonPublic);
        private readonly Dictionary<string, BlockingCollection<Task>> queues = new Dictionary<string, BlockingCollection<Task>>();

        protected override void QueueTask(Task task)
        {
            string key = actionField?.GetValue(task)?.Tag() as string ?? string.Empty;
            BlockingCollection<Task> queue;
            lock (queues)
            {
                if (!queues.TryGetValue(key, out queue))
                {
                    queue = new BlockingCollection<Task>();
                    var thread = new Thread(() => { foreach (var t in queue.GetConsumingEnumerable()) TryExecuteTask(t); });
                    thread.IsBackground = true;
                    thread.SetApartmentState(ApartmentState.STA);
                    thread.Start();
                    queues[key] = queue;
                }
            }
            queue.Add(task);
        }

        protected override bool TryExecuteTaskInline(Task task, bool taskWasPreviouslyQueued)
        {
            // Never runs a task inline, so a task cannot run on the caller's thread instead of its
            // key's STA thread.
            return false;
        }

        protected override IEnumerable<Task> GetScheduledTasks()
        {
            lock (queues)
            {
                return queues.Values.SelectMany(q => q.ToArray()).ToList();
            }
        }
    }
}
