/*
 * A root object without an identity is wrapped in a WrapperEntity that carries its id and
 * partition, so every stored root is an entity. Store sends each entity that the normalizer yields
 * through the binary serializer to the dispatching store, which holds the file store under the
 * root folder as default and any stores registered by partition pattern. Load tries the cache
 * first. Otherwise it deserializes and denormalizes, and the normalizer's callbacks load
 * referenced entities and put rebuilt ones into the cache. Callers get back the unwrapped object.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using LoungeRepo.Contracts.Core;
using LoungeRepo.Contracts.EntityStore;
using LoungeRepo.DataStructures;
using LoungeRepo.DispatcherEntityStore;
using LoungeRepo.EntityStore;
using LoungeRepo.Normalizer;
using LoungeRepo.Serialization;

namespace LoungeRepo.Core
{
    /// <summary>
    /// Stores object graphs as files under RootFolderPath: normalizes them, serializes each
    /// normalized entity and hands it to the entity store of its partition; what it stores or loads
    /// stays in its cache.
    /// </summary>
    public class LoungeRepository : ILoungeRepository
    {
        private readonly EntityCache.EntityCache cache = new EntityCache.EntityCache();
        private readonly BinarySerializer serializer = new BinarySerializer();
        private readonly RegexDispatcherEntityStore entityStore = new RegexDispatcherEntityStore();
        private readonly EntityNormalizer normalizer;

        public LoungeRepository(string rootFolderPath)
        {
            RootFolderPath = rootFolderPath;
            entityStore.RegisterDefaultPartitionEntityStore(new FileEntityStore(rootFolderPath));
            // The first callback loads an entity by identity through Load, so it also checks the
            // cache first. The second registers an entity in the cache under the identity it is
            // given.
            normalizer = new EntityNormalizer(identity => Load(identity.Id, identity.Partition),
                                              (entity, identity) => cache.Register(entity, identity.Id, identity.Partition));
        }

        public string RootFolderPath { get; private set; }

        public void Store(object nonEntityRoot, string id)
        {
            // The overloads without a partition use the empty string, which the file store maps to
            // the root folder itself.
            Store(nonEntityRoot, id, "");
        }

        public void Store(object nonEntityRoot, string id, string partition)
        {
            // The wrapper gives the plain object the identity it lacks. Load and GetExtent unwrap
            // it again, so callers get the object they stored.
            Store(new WrapperEntity { Id = id, Partition = partition, NonEntityObject = nonEntityRoot });
        }

        public void Store(object entityRoot)
        {
            // Each normalized entity is serialized and stored on its own, so one call can write
            // several entries when the graph holds several entities.
            foreach (var normalizedEntity in normalizer.Normalize(entityRoot))
                entityStore.Store(serializer.Serialize(normalizedEntity));
        }

        public T Load<T>(string id)
        {
            return Load<T>(id, "");
        }

        public T Load<T>(string id, string partition)
        {
            // The cast throws InvalidCastException when the unwrapped object is not a T.
            return (T)Load(id, partition);
        }

        public object Load(string id, string partition)
        {
            object entity;
            // A cache hit is returned without reading the store. With the file store, an id never
            // stored throws EntityStoreException.
            if (!cache.TryGetByKey(id, partition, out entity))
                entity = normalizer.Denormalize(serializer.Deserialize(entityStore.Load(id, partition)));
            return Unwrap(entity);
        }

        public void Delete(string id)
        {
            Delete(id, "");
        }

        public void Delete(string id, string partition)
        {
            // The store entry is deleted before the cache entry, so if the store throws, the
            // cached copy stays.
            entityStore.Delete(id, partition);
            cache.Evict(id, partition);
        }

        public IEnumerable<T> GetExtent<T>()
        {
            // Only cached entities are listed, so anything not stored or loaded by this instance
            // is absent unless PrefetchAllEntities ran. Unwrapping happens before the OfType
            // filter, so plain roots are found by their own type.
            return cache.GetByType<object>().Select(Unwrap).OfType<T>();
        }

        public void RegisterPartitionEntityStore(string partitionPattern, string partitionPath)
        {
            RegisterPartitionEntityStore(partitionPattern, new FileEntityStore(partitionPath));
        }

        public void RegisterPartitionEntityStore(string partitionPattern, IEntityStore partitionEntityStore)
        {
            RegisterPartitionEntityStore(new Regex(partitionPattern), partitionEntityStore);
        }

        public void RegisterPartitionEntityStore(Regex partitionRegex, IEntityStore partitionEntityStore)
        {
            entityStore.RegisterPartitionEntityStore(partitionRegex, partitionEntityStore);
        }

        public void Dispose()
        {
            // Only the dispatching store, which holds the partition stores, is disposed. The cache
            // is left as it is.
            entityStore.Dispose();
        }

        private static object Unwrap(object entity)
        {
            var wrapper = entity as WrapperEntity;
            return wrapper != null ? wrapper.NonEntityObject : entity;
        }
    }
}
