/*
 * Provides one event bus per message type T. Instance lazily creates the bus under a lock, and
 * subscribers attach through MessageReceiver. SendMessage wraps the message in MessageBusEventArgs
 * and calls the current subscribers synchronously on the sender's thread.
 */
namespace QuareTix.MeteoSynModul
{
    using System;
    using System.Collections.Generic;
    using System.Threading;

    public class MessageBus<T>
    {
        // using a sync object because that is 
        // building block we are working with
        static readonly object _lock = new object();
        /// <summary>
        /// Static fields exist per closed generic type, so MessageBus&lt;A&gt; and
        /// MessageBus&lt;B&gt; are separate singletons.
        /// </summary>
        private static MessageBus<T> _instance;

        /// <summary>
        /// Because the constructor is protected, outside code can reach the bus only through
        /// Instance.
        /// </summary>
        protected MessageBus()
        {
        }

        public static MessageBus<T> Instance
        {
            get
            {
                lock (_lock)
                {
                    if (_instance == null)
                    {
                        _instance = new MessageBus<T>();
                    }

                    return _instance;
                }
            }
        }

        event EventHandler<MessageBusEventArgs<T>> MessageStore;
        public event EventHandler<MessageBusEventArgs<T>> MessageReceiver
        {
            add{ 

                var temp=MessageStore;
                SpinWait sw=new SpinWait(); 
                while (true)
                {
                    var t2 = temp;
                    var combined = (EventHandler<MessageBusEventArgs<T>>)Delegate.Combine(t2, value);
                    // CompareExchange stores the combined delegate only if the field still holds
                    // t2. Otherwise it returns the newer value, and the loop retries with it, so
                    // concurrent subscriptions are not lost.
                    temp = System.Threading.Interlocked.CompareExchange(ref MessageStore, combined, t2);
                    if (temp == t2)
                        return;
                    sw.SpinOnce();
                }
            } 
            remove {

                var temp = MessageStore;
                SpinWait sw = new SpinWait();
                while (true)
                {
                    var t2 = temp;
                    var removed = (EventHandler<MessageBusEventArgs<T>>)Delegate.Remove(t2, value);
                    temp = System.Threading.Interlocked.CompareExchange(ref MessageStore, removed, t2);
                    if (temp == t2)
                        return;
                    sw.SpinOnce();
                }
            
            }
        }
        public void SendMessage(object sender, T Message)
        {
            // Copying the field to a local keeps a concurrent unsubscribe from nulling it between
            // the check and the call. An exception thrown by a handler reaches the sender and
            // stops any later handlers from running.
            var handler = MessageStore;
            if (handler != null)
                handler(sender, new MessageBusEventArgs<T>(Message));
        }
    }

    public class MessageBusEventArgs<T> : EventArgs
    {
        public MessageBusEventArgs(T Message)
        {
            this.Message = Message;
        }
        public T Message { get; private set; }
    }
}
