// Stand-in for WindowsBase's System.ComponentModel.PropertyChangedEventManager, whose AddListener
// throws NotImplementedException under Mono. Compiled into a part only when the build is not on
// Windows. It forwards a source's PropertyChanged for one property name to a listener held weakly.
using System.Collections.Generic;
using System.Windows;

namespace System.ComponentModel
{
    internal static class PropertyChangedEventManager
    {
        private sealed class Subscription
        {
            public WeakReference Source;
            public WeakReference Listener;
            public string PropertyName;
            public PropertyChangedEventHandler Handler;
        }

        private static readonly List<Subscription> _subscriptions = new List<Subscription>();

        public static void AddListener(INotifyPropertyChanged source, IWeakEventListener listener, string propertyName)
        {
            if (source == null)
                throw new ArgumentNullException("source");
            if (listener == null)
                throw new ArgumentNullException("listener");
            var subscription = new Subscription
            {
                Source = new WeakReference(source),
                Listener = new WeakReference(listener),
                PropertyName = propertyName,
            };
            subscription.Handler = (sender, e) =>
            {
                var target = subscription.Listener.Target as IWeakEventListener;
                if (target == null)
                {
                    ((INotifyPropertyChanged)sender).PropertyChanged -= subscription.Handler;
                    return;
                }
                if (string.IsNullOrEmpty(subscription.PropertyName) || string.IsNullOrEmpty(e.PropertyName)
                    || subscription.PropertyName == e.PropertyName)
                    target.ReceiveWeakEvent(typeof(PropertyChangedEventManager), sender, e);
            };
            lock (_subscriptions)
                _subscriptions.Add(subscription);
            source.PropertyChanged += subscription.Handler;
        }

        public static void RemoveListener(INotifyPropertyChanged source, IWeakEventListener listener, string propertyName)
        {
            lock (_subscriptions)
            {
                for (int i = _subscriptions.Count - 1; i >= 0; i--)
                {
                    var subscription = _subscriptions[i];
                    object target = subscription.Listener.Target;
                    if (target == null || subscription.Source.Target == null)
                    {
                        _subscriptions.RemoveAt(i);
                    }
                    else if (ReferenceEquals(subscription.Source.Target, source) && ReferenceEquals(target, listener)
                        && subscription.PropertyName == propertyName)
                    {
                        source.PropertyChanged -= subscription.Handler;
                        _subscriptions.RemoveAt(i);
                        return;
                    }
                }
            }
        }
    }
}
