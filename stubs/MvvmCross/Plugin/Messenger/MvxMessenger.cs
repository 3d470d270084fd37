// Stand-in for the MvvmCross Messenger plugin (MvvmCross.Plugin.Messenger): IMvxMessenger, MvxMessengerHub,
// MvxMessage, MvxSubscriptionToken, MvxReference.
using System;
using System.Collections.Generic;
using System.Linq;
using MvvmCross.Base;
using MvvmCross.WeakSubscription;

namespace MvvmCross.Plugin.Messenger
{
    public enum MvxReference
    {
        Weak,
        Strong
    }

    public abstract class MvxMessage
    {
        protected MvxMessage(object sender)
        {
            Sender = sender;
        }

        public object Sender { get; }
    }

    /// <summary>Ends its subscription when disposed; it also keeps the handler of a weak subscription alive
    /// (the hub itself holds that handler weakly).</summary>
    public sealed class MvxSubscriptionToken : IDisposable
    {
        private readonly Action<MvxSubscriptionToken> _unsubscribe;

        internal MvxSubscriptionToken(Action<MvxSubscriptionToken> unsubscribe, object handler)
        {
            _unsubscribe = unsubscribe;
            Handler = handler;
        }

        internal object Handler { get; }

        internal Guid Id { get; } = Guid.NewGuid();

        public void Dispose() => _unsubscribe(this);
    }

    public interface IMvxMessenger
    {
        MvxSubscriptionToken Subscribe<TMessage>(Action<TMessage> deliveryAction, MvxReference reference = MvxReference.Weak, string tag = null) where TMessage : MvxMessage;
        /// <summary>As Subscribe, but the handler runs through the main-thread dispatcher.</summary>
        MvxSubscriptionToken SubscribeOnMainThread<TMessage>(Action<TMessage> deliveryAction, MvxReference reference = MvxReference.Weak, string tag = null) where TMessage : MvxMessage;
        void Unsubscribe<TMessage>(MvxSubscriptionToken mvxSubscriptionId) where TMessage : MvxMessage;
        int CountSubscriptionsFor<TMessage>() where TMessage : MvxMessage;
        void Publish<TMessage>(TMessage message) where TMessage : MvxMessage;
    }

    public class MvxMessengerHub : IMvxMessenger
    {
        private sealed class Subscription
        {
            public Guid Id;
            public Type MessageType;
            public Func<Action<object>> GetHandler;
            public bool OnMainThread;
        }

        private readonly List<Subscription> _subscriptions = new List<Subscription>();

        public MvxSubscriptionToken Subscribe<TMessage>(Action<TMessage> deliveryAction, MvxReference reference = MvxReference.Weak, string tag = null) where TMessage : MvxMessage =>
            Add(deliveryAction, reference, false);

        public MvxSubscriptionToken SubscribeOnMainThread<TMessage>(Action<TMessage> deliveryAction, MvxReference reference = MvxReference.Weak, string tag = null) where TMessage : MvxMessage =>
            Add(deliveryAction, reference, true);

        private MvxSubscriptionToken Add<TMessage>(Action<TMessage> deliveryAction, MvxReference reference, bool onMainThread)
        {
            var token = new MvxSubscriptionToken(Remove, deliveryAction);
            Func<Action<object>> getHandler;
            if (reference == MvxReference.Strong)
                getHandler = () => m => deliveryAction((TMessage)m);
            else
            {
                var weak = new MvxWeakAction<TMessage>(deliveryAction);
                getHandler = () => weak.IsAlive ? m => weak.Invoke((TMessage)m) : (Action<object>)null;
            }
            lock (_subscriptions)
                _subscriptions.Add(new Subscription { Id = token.Id, MessageType = typeof(TMessage), GetHandler = getHandler, OnMainThread = onMainThread });
            return token;
        }

        private void Remove(MvxSubscriptionToken token)
        {
            lock (_subscriptions)
                _subscriptions.RemoveAll(s => s.Id == token.Id);
        }

        public void Unsubscribe<TMessage>(MvxSubscriptionToken mvxSubscriptionId) where TMessage : MvxMessage => Remove(mvxSubscriptionId);

        public int CountSubscriptionsFor<TMessage>() where TMessage : MvxMessage
        {
            lock (_subscriptions)
            {
                _subscriptions.RemoveAll(s => s.GetHandler() == null);
                return _subscriptions.Count(s => s.MessageType == typeof(TMessage));
            }
        }

        /// <summary>Delivers to every live subscription whose message type the message is, in subscription order.</summary>
        public void Publish<TMessage>(TMessage message) where TMessage : MvxMessage
        {
            List<Subscription> receivers;
            lock (_subscriptions)
            {
                _subscriptions.RemoveAll(s => s.GetHandler() == null);
                receivers = _subscriptions.Where(s => s.MessageType.IsInstanceOfType(message)).ToList();
            }
            foreach (var subscription in receivers)
            {
                var handler = subscription.GetHandler();
                if (handler == null)
                    continue;
                if (subscription.OnMainThread)
                    Mvx.IoCProvider.Resolve<IMvxMainThreadAsyncDispatcher>().ExecuteOnMainThreadAsync(() => handler(message));
                else
                    handler(message);
            }
        }
    }
}
