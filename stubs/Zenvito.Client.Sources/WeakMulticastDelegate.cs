// Stand-in for the client SDK's WeakMulticastDelegate: an event's handlers held without keeping
// their targets alive. A handler whose target has been collected is dropped; a handler that throws
// does not stop the others.
using System;
using System.Collections.Generic;
using System.Reflection;

namespace Zenvito.Common
{
    public sealed class WeakMulticastDelegate
    {
        private sealed class Entry
        {
            public WeakReference Target;
            public MethodInfo Method;
        }

        private readonly List<Entry> _entries = new List<Entry>();

        /// <summary>
        /// Adds the handler unless it is there already; returns the (possibly new) delegate list.
        /// </summary>
        public static WeakMulticastDelegate CombineUnique(WeakMulticastDelegate existing, Delegate handler)
        {
            if (handler == null)
                return existing;
            var result = existing ?? new WeakMulticastDelegate();
            lock (result._entries)
            {
                foreach (Delegate single in handler.GetInvocationList())
                    if (result.IndexOf(single) < 0)
                        result._entries.Add(new Entry { Target = single.Target == null ? null : new WeakReference(single.Target), Method = single.Method });
            }
            return result;
        }

        /// <summary>
        /// Takes the handler out; null once no handler is left.
        /// </summary>
        public static WeakMulticastDelegate Remove(WeakMulticastDelegate existing, Delegate handler)
        {
            if (existing == null || handler == null)
                return existing;
            lock (existing._entries)
            {
                foreach (Delegate single in handler.GetInvocationList())
                {
                    int index = existing.IndexOf(single);
                    if (index >= 0)
                        existing._entries.RemoveAt(index);
                }
                return existing._entries.Count == 0 ? null : existing;
            }
        }

        /// <summary>
        /// Calls every live handler with the sender and arguments; exceptions of a handler are
        /// traced and swallowed.
        /// </summary>
        public void InvokeSafe(object sender, EventArgs e)
        {
            List<Entry> entries;
            lock (_entries)
            {
                _entries.RemoveAll(x => x.Target != null && !x.Target.IsAlive);
                entries = new List<Entry>(_entries);
            }
            foreach (var entry in entries)
            {
                object target = entry.Target == null ? null : entry.Target.Target;
                if (entry.Target != null && target == null)
                    continue;
                try
                {
                    entry.Method.Invoke(target, new[] { sender, e });
                }
                catch (TargetInvocationException ex)
                {
                    System.Diagnostics.Trace.WriteLine("WeakMulticastDelegate handler failed: " + ex.InnerException);
                }
            }
        }

        private int IndexOf(Delegate single)
        {
            for (int i = 0; i < _entries.Count; i++)
            {
                var entry = _entries[i];
                object target = entry.Target == null ? null : entry.Target.Target;
                if (entry.Method == single.Method && ReferenceEquals(target, single.Target))
                    return i;
            }
            return -1;
        }
    }
}
