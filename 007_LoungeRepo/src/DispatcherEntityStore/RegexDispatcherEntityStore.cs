/*
 * Routes store, load and delete calls to one of several entity stores by matching the partition
 * name against regular expressions. Registrations live in an ordered list inside State, which is
 * scanned front to back; the first match wins. The last entry is kept as the default, with pattern
 * ".*", which matches every partition. Until a real default is registered, that entry holds
 * NullEntityStore. Disposing the dispatcher disposes every registered store and drops the state.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using LoungeRepo.Contracts.EntityStore;
using System.Text.RegularExpressions;

namespace LoungeRepo.DispatcherEntityStore
{
    public class RegexDispatcherEntityStore : IDispatcherEntityStore
    {
        internal class State
        {
            internal class PartitionEntityStoreRegistration
            {
                public Regex PartitionNamePattern;
                public IEntityStore EntityStore;
            }

            public List<State.PartitionEntityStoreRegistration> RegisteredEntityStores = new List<State.PartitionEntityStoreRegistration>();
        }

        private State state;

        public RegexDispatcherEntityStore() : this(new State()) { }

        /// <summary>
        /// Field initializers run before the internal constructor's body, so this pattern exists
        /// when the initial default is added.
        /// </summary>
        readonly Regex DEFAULT_PARTITION_NAME_PATTERN = new Regex(".*", RegexOptions.Compiled);

        /// <summary>
        /// A State that already has registrations is kept as is. The register methods then treat
        /// its last entry as the default.
        /// </summary>
        internal RegexDispatcherEntityStore(State state)
        {
            this.state = state;
            RegisterExceptionEntityStoreAsInitialDefault();
        }

        /// <summary>
        /// Replaces the last list entry, assumed to be the default, with a catch-all registration
        /// for the given store; earlier registrations keep their order.
        /// </summary>
        public void RegisterDefaultPartitionEntityStore(IEntityStore partitionEntityStore)
        { 
            // remove default registration
            state.RegisteredEntityStores.RemoveAt(state.RegisteredEntityStores.Count - 1);
            state.RegisteredEntityStores.Add(new State.PartitionEntityStoreRegistration { PartitionNamePattern = DEFAULT_PARTITION_NAME_PATTERN, EntityStore = partitionEntityStore });
        }

        public void RegisterPartitionEntityStore(Regex partitionNamePattern, IEntityStore partitionEntityStore)
        {
            // Inserting just before the last entry keeps the default last, so it is tried only
            // after every specific pattern. Example: with [A "^log", default], registering B
            // "^log/err" gives [A, B, default]. Partition "log/err" still goes to A, because A is
            // scanned first.
            state.RegisteredEntityStores.Insert(state.RegisteredEntityStores.Count - 1, 
                new State.PartitionEntityStoreRegistration{PartitionNamePattern =  partitionNamePattern, EntityStore  = partitionEntityStore});
        }

        public void Store(IStreamedEntity streamedEntity)
        {
            FindEntityStoreForPartition(streamedEntity.Partition).Store(streamedEntity);
        }

        public IStreamedEntity Load(string id, string partition)
        {
            return FindEntityStoreForPartition(partition).Load(id, partition);
        }

        public void Delete(string id, string partition)
        {
            FindEntityStoreForPartition(partition).Delete(id, partition);
        }

        public void Dispose()
        {
            if (state != null)
            {
                foreach (var entityStore in state.RegisteredEntityStores.Select(r => r.EntityStore))
                    entityStore.Dispose();

                // Clearing state makes a second Dispose do nothing.
                state = null;
            }
        }

        private void RegisterExceptionEntityStoreAsInitialDefault()
        {
            if (state.RegisteredEntityStores.Count == 0)
                state.RegisteredEntityStores.Add(new State.PartitionEntityStoreRegistration { PartitionNamePattern = DEFAULT_PARTITION_NAME_PATTERN, EntityStore = new NullEntityStore() });
        }

        internal IEntityStore FindEntityStoreForPartition(string partition)
        {
            // Regex.Match is unanchored, so "cust" also matches "oldcust"; anchor with ^ and $ to
            // match exact names.
            foreach (var registration in state.RegisteredEntityStores)
                if (registration.PartitionNamePattern.Match(partition).Success)
                    return registration.EntityStore;

            // Reached only if no registration matches, which the ".*" default rules out while it
            // is present.
            throw new InvalidOperationException(String.Format("No matching entity store found for partition '{0}'! Check registration of default entity store.", partition));
        }

    }

    /// <summary>
    /// Initial default store. Each operation throws NotImplementedException, so use without a
    /// configured default fails with a clear message.
    /// </summary>
    class NullEntityStore : IEntityStore
    {
        public void Store(IStreamedEntity streamedEntity)
        {
            throw MissingDefaultEntityStoreException();
        }

        public IStreamedEntity Load(string id, string partition)
        {
            throw MissingDefaultEntityStoreException();
        }

        public void Delete(string id, string partition)
        {
            throw MissingDefaultEntityStoreException();
        }

        public void Dispose() { }

        private Exception MissingDefaultEntityStoreException()
        {
            return new NotImplementedException("No default partition entity store registered with RegexDispatcherEntityStore!");
        }
    }

}
