using System;
using System.Collections.Generic;
using System.ComponentModel;

namespace QuareTix.MeteoSynModul
{
	/// <summary>
	/// Process-wide publish/subscribe for domain events. Callbacks stay registered until
	/// Unregister or ClearCallbacks is called.
	/// </summary>
	public static class DomainEvents
	{
        private static IList<Delegate> actions;

		public static IContainer Container { get; set; }


        public static void ClearCallbacks()
        {
            actions = null;
        }


        /// <summary>
        /// Only callbacks registered for exactly Action&lt;T&gt; run, in registration order; with
        /// nothing registered the call does nothing.
        /// </summary>
        public static void Raise<T>(T args) where T : IDomainEvent
        {
            if (actions != null)
                foreach (Delegate action in actions)
                    if (action is Action<T>)
                        ((Action<T>)action)(args);
        }


        /// <summary>
        /// Registering the same callback twice makes it run twice.
        /// </summary>
        public static void Register<T>(Action<T> callback) where T : IDomainEvent
        {
            if (actions == null)
                actions = new List<Delegate>();
          
            actions.Add(callback);
        }

        public static void Unregister<T>(Action<T> callback) where T : IDomainEvent
        {
            if (actions != null)
                actions.Remove(callback);
        }

	}
}
