/*
 * Lets any object carry a tag, kept in a shared dictionary keyed by weak references so that
 * tagging alone does not keep the object alive. Both Tag overloads find an object's entry through
 * ContainsTask. ContainsTask is a linear scan that also drops entries whose objects were
 * collected.
 */
using System;
using System.Collections.Concurrent;
using System.Linq;

namespace AlneDex
{
    public static class ObjectExtensions
    {
        private static readonly ConcurrentDictionary<WeakReference<object>, object> TaskNames
           = new ConcurrentDictionary<WeakReference<object>, object>();

        public static void Tag(this object pTask, object pTag)
        {
            if (pTask == null)
            {
                return;
            }
            WeakReference<object> arg = ContainsTask(pTask);
            if (arg == null)
            {
                arg = new WeakReference<object>(pTask);
            }
            // Reusing the key that was found overwrites the old tag instead of adding a second
            // entry.
            ObjectExtensions.TaskNames[arg] = pTag;
        }

        public static object Tag(this object pTask)
        {
            WeakReference<object> arg = ContainsTask(pTask);
            if (arg == null)
            {
                return null;
            }
            return ObjectExtensions.TaskNames[arg];
        }

        private static WeakReference<object> ContainsTask(object pTask)
        {
            try
            {


                // Keys are compared by reference, so the lookup scans targets instead. ToList
                // takes a snapshot, so removals do not disturb the loop.
                foreach (var item in ObjectExtensions.TaskNames.ToList())
                {
                    WeakReference<object> key = item.Key;
                    object target;
                    if (!key.TryGetTarget(out target))
                    {
                        object obj;
                        ObjectExtensions.TaskNames.TryRemove(key, out obj);
                    }
                    else if (pTask == target)
                    {
                        return key;
                    }
                }
            }
            catch (Exception)
            {

            }
            return null;


        }
    }
}
